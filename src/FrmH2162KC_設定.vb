' Settings screen that sets up its header and an F1/F3/F12 function panel when shown, then
' requires the super password before use. Function keys pressed on the form are mapped to panel
' numbers 1-12 and passed to the panel, whose cntFkey_Down event returns the key number; F1 closes
' the form.
Option Explicit On

Public Class FrmH2162KC_設定
    ''' <summary>
    ''' Indexes 0-24 exist, and the Shown handler fills 1-24 from the panel's enabled flags after
    ''' all three keys are configured.
    ''' </summary>
    Private Fkey(24) As Boolean
    Private Const F終了 As Integer = 1
    Private Const F中止 As Integer = 3
    Private Const F実行 As Integer = 12

    Private Sub FrmH2162KC_設定_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        CntHP.mcntHP_Init()

        CntFP.mcntFP_Init()

        CntHP.mcntHP_NAME(0) = "会計売上詳細表　設定"
        CntHP.mcntHP_Disp()

        CntFP.mcntFPintF_FUNC(0) = True

        CntFP.mcntFPintF_FUNC(F終了) = True
        CntFP.mcntFPstrL_NAME(F終了) = "F1"
        CntFP.mcntFPstrB_NAME(F終了) = "終了"
        CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        CntFP.mcntFPcolFColor(F終了) = Color.Black

        CntFP.mcntFPintF_FUNC(F中止) = True
        CntFP.mcntFPstrL_NAME(F中止) = "F3"
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        CntFP.mcntFPcolFColor(F中止) = Color.Red

        CntFP.mcntFPintF_FUNC(F実行) = True
        CntFP.mcntFPstrL_NAME(F実行) = "F12"
        CntFP.mcntFPstrB_NAME(F実行) = "実行"
        CntFP.mcntFPcolBColor(F実行) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(F実行) = Color.DarkGreen

        Dim i As Integer
        For i = 1 To 24
            Fkey(i) = CntFP.mcntFPintF_FUNC(i)
        Next
        CntFP.cntsubFP_Disp(1)
        sub処理開始()

    End Sub

    Private Sub FrmH2162KC_設定_KeyDown(ByVal sender As Object,
                                       ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode
            Case vbKeyF1 To vbKeyF10, vbKeyF11, vbKeyF12
                ' The key code minus vbKeyF1 plus one turns F1 into 1 and F12 into 12, which
                ' relies on the F-key codes being consecutive.
                CntFP.cntFkey_Down_Chk(e.KeyCode - vbKeyF1 + 1)
        End Select
    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        Select Case e
            Case F終了
                Me.Close()
            Case F中止

            Case F実行
        End Select
    End Sub

    Private Sub sub処理開始()
        Dim intRTN As Integer

        ' The check runs at the end of Shown, so the form is already visible; any value other than
        ' gintIniSuperPassWord shows a message and closes it.
        gobjPassWord.ShowDialog()
        intRTN = gobjPassWord.mintPassWord

        If intRTN <> gintIniSuperPassWord Then
            MsgBox("パスワードが違います。処理を終了します。")
            Me.Close()
            Exit Sub
        End If

    End Sub

End Class
