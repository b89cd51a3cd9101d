Namespace Global.ADP

    ''' <summary>
    ''' Key codes shared by the program's screens, under the names the screens use.
    ''' </summary>
    Public Module mCom
        Public Const vbKeyF1 As Integer = Keys.F1
        Public Const vbKeyF10 As Integer = Keys.F10
        Public Const vbKeyF11 As Integer = Keys.F11
        Public Const vbKeyF12 As Integer = Keys.F12
    End Module

End Namespace
