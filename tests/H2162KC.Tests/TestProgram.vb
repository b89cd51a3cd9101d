Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Oracle.DataAccess.Client

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as it starts itself (CsvReportForm under Application.Run, on one UI thread
''' for all tests) against the test database, answering its message boxes and file dialogs.
''' </summary>
Public Module TestProgram
    Public ReadOnly BinDir As String = Application.StartupPath
    Public Const TestDb As String = "User Id=h2162kc;Password=h2162kc;Data Source=127.0.0.1:5432/h2162kc_test"

    ''' <summary>Texts of the message boxes the program showed in the last run.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The pages of the last preview, each as its texts joined by "|".</summary>
    Public ReadOnly PreviewPages As New List(Of String)
    ''' <summary>What the password dialog is answered with.</summary>
    Public PassWord As String
    ''' <summary>The settings screens seen open (title and enabled keys), each then closed with F1.</summary>
    Public ReadOnly SettingsScreens As New List(Of String)
    ''' <summary>What the operator input box is answered with (Nothing cancels it).</summary>
    Public OperatorInput As String
    ''' <summary>The file name the next save dialog answers with (Nothing cancels it).</summary>
    Public SaveAs As String

    Private ReadOnly mqueue As New BlockingCollection(Of Action)
    Private mthread As Thread

    ''' <summary>Runs the action on the UI thread and waits for it.</summary>
    Public Sub OnUi(ByVal action As Action)
        If mthread Is Nothing Then
            mthread = New Thread(Sub()
                                     For Each queued As Action In mqueue.GetConsumingEnumerable()
                                         queued()
                                     Next
                                 End Sub) With {.IsBackground = True}
            mthread.SetApartmentState(ApartmentState.STA)
            mthread.Start()
        End If
        Dim err As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        mqueue.Add(Sub()
                       Try
                           action()
                       Catch ex As Exception
                           err = ex
                       Finally
                           done.Set()
                       End Try
                   End Sub)
        If Not done.Wait(120000) Then Throw New TimeoutException()
        If err IsNot Nothing Then ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    ''' <summary>The test settings: the shipped ones pointed at the test database and a test log folder.</summary>
    Public Function TestSettings() As clsCommDB.mclsCommDB.初期設定項目
        Dim db As New clsCommDB.mclsCommDB With {.mstrPATH = IO.Path.Combine(BinDir, "shipped")}
        Assert.True(db.pfc共通開始(Nothing))
        Dim settings As clsCommDB.mclsCommDB.初期設定項目 = db.Xml初期設定
        settings.Xmlオラクル = TestDb
        settings.XmlLOG_PATH = "TESTLOG"
        settings.XmlCSV_WRITE_PATH = IO.Path.GetTempPath()
        Return settings
    End Function

    Public Sub WriteSettings(ByVal settings As clsCommDB.mclsCommDB.初期設定項目)
        Dim db As New clsCommDB.mclsCommDB With {.mstrPATH = BinDir, .Xml初期設定 = settings}
        db.psb共通終了()
    End Sub

    ''' <summary>
    ''' Lays the program's shared state anew, as a fresh start has it.
    ''' </summary>
    Public Sub ResetProgram()
        Messages.Clear()
        SettingsScreens.Clear()
        SaveAs = Nothing
        OperatorInput = Nothing
        If mcnnMate IsNot Nothing Then mcnnMate.Close()
        mcnnMate = New OracleConnection
        gobjCommDB = New clsCommDB.mclsCommDB
        gobjTenpo = New clsTENPO.mclsTENPO
        gobjRegmf = New RegisterMaster.RegisterMasterRecord
        gobjSystm = New clsSYSTM.mclsSYSTM
        gobjSname = New clsSNAME.mclsSNAME
        gobjEigyo = New clsEIGYO.mclsEIGYO
        gFrmMs_Get = New frmMASTER_GET.mfrmMASTER_GET
        gFrm集計明細 = New Frm集計明細.mFrm集計明細
        gFrmプリント範囲 = New Frmプリント範囲.mFrmプリント範囲
        gobj日付管理 = New cls共通.mCls日付管理
        gdtbSname = New DataTable
        gudtCommandData = New Frmプリント範囲.mFrmプリント範囲.Command項目(5) {}
        gudtチェックボックス項目Data = New Frmプリント範囲.mFrmプリント範囲.チェックボックス項目(2) {}
        gudtラジオボックス項目Data = New Frmプリント範囲.mFrmプリント範囲.チェックボックス項目(2) {}
        gudt項目Data = New Frmプリント範囲.mFrmプリント範囲.項目(20) {}
        gudt帳票ヘッダー項目Data = New 帳票ヘッダー項目(4) {}
        gdtbMain = New DataTable
    End Sub

    ''' <summary>
    ''' Starts the program as its Main does and runs body on the print-range screen once it is
    ''' shown; then ends the program with F1. Message boxes are answered and recorded.
    ''' </summary>
    Public Sub RunProgram(ByVal body As Action(Of Frmプリント範囲.mFrmプリント範囲))
        OnUi(Sub()
                 ResetProgram()
                 Dim screen As Frmプリント範囲.mFrmプリント範囲 = gFrmプリント範囲
                 Dim err As Exception = Nothing
                 Dim started As Boolean = False
                 AddHandler screen.Frmプリント範囲_ShownGo,
                     Sub()
                         If started Then Exit Sub
                         started = True
                         screen.BeginInvoke(New MethodInvoker(
                             Sub()
                                 Try
                                     body(screen)
                                 Catch ex As Exception
                                     err = ex
                                 End Try
                                 If screen.Visible Then screen.CntFP.cntFkey_Down_Chk(1)
                             End Sub))
                     End Sub
                 Dim onError As Threading.ThreadExceptionEventHandler = Sub(sender, e)
                                                                       err = e.Exception
                                                                       Application.ExitThread()
                                                                   End Sub
                 AddHandler Application.ThreadException, onError
                 Using timer As New Windows.Forms.Timer With {.Interval = 100}
                     AddHandler timer.Tick, AddressOf AnswerDialogs
                     timer.Start()
                     Application.Run(New CsvReportForm)
                 End Using
                 RemoveHandler Application.ThreadException, onError
                 If err IsNot Nothing Then ExceptionDispatchInfo.Capture(err).Throw()
             End Sub)
    End Sub

    ''' <summary>
    ''' Answers the program's message boxes (OK, text recorded) and save dialogs (SaveAs).
    ''' </summary>
    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Select Case frm.GetType().Name
                Case "MessageBoxForm"
                    Messages.Add(CStr(frm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frm)))
                    frm.DialogResult = DialogResult.OK
                Case "mFrmPassWord"
                    frm.Controls.OfType(Of TextBox)().First().Text = PassWord
                    CType(frm.AcceptButton, Button).PerformClick()
                Case "FrmH2162KC_設定"
                    Dim settingsForm As FrmH2162KC_設定 = CType(frm, FrmH2162KC_設定)
                    If settingsForm.Visible And Application.OpenForms.Count > 0 AndAlso Application.OpenForms(Application.OpenForms.Count - 1) Is settingsForm Then
                        SettingsScreens.Add(settingsForm.CntHP.mcntHP_NAME(0) & "/" & String.Join(",", Enumerable.Range(1, 24).Where(Function(k) settingsForm.CntFP.mcntFPintF_FUNC(k))))
                        settingsForm.CntFP.cntFkey_Down_Chk(1)
                    End If
                Case "mFrmRptPrint"
                    Dim viewer = CType(frm, mFrmRptPrint).Viewer1
                    If gintPrintType = 1 AndAlso viewer.Document IsNot Nothing AndAlso viewer.Document.Pages.Count > 0 Then
                        PreviewPages.Clear()
                        PreviewPages.AddRange(viewer.Document.Pages.Select(Function(page) String.Join("|", page.Items.Where(Function(i) i.Text IsNot Nothing).Select(Function(i) i.Text))))
                        viewer.Toolbar.ToolStrip.Items.Cast(Of ToolStripItem)().First(Function(b) b.Text = "F1 終了").PerformClick()
                    End If
                Case "Form", "VBInputBox"
                    If frm.Controls.OfType(Of TextBox)().Any() And frm.AcceptButton IsNot Nothing Then
                        frm.Controls.OfType(Of TextBox)().First().Text = OperatorInput
                        CType(If(OperatorInput Is Nothing, frm.CancelButton, frm.AcceptButton), Button).PerformClick()
                    End If
                Case "DialogForm"
                    Dim buttons As List(Of Button) = frm.Controls.OfType(Of Button)().ToList()
                    If SaveAs Is Nothing Then
                        buttons.First(Function(b) b.Text = "Cancel").PerformClick()
                    Else
                        frm.Controls.OfType(Of ComboBox)().First(Function(c) Not c.Text.Contains("(*.")).Text = SaveAs
                        buttons.First(Function(b) b.Text = "Save").PerformClick()
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Runs the program, sets the screen up, presses the key and answers the save dialog with a
    ''' fresh file; returns the file's lines (Nothing when none was written).
    ''' </summary>
    Public Function PressKey(ByVal key As Integer, ByVal setup As Action(Of Frmプリント範囲.mFrmプリント範囲), Optional ByVal extension As String = ".csv") As String()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "h2162kc_test" & extension)
        IO.File.Delete(file)
        RunProgram(Sub(screen)
                       SaveAs = file
                       screen.txt日付From.Text = "2026/12/01"
                       If setup IsNot Nothing Then setup(screen)
                       screen.CntFP.cntFkey_Down_Chk(key)
                       LastMessage = screen.CntFP.mcntFPstrMsg
                   End Sub)
        If Not IO.File.Exists(file) Then Return Nothing
        Return IO.File.ReadAllLines(file, Text.Encoding.GetEncoding("Shift_JIS"))
    End Function

    ''' <summary>The message line after the last key.</summary>
    Public LastMessage As String

    ''' <summary>The CSV's data rows (from its third line), each by the title row's column names.</summary>
    Public Function CsvRows(ByVal lines() As String) As List(Of Dictionary(Of String, String))
        Dim titles() As String = lines(1).Split(","c)
        Dim rows As New List(Of Dictionary(Of String, String))
        For Each line As String In lines.Skip(2)
            Dim cells() As String = line.Split(","c)
            Assert.Equal(titles.Length, cells.Length)
            Dim row As New Dictionary(Of String, String)
            For i As Integer = 0 To titles.Length - 2
                If Not row.ContainsKey(titles(i)) Then row.Add(titles(i), cells(i))
            Next
            rows.Add(row)
        Next
        Return rows
    End Function

    ''' <summary>Runs SQL on the test database.</summary>
    Public Sub Sql(ByVal ParamArray statements() As String)
        Using cnn As New OracleConnection(TestDb)
            cnn.Open()
            For Each statement As String In statements
                Dim cmd As Common.DbCommand = cnn.CreateCommand()
                cmd.CommandText = statement
                cmd.ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' <summary>Calls a member of the program that the program keeps to itself.</summary>
    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Try
            Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
        Catch ex As TargetInvocationException
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return Nothing
        End Try
    End Function
End Module
