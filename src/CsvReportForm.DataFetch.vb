' Builds and runs the SQL queries that pull summed sales, tax-rate, tax-free, discount,
' other-transaction and point-balance figures from URTZT and URTZM for the CSV report. The sales,
' tax-rate, tax-free, discount and other-transaction queries share the WHERE clause from
' FncSql_Where_Set; the point query uses FncSql_Where_Set_P. Every query adds S_DATE to its SELECT
' and GROUP BY only when gblnDailyTabulation is set. Queries run through FncDATA_Get, which fills
' shared work tables such as gdtbWorkA and gdtbWorkT; the matching subdtbData*_To_dtbMain_Syori
' routine then reads each one, so a fetch must succeed before its transfer runs. Tax-rate rows
' skip the work tables and are summed straight into gdtbTaxDataTable.
Option Strict Off
Option Explicit On

Imports NnsTextBox
Imports cntFkeyPanel86
Imports cntHaedPanel86

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf

Partial Public Class CsvReportForm
    Inherits System.Windows.Forms.Form

#Region "メインメソッド"

    '商品売上対象データを取得 （追加　2019.3.22）
    Private Function FncUriage_Data_Get_UA() As Boolean

        ' The result stays True unless the query fails, and the transfer routine runs only on
        ' success.
        FncUriage_Data_Get_UA = True

        Dim strSQL As String = ""

        ' UNION ALL needs every part to return the same columns in the same order: GSDATE in daily
        ' mode only, then GTENPO, GREGNO, GDKUBN, KAI, KIN, HOSEI, TYOUSEI, TYPE, DATA1. The URTZT
        ' part ends without a trailing UNION ALL, so it is added here.
        strSQL = FncUriage_Data_Get_UA_URTZT()

        strSQL = strSQL & " UNION ALL "

        strSQL = strSQL & FncUriage_Data_Get_UA_MUTND()


        ' On failure, FncDATA_Get has already logged the SQL, and gdtbWorkA is not passed on to
        ' the main table.
        If FncDATA_Get(strSQL, gdtbWorkA) = True Then
            Call subdtbDataUA_To_dtbMain_Syori()
        Else
            FncUriage_Data_Get_UA = False
            Exit Function
        End If

    End Function

    '商品売上対象データ取得SQL（売上トランザクション）
    Private Function FncUriage_Data_Get_UA_URTZT() As String

        ' Four SELECTs over undeleted URTZT rows with KUBN 1 or 2 are joined with UNION ALL. Each
        ' is grouped by store, register and DKUBN, plus date in daily mode. They differ in the
        ' DKUBN/DATA8 slice they take and in how KAI, KIN, HOSEI and TYOUSEI are filled. TYPE is 1
        ' in all four, so later code can tell them apart only by GDKUBN and the amounts.
        Dim strSQL As String = ""

        strSQL = strSQL & " SELECT  "
        ' GSDATE comes first with its own trailing comma. The GROUP BY below must add S_DATE under
        ' the same flag, or the select list would contain an ungrouped column.
        If gblnDailyTabulation = True Then
            strSQL = strSQL & "       Coalesce(A.S_DATE   ,0) AS GSDATE  , "
        End If
        strSQL = strSQL & "       Coalesce(A.TENPO   ,0)    AS GTENPO "
        strSQL = strSQL & "      ,Coalesce(A.REGNO   ,0)    AS GREGNO "
        strSQL = strSQL & "      ,Coalesce(A.DKUBN   ,0)    AS GDKUBN "
        ' For DKUBN 1, KAI is a plain row count and KIN sums DATA9. Only this part sums DATA1; the
        ' other three output 0 in that column.
        strSQL = strSQL & "      ,COUNT(*)                  AS KAI "
        strSQL = strSQL & "      ,SUM(Coalesce(A.DATA9,0))  AS KIN "
        strSQL = strSQL & "      ,0                         AS HOSEI "
        strSQL = strSQL & "      ,0                         AS TYOUSEI "
        strSQL = strSQL & "      ,1                         AS TYPE "
        strSQL = strSQL & "      ,SUM(Coalesce(A.DATA1,0)) AS DATA1 "
        strSQL = strSQL & " FROM  URTZT A "
        strSQL = strSQL & FncSql_Where_Set()
        strSQL = strSQL & "  AND A.KUBN IN ( 1 , 2 )"
        strSQL = strSQL & " AND A.DKUBN = 1 "
        strSQL = strSQL & " AND A.DELDATE = 0 "
        If gblnDailyTabulation = True Then
            strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO ,  A.DKUBN "
        Else
            strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO ,  A.DKUBN "
        End If

        strSQL = strSQL & " UNION ALL "

        strSQL = strSQL & " SELECT  "
        If gblnDailyTabulation = True Then
            strSQL = strSQL & "       Coalesce(A.S_DATE   ,0) AS GSDATE  , "
        End If
        strSQL = strSQL & "       Coalesce(A.TENPO   ,0)   AS GTENPO "
        strSQL = strSQL & "      ,Coalesce(A.REGNO   ,0)   AS GREGNO "
        strSQL = strSQL & "      ,Coalesce(A.DKUBN   ,0)   AS GDKUBN "
        ' For DKUBN 2 to 20 with DATA8 = 2, KAI sums DATA10 instead of counting rows, KIN is
        ' DATA9, HOSEI is DATA2 and TYOUSEI is DATA5.
        strSQL = strSQL & "      ,SUM(Coalesce(A.DATA10,0))AS KAI "
        strSQL = strSQL & "      ,SUM(Coalesce(A.DATA9,0)) AS KIN "
        strSQL = strSQL & "      ,SUM(Coalesce(A.DATA2,0)) AS HOSEI "
        strSQL = strSQL & "      ,SUM(Coalesce(A.DATA5,0)) AS TYOUSEI "
        strSQL = strSQL & "      ,1                        AS TYPE "
        strSQL = strSQL & "      ,0                        AS DATA1 "
        strSQL = strSQL & " FROM  URTZT A "
        strSQL = strSQL & FncSql_Where_Set()
        strSQL = strSQL & "  AND A.KUBN IN ( 1 , 2 )"
        strSQL = strSQL & " AND A.DKUBN BETWEEN 2 AND 20 "
        strSQL = strSQL & " AND Coalesce(A.DATA8 ,0) = 2  "
        strSQL = strSQL & " AND A.DELDATE = 0 "
        If gblnDailyTabulation = True Then
            strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO ,  A.DKUBN "
        Else
            strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO ,  A.DKUBN "
        End If

        strSQL = strSQL & " UNION ALL "

        strSQL = strSQL & " SELECT  "
        If gblnDailyTabulation = True Then
            strSQL = strSQL & "       Coalesce(A.S_DATE   ,0) AS GSDATE  , "
        End If
        strSQL = strSQL & "       Coalesce(A.TENPO   ,0)   AS GTENPO "
        strSQL = strSQL & "      ,Coalesce(A.REGNO   ,0)   AS GREGNO "
        strSQL = strSQL & "      ,Coalesce(A.DKUBN   ,0)   AS GDKUBN "
        strSQL = strSQL & "      ,SUM(Coalesce(A.DATA10,0))AS KAI "
        ' For DATA8 = 1, KIN is DATA1 plus DATA2. For example, sums of 1000 and 80 give KIN 1080
        ' and HOSEI 80.
        strSQL = strSQL & "      ,SUM(Coalesce(A.DATA1,0)) "
        strSQL = strSQL & "      +SUM(Coalesce(A.DATA2,0)) AS KIN "
        strSQL = strSQL & "      ,SUM(Coalesce(A.DATA2,0)) AS HOSEI "
        strSQL = strSQL & "      ,0                        AS TYOUSEI "
        strSQL = strSQL & "      ,1                        AS TYPE "
        strSQL = strSQL & "      ,0                        AS DATA1 "
        strSQL = strSQL & " FROM  URTZT A "
        strSQL = strSQL & FncSql_Where_Set()
        strSQL = strSQL & "  AND A.KUBN IN ( 1 , 2 )"
        strSQL = strSQL & " AND A.DKUBN BETWEEN 2 AND 20 "
        strSQL = strSQL & " AND Coalesce(A.DATA8 ,0) = 1  "
        strSQL = strSQL & " AND A.DELDATE = 0 "
        If gblnDailyTabulation = True Then
            strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO ,  A.DKUBN "
        Else
            strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO ,  A.DKUBN "
        End If

        strSQL = strSQL & " UNION ALL "

        strSQL = strSQL & " SELECT  "
        If gblnDailyTabulation = True Then
            strSQL = strSQL & "       Coalesce(A.S_DATE   ,0) AS GSDATE  , "
        End If
        strSQL = strSQL & "       Coalesce(A.TENPO   ,0)   AS GTENPO "
        strSQL = strSQL & "      ,Coalesce(A.REGNO   ,0)   AS GREGNO "
        strSQL = strSQL & "      ,Coalesce(A.DKUBN   ,0)   AS GDKUBN "
        ' For DATA8 = 0, KIN is DATA1 alone while HOSEI still reports DATA2. The same sums of 1000
        ' and 80 give KIN 1000 and HOSEI 80.
        strSQL = strSQL & "      ,SUM(Coalesce(A.DATA10,0))AS KAI "
        strSQL = strSQL & "      ,SUM(Coalesce(A.DATA1,0)) AS KIN "
        strSQL = strSQL & "      ,SUM(Coalesce(A.DATA2,0)) AS HOSEI "
        strSQL = strSQL & "      ,0                        AS TYOUSEI "
        strSQL = strSQL & "      ,1                        AS TYPE "
        strSQL = strSQL & "      ,0                        AS DATA1 "
        strSQL = strSQL & " FROM  URTZT A "
        strSQL = strSQL & FncSql_Where_Set()
        strSQL = strSQL & "  AND A.KUBN IN ( 1 , 2 )"
        strSQL = strSQL & " AND A.DKUBN BETWEEN 2 AND 20 "
        ' Because of Coalesce, a null DATA8 lands in this part. A DKUBN 2 to 20 row whose DATA8 is
        ' not 0, 1 or 2 matches none of the three parts.
        strSQL = strSQL & " AND Coalesce(A.DATA8 ,0) = 0 "
        strSQL = strSQL & " AND A.DELDATE = 0 "
        If gblnDailyTabulation = True Then
            strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO ,  A.DKUBN "
        Else
            strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO ,  A.DKUBN "
        End If

        ' The returned text has no leading or trailing UNION ALL; the caller supplies the joining
        ' keyword.
        FncUriage_Data_Get_UA_URTZT = strSQL

    End Function

    '消費税対象データを取得
    Private Function FncMultiTax_Data_Get() As Boolean

        FncMultiTax_Data_Get = True

        Dim strSQL As String = ""
        Dim dtbWorkS As DataTable
        Dim bolret As Boolean

        strSQL = ""
        ' Gives one row per store, register and tax rate taken from DATA1, using DKUBN 101 records
        ' with a positive DATA1. DATA3 to DATA6 are summed into STaxedAmount, UTaxedAmount, STax
        ' and UTax. DATA1 needs no Coalesce because DATA1 > 0 already drops nulls.
        strSQL = strSQL & " SELECT   "
        If gblnDailyTabulation = True Then
            strSQL = strSQL & "      Coalesce(A.S_DATE,0) AS GSDATE  , "
        End If
        strSQL = strSQL & "      Coalesce(A.TENPO,0) AS GTENPO "
        strSQL = strSQL & "     ,Coalesce(A.REGNO,0) AS GREGNO "

        strSQL = strSQL & "     ,A.DATA1 AS TAXRATE "
        strSQL = strSQL & "     ,SUM(Coalesce(A.DATA3, 0)) AS STaxedAmount "
        strSQL = strSQL & "     ,SUM(Coalesce(A.DATA4, 0)) AS UTaxedAmount "
        strSQL = strSQL & "     ,SUM(Coalesce(A.DATA5, 0)) AS STax "
        strSQL = strSQL & "     ,SUM(Coalesce(A.DATA6, 0)) AS UTax "
        strSQL = strSQL & "FROM  URTZT A   "
        strSQL = strSQL & FncSql_Where_Set()

        strSQL = strSQL & "  AND A.DELDATE = 0 "
        strSQL = strSQL & "AND A.KUBN  IN( 1,2 ) "
        strSQL = strSQL & "AND A.DKUBN = 101 "
        strSQL = strSQL & "AND A.DATA1 > 0 "
        strSQL = strSQL & "AND A.DELDATE = 0 "

        If gblnDailyTabulation = True Then
            strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO, A.DATA1 "
        Else
            strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO, A.DATA1 "
        End If


        ' A fresh local table is used instead of a shared work table, because its rows are folded
        ' straight into gdtbTaxDataTable below.
        dtbWorkS = New DataTable

        bolret = FncDATA_Get(strSQL, dtbWorkS)
        If bolret = False Then
            FncMultiTax_Data_Get = False
            Exit Function
        End If

        Dim intTenpo As Integer
        Dim intRegno As Integer
        Dim intSdate As Integer

        '取得データから今回発生した消費税率の数だけレコードを作成
        For Each r As DataRow In dtbWorkS.Rows
            ' Depending on the flags, each source row is added up to three times: under its own
            ' store and register, under its store with register 9999, and under store 99999 with
            ' register 9999. Additions are keyed, so registers 1 and 2 of store 10 at the same
            ' rate both add into the key (10, 9999, rate) when gblnItemTenpo is set.
            intTenpo = CInt(r("GTENPO"))
            intRegno = CInt(r("GREGNO"))

            If gblnDailyTabulation = True Then
                ' GSDATE exists only in daily mode, so it is read only in this branch.
                intSdate = CInt(r("GSDATE"))
                If gblnItemRegno = True Then Call DataU2TaxDtDaily(intSdate, intTenpo, intRegno, r)
                If gblnItemTenpo = True Then Call DataU2TaxDtDaily(intSdate, intTenpo, 9999, r)
                If gblnAllTenpo = True Then Call DataU2TaxDtDaily(intSdate, 99999, 9999, r)
            Else
                If gblnItemRegno = True Then Call DataU2TaxDt(intTenpo, intRegno, r)
                If gblnItemTenpo = True Then Call DataU2TaxDt(intTenpo, 9999, r)
                If gblnAllTenpo = True Then Call DataU2TaxDt(99999, 9999, r)
            End If
        Next

    End Function

    '消費税率別データを集計テーブルへ加算（店舗・レジ別）
    Private Sub DataU2TaxDt(ByVal tenpo As Integer, ByVal regno As Integer, ByVal row As DataRow)

        Dim drwTax As DataRow
        Dim intTaxRate As Integer = CInt(row("TAXRATE"))

        ' Find needs the primary key of gdtbTaxDataTable to be TENPO, REGNO, TAXRATE, in that
        ' order. A new row gets only its key columns here, so the additions below need the amount
        ' columns to default to a number rather than DBNull.
        drwTax = gdtbTaxDataTable.Rows.Find(New Object() {tenpo, regno, intTaxRate})
        If drwTax Is Nothing Then
            drwTax = gdtbTaxDataTable.NewRow()
            drwTax("TENPO") = tenpo
            drwTax("REGNO") = regno
            drwTax("TAXRATE") = intTaxRate
            gdtbTaxDataTable.Rows.Add(drwTax)
        End If

        ' The four amounts are added, not assigned, so repeated calls with one key sum up: 500
        ' then 300 leaves 800.
        drwTax("STaxedAmount") = CDec(drwTax("STaxedAmount")) + CDec(row("STaxedAmount"))
        drwTax("UTaxedAmount") = CDec(drwTax("UTaxedAmount")) + CDec(row("UTaxedAmount"))
        drwTax("STax") = CDec(drwTax("STax")) + CDec(row("STax"))
        drwTax("UTax") = CDec(drwTax("UTax")) + CDec(row("UTax"))

    End Sub

    '消費税率別データを集計テーブルへ加算（日別・店舗・レジ別）
    Private Sub DataU2TaxDtDaily(ByVal sdate As Integer, ByVal tenpo As Integer, ByVal regno As Integer, ByVal row As DataRow)

        Dim drwTax As DataRow
        ' Works like DataU2TaxDt, except that the date is part of the lookup key and is stored on
        ' new rows.
        Dim intTaxRate As Integer = CInt(row("TAXRATE"))

        ' In daily mode the primary key has to be SDATE, TENPO, REGNO, TAXRATE, so the table
        ' layout must match gblnDailyTabulation before this runs.
        drwTax = gdtbTaxDataTable.Rows.Find(New Object() {sdate, tenpo, regno, intTaxRate})
        If drwTax Is Nothing Then
            drwTax = gdtbTaxDataTable.NewRow()
            drwTax("SDATE") = sdate
            drwTax("TENPO") = tenpo
            drwTax("REGNO") = regno
            drwTax("TAXRATE") = intTaxRate
            gdtbTaxDataTable.Rows.Add(drwTax)
        End If

        ' Adds to the row's amounts in the same way as the non-daily version.
        drwTax("STaxedAmount") = CDec(drwTax("STaxedAmount")) + CDec(row("STaxedAmount"))
        drwTax("UTaxedAmount") = CDec(drwTax("UTaxedAmount")) + CDec(row("UTaxedAmount"))
        drwTax("STax") = CDec(drwTax("STax")) + CDec(row("STax"))
        drwTax("UTax") = CDec(drwTax("UTax")) + CDec(row("UTax"))

    End Sub


