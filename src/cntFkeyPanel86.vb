Namespace Global.cntFkeyPanel86

    ''' <summary>
    ''' ファンクションキーパネル: メッセージ行と進捗、F1-F12 とシフト付き (13-24) の２段のキー
    ''' </summary>
    Public Class cntFkeyPanel86
        Inherits UserControl

        ''' <summary>有効なキー n が押された (cntFkey_Down_Chk かキーのクリック)</summary>
        Public Event cntFkey_Down(ByVal e As Integer)

        ''' <summary>
        ''' Enabled flag per key, indexed 1-24; index 0 is never read in this control.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean
        ''' <summary>キーの表示 (F1 など)</summary>
        Public mcntFPstrL_NAME(24) As String
        ''' <summary>キーの名称 (終了 など)</summary>
        Public mcntFPstrB_NAME(24) As String
        ''' <summary>
        ''' An empty Color, which is the default, makes the key use system colors when shown.
        ''' </summary>
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        ''' <summary>(0) 段階数、(1) 現在の段階</summary>
        Public mcntFPintPbar(1) As Integer
        Public mcntFPstrMsg As String

        Private ReadOnly mlblMsg As New Label With {.Location = New Point(2, 2), .Size = New Size(590, 20), .BorderStyle = BorderStyle.Fixed3D, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly mpbrBar As New ProgressBar With {.Location = New Point(596, 2), .Size = New Size(196, 20)}
        ''' <summary>
        ''' Keys 1-12 form the top row and 13-24 the bottom row, 66 pixels apart.
        ''' </summary>
        Private ReadOnly mbtnKey(24) As Button

        Public Sub New()
            Size = New Size(796, 99)
            Controls.Add(mlblMsg)
            Controls.Add(mpbrBar)
            For intKey As Integer = 1 To 24
                mbtnKey(intKey) = New Button With {.Tag = intKey, .TabStop = False,
                    .Location = New Point(2 + ((intKey - 1) Mod 12) * 66, 26 + ((intKey - 1) \ 12) * 36), .Size = New Size(64, 34)}
                AddHandler mbtnKey(intKey).Click, AddressOf btnKey_Click
                Controls.Add(mbtnKey(intKey))
            Next
            ' Starts with every key disabled and blank, an empty message and an empty bar.
            mcntFP_Init()
        End Sub

        Public Sub mcntFP_Init()
            ' New arrays replace the old ones, so an array reference a caller kept from before
            ' still holds the old values.
            mcntFPintF_FUNC = New Boolean(24) {}
            mcntFPstrL_NAME = New String(24) {}
            mcntFPstrB_NAME = New String(24) {}
            mcntFPcolBColor = New Color(24) {}
            mcntFPcolFColor = New Color(24) {}
            mcntFPintPbar = New Integer(1) {}
            mcntFPstrMsg = ""
            For intPart As Integer = 1 To 6
                ' Parts 2-4 match no Case and only refresh.
                cntsubFP_Disp(intPart)
            Next
        End Sub

        ''' <summary>
        ''' 再表示: 1 キー、5 メッセージ行、6 進捗
        ''' </summary>
        Public Sub cntsubFP_Disp(ByVal intPart As Integer)
            Select Case intPart
                Case 1
                    For intKey As Integer = 1 To 24
                        With mbtnKey(intKey)
                            ' Two-line caption of label and name; a Nothing entry concatenates as
                            ' empty.
                            .Text = mcntFPstrL_NAME(intKey) & vbCrLf & mcntFPstrB_NAME(intKey)
                            ' A disabled button raises no Click, so a disabled key cannot reach
                            ' cntFkey_Down through the mouse.
                            .Enabled = mcntFPintF_FUNC(intKey)
                            .BackColor = If(mcntFPcolBColor(intKey).IsEmpty, SystemColors.Control, mcntFPcolBColor(intKey))
                            .ForeColor = If(mcntFPcolFColor(intKey).IsEmpty, SystemColors.ControlText, mcntFPcolFColor(intKey))
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    ' Maximum stays at least 1 so it never falls below the bar's Minimum of 0;
                    ' Value is clamped into 0..Maximum, so 4 stages with current stage 6 shows 4.
                    mpbrBar.Maximum = Math.Max(mcntFPintPbar(0), 1)
                    mpbrBar.Value = Math.Max(0, Math.Min(mcntFPintPbar(1), mpbrBar.Maximum))
                    ' With no stage count, the bar is empty even if a current stage is set.
                    If mcntFPintPbar(0) = 0 Then mpbrBar.Value = 0
            End Select
            Refresh()
        End Sub

        ''' <summary>
        ''' キー n が有効なら cntFkey_Down(n) を起こす
        ''' </summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            ' AndAlso stops an out-of-range key before it indexes the array; clicks and outside
            ' callers both pass through this check.
            If intKey >= 1 And intKey <= 24 AndAlso mcntFPintF_FUNC(intKey) Then
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub

        Private Sub btnKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Tag holds the key number set in New.
            cntFkey_Down_Chk(CInt(CType(sender, Button).Tag))
        End Sub
    End Class

End Namespace
