Namespace Global.cls画面

    ''' <summary>
    ''' 画面サイズ: 帳票画面の大きさ・位置・倍率を画面解像度の設定 (幅、0 は画面そのもの) と画面から決める
    ''' </summary>
    Public Class mcls画面
        ''' <summary>
        ''' Reference form size; a smaller or capped screen scales the form down by width.
        ''' </summary>
        Private Const C_標準幅 As Integer = 1008
        Private Const C_標準高 As Integer = 756

        Public Pint画面解像度 As Integer
        ''' <summary>0 中央、1 左上</summary>
        Public PintStartPosition As Integer
        Public PintFrmWidth As Integer
        Public PintFrmHeight As Integer
        Public PintVewWidth As Integer
        Public PintVewHeight As Integer
        Public PdecZoom As Decimal

        Public Sub sub画面Check()
            Dim rect As Rectangle = Screen.PrimaryScreen.WorkingArea
            ' A setting of 0, or one above the screen width, uses the full working-area width.
            Dim intWidth As Integer = If(Pint画面解像度 > 0, Math.Min(Pint画面解像度, rect.Width), rect.Width)
            ' Height keeps the working area's aspect ratio: a setting of 800 on a 1600x900 area
            ' gives 450; Math.Max avoids dividing by zero.
            Dim intHeight As Integer = intWidth * rect.Height \ Math.Max(rect.Width, 1)

            ' Both sizes must reach 1008x756; otherwise the form goes to the top left at the
            ' reduced size.
            If intWidth >= C_標準幅 And intHeight >= C_標準高 Then
                PintStartPosition = 0
                PintFrmWidth = C_標準幅
                PintFrmHeight = C_標準高
                PdecZoom = 1D
            Else
                PintStartPosition = 1
                PintFrmWidth = intWidth
                PintFrmHeight = intHeight
                ' For example, a width of 800 gives 800 / 1008, rounded to 0.79.
                PdecZoom = Math.Round(CDec(intWidth) / C_標準幅, 2)
            End If
            PintVewWidth = PintFrmWidth - 16
            PintVewHeight = PintFrmHeight - 40
        End Sub
    End Class

End Namespace
