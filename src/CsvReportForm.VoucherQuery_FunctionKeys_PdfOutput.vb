' Builds the SQL for per-store, per-register sales and deposit totals from MUTND, and dispatches
' the range form's function keys to settings, close, preview, direct print, PDF or CSV output.
' Every output key first calls fnc実行条件チェック, then subプリント実行処理, and only continues when mdecRec_Cnt
' is above zero. gintPrintType is set just before each mFrmRptPrint dialog is created, and
' gintRbnFlag2 is refreshed from the radio buttons on every key press. The PDF key also needs
' subPDFFile_Out to return 0 before the report dialog opens.
Partial Public Class CsvReportForm
    Inherits System.Windows.Forms.Form

    '===========================================================================
    '   内容　：　売上・得意先：データ取得
    '   引数　：　なし
    '   戻値　：　SQL
    '===========================================================================
    Private Function FncUriage_Data_Get_UA_MUTND() As String
        ' The query is four SELECTs over MUTND joined by UNION ALL, each with the same column list
        ' so the union lines up. Each branch adds the same extra filters after FncSql_Where_Set,
        ' so a column change must be made in all four and in both gblnDailyTabulation variants.
        Dim strSQL As String
        strSQL = ""
        strSQL = strSQL & " SELECT  "

        If gblnDailyTabulation Then
            ' Only in daily mode does GSDATE lead the list, and it carries its own trailing comma
            ' because the GTENPO line below starts without one.
            strSQL = strSQL & "       Coalesce(A.S_DATE   ,0) AS GSDATE  , "
        End If

        strSQL = strSQL & "       Coalesce(A.TENPO   ,0)      AS GTENPO "
        strSQL = strSQL & "      ,Coalesce(A.REGNO   ,0)      AS GREGNO "
        strSQL = strSQL & "      ,Coalesce(A.TEN_CD  ,0)      AS GDKUBN "
        strSQL = strSQL & "      ,SUM(Coalesce(A.GIFT_CNT,0)) AS KAI "
        strSQL = strSQL & "      ,SUM(Coalesce(A.AMOUNT,0))   AS KIN "
        ' HOSEI, TYOUSEI, TYPE and DATA1 are constants in this branch but are kept so the column
        ' count matches the other three branches.
        strSQL = strSQL & "      ,0                           AS HOSEI "
        strSQL = strSQL & "      ,0                           AS TYOUSEI "
        strSQL = strSQL & "      ,2                           AS TYPE "
        strSQL = strSQL & "      ,0                           AS DATA1 "
        '   必要数字項目
        strSQL = strSQL & " FROM  MUTND A "
        ' The AND conditions below are appended straight after this output, so it has to end
        ' inside a WHERE clause for the SQL to be valid.
        strSQL = strSQL & FncSql_Where_Set()

        strSQL = strSQL & "  AND A.DELFLG IN ( 0,1 )"
        ' The first branch takes only TEN_CD 1 and sums AMOUNT into KIN, with no correction or
        ' adjustment.
        strSQL = strSQL & " AND A.TEN_CD = 1 "

        If gblnDailyTabulation Then
            ' GROUP BY has to list exactly the non-aggregated columns, so S_DATE appears here only
            ' when GSDATE was selected.
            strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO ,  A.TEN_CD "
        Else
            strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO ,  A.TEN_CD "
        End If
        strSQL = strSQL & " UNION ALL "
        strSQL = strSQL & " SELECT  "

        If gblnDailyTabulation Then
            strSQL = strSQL & "       Coalesce(A.S_DATE   ,0) AS GSDATE  , "
        End If

        strSQL = strSQL & "       Coalesce(A.TENPO   ,0)      AS GTENPO "
        strSQL = strSQL & "      ,Coalesce(A.REGNO   ,0)      AS GREGNO "
        strSQL = strSQL & "      ,Coalesce(A.TEN_CD  ,0)      AS GDKUBN "
        strSQL = strSQL & "      ,SUM(Coalesce(A.GIFT_CNT,0)) AS KAI "
        strSQL = strSQL & "      ,SUM(Coalesce(A.DEPOSIT,0))  AS KIN "
        strSQL = strSQL & "      ,0                           AS HOSEI "
        ' For TEN_CD 2-20 with ALLOW_CHANGE 2, KIN is the deposit total and TYOUSEI is deposit
        ' minus amount; for example DEPOSIT 1000 and AMOUNT 800 give KIN 1000 and TYOUSEI 200.
        strSQL = strSQL & "      ,SUM(Coalesce(A.DEPOSIT,0))  "
        strSQL = strSQL & "      -SUM(Coalesce(A.AMOUNT,0))   AS TYOUSEI "
        strSQL = strSQL & "      ,2                           AS TYPE "
        strSQL = strSQL & "      ,0                           AS DATA1 "
        strSQL = strSQL & " FROM  MUTND A "
        strSQL = strSQL & FncSql_Where_Set()

        strSQL = strSQL & "  AND A.DELFLG IN ( 0,1 )"
        strSQL = strSQL & " AND A.TEN_CD BETWEEN 2 AND 20 "
        strSQL = strSQL & " AND A.ALLOW_CHANGE = 2 "

        If gblnDailyTabulation Then
            strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO ,  A.TEN_CD "
        Else
            strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO ,  A.TEN_CD "
        End If

        strSQL = strSQL & " UNION ALL "
        strSQL = strSQL & " SELECT  "

        If gblnDailyTabulation Then
            strSQL = strSQL & "       Coalesce(A.S_DATE   ,0) AS GSDATE  , "
        End If

        strSQL = strSQL & "       Coalesce(A.TENPO   ,0)      AS GTENPO "
        strSQL = strSQL & "      ,Coalesce(A.REGNO   ,0)      AS GREGNO "
        strSQL = strSQL & "      ,Coalesce(A.TEN_CD  ,0)      AS GDKUBN "
        strSQL = strSQL & "      ,SUM(Coalesce(A.GIFT_CNT,0)) AS KAI "
        strSQL = strSQL & "      ,SUM(Coalesce(A.DEPOSIT,0))  AS KIN "
        ' With ALLOW_CHANGE 1, HOSEI is the negated CHANGE total; for example CHANGE totalling 150
        ' gives HOSEI -150 beside KIN from DEPOSIT.
        strSQL = strSQL & "      ,SUM(Coalesce(A.CHANGE,0)) * -1 AS HOSEI "
        strSQL = strSQL & "      ,0                           AS TYOUSEI "
        strSQL = strSQL & "      ,2                           AS TYPE "
        strSQL = strSQL & "      ,0                           AS DATA1 "
        strSQL = strSQL & " FROM  MUTND A "
        strSQL = strSQL & FncSql_Where_Set()

        strSQL = strSQL & "  AND A.DELFLG IN ( 0,1 )"
        strSQL = strSQL & " AND A.TEN_CD BETWEEN 2 AND 20 "
        strSQL = strSQL & " AND A.ALLOW_CHANGE = 1 "

        If gblnDailyTabulation Then
            strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO ,  A.TEN_CD "
        Else
            strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO ,  A.TEN_CD "
        End If

        strSQL = strSQL & " UNION ALL "
        strSQL = strSQL & " SELECT  "

        If gblnDailyTabulation Then
            strSQL = strSQL & "       Coalesce(A.S_DATE   ,0) AS GSDATE  , "
        End If

        strSQL = strSQL & "       Coalesce(A.TENPO   ,0)      AS GTENPO "
        strSQL = strSQL & "      ,Coalesce(A.REGNO   ,0)      AS GREGNO "
        strSQL = strSQL & "      ,Coalesce(A.TEN_CD  ,0)      AS GDKUBN "
        strSQL = strSQL & "      ,SUM(Coalesce(A.GIFT_CNT,0)) AS KAI "
        ' With ALLOW_CHANGE 0, the branch reverts to AMOUNT for KIN, like the TEN_CD 1 branch.
        strSQL = strSQL & "      ,SUM(Coalesce(A.AMOUNT,0))   AS KIN "
        strSQL = strSQL & "      ,0                           AS HOSEI "
        strSQL = strSQL & "      ,0                           AS TYOUSEI "
        strSQL = strSQL & "      ,2                           AS TYPE "
        strSQL = strSQL & "      ,0                           AS DATA1 "
        strSQL = strSQL & " FROM  MUTND A "
        strSQL = strSQL & FncSql_Where_Set()

        strSQL = strSQL & "  AND A.DELFLG IN ( 0,1 )"
        strSQL = strSQL & " AND A.TEN_CD BETWEEN 2 AND 20 "
        ' Rows whose TEN_CD is outside 1-20, or within 2-20 with ALLOW_CHANGE other than 0, 1 or
        ' 2, match no branch and are not counted.
        strSQL = strSQL & " AND A.ALLOW_CHANGE = 0 "

        If gblnDailyTabulation Then
            strSQL = strSQL & " GROUP BY A.S_DATE , A.TENPO , A.REGNO ,  A.TEN_CD "
        Else
            strSQL = strSQL & " GROUP BY A.TENPO , A.REGNO ,  A.TEN_CD "
        End If

        ' The function only returns the text; running it is left to the caller.
        FncUriage_Data_Get_UA_MUTND = strSQL
    End Function



    ''' <summary>
    ''' e is the function key number from the key panel: 17 opens settings, 1 closes, 5 previews,
    ''' 6 prints directly, 7 writes PDF, 8 writes CSV. Other values only run the panel reset and
    ''' radio read above.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        Dim clsFrmSetting As FrmH2162KC_設定
        Dim clsFrmPrint As mFrmRptPrint
        Dim clsFrmPreview As mFrmRptPrint
        Dim clsFrmPDF As mFrmRptPrint

        Dim intCNT As Integer


        ' Every key press first clears the progress bar and message on the range form's panel, so
        ' a previous run's status never remains.
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            ' gintRbnFlag2 becomes 1-6 from the first checked button rbn2_1 to rbn2_6, for example
            ' 3 when rbn2_3 is checked, and stays 0 when none is.
            gintRbnFlag2 = 0
            If gFrmプリント範囲.rbn2_1.Checked = True Then
                gintRbnFlag2 = 1
            ElseIf gFrmプリント範囲.rbn2_2.Checked = True Then
                gintRbnFlag2 = 2
            ElseIf gFrmプリント範囲.rbn2_3.Checked = True Then
                gintRbnFlag2 = 3
            ElseIf gFrmプリント範囲.rbn2_4.Checked = True Then
                gintRbnFlag2 = 4
            ElseIf gFrmプリント範囲.rbn2_5.Checked = True Then
                gintRbnFlag2 = 5
            ElseIf gFrmプリント範囲.rbn2_6.Checked = True Then
                gintRbnFlag2 = 6
            End If

            Select Case e
                Case C_F設定
                    '印刷設定
                    clsFrmSetting = New FrmH2162KC_設定
                    ' The settings dialog is modal, and the panel is redrawn with mode 1 only
                    ' after it closes.
                    clsFrmSetting.ShowDialog()
                    clsFrmSetting = Nothing
                    .CntFP.cntsubFP_Disp(1)
                Case C_F終了      ' 終了処理
                    ' The staff value is copied off the range form before both forms close.
                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()
                Case C_F印刷 'プレビュー

                    If fnc実行条件チェック(e) = True Then
                        Call subプリント実行処理()

                        ' subプリント実行処理 runs first, and a zero mdecRec_Cnt afterwards means no
                        ' dialog is shown.
                        If mdecRec_Cnt > 0 Then
                            'プリントデータを出力
                            gintPrintType = 1
                            clsFrmPrint = New mFrmRptPrint
                            clsFrmPrint.ShowDialog()
                            clsFrmPrint = Nothing
                        End If

                    End If

                Case C_F即印刷 '即印字
                    If fnc実行条件チェック(e) = True Then
                        Call subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            ' Message 24 is shown before the modal dialog and message 25 after it;
                            ' Refresh paints each message at once so it is visible while the
                            ' dialog blocks.
                            If gobjCommDB.FncGET_MSG(24, 24) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                            End If
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            gFrmプリント範囲.CntFP.Refresh()
                            'プレビューデータを出力
                            gintPrintType = 2
                            clsFrmPreview = New mFrmRptPrint
                            clsFrmPreview.ShowDialog()
                            clsFrmPreview = Nothing
                            If gobjCommDB.FncGET_MSG(25, 25) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                            End If
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            gFrmプリント範囲.CntFP.Refresh()
                        End If
                    End If
                Case C_FＰＤＦ 'ＰＤＦ書出し

                    If fnc実行条件チェック(e) = True Then
                        Call subプリント実行処理()

                        If mdecRec_Cnt > 0 Then
                            'ＰＤＦ出力開始メッセージ
                            If gobjCommDB.FncGET_MSG(28, 28) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                            End If
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ' The save step returns 0 for success, and any other status skips the
                            ' PDF dialog after its own message was already shown.
                            intCNT = subPDFFile_Out()
                            If intCNT = 0 Then
                                'ＰＤＦ書出し
                                gintPrintType = 3
                                clsFrmPDF = New mFrmRptPrint
                                clsFrmPDF.ShowDialog()
                                clsFrmPDF = Nothing
                            End If
                        Else
                            ' With no records the message line is cleared, so the start message
                            ' set above never lingers.
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)

                        End If
                    End If

                Case C_FＣＳＶ ' ＣＳＶ書出し

                    If fnc実行条件チェック(e) = True Then


                        Call subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            'ＣＳＶ出力処理
                            subＣＳＶ書出処理()
                        Else
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If

                    End If

            End Select
        End With

        '       データリセット
        e = 0
    End Sub


    ''' <summary>
    ''' Checks run in order, and the first failure shows a message and returns False. The order is
    ''' the range form's error flag, then none of chk1_1 to chk1_3 checked, then chk2_1 checked for
    ''' anything but CSV (C_FＣＳＶ).
    ''' </summary>
    Private Function fnc実行条件チェック(ByVal e As Integer) As Boolean
        Dim blnChek As Boolean
        blnChek = True

        With gFrmプリント範囲
            ' All three failures fetch message 17; the third replaces the fetched text with a
            ' fixed sentence, but only when that fetch succeeds.
            If .mblnERR_On = True Then
                If gobjCommDB.FncGET_MSG(17, 17) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                .CntFP.cntsubFP_Disp(5)
                blnChek = False
                fnc実行条件チェック = blnChek
                Exit Function
            ' At least one of chk1_1, chk1_2 and chk1_3 must be checked.
            ElseIf .chk1_1.Checked = False And _
                                    .chk1_2.Checked = False And _
                                    .chk1_3.Checked = False Then
                If gobjCommDB.FncGET_MSG(17, 17) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                .CntFP.cntsubFP_Disp(5)
                blnChek = False
                fnc実行条件チェック = blnChek
                Exit Function
            ' chk2_1 is accepted only together with the CSV key, so with it checked preview, print
            ' and PDF all stop here.
            ElseIf .chk2_1.Checked = True And e <> C_FＣＳＶ Then
                If gobjCommDB.FncGET_MSG(17, 17) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = "ＣＳＶ出力以外でＣＳＶ出力単位のチェックが入っています。"
                End If
                .CntFP.cntsubFP_Disp(5)
                blnChek = False
                fnc実行条件チェック = blnChek
                Exit Function
            End If
        End With
        fnc実行条件チェック = blnChek
    End Function

    Private Function subPDFFile_Out() As Integer
        Dim strfilenm As String
        Dim intRTN As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        ' The fields set above are this routine's inputs, and the chosen name and status are read
        ' back from the same object afterwards.
        gobjCommDB.pfcCSV_Write_Main()
        '       中止されていた場合
        strfilenm = gobjCommDB.mstrCSV_Write_File_Name
        intRTN = gobjCommDB.mintCSV_Write_Status
        ' The status maps to message 29 for 0, 21 for 1, 23 for 2 and 20 for any other value; only
        ' 0 lets the caller continue.
        If intRTN = 0 Then
            If gobjCommDB.FncGET_MSG(29, 29) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ElseIf intRTN = 1 Then

            If gobjCommDB.FncGET_MSG(21, 21) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ElseIf intRTN = 2 Then
            If gobjCommDB.FncGET_MSG(23, 23) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        Else
            If gobjCommDB.FncGET_MSG(20, 20) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End If


        subPDFFile_Out = intRTN
    End Function

    ''' <summary>
    ''' Every member is a String, so a new instance holds Nothing in each field until it is
    ''' assigned.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure

End Class
