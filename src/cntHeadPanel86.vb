Namespace Global.cntHaedPanel86

    ''' <summary>
    ''' ヘッダーパネル: (0) 表題、(1) プログラムID、(2) 版、(3)-(8) 店舗・端末・担当者の見出しと値、
    ''' (9) (10) 予備、(11) プリンター
    ''' </summary>
    Public Class cntHeadPanel86
        Inherits UserControl

        ''' <summary>
        ''' Label texts by index; set the entries, then call mcntHP_Disp to show them.
        ''' </summary>
        Public mcntHP_NAME(11) As String

        Private ReadOnly mlblName(11) As Label

        Public Sub New()
            Size = New Size(800, 80)
            BackColor = Color.Navy
            ' Bounds by index: 0 is the large centred title, 1 and 2 are stacked at the top left,
            ' and 3-11 run along the bottom row.
            Dim rectName() As Rectangle = {
                New Rectangle(200, 10, 400, 36), New Rectangle(10, 8, 120, 18), New Rectangle(10, 28, 120, 18),
                New Rectangle(10, 54, 70, 18), New Rectangle(80, 54, 60, 18), New Rectangle(150, 54, 70, 18),
                New Rectangle(220, 54, 60, 18), New Rectangle(290, 54, 60, 18), New Rectangle(350, 54, 60, 18),
                New Rectangle(420, 54, 60, 18), New Rectangle(490, 54, 60, 18), New Rectangle(560, 54, 230, 18)}
            For intName As Integer = 0 To 11
                mlblName(intName) = New Label With {.Bounds = rectName(intName), .ForeColor = Color.White, .BackColor = Color.Navy}
                Controls.Add(mlblName(intName))
            Next
            ' Uses the control's own font family at 16 point, bold.
            mlblName(0).Font = New Font(Font.FontFamily, 16, FontStyle.Bold)
            mlblName(0).TextAlign = ContentAlignment.MiddleCenter
            mlblName(11).TextAlign = ContentAlignment.MiddleRight
        End Sub

        Public Sub mcntHP_Init()
            ' A new empty array makes every label blank once it is shown.
            mcntHP_NAME = New String(11) {}
            mcntHP_Disp()
        End Sub

        Public Sub mcntHP_Disp()
            For intName As Integer = 0 To 11
                mlblName(intName).Text = mcntHP_NAME(intName)
            Next
            ' Refresh repaints at once instead of waiting for the next paint message.
            Refresh()
        End Sub
    End Class

End Namespace
