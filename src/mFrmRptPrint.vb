' Previews, prints or exports to PDF one report, RptH2162KC_Out, choosing the path in Load from
' the module-wide gintPrintType. Type 1 starts a background STA thread that only calls Invoke, so
' the report is built on the viewer's UI thread; the user then prints with F9 or the added toolbar
' button, or closes with F1. Type 2 prints at once, either to a remembered printer or through a
' dialog, and then closes. Type 3 exports a PDF to a path held by gobjCommDB and then closes. Each
' path logs the title, document sequence number and staff number.
Imports GrapeCity.ActiveReports
Imports System.Drawing.Printing

Partial Public Class mFrmRptPrint

    ''' <summary>
    ''' Program ID placed at the head of every log line this form writes.
    ''' </summary>
    Private Const mstrPGMID As String = "mFrmRptPrint"
    ''' <summary>
    ''' The buttons are added to the viewer's toolbar in Shown, and their Click handlers repeat the
    ''' F1 and F9 key actions.
    ''' </summary>
    Dim WithEvents btn1 As New ToolStripButton("F1 終了")
    Dim WithEvents btn2 As New ToolStripButton("F9 印刷")

    ''' <summary>
    ''' This handler runs on every invalidation, not just once, so size, position and zoom are
    ''' reapplied from gobj画面 each time, after sub画面Check has worked with the resolution read from
    ''' the XML initial settings.
    ''' </summary>
    Private Sub mFrmRptPrint_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles Me.Invalidated
        With gobj画面
            .Pint画面解像度 = gobjCommDB.Xml初期設定.Xml画面解像度
            '画面ＣＨＥＣＫ　＆　リサイズ
            Call .sub画面Check()
            ' PintStartPosition 0 centres the form and 1 pins it to the top-left corner; any other
            ' value leaves StartPosition unchanged.
            Select Case .PintStartPosition
                Case 0
                    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
                Case 1
                    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                    Me.Location = New Point(0, 0)
            End Select

            Me.Size = New Size(.PintFrmWidth, .PintFrmHeight)
            Viewer1.Height = .PintVewHeight
            Viewer1.Width = .PintVewWidth

            Viewer1.ReportViewer.Zoom = gobj画面.PdecZoom
        End With

    End Sub

    ''' <summary>
    ''' The system date and sequence number are fetched before branching because every log line
    ''' below formats mintPrintSEQ_999 with "00000000", so 42 is logged as 00000042.
    ''' </summary>
    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Call gobjCommDB.pfcGetSysdate()                                       'システム日付取得
        Call gobjCommDB.pfcGetRrinrSEQ_999()                                  '文書管理連番取得

        Select Case gintPrintType
            Case 1
                '========================================================================
                'ワークスレッド
                Dim workThread As New System.Threading.Thread _
                                 (New System.Threading.ThreadStart(AddressOf Thread1))

                ' As a background thread it does not keep the process alive; the report itself is
                ' still run on the UI thread through Invoke in Thread1.
                workThread.IsBackground = True
                workThread.SetApartmentState(Threading.ApartmentState.STA)
                workThread.Start()
                '=======================================================================
                gobjCommDB.psbログ出力(mstrPGMID & "," & Replace(Replace(gHeaderTitle, "　", ""), " ", "") _
                                 + "プレビュー " + _
                                 ",文書管理連番 :" & Format(gobjCommDB.mintPrintSEQ_999, "00000000") + _
                                 ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))

            ' Immediate print. A non-blank gstrPrinterNm overwrites the shared gstrIniプリンター, so
            ' the override also holds for later runs in the same process.
            Case 2
                Dim rpt会計売上詳細表 As New RptH2162KC_Out
                Dim mblnPtn As Boolean
                Dim printerName2 As String

                mblnPtn = False

                Me.Viewer1.Document = rpt会計売上詳細表.Document

                ' A blank or whitespace-only name keeps the remembered printer.
                If gstrPrinterNm.Trim() = "" Then
                Else
                    gstrIniプリンター = gstrPrinterNm
                End If

                ' An empty printer or the literal NON falls through to the dialog path, which the
                ' existing comment says shows the paper-selection dialog.
                If (gstrIniプリンター = "" Or gstrIniプリンター = "NON") Then
                    rpt会計売上詳細表.Run(False)
                    '用紙選択ダイアログが表示
                    PrintExtension.Print(rpt会計売上詳細表.Document, True, True, False)
                Else
                    ' The remembered name is used only on an exact match with an installed
                    ' printer; mblnPtn records the match, so an unknown name still prints, through
                    ' the dialog below.
                    For Each printerName2 In PrinterSettings.InstalledPrinters()
                        If printerName2 = gstrIniプリンター Then                '印刷先のプリンタ＝前回前回のプリンタ
                            rpt会計売上詳細表.Document.Printer.PrinterName = gstrIniプリンター
                            rpt会計売上詳細表.Run(False)
                            '用紙選択ダイアログが非表示
                            PrintExtension.Print(rpt会計売上詳細表.Document, False, False, False)
                            mblnPtn = True
                            Exit For
                        End If
                    Next
                    If mblnPtn = False Then
                        rpt会計売上詳細表.Run(False)
                        '用紙選択ダイアログが表示
                        PrintExtension.Print(rpt会計売上詳細表.Document, True, True, False)
                    End If
                End If

                'プレビュー画面を閉じる
                Me.Close()


                ' Close does not leave this method, so the log line is still written after the
                ' form has been asked to close.
                gobjCommDB.psbログ出力(mstrPGMID & "," & Replace(Replace(gHeaderTitle, "　", ""), " ", "") _
                                      + "即印字 " + _
                                      ",文書管理連番 :" & Format(gobjCommDB.mintPrintSEQ_999, "00000000") + _
                                      ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))
            ' PDF path. The report runs synchronously, is written to
            ' gobjCommDB.mstrCSV_Write_File_Name, and the form then closes before logging.
            Case 3
                'ActiveReportオブジェクトの生成
                Dim rpt会計売上詳細表 As New RptH2162KC_Out

                'Viewerと関連付け
                Viewer1.Document = rpt会計売上詳細表.Document

                'レポートの作成
                rpt会計売上詳細表.Run()

                'PDFエクスポート
                PdfExport1.Export(rpt会計売上詳細表.Document, gobjCommDB.mstrCSV_Write_File_Name)

                'プレビュー画面を閉じる
                Me.Close()

                gobjCommDB.psbログ出力(mstrPGMID & "," & Replace(Replace(gHeaderTitle, "　", ""), " ", "") _
                                & "ＰＤＦ " + _
                                ",文書管理連番 :" & Format(gobjCommDB.mintPrintSEQ_999, "00000000") + _
                                ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))
        End Select
    End Sub
    ''' <summary>
    ''' Invoke blocks this worker thread until subCreateRun has finished on the thread that owns
    ''' Viewer1.
    ''' </summary>
    Private Sub Thread1()
        Viewer1.Invoke(New CreatereportDelegate(AddressOf subCreateRun))
    End Sub


    Public Delegate Sub CreatereportDelegate()

    ''' <summary>
    ''' The viewer is bound to the document before Run, so the viewer shows this document as it is
    ''' generated. A gintIniTotalPage of exactly 1 selects Run(True); any other value, including 0,
    ''' uses the parameterless Run.
    ''' </summary>
    Private Sub subCreateRun()

        Dim rpt会計売上詳細表 As New RptH2162KC_Out

        Me.Viewer1.Document = rpt会計売上詳細表.Document

        If gintIniTotalPage = 1 Then
            rpt会計売上詳細表.Run(True)
        Else
            rpt会計売上詳細表.Run()
        End If
    End Sub

    ''' <summary>
    ''' Appends the print button and then the exit button to the viewer's own toolbar, after the
    ''' form's window style has been fixed without minimise or maximise boxes.
    ''' </summary>
    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        With Me
            .StartPosition = FormStartPosition.CenterScreen
            .MaximizeBox = False
            .MinimizeBox = False
            .FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D
            .BringToFront()

            Dim toolStrip As ToolStrip = Viewer1.Toolbar.ToolStrip
            toolStrip.Items.Add(btn2)
            toolStrip.Items.Add(btn1)

        End With

    End Sub

    ''' <summary>
    ''' Only keys that reach the viewer control are handled here: F1 closes the form and F9 opens
    ''' the print dialog.
    ''' </summary>
    Private Sub Viewer1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Viewer1.KeyDown

        If e.KeyCode = Keys.F1 Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F9 Then
            Call subPRINT_Go()
        End If
    End Sub

    Private Sub btn2_Click(sender As Object, e As EventArgs) Handles btn2.Click
        Call subPRINT_Go()
    End Sub

    Private Sub btn1_Click(sender As Object, e As EventArgs) Handles btn1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' On OK, prints the previewed document and closes the form; on cancel, the form stays open.
    ''' For a multi-page document the dialog opens preset to the range 1 to Pages.Count, so a 5-page
    ''' document preselects 1 to 5.
    ''' </summary>
    Private Sub subPRINT_Go()
        '------------------------------------------------------------------
        '　機能：印刷処理
        '　引数：なし
        '------------------------------------------------------------------
        Me.Refresh()
        ''印刷ダイアログ
        Dim prtDialog As New PrintDialog
        ' The dialog edits the document's own Printer settings, so the printer and range chosen
        ' there are the ones used by the Print call below.
        prtDialog.Document = Viewer1.Document.Printer

        prtDialog.AllowPrintToFile = False
        '選択ページを許可
        '複数ページがある場合
        If Viewer1.Document.Pages.Count > 1 Then
            prtDialog.AllowSomePages = True
            prtDialog.PrinterSettings.PrintRange = PrintRange.SomePages
            prtDialog.PrinterSettings.FromPage = 1
            prtDialog.PrinterSettings.ToPage = Viewer1.Document.Pages.Count
        End If

        If prtDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            Me.Refresh()
            ' The first two flags are False, the same as the existing "dialog hidden" call above,
            ' since the choices were already made in PrintDialog.
            PrintExtension.Print(Viewer1.Document, False, False, False)
            Me.Cursor = Cursors.Default
            ''印刷ダイアログを閉じてから印刷ボタン押下
            prtDialog = Nothing
            Me.Close()
        End If
        ''印刷ダイアログを閉じてから印刷ボタン押下
        prtDialog = Nothing
    End Sub

    ''' <summary>
    ''' With the PrintEventArgs signature of a print-event handler, it only closes the form.
    ''' </summary>
    Private Sub onEndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        '------------------------------------------------------------------
        '　機能：
        '　引数：なし
        '------------------------------------------------------------------
        Me.Close()
    End Sub

End Class
