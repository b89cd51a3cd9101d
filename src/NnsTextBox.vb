Namespace Global.NnsTextBox

    ''' <summary>
    ''' 入力ボックス
    ''' </summary>
    Public Class NnsTextBox
        Inherits TextBox
    End Class

End Namespace
