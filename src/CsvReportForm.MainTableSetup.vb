' Builds the in-memory DataTable layouts used by this CSV report form. subMainDataTable_Set
' replaces the shared gdtbMain with a new table keyed on TENPO and REGNO, with SDATE added in
' front when gblnDailyTabulation is set. It then runs a fixed sequence of column-adding helpers
' and appends the CANCEL, VOID and MEN columns. CreateTaxDataTable returns a separate table with
' the same key choice plus TAXRATE. Measure columns are Decimal with a default of 0, so new rows
' start at zero rather than DBNull. AddNetSalesColumns adds to the existing gdtbMain, so that
' table must already be assigned when it runs.
Option Strict Off
Option Explicit On

Partial Public Class CsvReportForm
    Inherits System.Windows.Forms.Form

    '///// メインデータテーブルのセットアップ /////
    Private Sub subMainDataTable_Set()

        ' A new table replaces any earlier gdtbMain, so each call starts from an empty schema with
        ' no rows. Code holding the previous table keeps the old object.
        gdtbMain = New DataTable

        Dim objPK() As DataColumn

        ' The flag sets the key width. When true, rows with the same TENPO and REGNO but different
        ' SDATE values stay separate. When false, those figures must share one row.
        If gblnDailyTabulation Then
            '// テーブル作成（日計あり）

            ReDim objPK(2)
            ' Columns.Add returns the new column, so the key array is filled as each column is
            ' created. Key order follows the array index.
            objPK(0) = gdtbMain.Columns.Add("SDATE", GetType(Integer))
            objPK(1) = gdtbMain.Columns.Add("TENPO", GetType(Integer))
            objPK(2) = gdtbMain.Columns.Add("REGNO", GetType(Integer))

            ' Key columns also default to 0. A row added without setting its keys gets 0 in every
            ' key column, and a second such row breaks primary key uniqueness and throws
            ' ConstraintException.
            gdtbMain.Columns("SDATE").DefaultValue = 0
            gdtbMain.Columns("TENPO").DefaultValue = 0
            gdtbMain.Columns("REGNO").DefaultValue = 0

        Else
            '// テーブル作成（日計なし）

            ReDim objPK(1)
            objPK(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))
            objPK(1) = gdtbMain.Columns.Add("REGNO", GetType(Integer))

            gdtbMain.Columns("TENPO").DefaultValue = 0
            gdtbMain.Columns("REGNO").DefaultValue = 0

        End If

        ' Setting PrimaryKey makes these columns unique and non-null and enables Rows.Find. Find
        ' expects values in the same order as objPK: three values (SDATE, TENPO, REGNO) in daily
        ' mode, otherwise two.
        gdtbMain.PrimaryKey = objPK


        ' Columns are appended in call order, so this sequence fixes their ordinal positions after
        ' the key columns. Anything that reads columns by index or writes them in table order
        ' depends on it.
        AddNetSalesColumns()                                    '// データテーブル[純売上]
        InitTenderColumns()                                     '// データテーブル[テンダー]
        InitCashOnHandColumns()                                 '// データテーブル[在高]
        InitDepositColumns()                                    '// データテーブル[入金]
        AddCashOutColumns()                                     '// データテーブル[出金]
        AddConsumptionTaxColumns()                              '// データテーブル[消費税計算]
        AddProductivityColumns()                                '// データテーブル[生産性分析]
        AddPointAnalysisColumns()                               '// データテーブル[ポイント分析]

        ' A DefaultValue of 0 lets code add into these columns on fresh rows. With Option Strict
        ' Off, adding to a DBNull value would throw instead.
        gdtbMain.Columns.Add("CANCEL1_KAI", GetType(Decimal))
        gdtbMain.Columns("CANCEL1_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("CANCEL1_KIN", GetType(Decimal))
        gdtbMain.Columns("CANCEL1_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("CANCEL2_KAI", GetType(Decimal))
        gdtbMain.Columns("CANCEL2_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("CANCEL2_KIN", GetType(Decimal))
        gdtbMain.Columns("CANCEL2_KIN").DefaultValue = 0

        gdtbMain.Columns.Add("VOID1_KAI", GetType(Decimal))
        gdtbMain.Columns("VOID1_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("VOID1_KIN", GetType(Decimal))
        gdtbMain.Columns("VOID1_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("VOID2_KAI", GetType(Decimal))
        gdtbMain.Columns("VOID2_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("VOID2_KIN", GetType(Decimal))
        gdtbMain.Columns("VOID2_KIN").DefaultValue = 0

        'ADD 2013/10/08 ロジック
        gdtbMain.Columns.Add("MEN_KAI", GetType(Decimal))
        gdtbMain.Columns("MEN_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("MEN_TAI", GetType(Decimal))
        gdtbMain.Columns("MEN_TAI").DefaultValue = 0
        gdtbMain.Columns.Add("MEN_KIN", GetType(Decimal))
        gdtbMain.Columns("MEN_KIN").DefaultValue = 0
        ' The MEN group has nine columns: KAI, TAI and KIN without a suffix, again with _TEN1, and
        ' again with _TENX.
        gdtbMain.Columns.Add("MEN_KAI_TEN1", GetType(Decimal))
        gdtbMain.Columns("MEN_KAI_TEN1").DefaultValue = 0
        gdtbMain.Columns.Add("MEN_TAI_TEN1", GetType(Decimal))
        gdtbMain.Columns("MEN_TAI_TEN1").DefaultValue = 0
        gdtbMain.Columns.Add("MEN_KIN_TEN1", GetType(Decimal))
        gdtbMain.Columns("MEN_KIN_TEN1").DefaultValue = 0
        gdtbMain.Columns.Add("MEN_KAI_TENX", GetType(Decimal))
        gdtbMain.Columns("MEN_KAI_TENX").DefaultValue = 0
        gdtbMain.Columns.Add("MEN_TAI_TENX", GetType(Decimal))
        gdtbMain.Columns("MEN_TAI_TENX").DefaultValue = 0
        gdtbMain.Columns.Add("MEN_KIN_TENX", GetType(Decimal))
        gdtbMain.Columns("MEN_KIN_TENX").DefaultValue = 0
        'ADD 2013/10/08 ロジック
    End Sub

    '// 消費税集計データ用テーブルのセットアップ
    Private Function CreateTaxDataTable() As DataTable

        ' Each call builds a new table that is not stored in any field, so the caller owns the
        ' result.
        Dim objDt As New DataTable

        With objDt.Columns
            Dim objSDATE As DataColumn = .Add("SDATE", GetType(Integer))
            Dim objTENPO As DataColumn = .Add("TENPO", GetType(Integer))
            Dim objREGNO As DataColumn = .Add("REGNO", GetType(Integer))
            ' TAXRATE is an Integer key column, so one row is held per distinct rate within the
            ' other key values. For example, the same TENPO and REGNO with rates 8 and 10 gives
            ' two rows.
            Dim objTAXRATE As DataColumn = .Add("TAXRATE", GetType(Integer))

            '// 主ｷｰ
            If gblnDailyTabulation Then
                objDt.PrimaryKey = New DataColumn() {objSDATE, objTENPO, objREGNO, objTAXRATE}
            Else
                ' In non-daily mode SDATE still exists as a column but is left out of the key. Two
                ' rows that differ only in SDATE collide when the second is added.
                objDt.PrimaryKey = New DataColumn() {objTENPO, objREGNO, objTAXRATE}
            End If

            ' With .Add sets DefaultValue directly on the returned column. This has the same
            ' effect as the look-up-by-name form used in the other methods.
            With .Add("STaxedAmount", GetType(Decimal))
                .DefaultValue = 0
            End With
            With .Add("UTaxedAmount", GetType(Decimal))
                .DefaultValue = 0
            End With
            With .Add("STax", GetType(Decimal))
                .DefaultValue = 0
            End With
            With .Add("UTax", GetType(Decimal))
                .DefaultValue = 0
            End With
        End With

        Return objDt

    End Function


    '///// データテーブル作成　－　純売上
    Public Sub AddNetSalesColumns()

        '// 純売上add 初期値 2009/01/29
        gdtbMain.Columns.Add("URI_TOTAL_URI_KAI", GetType(Decimal))
        gdtbMain.Columns("URI_TOTAL_URI_KAI").DefaultValue = 0      '売上計客数
        gdtbMain.Columns.Add("URI_TOTAL_URI_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_TOTAL_URI_KIN").DefaultValue = 0      '売上計額
        gdtbMain.Columns.Add("URI_HENPIN_KAI", GetType(Decimal))
        gdtbMain.Columns("URI_HENPIN_KAI").DefaultValue = 0         '返品客数
        gdtbMain.Columns.Add("URI_HENPIN_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_HENPIN_KIN").DefaultValue = 0         '返品額

        gdtbMain.Columns.Add("URI_NEBIK_1_KAI", GetType(Decimal))
        gdtbMain.Columns("URI_NEBIK_1_KAI").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_NEBIK_1_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_NEBIK_1_KIN").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_NEBIK_2_KAI", GetType(Decimal))
        gdtbMain.Columns("URI_NEBIK_2_KAI").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_NEBIK_2_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_NEBIK_2_KIN").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_NEBIK_3_KAI", GetType(Decimal))
        gdtbMain.Columns("URI_NEBIK_3_KAI").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_NEBIK_3_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_NEBIK_3_KIN").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_NEBIK_4_KAI", GetType(Decimal))
        gdtbMain.Columns("URI_NEBIK_4_KAI").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_NEBIK_4_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_NEBIK_4_KIN").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_NEBIK_S_KAI", GetType(Decimal))
        gdtbMain.Columns("URI_NEBIK_S_KAI").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_NEBIK_S_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_NEBIK_S_KIN").DefaultValue = 0        '値引回数 値引額
        ' Chaining .DefaultValue onto Add's return value is equivalent to the two-statement form
        ' above. The NEBIK set uses exactly these suffixes: 1 to 4, S, 7, 8 and 9. Code that
        ' builds these column names from a number must use only these.
        gdtbMain.Columns.Add("URI_NEBIK_7_KAI", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("URI_NEBIK_7_KIN", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("URI_NEBIK_8_KAI", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("URI_NEBIK_8_KIN", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("URI_NEBIK_9_KAI", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("URI_NEBIK_9_KIN", GetType(Decimal)).DefaultValue = 0

        ' SNEBIK repeats the NEBIK suffix set one for one, with a _KAI and _KIN pair for each
        ' suffix.
        gdtbMain.Columns.Add("URI_SNEBIK_1_KAI", GetType(Decimal))
        gdtbMain.Columns("URI_SNEBIK_1_KAI").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_SNEBIK_1_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_SNEBIK_1_KIN").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_SNEBIK_2_KAI", GetType(Decimal))
        gdtbMain.Columns("URI_SNEBIK_2_KAI").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_SNEBIK_2_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_SNEBIK_2_KIN").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_SNEBIK_3_KAI", GetType(Decimal))
        gdtbMain.Columns("URI_SNEBIK_3_KAI").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_SNEBIK_3_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_SNEBIK_3_KIN").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_SNEBIK_4_KAI", GetType(Decimal))
        gdtbMain.Columns("URI_SNEBIK_4_KAI").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_SNEBIK_4_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_SNEBIK_4_KIN").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_SNEBIK_S_KAI", GetType(Decimal))
        gdtbMain.Columns("URI_SNEBIK_S_KAI").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_SNEBIK_S_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_SNEBIK_S_KIN").DefaultValue = 0        '値引回数 値引額
        gdtbMain.Columns.Add("URI_SNEBIK_7_KAI", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("URI_SNEBIK_7_KIN", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("URI_SNEBIK_8_KAI", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("URI_SNEBIK_8_KIN", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("URI_SNEBIK_9_KAI", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("URI_SNEBIK_9_KIN", GetType(Decimal)).DefaultValue = 0


        ' The method is Public but only adds to gdtbMain. Calling it before gdtbMain is assigned
        ' throws NullReferenceException, and calling it twice on the same table throws
        ' DuplicateNameException.
        gdtbMain.Columns.Add("URI_J_URI_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_J_URI_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("URI_VAT_KIN", GetType(Decimal))
        gdtbMain.Columns("URI_VAT_KIN").DefaultValue = 0


    End Sub

End Class
