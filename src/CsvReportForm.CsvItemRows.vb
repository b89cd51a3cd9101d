' Writes one comma-separated line for each row of gdtbMain. Each line turns a register's sales,
' discount, tender, cash-drawer, deposit and withdrawal, tax, customer and point figures into text
' and hands it to gobjCommDB.pfcCSV_Write_Item under gstrPGMID. Before each row is built, the
' progress counters on gFrmプリント範囲.CntFP are advanced and cntsubFP_Disp is called. Store and
' register names come from gFrmプリント範囲.fncTenpo_Nm_Get and from gobjRegmf, and store code 99999 and
' register code 9999 mark total rows. Optional column groups follow gblnDailyTabulation,
' gobjCommDB.MultipleTax, gintIni取消中止 and gintTaxFree, so the layout changes with those settings,
' and the first failed write shows a message and ends the export with False.
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Viewer.Win
Imports GrapeCity.ActiveReports


Partial Public Class CsvReportForm
    Inherits Form

    '************************************************************
    ' CSV出力項目のライト (OK)
    ' 　功能：CSV出力項目のライトを行う。
    '************************************************************

    Private Function fncCSV_Write_Item() As Boolean

        Dim intColCount As Integer
        ' One-based position of the row being written, which the progress display receives as its
        ' current value; with three rows it takes 1, 2 and 3 in turn.
        Dim intCount As Integer            'ﾃﾞｰﾀｾｯﾄ内カウント
        ' Holds the line for the current row only. It is reset to an empty string at the top of
        ' each pass, and every appended field carries a trailing comma, so the finished line also
        ' ends in a comma.
        Dim strOUTdata As String            'CSV出力データ
        ' Reassigned on every pass from the eleven NYK_n_KAI columns of the current row, not added
        ' to, so each line carries that row's own figure rather than a running total; CDec on each
        ' column means a DBNull there raises an exception.
        Dim curTEN_KEI As Decimal           '入金件数計
        ' Reassigned per row from the eleven SYK_n_KAI columns of the current row, with the same
        ' CDec conversion on each column.
        Dim curZAI_K_KIN As Decimal         '出金件数計
        ' Reassigned per row from the eleven SYK_n_KIN columns. It must be computed before the
        ' in-drawer total column, because that total adds this outgoing amount to the incoming
        ' amount, TENO_1_KIN and ZAI_30_KIN.
        Dim curZAI_KF_KIN As Decimal        '出金金額計
        ' Reassigned per row from the eleven NYK_n_KIN columns. Example: TENO_1_KIN 10000,
        ' ZAI_30_KIN 5000, incoming 3000 and outgoing 2000 give an in-drawer total of 20000,
        ' followed by the incoming count and amount and then the outgoing count and amount.
        Dim curZAI_KEI_KIN As Decimal       '入金金額計
        ' Result of the register master lookup for the current row; it decides whether the
        ' register's name or the not-found message text fills the register name column.
        Dim blnRet As Boolean

        intColCount = gdtbMain.Columns.Count

        ' Zeroing here matters only before the first row, because the loop assigns all four sums
        ' before any of them is read.
        curTEN_KEI = 0
        curZAI_KEI_KIN = 0
        curZAI_K_KIN = 0
        curZAI_KF_KIN = 0

        ' The total is set once, before the loop, since the row count does not change while the
        ' rows are written.
        With gFrmプリント範囲.CntFP
            ' Index 0 of the progress array holds the total number of rows, and index 1 holds the
            ' row currently being written.
            .mcntFPintPbar(0) = gdtbMain.Rows.Count
        End With
        intCount = 0
        ' The current counter starts at zero, so nothing is counted until the first row is
        ' entered.
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intCount
        ' The result is set to True before the loop. An empty table, which skips the loop
        ' entirely, and a run where every write succeeds both end with this value.
        fncCSV_Write_Item = True
        ' Lines are produced in the row order of gdtbMain, one write call per row.
        For Each dtrMAIN As DataRow In gdtbMain.Rows
            ' Incremented before the progress update, so the first row reports 1, not 0.
            intCount = intCount + 1

            ' Index 1 is updated before the display call below, so that call sees this row's
            ' number.
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intCount

            ' Called once per row, after the counters are updated and before the row's line is
            ' built.
            Call gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            ' Every row starts from an empty string, so no text from the previous row can leak
            ' into this one.
            strOUTdata = ""
            ' The line starts with the SDATE column only when this flag is True; otherwise the
            ' store code is the first field and every later column sits one position earlier.
            If gblnDailyTabulation = True Then      '累計伝票フラグ = 0:日計 =  1:累計
                '日付
                strOUTdata = strOUTdata & dtrMAIN.Item("SDATE").ToString & ","
            End If

            '店舗コード
            If CInt(dtrMAIN.Item("TENPO")) = 99999 Then
                ' Store code 99999 marks the all-store total row. Its store code field is left
                ' empty, and the store name column carries a total label instead of a looked-up
                ' name.
                strOUTdata = strOUTdata & ","
                strOUTdata = strOUTdata & "店舗合計,"
            Else
                ' For a real store, the code is written as held in the row, and the name is then
                ' looked up by the same code converted with CInt.
                strOUTdata = strOUTdata & dtrMAIN.Item("TENPO").ToString & ","

                '店舗名称
                If gFrmプリント範囲.fncTenpo_Nm_Get(CInt(dtrMAIN.Item("TENPO"))) = "" Then
                    With gobjCommDB
                        ' Message 87 supplies the text used when the store name lookup returns an
                        ' empty string. If fetching the message returns False, nothing is appended
                        ' for this column, not even its comma.
                        If .FncGET_MSG(87, 87) Then
                            strOUTdata = strOUTdata & .mstrMsg_1 & ","      '存在しない
                        End If
                    End With
                Else
                    ' The non-empty name returned by the lookup is written as the store name.
                    strOUTdata = strOUTdata & gFrmプリント範囲.fncTenpo_Nm_Get(CInt(dtrMAIN.Item("TENPO"))) & ","
                End If
            End If

            'レジコード
            strOUTdata = strOUTdata & dtrMAIN.Item("REGNO").ToString & ","

            'レジ名称
            If CInt(dtrMAIN.Item("TENPO")) = 99999 Then
                ' On the all-store row the register name column always reads 全店合計 whatever REGNO
                ' holds, while the register code itself is still written unchanged just above.
                strOUTdata = strOUTdata & "全店合計,"
            Else
                If CInt(dtrMAIN.Item("REGNO")) = 9999 Then
                    ' Within a real store, register code 9999 marks that store's total row, so it
                    ' gets a store-total label and no master lookup is made.
                    strOUTdata = strOUTdata & "店舗合計,"
                Else

                    ' A new one-element record array replaces the previous one before each lookup,
                    ' and its key fields are then filled from the current row.
                    gobjRegmf.mudtREGMF = New RegisterMaster.RegisterMasterRecord.Data(0) {}     'レジマスタ
                    With gobjRegmf.mudtREGMF(0)
                        ' The lookup key is the company gintIni会社 together with the row's store
                        ' and register codes.
                        .mintKAISYA = gintIni会社
                        .mintTENPO = CInt(dtrMAIN.Item("TENPO"))
                        .mintCD = CInt(dtrMAIN.Item("REGNO"))
                        ' The lookup runs only after all three key fields have been set on element
                        ' 0.
                        blnRet = gobjRegmf.fncレジ集配信_get()
                        ' When the lookup returns True, the mstrNM field of the same element is
                        ' written as the register name. Otherwise message 87's text is used, with
                        ' the same rule that a failed message fetch appends nothing.
                        If blnRet = True Then
                            strOUTdata = strOUTdata & .mstrNM & ","
                        Else
                            With gobjCommDB
                                If .FncGET_MSG(87, 87) Then
                                    strOUTdata = strOUTdata & .mstrMsg_1 & ","      '存在しない
                                End If
                            End With
                        End If
                    End With
                End If
            End If

            '件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_TOTAL_URI_KAI").ToString & ","

            '金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_TOTAL_URI_KIN").ToString & ","

            '戻り 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_HENPIN_KAI").ToString & ","

            '戻り 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_HENPIN_KIN").ToString & ","

            'ﾈﾌﾞｸﾛ１ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_1_KAI").ToString & ","

            'ﾈﾌﾞｸﾛ１ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_1_KIN").ToString & ","

            'ﾈﾌﾞｸﾛ２ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_2_KAI").ToString & ","

            'ﾈﾌﾞｸﾛ２ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_2_KIN").ToString & ","

            'ﾈﾌﾞｸﾛ３ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_3_KAI").ToString & ","

            'ﾈﾌﾞｸﾛ３ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_3_KIN").ToString & ","

            'ﾈﾌﾞｸﾛ４ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_4_KAI").ToString & ","

            'ﾈﾌﾞｸﾛ４ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_4_KIN").ToString & ","

            'ﾈﾌﾞｸﾛＳ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_S_KAI").ToString & ","

            'ﾈﾌﾞｸﾛＳ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_S_KIN").ToString & ","

            'ﾈﾌﾞｸﾛ７ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_7_KAI").ToString & ","

            'ﾈﾌﾞｸﾛ７ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_7_KIN").ToString & ","

            'ﾈﾌﾞｸﾛ８ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_8_KAI").ToString & ","

            'ﾈﾌﾞｸﾛ８ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_8_KIN").ToString & ","

            'ﾈﾌﾞｸﾛ９ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_9_KAI").ToString & ","

            'ﾈﾌﾞｸﾛ９ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_NEBIK_9_KIN").ToString & ","

            '一体型ﾈﾌﾞｸﾛ１ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_1_KAI").ToString & ","

            '一体型ﾈﾌﾞｸﾛ１ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_1_KIN").ToString & ","

            '一体型ﾈﾌﾞｸﾛ２ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_2_KAI").ToString & ","

            '一体型ﾈﾌﾞｸﾛ２ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_2_KIN").ToString & ","

            '一体型ﾈﾌﾞｸﾛ３ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_3_KAI").ToString & ","

            '一体型ﾈﾌﾞｸﾛ３ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_3_KIN").ToString & ","

            '一体型ﾈﾌﾞｸﾛ４ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_4_KAI").ToString & ","

            '一体型ﾈﾌﾞｸﾛ４ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_4_KIN").ToString & ","

            '一体型ﾈﾌﾞｸﾛＳ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_S_KAI").ToString & ","

            '一体型ﾈﾌﾞｸﾛＳ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_S_KIN").ToString & ","

            '一体型ﾈﾌﾞｸﾛ７ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_7_KAI").ToString & ","

            '一体型ﾈﾌﾞｸﾛ７ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_7_KIN").ToString & ","

            '一体型ﾈﾌﾞｸﾛ８ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_8_KAI").ToString & ","

            '一体型ﾈﾌﾞｸﾛ８ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_8_KIN").ToString & ","

            '一体型ﾈﾌﾞｸﾛ９ 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_9_KAI").ToString & ","

            '一体型ﾈﾌﾞｸﾛ９ 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_SNEBIK_9_KIN").ToString & ","

            '総売上高
            strOUTdata = strOUTdata & (CDec(dtrMAIN.Item("URI_TOTAL_URI_KIN")) + CDec(dtrMAIN.Item("URI_HENPIN_KIN"))).ToString & ","

            '消費税額
            strOUTdata = strOUTdata & dtrMAIN.Item("URI_VAT_KIN").ToString & ","

            '複数消費税率の場合は消費税率 1、消費税額 1、消費税率 2、消費税額 2、の順で出力する
            If gobjCommDB.MultipleTax = 1 Then
                '消費税率１
                strOUTdata = strOUTdata & dtrMAIN.Item("TAXRATE1").ToString & ","
                '消費税額 1
                strOUTdata = strOUTdata & dtrMAIN.Item("VAT_T_TAXABLE_TAX1").ToString & ","

                '消費税率２
                strOUTdata = strOUTdata & dtrMAIN.Item("TAXRATE2").ToString & ","
                '消費税額 2
                strOUTdata = strOUTdata & dtrMAIN.Item("VAT_T_TAXABLE_TAX2").ToString & ","
            End If

            '釣損 1 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_1_KAI").ToString & ","

            '釣損 1 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_1_KIN").ToString & ","

            '釣損 2 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_2_KAI").ToString & ","

            '釣損 2 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_2_KIN").ToString & ","

            '釣損 3 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_3_KAI").ToString & ","

            '釣損 3 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_3_KIN").ToString & ","

            '釣損 4 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_4_KAI").ToString & ","

            '釣損 4 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_4_KIN").ToString & ","

            '釣損 5 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_5_KAI").ToString & ","

            '釣損 5 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_5_KIN").ToString & ","

            '釣損 6 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_6_KAI").ToString & ","

            '釣損 6 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_6_KIN").ToString & ","

            '釣損 7 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_7_KAI").ToString & ","

            '釣損 7 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_7_KIN").ToString & ","

            '釣損 8 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_8_KAI").ToString & ","

            '釣損 8 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_8_KIN").ToString & ","

            '釣損 9 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_9_KAI").ToString & ","

            '釣損 9 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_9_KIN").ToString & ","

            '釣損 10 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_10_KAI").ToString & ","

            '釣損 10 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_10_KIN").ToString & ","

            '釣損 11 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_11_KAI").ToString & ","

            '釣損 11 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_11_KIN").ToString & ","

            '釣損 12 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_12_KAI").ToString & ","

            '釣損 12 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_12_KIN").ToString & ","

            '釣損 13 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_13_KAI").ToString & ","

            '釣損 13 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_13_KIN").ToString & ","

            '釣損 14 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_14_KAI").ToString & ","

            '釣損 14 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_14_KIN").ToString & ","

            '釣損 15 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_15_KAI").ToString & ","

            '釣損 15 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_15_KIN").ToString & ","

            '釣損 16 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_16_KAI").ToString & ","

            '釣損 16 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_16_KIN").ToString & ","

            '釣損 17 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_17_KAI").ToString & ","

            '釣損 17 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_17_KIN").ToString & ","

            '釣損 18 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_18_KAI").ToString & ","

            '釣損 18 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_18_KIN").ToString & ","

            '釣損 19 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_19_KAI").ToString & ","

            '釣損 19 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_19_KIN").ToString & ","

            '釣損 20 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_20_KAI").ToString & ","

            '釣損 20 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TEN_20_KIN").ToString & ","

            '釣損 1 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_1_KAI").ToString & ","

            '釣損 1 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_1_KIN").ToString & ","

            '釣損 2 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_2_KAI").ToString & ","

            '釣損 2 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_2_KIN").ToString & ","

            '釣損 3 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_3_KAI").ToString & ","

            '釣損 3 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_3_KIN").ToString & ","

            '釣損 4 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_4_KAI").ToString & ","

            '釣損 4 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_4_KIN").ToString & ","

            '釣損 5 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_5_KAI").ToString & ","

            '釣損 5 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_5_KIN").ToString & ","

            '釣損 6 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_6_KAI").ToString & ","

            '釣損 6 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_6_KIN").ToString & ","

            '釣損 7 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_7_KAI").ToString & ","

            '釣損 7 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_7_KIN").ToString & ","

            '釣損 8 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_8_KAI").ToString & ","

            '釣損 8 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_8_KIN").ToString & ","

            '釣損 9 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_9_KAI").ToString & ","

            '釣損 9 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_9_KIN").ToString & ","

            '釣損 10 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_10_KAI").ToString & ","

            '釣損 10 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_10_KIN").ToString & ","

            '釣損 11 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_11_KAI").ToString & ","

            '釣損 11 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_11_KIN").ToString & ","

            '釣損 12 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_12_KAI").ToString & ","

            '釣損 12 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_12_KIN").ToString & ","

            '釣損 13 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_13_KAI").ToString & ","

            '釣損 13 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_13_KIN").ToString & ","

            '釣損 14 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_14_KAI").ToString & ","

            '釣損 14 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_14_KIN").ToString & ","

            '釣損 15 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_15_KAI").ToString & ","

            '釣損 15 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_15_KIN").ToString & ","

            '釣損 16 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_16_KAI").ToString & ","

            '釣損 16 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_16_KIN").ToString & ","

            '釣損 17 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_17_KAI").ToString & ","

            '釣損 17 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_17_KIN").ToString & ","

            '釣損 18 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_18_KAI").ToString & ","

            '釣損 18 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_18_KIN").ToString & ","

            '釣損 19 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_19_KAI").ToString & ","

            '釣損 19 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_19_KIN").ToString & ","

            '釣損 20 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_20_KAI").ToString & ","

            '釣損 20 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_20_KIN").ToString & ","

            '釣増 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("TENA_CYOSEI_KIN").ToString & ","

            '在庫 前枚数
            strOUTdata = strOUTdata & dtrMAIN.Item("ZAI_S_KAI").ToString & ","

            '在庫 現金 
            strOUTdata = strOUTdata & dtrMAIN.Item("ZAI_J_KIN").ToString & ","
            ' This amount goes through Format with "0", which writes it as a whole number; for
            ' example 1234.6 becomes 1235. The neighbouring ToString columns keep whatever
            ' decimals the value holds.
            strOUTdata = strOUTdata & Format(dtrMAIN.Item("ZAI_291_KIN"), "0") & ","

            '入金 本日分計 金額
            curZAI_KEI_KIN = CDec(dtrMAIN.Item("NYK_1_KIN")) + CDec(dtrMAIN.Item("NYK_2_KIN")) + CDec(dtrMAIN.Item("NYK_3_KIN")) + CDec(dtrMAIN.Item("NYK_4_KIN")) + CDec(dtrMAIN.Item("NYK_5_KIN")) + CDec(dtrMAIN.Item("NYK_6_KIN")) + CDec(dtrMAIN.Item("NYK_7_KIN")) + CDec(dtrMAIN.Item("NYK_8_KIN")) + CDec(dtrMAIN.Item("NYK_9_KIN")) + CDec(dtrMAIN.Item("NYK_10_KIN")) + CDec(dtrMAIN.Item("NYK_11_KIN"))

            '出金 本日分計 金額
            curZAI_KF_KIN = CDec(dtrMAIN.Item("SYK_1_KIN")) + CDec(dtrMAIN.Item("SYK_2_KIN")) + CDec(dtrMAIN.Item("SYK_3_KIN")) + CDec(dtrMAIN.Item("SYK_4_KIN")) + CDec(dtrMAIN.Item("SYK_5_KIN")) + CDec(dtrMAIN.Item("SYK_6_KIN")) + CDec(dtrMAIN.Item("SYK_7_KIN")) + CDec(dtrMAIN.Item("SYK_8_KIN")) + CDec(dtrMAIN.Item("SYK_9_KIN")) + CDec(dtrMAIN.Item("SYK_10_KIN")) + CDec(dtrMAIN.Item("SYK_11_KIN"))

            '入金 本日分計 件数
            curTEN_KEI = CDec(dtrMAIN.Item("NYK_1_KAI")) + CDec(dtrMAIN.Item("NYK_2_KAI")) + CDec(dtrMAIN.Item("NYK_3_KAI")) + CDec(dtrMAIN.Item("NYK_4_KAI")) + CDec(dtrMAIN.Item("NYK_5_KAI")) + CDec(dtrMAIN.Item("NYK_6_KAI")) + CDec(dtrMAIN.Item("NYK_7_KAI")) + CDec(dtrMAIN.Item("NYK_8_KAI")) + CDec(dtrMAIN.Item("NYK_9_KAI")) + CDec(dtrMAIN.Item("NYK_10_KAI")) + CDec(dtrMAIN.Item("NYK_11_KAI"))

            '出金 本日分計 件数
            curZAI_K_KIN = CDec(dtrMAIN.Item("SYK_1_KAI")) + CDec(dtrMAIN.Item("SYK_2_KAI")) + CDec(dtrMAIN.Item("SYK_3_KAI")) + CDec(dtrMAIN.Item("SYK_4_KAI")) + CDec(dtrMAIN.Item("SYK_5_KAI")) + CDec(dtrMAIN.Item("SYK_6_KAI")) + CDec(dtrMAIN.Item("SYK_7_KAI")) + CDec(dtrMAIN.Item("SYK_8_KAI")) + CDec(dtrMAIN.Item("SYK_9_KAI")) + CDec(dtrMAIN.Item("SYK_10_KAI")) + CDec(dtrMAIN.Item("SYK_11_KAI"))

            '在庫 在計
            strOUTdata = strOUTdata & Format(CDec(dtrMAIN.Item("TENO_1_KIN")) + CDec(dtrMAIN.Item("ZAI_30_KIN")) + curZAI_KEI_KIN + curZAI_KF_KIN, "0") & ","

            '入金 本日分計 件数
            strOUTdata = strOUTdata & Format(curTEN_KEI, "0") & ","

            '入金 本日分計 金額
            strOUTdata = strOUTdata & Format(curZAI_KEI_KIN, "0") & ","

            '出金 本日分計 件数
            strOUTdata = strOUTdata & Format(curZAI_K_KIN, "0") & ","

            '出金 本日分計 金額
            strOUTdata = strOUTdata & Format(curZAI_KF_KIN, "0") & ","

            ' These four columns follow the computed sums and are copied with ToString, unrounded.
            ' The ZAI_K_KIN and ZAI_KF_KIN columns here are read directly from the row and are
            ' separate from the local sums with similar names.
            strOUTdata = strOUTdata & dtrMAIN.Item("ZAI_30_KIN").ToString & ","
            strOUTdata = strOUTdata & dtrMAIN.Item("MAEUKE_KIN").ToString & ","
            strOUTdata = strOUTdata & dtrMAIN.Item("ZAI_K_KIN").ToString & ","
            strOUTdata = strOUTdata & dtrMAIN.Item("ZAI_KF_KIN").ToString & ","


            '入金 1 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_1_KAI").ToString & ","

            '入金 1 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_1_KIN").ToString & ","

            '入金 2 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_2_KAI").ToString & ","

            '入金 2 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_2_KIN").ToString & ","

            '入金 3 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_3_KAI").ToString & ","

            '入金 3 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_3_KIN").ToString & ","

            '入金 4 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_4_KAI").ToString & ","

            '入金 4 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_4_KIN").ToString & ","

            '入金 5 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_5_KAI").ToString & ","

            '入金 5 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_5_KIN").ToString & ","

            '入金 6 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_6_KAI").ToString & ","

            '入金 6 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_6_KIN").ToString & ","

            '入金 7 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_7_KAI").ToString & ","

            '入金 7 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_7_KIN").ToString & ","

            '入金 8 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_8_KAI").ToString & ","

            '入金 8 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_8_KIN").ToString & ","

            '入金 9 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_9_KAI").ToString & ","

            '入金 9 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_9_KIN").ToString & ","

            '入金 10 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_10_KAI").ToString & ","

            '入金 10 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_10_KIN").ToString & ","

            '入金 11 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_11_KAI").ToString & ","

            '入金 11 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("NYK_11_KIN").ToString & ","

            '出金 1 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_1_KAI").ToString & ","

            '出金 1 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_1_KIN").ToString & ","

            '出金 2 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_2_KAI").ToString & ","

            '出金 2 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_2_KIN").ToString & ","

            '出金 3 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_3_KAI").ToString & ","

            '出金 3 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_3_KIN").ToString & ","

            '出金 4 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_4_KAI").ToString & ","

            '出金 4 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_4_KIN").ToString & ","

            '出金 5 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_5_KAI").ToString & ","

            '出金 5 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_5_KIN").ToString & ","

            '出金 6 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_6_KAI").ToString & ","

            '出金 6 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_6_KIN").ToString & ","

            '出金 7 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_7_KAI").ToString & ","

            '出金 7 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_7_KIN").ToString & ","

            '出金 8 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_8_KAI").ToString & ","

            '出金 8 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_8_KIN").ToString & ","

            '出金 9 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_9_KAI").ToString & ","

            '出金 9 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_9_KIN").ToString & ","

            '出金 10 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_10_KAI").ToString & ","

            '出金 10 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_10_KIN").ToString & ","

            '出金 11 件数
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_11_KAI").ToString & ","

            '出金 11 金額
            strOUTdata = strOUTdata & dtrMAIN.Item("SYK_11_KIN").ToString & ","

            '内税売上高
            strOUTdata = strOUTdata & dtrMAIN.Item("VAT_T_TAXABLE_URI").ToString & ","

            '内税額
            strOUTdata = strOUTdata & dtrMAIN.Item("VAT_T_TAXABLE_TAX").ToString & ","

            '内税売上高（税抜後）
            strOUTdata = strOUTdata & dtrMAIN.Item("VAT_T_TAXABLE_URIS").ToString & ","

            '複数消費税率の場合は内税対象金額、消費税額、対象金額（税抜き後）を消費税率1、消費税率2 の順で出力する
            If gobjCommDB.MultipleTax = 1 Then
                '消費税率１
                strOUTdata = strOUTdata & dtrMAIN.Item("TAXRATE1").ToString & ","

                '内税対象金額1(税込）
                strOUTdata = strOUTdata & dtrMAIN.Item("VAT_T_TAXABLE_URI1").ToString & ","
                '内税額1
                strOUTdata = strOUTdata & dtrMAIN.Item("VAT_T_TAXABLE_TAX1").ToString & ","
                '内税対象金額1(税抜後）
                strOUTdata = strOUTdata & dtrMAIN.Item("VAT_T_TAXABLE_URIS1").ToString & ","

                '消費税率２
                strOUTdata = strOUTdata & dtrMAIN.Item("TAXRATE2").ToString & ","

                '内税対象金額2(税込）
                strOUTdata = strOUTdata & dtrMAIN.Item("VAT_T_TAXABLE_URI2").ToString & ","
                '内税額2
                strOUTdata = strOUTdata & dtrMAIN.Item("VAT_T_TAXABLE_TAX2").ToString & ","
                '内税対象金額2(税抜後）
                strOUTdata = strOUTdata & dtrMAIN.Item("VAT_T_TAXABLE_URIS2").ToString & ","
            End If

            '外税売上高
            strOUTdata = strOUTdata & dtrMAIN.Item("VAT_N_TAXABLE_URI").ToString & ","

            '外税額
            strOUTdata = strOUTdata & dtrMAIN.Item("VAT_N_TAXABLE_TAX").ToString & ","

            '外税売上高（税抜後）
            strOUTdata = strOUTdata & dtrMAIN.Item("VAT_N_TAXABLE_URIS").ToString & ","

            '課税売上高
            Dim curUtiK_Uri As Decimal
            ' Taxable sales are rebuilt for each row from the inclusive-tax and exclusive-tax
            ' sales columns. For example 8000 and 2000 give 10000, which is written here and also
            ' serves as the numerator of both unit prices below.
            curUtiK_Uri = 0
            curUtiK_Uri = CDec(dtrMAIN.Item("VAT_T_TAXABLE_URI")) + CDec(dtrMAIN.Item("VAT_N_TAXABLE_URI"))
            strOUTdata = strOUTdata & curUtiK_Uri.ToString & ","

            '点数
            strOUTdata = strOUTdata & dtrMAIN.Item("PDC_KOSU").ToString & ","

            '客数
            strOUTdata = strOUTdata & dtrMAIN.Item("PDC_KYAKU").ToString & ","

            '客単価
            If curUtiK_Uri = 0 Or CDec(dtrMAIN.Item("PDC_KYAKU")) = 0 Then
                ' A zero sales total or zero customers writes 0, which also keeps the division
                ' below from running with a zero divisor. Or evaluates both sides, so PDC_KYAKU is
                ' converted even when sales are zero.
                strOUTdata = strOUTdata & "0,"
            Else
                ' Fix truncates toward zero: sales of 10000 over 3 customers is 3333.33...,
                ' written as 3333, and -10000 over 3 is written as -3333.
                strOUTdata = strOUTdata & Fix(curUtiK_Uri / CDec(dtrMAIN.Item("PDC_KYAKU"))).ToString & ","
            End If
            '一点単価
            If curUtiK_Uri = 0 Or CDec(dtrMAIN.Item("PDC_KOSU")) = 0 Then
                ' The same guard applies to the per-item price, with the item count PDC_KOSU as
                ' the divisor.
                strOUTdata = strOUTdata & "0,"
            Else
                ' Example: sales of 10000 over 7 items is 1428.57..., which Fix writes as 1428.
                strOUTdata = strOUTdata & Fix(curUtiK_Uri / CDec(dtrMAIN.Item("PDC_KOSU"))).ToString & ","
            End If
            'ポイント
            '繰越額
            strOUTdata = strOUTdata & Format(dtrMAIN.Item("PNT_KURI"), "0") & ","

            '当日利用
            strOUTdata = strOUTdata & Format(dtrMAIN.Item("PNT_ADD"), "0") & ","

            '調整
            strOUTdata = strOUTdata & Format(dtrMAIN.Item("PNT_ADJUSTMENT"), "0") & ","

            '返却
            strOUTdata = strOUTdata & Format(dtrMAIN.Item("PNT_RETURN"), "0") & ","

            '残高
            strOUTdata = strOUTdata & Format(dtrMAIN.Item("PNT_ZAN"), "0") & ","

            '繰越額
            strOUTdata = strOUTdata & Format(dtrMAIN.Item("PNK_KURI"), "0") & ","

            '当日利用
            strOUTdata = strOUTdata & Format(dtrMAIN.Item("PNK_ADD"), "0") & ","

            ' gintPoint_Tender chooses which of TENA_1_KIN to TENA_10_KIN is repeated here,
            ' rounded through Format. For example, a setting of 3 writes TENA_3_KIN, which already
            ' appeared in the tender block above.
            Select Case gintPoint_Tender

                Case 1

                    strOUTdata = strOUTdata & Format(dtrMAIN.Item("TENA_1_KIN"), "0") & ","

                Case 2

                    strOUTdata = strOUTdata & Format(dtrMAIN.Item("TENA_2_KIN"), "0") & ","

                Case 3

                    strOUTdata = strOUTdata & Format(dtrMAIN.Item("TENA_3_KIN"), "0") & ","

                Case 4

                    strOUTdata = strOUTdata & Format(dtrMAIN.Item("TENA_4_KIN"), "0") & ","

                Case 5

                    strOUTdata = strOUTdata & Format(dtrMAIN.Item("TENA_5_KIN"), "0") & ","

                Case 6

                    strOUTdata = strOUTdata & Format(dtrMAIN.Item("TENA_6_KIN"), "0") & ","

                Case 7

                    strOUTdata = strOUTdata & Format(dtrMAIN.Item("TENA_7_KIN"), "0") & ","

                Case 8

                    strOUTdata = strOUTdata & Format(dtrMAIN.Item("TENA_8_KIN"), "0") & ","

                Case 9

                    strOUTdata = strOUTdata & Format(dtrMAIN.Item("TENA_9_KIN"), "0") & ","

                Case 10

                    strOUTdata = strOUTdata & Format(dtrMAIN.Item("TENA_10_KIN"), "0") & ","

                Case Else

                    ' Any other setting, including 0 or a value above 10, writes a fixed zero, so
                    ' the column is still present and the column count stays the same.
                    strOUTdata = strOUTdata & "0,"

            End Select

            '残高
            strOUTdata = strOUTdata & Format(dtrMAIN.Item("PNK_ZAN"), "0") & ","

            ' Eight cancel and void columns, a count and an amount for two of each, are added only
            ' when this setting is 1. The "#0" format still writes a zero as 0 and drops decimals,
            ' just as "0" does.
            If gintIni取消中止 = 1 Then

                '取消1　件数
                strOUTdata = strOUTdata & Format(dtrMAIN.Item("CANCEL1_KAI"), "#0") & ","

                '取消1　金額
                strOUTdata = strOUTdata & Format(dtrMAIN.Item("CANCEL1_KIN"), "#0") & ","

                '取消2　件数
                strOUTdata = strOUTdata & Format(dtrMAIN.Item("CANCEL2_KAI"), "#0") & ","

                '取消2　金額
                strOUTdata = strOUTdata & Format(dtrMAIN.Item("CANCEL2_KIN"), "#0") & ","

                '中止1　件数
                strOUTdata = strOUTdata & Format(dtrMAIN.Item("VOID1_KAI"), "#0") & ","

                '中止1　金額
                strOUTdata = strOUTdata & Format(dtrMAIN.Item("VOID1_KIN"), "#0") & ","

                '中止2　件数
                strOUTdata = strOUTdata & Format(dtrMAIN.Item("VOID2_KAI"), "#0") & ","

                '中止2　金額
                strOUTdata = strOUTdata & Format(dtrMAIN.Item("VOID2_KIN"), "#0") & ","

            End If

            ' Three tax-free columns are added only when this setting is 1. They come after any
            ' cancel and void columns, so their position depends on both settings.
            If gintTaxFree = 1 Then

                '免税　件数
                strOUTdata = strOUTdata & Format(dtrMAIN.Item("MEN_KAI"), "0") & ","

                '免税　対象件数
                strOUTdata = strOUTdata & Format(dtrMAIN.Item("MEN_TAI"), "0") & ","

                '免税　金額
                strOUTdata = strOUTdata & Format(dtrMAIN.Item("MEN_KIN"), "0") & ","

            End If

            'ＣＳＶファイル書込み
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strOUTdata) = True Then
            Else
                '書き込み失敗
                With gobjCommDB
                    ' Reached only when pfcCSV_Write_Item returns False. Message 20 is fetched and
                    ' shown in a message box only if the fetch succeeds.
                    If .FncGET_MSG(20, 20) Then
                        MsgBox(.mstrMsg_1)      'データの書込みに失敗
                    End If
                End With
                ' The export stops at the failing row and returns False. Earlier rows were already
                ' handed to pfcCSV_Write_Item one at a time, and the remaining rows are never
                ' built.
                fncCSV_Write_Item = False
                Exit Function
            End If
        Next
        ' This returns the True set before the loop, because the only path that sets False exits
        ' the function directly.
        Return fncCSV_Write_Item
    End Function

End Class