#End Region


#Region "非課税、免税対象データを非課税など抽出処理(外部売上種別=82)"
    ''' <summary>
    ''' Fills gdtbWorkT with up to three groups of DKUBN 82 totals per store and register, with TYPE
    ''' set to 95, 96 or 97.
    ''' </summary>
    Private Function FncTaxFree_Data_Get() As Boolean

        FncTaxFree_Data_Get = True

        Dim strSQL As String = ""

        ' When gintTaxFree is not 1, no query runs and the function returns True with gdtbWorkT
        ' left as it was.
        If gintTaxFree = 1 Then     '非課税非表示判定

            ' The TYPE 95 part sums DATA1, DATA3 and DATA9 over every undeleted DKUBN 82 record in
            ' range.
            strSQL = strSQL & " SELECT   "
            If gblnDailyTabulation = True Then
                strSQL = strSQL & "      COALESCE(A.S_DATE,0) AS GSDATE  , "
            End If
            strSQL = strSQL & "      COALESCE(A.TENPO,0) AS GTENPO "
            strSQL = strSQL & "     ,COALESCE(A.REGNO,0) AS GREGNO "
            strSQL = strSQL & "     ,95             AS TYPE "
            strSQL = strSQL & "     ,SUM(COALESCE(A.DATA1,0)) AS DATA1 "
            strSQL = strSQL & "     ,SUM(COALESCE(A.DATA3,0)) AS DATA3 "
            strSQL = strSQL & "     ,SUM(COALESCE(A.DATA9,0)) AS DATA9 "
            strSQL = strSQL & "FROM  URTZT A   "
            strSQL = strSQL & FncSql_Where_Set()
            strSQL = strSQL & "  AND A.DELDATE = 0 "
            strSQL = strSQL & "AND A.KUBN  IN( 1,2 ) "
            strSQL = strSQL & "AND A.DKUBN  = 82 "

            If gblnDailyTabulation = True Then
                strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO "
            Else
                strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO "
            End If


            ' Only a positive gintTaxFreeVal2 adds the TYPE 96 and TYPE 97 parts, which narrow the
            ' same DKUBN 82 records to particular slips.
            If gintTaxFreeVal2 > 0 Then  '国産品目　＞ 0 の場合　｛１９年以降の消費税対応｝ （追加　2019.3.23）


                strSQL = strSQL & " UNION ALL "

                strSQL = strSQL & " SELECT   "
                If gblnDailyTabulation = True Then
                    strSQL = strSQL & "      COALESCE(A.S_DATE,0) AS GSDATE  , "
                End If
                strSQL = strSQL & "      COALESCE(A.TENPO,0) AS GTENPO "
                strSQL = strSQL & "     ,COALESCE(A.REGNO,0) AS GREGNO "
                strSQL = strSQL & "     ,96             AS TYPE "
                strSQL = strSQL & "     ,SUM(COALESCE(A.DATA1,0)) AS DATA1 "
                strSQL = strSQL & "     ,SUM(COALESCE(A.DATA3,0)) AS DATA3 "
                strSQL = strSQL & "     ,SUM(COALESCE(A.DATA9,0)) AS DATA9 "
                strSQL = strSQL & "FROM  URTZT A   "
                strSQL = strSQL & FncSql_Where_Set()
                strSQL = strSQL & "  AND A.DELDATE = 0 "
                strSQL = strSQL & "AND A.KUBN  IN( 1,2 ) "
                strSQL = strSQL & "AND A.DKUBN  = 82 "

                '★性能改善(20190927_標準店対応) Start☆☆☆
                '国産品目
                strSQL = strSQL & "   AND EXISTS (  "
                strSQL = strSQL & "     SELECT "
                strSQL = strSQL & "       *  "
                strSQL = strSQL & "     FROM "
                strSQL = strSQL & "       URTZT B  "
                strSQL = strSQL & "     WHERE "
                ' The slip is matched on company, date, store, register, KUBN and DENP. TYPE 96
                ' keeps a DKUBN 82 record only if its slip also has an undeleted DKUBN 1 record.
                ' EXISTS tests presence only, so several matching rows do not multiply the sums.
                strSQL = strSQL & "       A.KAISYA = B.KAISYA  "
                strSQL = strSQL & "       AND A.S_DATE = B.S_DATE  "
                strSQL = strSQL & "       AND A.TENPO = B.TENPO  "
                strSQL = strSQL & "       AND A.REGNO = B.REGNO  "
                strSQL = strSQL & "       AND A.KUBN = B.KUBN  "
                strSQL = strSQL & "       AND A.DENP = B.DENP  "
                strSQL = strSQL & "       AND B.DKUBN = 1 "
                strSQL = strSQL & "       AND B.DELDATE = 0 "
                strSQL = strSQL & "   ) "
                '★性能改善(20190927_標準店対応) End☆☆☆


                If gblnDailyTabulation = True Then
                    strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO "
                Else
                    strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO "
                End If


                strSQL = strSQL & " UNION ALL "

                strSQL = strSQL & " SELECT   "
                If gblnDailyTabulation = True Then
                    strSQL = strSQL & "      COALESCE(A.S_DATE,0) AS GSDATE  , "
                End If
                strSQL = strSQL & "      COALESCE(A.TENPO,0) AS GTENPO "
                strSQL = strSQL & "     ,COALESCE(A.REGNO,0) AS GREGNO "
                strSQL = strSQL & "     ,97             AS TYPE "
                strSQL = strSQL & "     ,SUM(COALESCE(A.DATA1,0)) AS DATA1 "
                strSQL = strSQL & "     ,SUM(COALESCE(A.DATA3,0)) AS DATA3 "
                strSQL = strSQL & "     ,SUM(COALESCE(A.DATA9,0)) AS DATA9 "
                strSQL = strSQL & "FROM  URTZT A   "
                strSQL = strSQL & FncSql_Where_Set()
                strSQL = strSQL & "  AND A.DELDATE = 0 "
                strSQL = strSQL & "AND A.KUBN  IN( 1,2 ) "
                strSQL = strSQL & "AND A.DKUBN  = 82 "

                '★性能改善(20190927_標準店対応) Start☆☆☆
                strSQL = strSQL & "   AND EXISTS (  "
                strSQL = strSQL & "     SELECT "
                strSQL = strSQL & "       *  "
                strSQL = strSQL & "     FROM "
                strSQL = strSQL & "       URTZT B  "
                strSQL = strSQL & "     WHERE "
                strSQL = strSQL & "       A.KAISYA = B.KAISYA  "
                strSQL = strSQL & "       AND A.S_DATE = B.S_DATE  "
                strSQL = strSQL & "       AND A.TENPO = B.TENPO  "
                strSQL = strSQL & "       AND A.REGNO = B.REGNO  "
                strSQL = strSQL & "       AND A.KUBN = B.KUBN  "
                strSQL = strSQL & "       AND A.DENP = B.DENP  "
                ' For TYPE 97, the slip must instead hold an undeleted record whose DKUBN equals
                ' gintTaxFreeVal2, placed into the SQL as a numeric literal.
                strSQL = strSQL & "       AND B.DKUBN = " & gintTaxFreeVal2
                strSQL = strSQL & "       AND B.DELDATE = 0 "
                strSQL = strSQL & "   ) "
                '★性能改善(20190927_標準店対応) End☆☆☆

                If gblnDailyTabulation = True Then
                    strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO "
                Else
                    strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO "
                End If
            End If


            ' On success, subdtbDataT_To_dtbMain_Syori reads the union result from gdtbWorkT.
            If FncDATA_Get(strSQL, gdtbWorkT) = True Then
                Call subdtbDataT_To_dtbMain_Syori()
            Else
                FncTaxFree_Data_Get = False
                Exit Function
            End If

        End If

    End Function
