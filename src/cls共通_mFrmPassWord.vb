Namespace Global.cls共通

    ''' <summary>
    ''' パスワード入力: 数字だけの伏せ字ボックス、Enter か OK で確定、Esc で取消
    ''' mintPassWord は入力した数値 (空か取消の時は 0)
    ''' </summary>
    Public Class mFrmPassWord
        Inherits Form

        ''' <summary>
        ''' With MaxLength 9, the largest typed value, 999999999, still fits in an Integer.
        ''' </summary>
        Public mintPassWord As Integer

        Private ReadOnly txtPassWord As New TextBox With {.PasswordChar = "*"c, .Location = New Point(20, 40), .Width = 200, .MaxLength = 9}
        Private ReadOnly btnOK As New Button With {.Text = "OK", .Location = New Point(40, 80), .DialogResult = DialogResult.OK}
        Private ReadOnly btnCancel As New Button With {.Text = "キャンセル", .Location = New Point(130, 80), .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Text = "パスワード"
            ClientSize = New Size(240, 120)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MaximizeBox = False
            MinimizeBox = False
            Controls.Add(New Label With {.Text = "パスワードを入力してください。", .Location = New Point(20, 15), .AutoSize = True})
            Controls.Add(txtPassWord)
            Controls.Add(btnOK)
            Controls.Add(btnCancel)
            ' Enter and Esc trigger these buttons, and their DialogResult values close the form
            ' when it is shown modally.
            AcceptButton = btnOK
            CancelButton = btnCancel
            AddHandler txtPassWord.KeyPress, AddressOf txtPassWord_KeyPress
        End Sub

        Private Sub txtPassWord_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            ' Control characters pass so that Backspace still works; every other non-digit key is
            ' swallowed.
            If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            If Visible Then
                ' Clearing on each show lets one instance be reused without the previous entry
                ' reappearing.
                txtPassWord.Text = ""
                txtPassWord.Select()
            End If
            MyBase.OnVisibleChanged(e)
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            ' Resetting first means a cancel after an earlier OK does not leave the old number in
            ' place.
            mintPassWord = 0
            If DialogResult = DialogResult.OK And txtPassWord.Text <> "" Then
                ' An OK with an empty box leaves the value at 0.
                mintPassWord = CInt(txtPassWord.Text)
            End If
            MyBase.OnFormClosed(e)
        End Sub
    End Class

End Namespace
