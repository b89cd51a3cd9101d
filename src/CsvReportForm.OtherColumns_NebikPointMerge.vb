' Adds zero-defaulted Decimal and Integer columns for cash-out, consumption tax, productivity and
' point figures to the shared table gdtbMain, and merges rows from the work tables gdtbWorkN,
' gdtbWorkP and gdtbWorkT into it. Each merge loop passes one work row at a time to a per-row
' routine. That routine builds a primary-key array, then finds or creates the matching gdtbMain
' row at up to three roll-up levels. For each of those rows it calls an update routine, which adds
' the row's figures into columns chosen by gItemData.intNkubn or gItemData.intType. The per-row
' routines write the current keys into the shared gItemData before the update routines read them,
' so that order must hold. The point update reads PNT_ and PNK_ totals with CDec, so
' AddPointAnalysisColumns must run before that merge to give new rows a 0 instead of DBNull.
Option Explicit On
Option Strict On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf

Partial Public Class CsvReportForm
    Inherits Form


    '=========================================================================================
    '   機能      : 出金集計分
    '   返り値    :
    '   機能説明  : 
    '   備考      :
    '=========================================================================================
    Public Sub AddCashOutColumns()

        ' Adds eleven numbered pairs, each a count (KAI) and an amount (KIN), for 22 Decimal
        ' columns in all. The default of 0 lets later code add into a freshly created row without
        ' meeting DBNull. Columns.Add throws a DuplicateNameException if a name already exists, so
        ' this runs once per table.
        gdtbMain.Columns.Add("SYK_1_KAI", GetType(Decimal))
        gdtbMain.Columns("SYK_1_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_1_KIN", GetType(Decimal))
        gdtbMain.Columns("SYK_1_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_2_KAI", GetType(Decimal))
        gdtbMain.Columns("SYK_2_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_2_KIN", GetType(Decimal))
        gdtbMain.Columns("SYK_2_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_3_KAI", GetType(Decimal))
        gdtbMain.Columns("SYK_3_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_3_KIN", GetType(Decimal))
        gdtbMain.Columns("SYK_3_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_4_KAI", GetType(Decimal))
        gdtbMain.Columns("SYK_4_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_4_KIN", GetType(Decimal))
        gdtbMain.Columns("SYK_4_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_5_KAI", GetType(Decimal))
        gdtbMain.Columns("SYK_5_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_5_KIN", GetType(Decimal))
        gdtbMain.Columns("SYK_5_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_6_KAI", GetType(Decimal))
        gdtbMain.Columns("SYK_6_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_6_KIN", GetType(Decimal))
        gdtbMain.Columns("SYK_6_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_7_KAI", GetType(Decimal))
        gdtbMain.Columns("SYK_7_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_7_KIN", GetType(Decimal))
        gdtbMain.Columns("SYK_7_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_8_KAI", GetType(Decimal))
        gdtbMain.Columns("SYK_8_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_8_KIN", GetType(Decimal))
        gdtbMain.Columns("SYK_8_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_9_KAI", GetType(Decimal))
        gdtbMain.Columns("SYK_9_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_9_KIN", GetType(Decimal))
        gdtbMain.Columns("SYK_9_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_10_KAI", GetType(Decimal))
        gdtbMain.Columns("SYK_10_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_10_KIN", GetType(Decimal))
        gdtbMain.Columns("SYK_10_KIN").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_11_KAI", GetType(Decimal))
        gdtbMain.Columns("SYK_11_KAI").DefaultValue = 0
        gdtbMain.Columns.Add("SYK_11_KIN", GetType(Decimal))
        gdtbMain.Columns("SYK_11_KIN").DefaultValue = 0

    End Sub


    '=========================================================================================
    '   機能      : 消費税計算テーブル
    '   返り値    :
    '   機能説明  : 
    '   備考      :
    '=========================================================================================
    Public Sub AddConsumptionTaxColumns()

        '外税
        gdtbMain.Columns.Add("VAT_T_TAXABLE_URI", GetType(Decimal))
        gdtbMain.Columns("VAT_T_TAXABLE_URI").DefaultValue = 0
        gdtbMain.Columns.Add("VAT_T_TAXABLE_TAX", GetType(Decimal))
        gdtbMain.Columns("VAT_T_TAXABLE_TAX").DefaultValue = 0
        gdtbMain.Columns.Add("VAT_T_TAXABLE_URIS", GetType(Decimal))
        gdtbMain.Columns("VAT_T_TAXABLE_URIS").DefaultValue = 0

        '内税
        gdtbMain.Columns.Add("VAT_N_TAXABLE_URI", GetType(Decimal))
        ' The inner-tax group repeats the outer-tax group with N in place of T: the same three
        ' Decimal columns URI, TAX and URIS, each defaulting to 0.
        gdtbMain.Columns("VAT_N_TAXABLE_URI").DefaultValue = 0
        gdtbMain.Columns.Add("VAT_N_TAXABLE_TAX", GetType(Decimal))
        gdtbMain.Columns("VAT_N_TAXABLE_TAX").DefaultValue = 0
        gdtbMain.Columns.Add("VAT_N_TAXABLE_URIS", GetType(Decimal))
        gdtbMain.Columns("VAT_N_TAXABLE_URIS").DefaultValue = 0

        '軽減税率分
        '外税
        gdtbMain.Columns.Add("TAXRATE1", GetType(Integer)).DefaultValue = 0
        ' Columns.Add returns the new DataColumn, so its DefaultValue is set in the same
        ' statement. Like TAXRATE1 above, VAT_T_TAXABLE_URI1 is typed Integer, while the TAX1 and
        ' URIS1 columns are Decimal. A value written into the Integer columns is converted to
        ' Integer on assignment.
        gdtbMain.Columns.Add("VAT_T_TAXABLE_URI1", GetType(Integer)).DefaultValue = 0
        gdtbMain.Columns.Add("VAT_T_TAXABLE_TAX1", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("VAT_T_TAXABLE_URIS1", GetType(Decimal)).DefaultValue = 0

        ' Second reduced-rate set, with the same four columns under suffix 2 and the same
        ' Integer/Decimal split as set 1.
        gdtbMain.Columns.Add("TAXRATE2", GetType(Integer)).DefaultValue = 0
        gdtbMain.Columns.Add("VAT_T_TAXABLE_URI2", GetType(Integer)).DefaultValue = 0
        gdtbMain.Columns.Add("VAT_T_TAXABLE_TAX2", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("VAT_T_TAXABLE_URIS2", GetType(Decimal)).DefaultValue = 0

    End Sub


    '=========================================================================================
    '   機能      : 生産性分析集計用のテーブル
    '   返り値    :
    '   機能説明  : 
    '   備考      :
    '=========================================================================================
    Public Sub AddProductivityColumns()

        ' First of three groups of five Decimal columns: unsuffixed here, then suffixed 0 and then
        ' 1. Each group holds URI, KOSU, KYAKU, K_TANKA and A_TANKA, all defaulting to 0.
        gdtbMain.Columns.Add("PDC_URI", GetType(Decimal))
        gdtbMain.Columns("PDC_URI").DefaultValue = 0
        gdtbMain.Columns.Add("PDC_KOSU", GetType(Decimal))
        gdtbMain.Columns("PDC_KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("PDC_KYAKU", GetType(Decimal))
        gdtbMain.Columns("PDC_KYAKU").DefaultValue = 0
        gdtbMain.Columns.Add("PDC_K_TANKA", GetType(Decimal))
        gdtbMain.Columns("PDC_K_TANKA").DefaultValue = 0
        gdtbMain.Columns.Add("PDC_A_TANKA", GetType(Decimal))
        gdtbMain.Columns("PDC_A_TANKA").DefaultValue = 0


        ' Second group, suffix 0, with the same five columns as the unsuffixed group.
        gdtbMain.Columns.Add("PDC_URI0", GetType(Decimal))
        gdtbMain.Columns("PDC_URI0").DefaultValue = 0
        gdtbMain.Columns.Add("PDC_KOSU0", GetType(Decimal))
        gdtbMain.Columns("PDC_KOSU0").DefaultValue = 0
        gdtbMain.Columns.Add("PDC_KYAKU0", GetType(Decimal))
        gdtbMain.Columns("PDC_KYAKU0").DefaultValue = 0
        gdtbMain.Columns.Add("PDC_K_TANKA0", GetType(Decimal))
        gdtbMain.Columns("PDC_K_TANKA0").DefaultValue = 0
        gdtbMain.Columns.Add("PDC_A_TANKA0", GetType(Decimal))
        gdtbMain.Columns("PDC_A_TANKA0").DefaultValue = 0


        ' Third group, suffix 1, with the same five columns again.
        gdtbMain.Columns.Add("PDC_URI1", GetType(Decimal))
        gdtbMain.Columns("PDC_URI1").DefaultValue = 0
        gdtbMain.Columns.Add("PDC_KOSU1", GetType(Decimal))
        gdtbMain.Columns("PDC_KOSU1").DefaultValue = 0
        gdtbMain.Columns.Add("PDC_KYAKU1", GetType(Decimal))
        gdtbMain.Columns("PDC_KYAKU1").DefaultValue = 0
        gdtbMain.Columns.Add("PDC_K_TANKA1", GetType(Decimal))
        gdtbMain.Columns("PDC_K_TANKA1").DefaultValue = 0
        gdtbMain.Columns.Add("PDC_A_TANKA1", GetType(Decimal))
        gdtbMain.Columns("PDC_A_TANKA1").DefaultValue = 0


    End Sub


    '=========================================================================================
    '   機能      : ポイント分析の為のﾃｰﾌﾞﾙ項目
    '   返り値    :
    '               
    '   機能説明  :
    '   備考      :
    '=========================================================================================
    Public Sub AddPointAnalysisColumns()

        ' Point columns come in two groups. PNT_ holds ISSUE, ADD, ADJUSTMENT, RETURN, KURI and
        ' ZAN; PNK_ holds KURI, ADD, USE and ZAN. All are Decimal with a default of 0.
        gdtbMain.Columns.Add("PNT_ISSUE", GetType(Decimal))
        gdtbMain.Columns("PNT_ISSUE").DefaultValue = 0
        gdtbMain.Columns.Add("PNT_ADD", GetType(Decimal))
        gdtbMain.Columns("PNT_ADD").DefaultValue = 0
        gdtbMain.Columns.Add("PNT_ADJUSTMENT", GetType(Decimal))
        gdtbMain.Columns("PNT_ADJUSTMENT").DefaultValue = 0
        gdtbMain.Columns.Add("PNT_RETURN", GetType(Decimal))
        gdtbMain.Columns("PNT_RETURN").DefaultValue = 0

        ' subMainP_Update adds DATA11 into PNT_KURI for type 521 and into PNT_ZAN for type 522. It
        ' reads the current value with CDec, which works on a new row only because of this zero
        ' default.
        gdtbMain.Columns.Add("PNT_KURI", GetType(Decimal))
        gdtbMain.Columns("PNT_KURI").DefaultValue = 0
        gdtbMain.Columns.Add("PNT_ZAN", GetType(Decimal))
        gdtbMain.Columns("PNT_ZAN").DefaultValue = 0


        ' subMainP_Update adds DATA12 into PNK_KURI for type 521 and into PNK_ZAN for type 522.
        ' PNK_ADD and PNK_USE are not written by the merge routines here.
        gdtbMain.Columns.Add("PNK_KURI", GetType(Decimal))
        gdtbMain.Columns("PNK_KURI").DefaultValue = 0
        gdtbMain.Columns.Add("PNK_ADD", GetType(Decimal))
        gdtbMain.Columns("PNK_ADD").DefaultValue = 0
        gdtbMain.Columns.Add("PNK_USE", GetType(Decimal))
        gdtbMain.Columns("PNK_USE").DefaultValue = 0
        gdtbMain.Columns.Add("PNK_ZAN", GetType(Decimal))
        gdtbMain.Columns("PNK_ZAN").DefaultValue = 0


    End Sub


    '=========================================================================================
    '   機能      : 入金の為のｶﾗﾑ座標
    '   返り値    :
    '   機能説明  :
    '   備考      :
    '=========================================================================================
    Private Sub subdtbDataN_To_dtbMain_Syori()

        Dim intRow As Integer
        Dim intKensu As Integer

        ' The row count is read once before the loop. That is sound because the per-row routine
        ' adds rows only to gdtbMain, never to gdtbWorkN. An empty work table makes the loop run
        ' zero times.
        intKensu = gdtbWorkN.Rows.Count

        With gdtbWorkN

            For intRow = 0 To intKensu - 1

                ' Rows are handled in table order. Every level accumulates by addition, so the
                ' order does not change the final totals.
                subRowMainN_Syori(.Rows(intRow))

            Next intRow

        End With

    End Sub
    '=========================================================================================
    '   機能      : 入金更新
    '   返り値    :
    '   機能説明  : 
    '   備考      :
    '=========================================================================================
    Private Sub subRowMainN_Syori(ByVal dROW As DataRow)

        Dim itCHK As Object()
        Dim RowM As DataRow


        ' The key array must match gdtbMain's primary key: three values for daily tabulation, two
        ' otherwise. Values go in as sdate, store, customer number, so the key columns must be in
        ' that order. Rows.Find throws if the table has no primary key or if the value count
        ' differs from the key.
        If gblnDailyTabulation Then                                     '日別集計
            ReDim itCHK(2)
        Else                                                            '合計のみ 
            ReDim itCHK(1)
        End If

        '制御ブレーク データーセット
        If gblnDailyTabulation Then
            ' The keys go into the shared gItemData before any lookup. subMainN_Update reads
            ' intNkubn from there rather than from dROW, and the later levels overwrite intRegno
            ' and intTENPO. intSdate is refreshed only in daily mode, which is also the only mode
            ' that reads it.
            gItemData.intSdate = CInt(dROW.Item("GSDATE"))              '集計期間
        End If
        gItemData.intTENPO = CInt(dROW.Item("GTENPO"))                  '店ＣＤ
        gItemData.intRegno = CInt(dROW.Item("GREGNO"))                  '顧客番号  
        gItemData.intNkubn = CInt(dROW.Item("GNKUBN"))                  '区分


        '店ごと
        If gblnItemRegno Then
            '全部出力印字の時は飛ばす 2017/08/08
            If gItemData.intRegno = 8888 Then GoTo TENPO1

            ' Customer level, keyed by the source row's own store and customer number. Just above,
            ' a customer number of 8888 jumps to TENPO1, so such a row counts only toward
            ' whichever store and all-store levels are enabled.
            If gblnDailyTabulation Then                                     '日別集計
                itCHK(0) = gItemData.intSdate                               '集計期間
                itCHK(1) = gItemData.intTENPO                               '店ＣＤ
                itCHK(2) = gItemData.intRegno                               '顧客番号
            Else                                                            '集計のみ
                itCHK(0) = gItemData.intTENPO                               '店ＣＤ
                itCHK(1) = gItemData.intRegno                               '顧客番号
            End If

            ' Find-or-create. Find returns Nothing when no row has this key. A new row gets its
            ' key columns and this row's amounts while still detached, and is then added to the
            ' table. An existing row is updated in place. Either way, one key never gets two rows,
            ' so Rows.Add does not break the primary-key constraint.
            RowM = gdtbMain.Rows.Find(itCHK)
            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow()

                If gblnDailyTabulation Then RowM.Item("SDATE") = gItemData.intSdate 'データ行設定
                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                subMainN_Update(dROW, RowM)
                gdtbMain.Rows.Add(RowM)
            Else
                subMainN_Update(dROW, RowM)
            End If

        End If


TENPO1:
        '店まとめ
        If gblnItemTenpo Then
            ' Store level. The customer number is replaced by 9999, so all customers of a store
            ' share one row, or one row per day in daily mode. Example: with all three flags set
            ' and daily mode off, a source row with GTENPO 12 and GREGNO 3 is added to rows (12,
            ' 3), (12, 9999) and (99999, 9999).
            gItemData.intRegno = 9999

            If gblnDailyTabulation Then                                     '日別集計
                itCHK(0) = gItemData.intSdate                               '集計期間
                itCHK(1) = gItemData.intTENPO                               '店ＣＤ
                itCHK(2) = gItemData.intRegno                               '顧客番号
            Else                                                            '集計のみ
                itCHK(0) = gItemData.intTENPO                               '店ＣＤ
                itCHK(1) = gItemData.intRegno                               '顧客番号
            End If

            RowM = gdtbMain.Rows.Find(itCHK)
            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow()

                If gblnDailyTabulation Then RowM.Item("SDATE") = gItemData.intSdate 'データ行設定
                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                subMainN_Update(dROW, RowM)
                gdtbMain.Rows.Add(RowM)
            Else
                subMainN_Update(dROW, RowM)
            End If
        End If


        ' All-store level. Store 99999 with customer 9999 collects every row. In daily mode
        ' intSdate is kept, so there is one such row per day. Each level checks only its own flag,
        ' so a source row is counted once per enabled level.
        If gblnAllTenpo Then
            gItemData.intTENPO = 99999
            gItemData.intRegno = 9999

            If gblnDailyTabulation Then                                     '日別集計
                itCHK(0) = gItemData.intSdate                               '集計期間
                itCHK(1) = gItemData.intTENPO                               '店ＣＤ
                itCHK(2) = gItemData.intRegno                               '顧客番号
            Else                                                            '集計のみ
                itCHK(0) = gItemData.intTENPO                               '店ＣＤ
                itCHK(1) = gItemData.intRegno                               '顧客番号
            End If

            RowM = gdtbMain.Rows.Find(itCHK)
            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow()

                If gblnDailyTabulation Then RowM.Item("SDATE") = gItemData.intSdate 'データ行設定
                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                subMainN_Update(dROW, RowM)
                gdtbMain.Rows.Add(RowM)
            Else
                subMainN_Update(dROW, RowM)
            End If
        End If

    End Sub

    '=========================================================================================
    '   機能      : 主キー更新処理
    '   返り値    :
    '               
    '   機能説明  :
    '   備考      :
    '=========================================================================================
    Private Sub subMainN_Update(ByVal dROW As DataRow, ByRef RowM As DataRow)

        '個別の処理はここに記述する
        Dim decURI As Decimal
        Dim intKaisu As Integer

        ' NEBIK is the amount and KAISU the count. CDec and CInt throw on DBNull, so both fields
        ' must be filled in every gdtbWorkN row.
        decURI = CDec(dROW.Item("NEBIK"))
        intKaisu = CInt(dROW.Item("KAISU"))

        With RowM

            '入金-掛取分を重ねてコントロール区分の項目へ        
            Select Case gItemData.intNkubn
                ' The category comes from gItemData.intNkubn, set by subRowMainN_Syori, not from
                ' dROW. Each case adds the amount to the _KIN column and the count to the _KAI
                ' column of one pair. Category 5 writes the S pair rather than a 5 pair.
                Case 1                                              '1.入金-掛取分
                    .Item("URI_NEBIK_1_KIN") = CDec(.Item("URI_NEBIK_1_KIN")) + decURI
                    .Item("URI_NEBIK_1_KAI") = CDec(.Item("URI_NEBIK_1_KAI")) + intKaisu

                Case 2                                              '2.入金-現金
                    .Item("URI_NEBIK_2_KIN") = CDec(.Item("URI_NEBIK_2_KIN")) + decURI
                    .Item("URI_NEBIK_2_KAI") = CDec(.Item("URI_NEBIK_2_KAI")) + intKaisu

                Case 3                                              '3.入金－金券
                    .Item("URI_NEBIK_3_KIN") = CDec(.Item("URI_NEBIK_3_KIN")) + decURI
                    .Item("URI_NEBIK_3_KAI") = CDec(.Item("URI_NEBIK_3_KAI")) + intKaisu

                Case 4                                              '4.入金-ギフト券
                    .Item("URI_NEBIK_4_KIN") = CDec(.Item("URI_NEBIK_4_KIN")) + decURI
                    .Item("URI_NEBIK_4_KAI") = CDec(.Item("URI_NEBIK_4_KAI")) + intKaisu

                Case 5                                              '5.入金-クレジット
                    .Item("URI_NEBIK_S_KIN") = CDec(.Item("URI_NEBIK_S_KIN")) + decURI
                    .Item("URI_NEBIK_S_KAI") = CDec(.Item("URI_NEBIK_S_KAI")) + intKaisu

                Case 7                                              '7.入金-売掛(銀行引落)
                    .Item("URI_NEBIK_7_KIN") = CDec(.Item("URI_NEBIK_7_KIN")) + decURI
                    .Item("URI_NEBIK_7_KAI") = CDec(.Item("URI_NEBIK_7_KAI")) + intKaisu

                Case 8                                              '8.入金-電子マネー
                    .Item("URI_NEBIK_8_KIN") = CDec(.Item("URI_NEBIK_8_KIN")) + decURI
                    .Item("URI_NEBIK_8_KAI") = CDec(.Item("URI_NEBIK_8_KAI")) + intKaisu

                ' Case 9 is the last branch. Category 6, or any value outside 1–5 and 7–9, matches
                ' no case and changes nothing. A gdtbMain row newly created for such a source row
                ' is still added, holding only its key and default values.
                Case 9                                              '9.その他
                    .Item("URI_NEBIK_9_KIN") = CDec(.Item("URI_NEBIK_9_KIN")) + decURI
                    .Item("URI_NEBIK_9_KAI") = CDec(.Item("URI_NEBIK_9_KAI")) + intKaisu
            End Select

        End With

    End Sub

    '=========================================================================================
    '   機能      : ポイントの為のｶﾗﾑ座標
    '   返り値    :
    '               
    '   機能説明  :
    '   備考      :
    '=========================================================================================
    Private Sub subdtbDataP_To_dtbMain_Syori()

        Dim intRow As Integer
        Dim intKensu As Integer

        ' Runs the same single pass as for gdtbWorkN, but over gdtbWorkP. Each row is handed in
        ' order to subRowMainP_Syori; an empty table does nothing.
        intKensu = gdtbWorkP.Rows.Count

        With gdtbWorkP

            For intRow = 0 To intKensu - 1

                subRowMainP_Syori(.Rows(intRow))

            Next intRow

        End With

    End Sub

    '=========================================================================================
    '   機能      :ポイント更新
    '   返り値    :
    '               
    '   機能説明  :
    '   備考      :
    '=========================================================================================
    Private Sub subRowMainP_Syori(ByVal dROW As DataRow)

        Dim itCHK As Object()
        Dim RowM As DataRow

        ' Mirrors subRowMainN_Syori, with the same key layout, the same 8888 skip and the same
        ' three roll-up levels. The only difference is that gItemData.intType carries the record
        ' type to subMainP_Update in place of the category.
        If gblnDailyTabulation Then                                     '日別集計
            ReDim itCHK(2)
        Else                                                            '合計のみ 
            ReDim itCHK(1)
        End If


        '制御ブレーク データーセット
        If gblnDailyTabulation Then
            gItemData.intSdate = CInt(dROW.Item("GSDATE"))              '集計期間
        End If
        gItemData.intTENPO = CInt(dROW.Item("GTENPO"))                  '店ＣＤ
        gItemData.intRegno = CInt(dROW.Item("GREGNO"))                  '顧客番号  
        ' TYPE decides which balance columns the row feeds. It is stored in shared state because
        ' subMainP_Update reads it from gItemData, not from dROW. CInt throws if TYPE is DBNull.
        gItemData.intType = CInt(dROW.Item("TYPE"))



        '店ごと
        If gblnItemRegno Then

            '全部出力印字の時は飛ばす
            If gItemData.intRegno = 8888 Then GoTo TENPO1

            If gblnDailyTabulation Then                                     '日別集計
                itCHK(0) = gItemData.intSdate                               '集計期間
                itCHK(1) = gItemData.intTENPO                               '店ＣＤ
                itCHK(2) = gItemData.intRegno                               '顧客番号
            Else                                                            '集計のみ
                itCHK(0) = gItemData.intTENPO                               '店ＣＤ
                itCHK(1) = gItemData.intRegno                               '顧客番号
            End If

            ' Find-or-create as in the payment merge: amounts are written before a new row is
            ' added, and an existing row is updated in place.
            RowM = gdtbMain.Rows.Find(itCHK)
            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow()

                If gblnDailyTabulation Then RowM.Item("SDATE") = gItemData.intSdate 'データ行設定
                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                subMainP_Update(dROW, RowM)
                gdtbMain.Rows.Add(RowM)
            Else
                subMainP_Update(dROW, RowM)
            End If

        End If

TENPO1:
        '店まとめ
        If gblnItemTenpo Then
            ' Store level: the customer number becomes 9999, so each store, or each store and day
            ' in daily mode, collects one point total.
            gItemData.intRegno = 9999

            If gblnDailyTabulation Then                                     '日別集計
                itCHK(0) = gItemData.intSdate                               '集計期間
                itCHK(1) = gItemData.intTENPO                               '店ＣＤ
                itCHK(2) = gItemData.intRegno                               '顧客番号
            Else                                                            '集計のみ
                itCHK(0) = gItemData.intTENPO                               '店ＣＤ
                itCHK(1) = gItemData.intRegno                               '顧客番号
            End If

            RowM = gdtbMain.Rows.Find(itCHK)
            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow()

                If gblnDailyTabulation Then RowM.Item("SDATE") = gItemData.intSdate 'データ行設定
                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                subMainP_Update(dROW, RowM)
                gdtbMain.Rows.Add(RowM)
            Else
                subMainP_Update(dROW, RowM)
            End If
        End If

        ' All-store level: store 99999 with customer 9999. In daily mode it keeps intSdate, so
        ' totals are per day.
        If gblnAllTenpo Then
            gItemData.intTENPO = 99999
            gItemData.intRegno = 9999

            If gblnDailyTabulation Then                                     '日別集計
                itCHK(0) = gItemData.intSdate                               '集計期間
                itCHK(1) = gItemData.intTENPO                               '店ＣＤ
                itCHK(2) = gItemData.intRegno                               '顧客番号
            Else                                                            '集計のみ
                itCHK(0) = gItemData.intTENPO                               '店ＣＤ
                itCHK(1) = gItemData.intRegno                               '顧客番号
            End If

            RowM = gdtbMain.Rows.Find(itCHK)
            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow()

                If gblnDailyTabulation Then RowM.Item("SDATE") = gItemData.intSdate 'データ行設定
                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                subMainP_Update(dROW, RowM)
                gdtbMain.Rows.Add(RowM)
            Else
                subMainP_Update(dROW, RowM)
            End If
        End If

    End Sub

    '=========================================================================================
    '   機能      : 主キー更新処理
    '   返り値    :
    '               
    '   機能説明  :
    '   備考      :
    '=========================================================================================
    Private Sub subMainP_Update(ByVal dROW As DataRow, ByRef RowM As DataRow)

        '個別の処理はここに記述する

        With RowM

            ' Type 521 feeds the KURI columns and type 522 the ZAN columns. DATA11 always goes to
            ' a PNT_ column and DATA12 to the matching PNK_ column. Example: two type-521 rows for
            ' the same key with DATA11 of 100 and 50 leave PNT_KURI at 150. Any other type changes
            ' nothing. For 521 and 522, CDec throws if DATA11 or DATA12 is DBNull.
            Select Case gItemData.intType
                Case 521
                    .Item("PNT_KURI") = CDec(.Item("PNT_KURI")) + CDec(dROW.Item("DATA11"))
                    .Item("PNK_KURI") = CDec(.Item("PNK_KURI")) + CDec(dROW.Item("DATA12"))

                Case 522
                    .Item("PNT_ZAN") = CDec(.Item("PNT_ZAN")) + CDec(dROW.Item("DATA11"))
                    .Item("PNK_ZAN") = CDec(.Item("PNK_ZAN")) + CDec(dROW.Item("DATA12"))


            End Select

        End With

    End Sub


    '=========================================================================================
    '   機能      : 軽減税率売上ＣＳＶの為のｶﾗﾑ座標
    '   返り値    :
    '               
    '   機能説明  :
    '   備考      :
    '=========================================================================================
    Private Sub subdtbDataT_To_dtbMain_Syori()

        Dim intRow As Integer
        Dim intKensu As Integer

        ' Reads gdtbWorkT's count once and passes each row, in table order, to subRowMainT_Syori.
        ' An empty table leaves gdtbMain unchanged.
        intKensu = gdtbWorkT.Rows.Count

        With gdtbWorkT

            For intRow = 0 To intKensu - 1

                subRowMainT_Syori(.Rows(intRow))

            Next intRow

        End With

    End Sub
End Class