#End Region

#Region "値引き 割引き 情報抽出処理(外部売上種別=61）"
    Private Function FncNebik_Data_Get() As Boolean

        FncNebik_Data_Get = True

        Dim strSQL As String = ""

        ' Unlike the other fetches, this one reads URTZM and groups by NKUBN 1 to 9 for each store
        ' and register.
        strSQL = strSQL & " SELECT "
        If gblnDailyTabulation = True Then
            strSQL = strSQL & "      COALESCE(A.S_DATE,0) AS GSDATE  , "
        End If
        strSQL = strSQL & "       COALESCE(A.TENPO,0) AS GTENPO  "
        strSQL = strSQL & "      ,COALESCE(A.REGNO,0) AS GREGNO  "
        strSQL = strSQL & "      ,COALESCE(A.NKUBN,0) AS GNKUBN  "
        ' NEBIK is the NEBKS sum minus the SKEIANBN sum; for example, 200 and 50 give 150.
        strSQL = strSQL & "      ,+SUM(COALESCE(A.NEBKS   ,0)) "
        strSQL = strSQL & "       -SUM(COALESCE(A.SKEIANBN,0))  AS NEBIK "
        ' KAISU counts each row as +1, except a row with positive NEBKS, which counts -1. A null
        ' NEBKS fails the test and counts +1, so NEBKS values of -100, -50 and 30 give 1.
        strSQL = strSQL & "      , SUM( case when A.NEBKS > 0 then -1 else 1 end ) AS KAISU "
        strSQL = strSQL & " FROM  URTZM A "
        strSQL = strSQL & FncSql_Where_Set()
        strSQL = strSQL & " AND A.DELDATE = 0 "
        ' Here KUBN is only required to be below 90, while most URTZT queries in this file
        ' restrict it to 1 or 2.
        strSQL = strSQL & " AND A.MKUBN IN ( 0 , 1 ) "
        strSQL = strSQL & " AND A.NKUBN BETWEEN 1 AND 9 "   '値引き 割引き  1 ～ 9 まで
        strSQL = strSQL & " AND A.KUBN < 90 "

        If gblnDailyTabulation = True Then
            strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO , A.NKUBN  "
        Else
            strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO , A.NKUBN  "
        End If


        If FncDATA_Get(strSQL, gdtbWorkN) = True Then
            Call subdtbDataN_To_dtbMain_Syori()
        Else
            FncNebik_Data_Get = False
            Exit Function
        End If

    End Function

