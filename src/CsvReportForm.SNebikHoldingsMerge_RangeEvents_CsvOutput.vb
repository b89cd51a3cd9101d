' Accumulates source rows into the summary table gdtbMain and writes the result out as CSV.
' subRowMainSN_Syori and subRowMainUA_Syori each post one source row to up to three summary rows
' (per register, per store, all stores), keyed by an optional date plus store and register;
' subdtbDataUA_To_dtbMain_Syori feeds the latter from gdtbWorkA. Each level finds or creates its
' row by primary key and hands it to subMainSN_Update or subMainUA_Update to add counts and
' amounts. The shared gItemData carries the key between levels and is overwritten as it goes, so
' the three levels must run in that order. The CSV path asks gobjCommDB for a destination, writes
' a header line and the items, and shows each outcome through the form's message display.
Option Strict Off
Option Explicit On

Partial Public Class CsvReportForm
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------
    '   機能      : メイン処理を行う
    '   返り      : True=終了,False=条件再入力
    '   機能説明  : メイン処理を行う為の描画条件のチェックを行う
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub subRowMainSN_Syori(ByVal dROW As DataRow)
        ' The key array must match gdtbMain's primary key column by column: three parts (date,
        ' store, register) in daily tabulation, otherwise two (store, register), or Rows.Find will
        ' not match.
        Dim vntList() As Object
        Dim RowM As DataRow

        If gblnDailyTabulation Then
            ReDim vntList(2)
        Else
            ReDim vntList(1)
        End If

        If gblnDailyTabulation Then
            gItemData.intSdate = CInt(dROW.Item("GSDATE"))
        End If
        ' The store and register are copied into the shared gItemData because the later levels
        ' overwrite them with 9999 and 99999; the original values survive only in dROW.
        gItemData.intTENPO = CInt(dROW.Item("GTENPO"))
        gItemData.intRegno = CInt(dROW.Item("GREGNO"))

        '伝票処理
        If gblnItemRegno Then
            ' Register 8888 rows are left out of the per-register level but still reach the
            ' per-store and all-store totals below.
            If gItemData.intRegno <> 8888 Then
                If gblnDailyTabulation Then
                    vntList(0) = gItemData.intSdate
                    vntList(1) = gItemData.intTENPO
                    vntList(2) = gItemData.intRegno
                Else
                    vntList(0) = gItemData.intTENPO
                    vntList(1) = gItemData.intRegno
                End If
                ' On a miss a new row is filled with the key and updated before it is added. The
                ' update reads each counter with CDec, which throws on DBNull, so gdtbMain's
                ' counter columns must already hold a number, for example from a column default.
                RowM = gdtbMain.Rows.Find(vntList)
                If RowM Is Nothing Then
                    RowM = gdtbMain.NewRow
                    If gblnDailyTabulation Then
                        RowM.Item("SDATE") = gItemData.intSdate
                    End If
                    RowM.Item("TENPO") = gItemData.intTENPO
                    RowM.Item("REGNO") = gItemData.intRegno

                    'クリア
                    Call subMainSN_Update(dROW, RowM)
                    ' Adding only after the update means a row whose update throws never enters
                    ' the table.
                    gdtbMain.Rows.Add(RowM)
                Else
                    Call subMainSN_Update(dROW, RowM)
                End If
            End If
        End If

        ' The per-store level reuses the same store but forces register 9999. After this,
        ' gItemData.intRegno no longer holds the source register.
        If gblnItemTenpo Then
            gItemData.intRegno = 9999
            If gblnDailyTabulation Then
                vntList(0) = gItemData.intSdate
                vntList(1) = gItemData.intTENPO
                vntList(2) = gItemData.intRegno
            Else
                vntList(0) = gItemData.intTENPO
                vntList(1) = gItemData.intRegno
            End If
            RowM = gdtbMain.Rows.Find(vntList)
            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow
                If gblnDailyTabulation Then
                    RowM.Item("SDATE") = gItemData.intSdate
                End If
                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                'クリア
                Call subMainSN_Update(dROW, RowM)
                gdtbMain.Rows.Add(RowM)
            Else
                Call subMainSN_Update(dROW, RowM)
            End If
        End If

        ' The all-store level forces store 99999 and register 9999, so every source row in the
        ' same date (or every row, when not daily) lands on one total row.
        If gblnAllTenpo Then
            gItemData.intTENPO = 99999
            gItemData.intRegno = 9999
            If gblnDailyTabulation Then
                vntList(0) = gItemData.intSdate
                vntList(1) = gItemData.intTENPO
                vntList(2) = gItemData.intRegno
            Else
                vntList(0) = gItemData.intTENPO
                vntList(1) = gItemData.intRegno
            End If
            RowM = gdtbMain.Rows.Find(vntList)
            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow
                If gblnDailyTabulation Then
                    RowM.Item("SDATE") = gItemData.intSdate
                End If
                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                'クリア
                Call subMainSN_Update(dROW, RowM)
                gdtbMain.Rows.Add(RowM)
            Else
                Call subMainSN_Update(dROW, RowM)
            End If
        End If

    End Sub


    ''' <summary>
    ''' GDATA5 picks the bucket (1, 2, 3, 4, 5 as the S columns, 7, 8, 9); any other value, such as
    ''' 6, changes nothing. RowM is changed in place and never reassigned.
    ''' </summary>
    Private Sub subMainSN_Update(ByVal dROW As DataRow, ByRef RowM As DataRow)
        '===
        '取得データのセット
        '===
        Dim intKubun As Integer = CInt(dROW.Item("GKUBN"))          '1...売上
        '2...戻り
        '3...値増
        '4...値引
        '5...更新
        '11...サービス品売上
        '99...予備
        Select Case CInt(dROW.Item("GDATA5"))
            Case 1
                ' Kinds 2 and 11 lower the count and every other kind raises it. The amount below
                ' is added only for kinds 1 and 2, so any sign comes from DATA6 itself: GDATA5=3,
                ' GKUBN=2, DATA6=-500 gives URI_SNEBIK_3_KAI minus 1 and URI_SNEBIK_3_KIN plus
                ' -500, while GKUBN=11 lowers the count and leaves the amount alone.
                If intKubun = 2 Or intKubun = 11 Then
                    RowM.Item("URI_SNEBIK_1_KAI") = CDec(RowM.Item("URI_SNEBIK_1_KAI")) - 1
                Else
                    RowM.Item("URI_SNEBIK_1_KAI") = CDec(RowM.Item("URI_SNEBIK_1_KAI")) + 1
                End If
                If intKubun = 1 Or intKubun = 2 Then
                    RowM.Item("URI_SNEBIK_1_KIN") = CDec(RowM.Item("URI_SNEBIK_1_KIN")) + CDec(dROW.Item("DATA6"))
                End If
            Case 2
                If intKubun = 2 Or intKubun = 11 Then
                    RowM.Item("URI_SNEBIK_2_KAI") = CDec(RowM.Item("URI_SNEBIK_2_KAI")) - 1
                Else
                    RowM.Item("URI_SNEBIK_2_KAI") = CDec(RowM.Item("URI_SNEBIK_2_KAI")) + 1
                End If
                If intKubun = 1 Or intKubun = 2 Then
                    RowM.Item("URI_SNEBIK_2_KIN") = CDec(RowM.Item("URI_SNEBIK_2_KIN")) + CDec(dROW.Item("DATA6"))
                End If
            Case 3
                If intKubun = 2 Or intKubun = 11 Then
                    RowM.Item("URI_SNEBIK_3_KAI") = CDec(RowM.Item("URI_SNEBIK_3_KAI")) - 1
                Else
                    RowM.Item("URI_SNEBIK_3_KAI") = CDec(RowM.Item("URI_SNEBIK_3_KAI")) + 1
                End If
                If intKubun = 1 Or intKubun = 2 Then
                    RowM.Item("URI_SNEBIK_3_KIN") = CDec(RowM.Item("URI_SNEBIK_3_KIN")) + CDec(dROW.Item("DATA6"))
                End If
            Case 4
                If intKubun = 2 Or intKubun = 11 Then
                    RowM.Item("URI_SNEBIK_4_KAI") = CDec(RowM.Item("URI_SNEBIK_4_KAI")) - 1
                Else
                    RowM.Item("URI_SNEBIK_4_KAI") = CDec(RowM.Item("URI_SNEBIK_4_KAI")) + 1
                End If
                If intKubun = 1 Or intKubun = 2 Then
                    RowM.Item("URI_SNEBIK_4_KIN") = CDec(RowM.Item("URI_SNEBIK_4_KIN")) + CDec(dROW.Item("DATA6"))
                End If
            Case 5
                If intKubun = 2 Or intKubun = 11 Then
                    RowM.Item("URI_SNEBIK_S_KAI") = CDec(RowM.Item("URI_SNEBIK_S_KAI")) - 1
                Else
                    RowM.Item("URI_SNEBIK_S_KAI") = CDec(RowM.Item("URI_SNEBIK_S_KAI")) + 1
                End If
                If intKubun = 1 Or intKubun = 2 Then
                    RowM.Item("URI_SNEBIK_S_KIN") = CDec(RowM.Item("URI_SNEBIK_S_KIN")) + CDec(dROW.Item("DATA6"))
                End If
            Case 7
                If intKubun = 2 Or intKubun = 11 Then
                    RowM.Item("URI_SNEBIK_7_KAI") = CDec(RowM.Item("URI_SNEBIK_7_KAI")) - 1
                Else
                    RowM.Item("URI_SNEBIK_7_KAI") = CDec(RowM.Item("URI_SNEBIK_7_KAI")) + 1
                End If
                If intKubun = 1 Or intKubun = 2 Then
                    RowM.Item("URI_SNEBIK_7_KIN") = CDec(RowM.Item("URI_SNEBIK_7_KIN")) + CDec(dROW.Item("DATA6"))
                End If
            Case 8
                If intKubun = 2 Or intKubun = 11 Then
                    RowM.Item("URI_SNEBIK_8_KAI") = CDec(RowM.Item("URI_SNEBIK_8_KAI")) - 1
                Else
                    RowM.Item("URI_SNEBIK_8_KAI") = CDec(RowM.Item("URI_SNEBIK_8_KAI")) + 1
                End If
                If intKubun = 1 Or intKubun = 2 Then
                    RowM.Item("URI_SNEBIK_8_KIN") = CDec(RowM.Item("URI_SNEBIK_8_KIN")) + CDec(dROW.Item("DATA6"))
                End If
            Case 9
                If intKubun = 2 Or intKubun = 11 Then
                    RowM.Item("URI_SNEBIK_9_KAI") = CDec(RowM.Item("URI_SNEBIK_9_KAI")) - 1
                Else
                    RowM.Item("URI_SNEBIK_9_KAI") = CDec(RowM.Item("URI_SNEBIK_9_KAI")) + 1
                End If
                If intKubun = 1 Or intKubun = 2 Then
                    RowM.Item("URI_SNEBIK_9_KIN") = CDec(RowM.Item("URI_SNEBIK_9_KIN")) + CDec(dROW.Item("DATA6"))
                End If
        End Select
    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : ＤＴに範囲データ故障者テーブルにデータを取得する
    '   返り      :
    '   機能説明  :
    '   　　      :
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub subdtbDataUA_To_dtbMain_Syori()
        Dim intCount As Integer
        Dim intRow As Integer

        ' The count is read once, so the loop visits the rows present at the start in index order.
        intCount = gdtbWorkA.Rows.Count

        For intRow = 0 To intCount - 1
            '拡売処理
            Call subRowMainUA_Syori(gdtbWorkA.Rows(intRow))
        Next

    End Sub


    Private Sub subRowMainUA_Syori(ByVal dROW As DataRow)
        Dim vntList() As Object
        Dim RowM As DataRow

        If gblnDailyTabulation Then
            ReDim vntList(2)
        Else
            ReDim vntList(1)
        End If

        If gblnDailyTabulation Then
            gItemData.intSdate = CInt(dROW.Item("GSDATE"))
        End If
        gItemData.intTENPO = CInt(dROW.Item("GTENPO"))
        gItemData.intRegno = CInt(dROW.Item("GREGNO"))
        ' The data kind is kept in gItemData rather than passed along, because subMainUA_Update
        ' reads it from there; it must be set here before any update call.
        gItemData.intDkubn = CInt(dROW.Item("GDKUBN"))     'データ区分

        '拡売処理
        If gblnItemRegno Then
            ' As on the sales side, register 8888 is skipped only at the per-register level.
            If gItemData.intRegno <> 8888 Then
                If gblnDailyTabulation Then
                    vntList(0) = gItemData.intSdate
                    vntList(1) = gItemData.intTENPO
                    vntList(2) = gItemData.intRegno
                Else
                    vntList(0) = gItemData.intTENPO
                    vntList(1) = gItemData.intRegno
                End If
                RowM = gdtbMain.Rows.Find(vntList)
                If RowM Is Nothing Then
                    RowM = gdtbMain.NewRow
                    If gblnDailyTabulation Then
                        RowM.Item("SDATE") = gItemData.intSdate
                    End If
                    RowM.Item("TENPO") = gItemData.intTENPO
                    RowM.Item("REGNO") = gItemData.intRegno

                    'クリア
                    Call subMainUA_Update(dROW, RowM)
                    ' New rows get their first values before being added, so the counter columns
                    ' must already be numeric (CDec on DBNull throws).
                    gdtbMain.Rows.Add(RowM)
                Else
                    'クリア
                    Call subMainUA_Update(dROW, RowM)
                End If
            End If
        End If

        ' From here gItemData.intRegno is 9999, and the all-store level below also replaces the
        ' store, so these blocks cannot be reordered.
        If gblnItemTenpo Then
            gItemData.intRegno = 9999
            If gblnDailyTabulation Then
                vntList(0) = gItemData.intSdate
                vntList(1) = gItemData.intTENPO
                vntList(2) = gItemData.intRegno
            Else
                vntList(0) = gItemData.intTENPO
                vntList(1) = gItemData.intRegno
            End If
            RowM = gdtbMain.Rows.Find(vntList)
            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow
                If gblnDailyTabulation Then
                    RowM.Item("SDATE") = gItemData.intSdate
                End If
                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                'クリア
                Call subMainUA_Update(dROW, RowM)
                gdtbMain.Rows.Add(RowM)
            Else
                'クリア
                Call subMainUA_Update(dROW, RowM)
            End If
        End If

        If gblnAllTenpo Then
            gItemData.intTENPO = 99999
            gItemData.intRegno = 9999
            If gblnDailyTabulation Then
                vntList(0) = gItemData.intSdate
                vntList(1) = gItemData.intTENPO
                vntList(2) = gItemData.intRegno
            Else
                vntList(0) = gItemData.intTENPO
                vntList(1) = gItemData.intRegno
            End If
            RowM = gdtbMain.Rows.Find(vntList)
            If RowM Is Nothing Then
                RowM = gdtbMain.NewRow
                If gblnDailyTabulation Then
                    RowM.Item("SDATE") = gItemData.intSdate
                End If
                RowM.Item("TENPO") = gItemData.intTENPO
                RowM.Item("REGNO") = gItemData.intRegno

                'クリア
                Call subMainUA_Update(dROW, RowM)
                gdtbMain.Rows.Add(RowM)
            Else
                'クリア
                Call subMainUA_Update(dROW, RowM)
            End If
        End If

    End Sub


    '-------------------------------------------------------------------------------
    '   機能      : 拡売テーブルの判定
    '   返り      :
    '   機能説明  : 
    '   　　      :
    '   備考      :
    '-------------------------------------------------------------------------------
    Private Sub subMainUA_Update(ByVal dROW As DataRow, ByRef RowM As DataRow)
        ' Column names are built from these parts and the data kind. Format with "0" adds no
        ' padding: kind 7 gives TENA_7_KAI and TENA_7_KIN, kind 12 gives TENA_12_KAI. Any gdtbMain
        ' column built this way must exist for every kind from 1 to 20 or Item throws.
        Const CstrNAME_KIN As String = "TENA_"
        Const CstrNAME_KAI As String = "_KAI"
        Const CstrNAME_KIN2 As String = "_KIN"

        Dim strNAME_KAI As String       '拡売回数名称
        Dim strNAME_KIN As String       '拡売金額名称


        ' Kinds outside 1 to 20 skip both selects and only touch TENA_CYOSEI_KIN at the end.
        Select Case gItemData.intDkubn  'データ区分
            Case 1 To 20
                'データ区分が１は"拡売弁別"
                strNAME_KAI = CstrNAME_KIN & Format(gItemData.intDkubn, "0") & CstrNAME_KAI
                strNAME_KIN = CstrNAME_KIN & Format(gItemData.intDkubn, "0") & CstrNAME_KIN2

                '拡売回数加算
                RowM.Item(strNAME_KAI) = CDec(RowM.Item(strNAME_KAI)) + CInt(dROW.Item("KAI"))
                '拡売金額
                If gItemData.intDkubn = 1 And CInt(dROW.Item("TYPE")) = 1 Then
                    '拡売額（３桁まるめ後）を加算
                    RowM.Item(strNAME_KIN) = CDec(RowM.Item(strNAME_KIN)) + CDec(dROW.Item("DATA1"))
                Else
                    ' For kind 1 with TYPE 1 the amount comes from DATA1; in all other cases it
                    ' comes from KIN.
                    RowM.Item(strNAME_KIN) = CDec(RowM.Item(strNAME_KIN)) + CDec(dROW.Item("KIN"))
                End If
        End Select

        ' The second pass moves amounts between totals after the per-kind columns are updated.
        ' Kind 1 with TYPE 2 adds KIN to MAEUKE_KIN as well as to TENA_1_KIN above.
        Select Case gItemData.intDkubn  '1:前受値引、2-20:拡売
            Case 1
                '---前受値引処理---'
                If CInt(dROW.Item("TYPE")) = 2 Then
                    RowM.Item("MAEUKE_KIN") = CDec(RowM.Item("MAEUKE_KIN")) + CDec(dROW.Item("KIN"))
                End If

            Case 2 To 20
                ' A nonzero HOSEI on kinds 2 to 20 is taken back out of the kind 1 total and, by
                ' TYPE, out of TENO_1_KIN or MAEUKE_KIN. Example: kind 3, TYPE 1, KIN 800, HOSEI
                ' 100 adds 800 to TENA_3_KIN and subtracts 100 from both TENA_1_KIN and
                ' TENO_1_KIN.
                If CDec(dROW.Item("HOSEI")) <> 0D Then     '補正金額がある場合

                    '---拡売処理---'
                    RowM.Item("TENA_1_KIN") = CDec(RowM.Item("TENA_1_KIN")) - CDec(dROW.Item("HOSEI"))

                    ' TYPE values other than 1 and 2 change only TENA_1_KIN here.
                    Select Case CInt(dROW.Item("TYPE"))
                        Case 1
                            '伝票金額
                            RowM.Item("TENO_1_KIN") = CDec(RowM.Item("TENO_1_KIN")) - CDec(dROW.Item("HOSEI"))
                        Case 2
                            '前受処理。
                            RowM.Item("MAEUKE_KIN") = CDec(RowM.Item("MAEUKE_KIN")) - CDec(dROW.Item("HOSEI"))
                    End Select
                End If
        End Select

        ' TYOUSEI is added for every row whatever its data kind, including kinds outside 1 to 20.
        RowM.Item("TENA_CYOSEI_KIN") = CDec(RowM.Item("TENA_CYOSEI_KIN")) + CDec(dROW.Item("TYOUSEI"))

    End Sub


    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
    End Sub
    Private Sub gFrmプリント範囲_ShownGo()

        '初期表示店舗が99999の場合、スキップ
        If gintIni処理店舗 = 99999 Then
            ' 99999 is the same store value the summary uses for the all-store row; in that case
            ' the focus settings below are not applied.
            Exit Sub
        End If
        '年月Fromにフォーカスセット
        gFrmプリント範囲.gudt項目Data(C_店舗).mintToTxtFlag = 0
        ' Clearing the store item's flag before selecting the From text lets typing replace the
        ' year-month at once.
        gFrmプリント範囲.txt年月From.SelectAll()
    End Sub
    Public Sub gFrmプリント範囲_Disp_New_Go()

    End Sub

    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
    End Sub
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        ' The handler can run while the form reference is unset, so it returns quietly instead of
        ' touching a missing form.
        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If

        With gFrmプリント範囲
            ' Losing focus resets the cancel check, so a later check starts from False.
            .mblnChk_Cancel = False
        End With
    End Sub

    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)

    End Sub

    '-------------------------------------------------------------------------------
    '   機能      : ＣＳＶ書出し処理
    '   返り      : なし
    '   機能説明  : 
    '   　　      : 
    '   備考      : 
    '-------------------------------------------------------------------------------
    Private Sub subＣＳＶ書出処理()

        Dim strCSV_Write_File_Name As String    'ＣＳＶ出力ファイル名称
        Dim intCSV_Write_Status As Integer      'ＣＳＶ出力状態


        'メッセージ
        With gobjCommDB
            ' The message text is set only if the lookup succeeds; otherwise the display call
            ' below shows whatever text was there before.
            If .FncGET_MSG(26, 26) Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ' Full-width and half-width spaces are stripped from the header title before use. With a
        ' title of "日 報" and program ID P1, the dialog title is "日報ＣＳＶ書出し" and the suggested file
        ' name is "日報_P1.csv".
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' A setting of 1 starts from the folder last written to, which the success branch below
        ' records; any other value uses the configured default folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        ' This call fills mstrCSV_Write_File_Name and mintCSV_Write_Status, which are read only
        ' after it returns.
        gobjCommDB.pfcCSV_Write_Main()


        '出力パスを保存
        strCSV_Write_File_Name = gobjCommDB.mstrCSV_Write_File_Name
        intCSV_Write_Status = gobjCommDB.mintCSV_Write_Status

        ' Every branch ends by redisplaying through cntsubFP_Disp(5). If a message lookup fails,
        ' the text from the start of this routine stays on screen.
        Select Case intCSV_Write_Status
            Case 0 'ファイル出力
                ' AndAlso stops the item write when the header write fails. The last-used path is
                ' saved only when both the header and the items succeed, so a failed run does not
                ' change the next starting folder.
                If fncCSV_Write_Head() AndAlso _
                fncCSV_Write_Item() Then
                    'メッセージ
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With

                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                    '出力パスを保存
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If

            Case 1 'ファイル無し
                'メッセージ
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With

            Case 2 'キャンセル
                'メッセージ
                With gobjCommDB
                    If .FncGET_MSG(22, 22) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With

            ' Any status other than 0, 1 or 2 is handled as an error.
            Case Else   'エラー
                'メッセージ
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select

    End Sub

    ''' <summary>
    ''' Returns True only when both the header line and the title row are written. A failed header
    ''' write shows a message box; a failed title row returns False without a message here.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean

        Dim strHEAD_WRITE As String = ""    'ヘッダー

        ' The period label follows gintRbnFlag2 from 1 to 6. For example, 3 with title "日 報" and
        ' ID P1 gives "日報(月次)(P1)" followed by CRLF. Any other value leaves the header empty, and
        ' that empty string is still passed to the write call.
        Select Case gintRbnFlag2
            Case 1
                strHEAD_WRITE = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & _
                                "(日次)(" & gstrPGMID & ")" & vbCrLf

            Case 2
                strHEAD_WRITE = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & _
                                "(週)(" & gstrPGMID & ")" & vbCrLf

            Case 3
                strHEAD_WRITE = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & _
                                "(月次)(" & gstrPGMID & ")" & vbCrLf

            Case 4
                strHEAD_WRITE = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & _
                                "(4半期)(" & gstrPGMID & ")" & vbCrLf

            Case 5
                strHEAD_WRITE = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & _
                                "(年次)(" & gstrPGMID & ")" & vbCrLf

            Case 6
                strHEAD_WRITE = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & _
                                "(期間)(" & gstrPGMID & ")" & vbCrLf
        End Select

        '①ヘッダー書き込み
        '処理チェックなし
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strHEAD_WRITE) Then

            '項目見出し書き込み
            If fncCSV_Write_Title() Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If

        Else
            ' The error message is shown in a box here, whereas the status messages in subＣＳＶ書出処理
            ' go to the form's display.
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            fncCSV_Write_Head = False
        End If

    End Function


End Class