#End Region

#Region "その他値引き・返品・お小遣い 情報抽出処理(外部売上種別=51,52,53)"
    Private Function FncSNebik_Data_Get() As Boolean

        FncSNebik_Data_Get = True

        Dim strSQL As String = ""

        ' Sums DATA6 for DKUBN 0 records, grouped by DATA5 (1 to 9) and by KUBN, so the transfer
        ' routine receives a separate row for each KUBN.
        strSQL = strSQL & " SELECT "
        If gblnDailyTabulation = True Then
            strSQL = strSQL & "      COALESCE(A.S_DATE,0) AS GSDATE  , "
        End If
        strSQL = strSQL & "       COALESCE(A.TENPO,0) AS GTENPO  "
        strSQL = strSQL & "      ,COALESCE(A.REGNO,0) AS GREGNO  "
        strSQL = strSQL & "      ,COALESCE(A.DATA5,0) AS GDATA5  "
        strSQL = strSQL & "      ,COALESCE(A.KUBN ,0) AS GKUBN  "
        strSQL = strSQL & "      ,+SUM(COALESCE(A.DATA6   ,0))　AS DATA6 "
        strSQL = strSQL & " FROM  URTZT A "
        strSQL = strSQL & FncSql_Where_Set()
        strSQL = strSQL & " AND A.DELDATE = 0 "
        strSQL = strSQL & " AND A.DKUBN   = 0 "
        strSQL = strSQL & " AND A.DATA5 BETWEEN 1 AND 9 "   '取引区分  1 ～ 9 まで
        strSQL = strSQL & " AND A.KUBN < 90 "
        If gblnDailyTabulation = True Then
            strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO , A.DATA5 , A.KUBN "
        Else
            strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO , A.DATA5 , A.KUBN "
        End If

        If FncDATA_Get(strSQL, gdtbWorkSN) = True Then
            Call subdtbDataSN_To_dtbMain_Syori()
        Else
            FncSNebik_Data_Get = False
            Exit Function
        End If

    End Function

#End Region

#Region "ポイント残高 情報抽出処理(レジ8888の取引区分28)"
    '**********************************************************************************
    '処 理 名：ポイント残高の取得 (TYPE 521 = 前日の残高 → 繰越、TYPE 522 = 当日の残高 → 残高)
    '          日計ありの時は日付ごと、無しの時は期間の前日と最終日
    '**********************************************************************************
    Private Function FncPoint_Data_Get() As Boolean

        ' Each pass queries one day pair and transfers it before moving on, so gdtbWorkP holds
        ' only the current pass.
        FncPoint_Data_Get = True

        ' In daily mode the loop runs for each date from the From date to the To date. Otherwise
        ' lngDate starts at the To date, so the loop runs exactly once.
        Dim lngDate As Long = glngSearchFromS_date
        Dim lngLast As Long = glngSearchToS_date
        If gblnDailyTabulation = False Then
            lngDate = lngLast
        End If

        Do While lngDate <= lngLast
            ' 繰越は、日計ありの時はその日の前日、無しの時は期間の前日の残高
            Dim lngBefore As Long = CLng(Format(CDate(Format(If(gblnDailyTabulation, lngDate, glngSearchFromS_date), "0000/00/00")).AddDays(-1), "yyyyMMdd"))

            Dim strSQL As String = ""
            ' TYPE 521 sums DATA11 and DATA12 for lngBefore, and TYPE 522 does the same for
            ' lngDate. Neither part selects S_DATE, because each covers a single day fixed by its
            ' WHERE clause.
            strSQL = strSQL & " SELECT "
            strSQL = strSQL & "       COALESCE(A.TENPO,0) AS GTENPO  "
            strSQL = strSQL & "      ,COALESCE(A.REGNO,0) AS GREGNO  "
            strSQL = strSQL & "      ,521                 AS TYPE    "
            strSQL = strSQL & "      ,SUM(COALESCE(A.DATA11,0)) AS DATA11 "
            strSQL = strSQL & "      ,SUM(COALESCE(A.DATA12,0)) AS DATA12 "
            strSQL = strSQL & " FROM  URTZT A "
            ' An eight-digit yyyyMMdd value fits in Integer, so CInt does not overflow.
            strSQL = strSQL & FncSql_Where_Set_P(CInt(lngBefore))
            strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO "
            strSQL = strSQL & " UNION ALL "
            strSQL = strSQL & " SELECT "
            strSQL = strSQL & "       COALESCE(A.TENPO,0) AS GTENPO  "
            strSQL = strSQL & "      ,COALESCE(A.REGNO,0) AS GREGNO  "
            strSQL = strSQL & "      ,522                 AS TYPE    "
            strSQL = strSQL & "      ,SUM(COALESCE(A.DATA11,0)) AS DATA11 "
            strSQL = strSQL & "      ,SUM(COALESCE(A.DATA12,0)) AS DATA12 "
            strSQL = strSQL & " FROM  URTZT A "
            strSQL = strSQL & FncSql_Where_Set_P(CInt(lngDate))
            strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO "

            ' A failure stops the loop, but the transfers from earlier passes have already run.
            If FncDATA_Get(strSQL, gdtbWorkP) = False Then
                FncPoint_Data_Get = False
                Exit Function
            End If

            ' 日計ありの時は、その日の行として集計する
            If gblnDailyTabulation = True Then
                ' gdtbWorkP lives across passes and FncDATA_Get clears only rows, so the column is
                ' added just once.
                If Not gdtbWorkP.Columns.Contains("GSDATE") Then
                    gdtbWorkP.Columns.Add("GSDATE", GetType(Integer))
                End If
                For Each dROW As DataRow In gdtbWorkP.Rows
                    ' Both the 521 and 522 rows are tagged with the day being reported, not with
                    ' the day they were read from.
                    dROW.Item("GSDATE") = lngDate
                Next
            End If
            Call subdtbDataP_To_dtbMain_Syori()

            ' Dates are yyyyMMdd numbers, shown as 0000/00/00 so CDate can parse them, shifted by
            ' one day and turned back into a number. This way a month's last day steps to the
            ' first of the next month.
            lngDate = CLng(Format(CDate(Format(lngDate, "0000/00/00")).AddDays(1), "yyyyMMdd"))
        Loop

    End Function
#End Region

#Region "WHERE句、ORDER BY句、ＣＳＶ出力ファイル設定"
    '**********************************************************************************
    '処 理 名：SQL文のWHERE句設定処理
    '関 数 名：FncSql_Where_Set
    '戻 り 値：SQL文のWHERE句："-1" = 設定対象なし
    '**********************************************************************************
    Private Function FncSql_Where_Set() As String

        ' Builds the shared WHERE clause. As a side effect it sets the global store and register
        ' range from the range form on every call, and FncSql_Where_Set_P reads those store
        ' globals.
        Dim strWHERE As String
        strWHERE = ""

        glngSearchFromTenpo = gFrmプリント範囲.txt店舗From.Text
        glngSearchToTenpo = gFrmプリント範囲.txt店舗To.Text

        ' The company filter is always present, so every later clause can start with AND.
        strWHERE = " WHERE A.KAISYA = " & gintIni会社

        '"0" =未設定
        If gudt項目Data(C_店舗).mintFlag = 1 Then
            ' When gintIni処理店舗 is 99999, the text-box range is kept. Otherwise both ends become
            ' gintIni処理店舗, which yields an equality filter below.
            If gintIni処理店舗 = 99999 Then
                '営業所指定がなし(店舗指定の場合
                If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                Else
                    glngSearchFromTenpo = gFrmプリント範囲.txt店舗From.Text
                    glngSearchToTenpo = gFrmプリント範囲.txt店舗To.Text
                End If
            Else
                '営業所指定がある場合、営業所＝店舗(99999を見る)
                glngSearchFromTenpo = gintIni処理店舗
                glngSearchToTenpo = gintIni処理店舗
            End If

            ' A range of exactly 0 to 99999 adds no TENPO clause. Equal ends give TENPO = 10 for
            ' 10 to 10, and other ranges give BETWEEN, such as BETWEEN 10 AND 20.
            If glngSearchFromTenpo = 0 And glngSearchToTenpo = 99999 Then
            Else
                If glngSearchFromTenpo = glngSearchToTenpo Then
                    strWHERE = strWHERE & "  AND  A.TENPO = " & glngSearchFromTenpo
                Else
                    strWHERE = strWHERE & "  AND  A.TENPO BETWEEN " & glngSearchFromTenpo & " AND " & glngSearchToTenpo
                End If
            End If
        End If

        'レジ
        If gudt項目Data(C_レジ).mintFlag = 1 Then
            ' The register range is read only when the register item flag is 1. A range of 0 to
            ' 9999 adds no clause; otherwise the same equality or BETWEEN choice applies.
            glngSearchFromRegno = gFrmプリント範囲.txtレジFrom.Text
            glngSearchToRegno = gFrmプリント範囲.txtレジTo.Text
            If glngSearchFromRegno = 0 And glngSearchToRegno = 9999 Then
            Else
                If glngSearchFromRegno = glngSearchToRegno Then
                    strWHERE = strWHERE & "  AND  A.REGNO = " & glngSearchFromRegno
                Else
                    strWHERE = strWHERE & "  AND  A.REGNO BETWEEN " & glngSearchFromRegno & " AND " & glngSearchToRegno
                End If
            End If
        End If

        '"0" = 全て固定


        If glngSearchFromS_date = glngSearchToS_date Then
            ' The date filter is always added: equality for a single day, BETWEEN for a period.
            strWHERE = strWHERE & "  AND  A.S_DATE = " & glngSearchFromS_date
        Else
            strWHERE = strWHERE & "  AND  A.S_DATE BETWEEN " & glngSearchFromS_date & " AND " & glngSearchToS_date
        End If

        FncSql_Where_Set = strWHERE
    End Function

    '**********************************************************************************
    '処 理 名：SQL文のWHERE句設定処理（店別機能項目）
    '関 数 名：FncSql_Where_Set_P(ByVal intDate As Integer)
    '戻 り 値：SQL文のWHERE句："-1" = 設定対象なし
    '**********************************************************************************
    Private Function FncSql_Where_Set_P(ByVal intDate As Integer) As String

        Dim strWHERE As String
        strWHERE = ""

        ' Always limits to the company's undeleted rows with KUBN and DKUBN both 28.
        strWHERE = strWHERE & " WHERE A.KAISYA = " & gintIni会社 & "  " & "AND A.DELDATE = 0 "

        '1.1 "0" =未設定
        strWHERE = strWHERE & " AND A.KUBN  = 28 "
        strWHERE = strWHERE & " AND A.DKUBN = 28 "

        ' The store range comes from the globals last set by FncSql_Where_Set. Here any To value
        ' of 99999 or more, with From at 0, means no TENPO clause.
        If glngSearchFromTenpo = 0 And glngSearchToTenpo >= 99999 Then
            '        2.2 店舗指定がある場合
        Else
            If glngSearchFromTenpo = glngSearchToTenpo Then
                strWHERE = strWHERE & "  AND  A.TENPO = " & glngSearchFromTenpo
            Else
                strWHERE = strWHERE & "  AND  A.TENPO BETWEEN " & glngSearchFromTenpo & " AND " & glngSearchToTenpo
            End If
        End If

        ' The register is fixed at 8888 and the date to the single day passed in, whatever the
        ' register range on the form.
        strWHERE = strWHERE & "  AND  A.REGNO = 8888 "

        strWHERE = strWHERE & "  AND  A.S_DATE = " & intDate

        FncSql_Where_Set_P = strWHERE
    End Function

#End Region

#Region "共通"
    '**********************************************************************************
    '処 理 名：データー取得処理
    '関 数 名：FncDATA_Get
    '引    数：ByVal strSQL As String     : ＳＱＬ文
    '戻 り 値：True  = 正常, False = 異常
    '**********************************************************************************
    Private Function FncDATA_Get(ByVal strSQL As String, ByRef dtbTable As DataTable) As Boolean

        ' Runs the query through one shared command, replaces the target table's rows with the
        ' result, and returns False after logging if anything throws.
        FncDATA_Get = True
        Dim readerMate As System.Data.Common.DbDataReader = Nothing

        ' The command is created once from gobjCommDB.mcnnMate and then reused; each call only
        ' swaps its text and reassigns its connection to mcnnMate.
        If IsNothing(mcmdMate) Then
            mcmdMate = gobjCommDB.mcnnMate.CreateCommand()
        End If

        Try
            With mcmdMate
                .CommandText = strSQL
                .Connection = mcnnMate
            End With

            readerMate = mcmdMate.ExecuteReader()

            ' Clearing first leaves only this query's rows in the table. Columns from earlier
            ' loads stay, which FncPoint_Data_Get counts on for GSDATE.
            dtbTable.Clear()
            dtbTable.Load(readerMate, LoadOption.PreserveChanges)

        Catch oExcept As Exception
            ' Any exception is caught, logged with gstrPGMID and the SQL, and reported as False.
            ' The table may then be empty or partly loaded.
            Call gobjCommDB.psbログ出力ERR("," + gstrPGMID, strSQL, Nothing)
            FncDATA_Get = False
        End Try

        ' Closing the reader after the Try runs on both the success path and the caught-failure
        ' path.
        If readerMate IsNot Nothing Then
            readerMate.Close()      '2017.08.29
        End If

    End Function

#End Region



End Class
