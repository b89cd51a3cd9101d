' Stand-in for the ActiveReports section document: the laid-out pages and a printer for them.
Namespace GrapeCity.ActiveReports.Document.Section

    Public Class SectionDocument
        Public ReadOnly Property Pages As New List(Of Page)
        Public ReadOnly Property Printer As New Printer(Me)

        Friend Event PagesChanged()

        Friend Sub OnPagesChanged()
            RaiseEvent PagesChanged()
        End Sub
    End Class

    ''' <summary>
    ''' One page, sized in points, holding texts and lines placed in points from its top left.
    ''' </summary>
    Public Class Page
        Public ReadOnly Property Width As Single
        Public ReadOnly Property Height As Single
        Public ReadOnly Property Items As New List(Of PageItem)

        Public Sub New(ByVal width As Single, ByVal height As Single)
            Me.Width = width
            Me.Height = height
        End Sub

        Public Sub AddText(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal text As String,
                           Optional ByVal size As Single = 8, Optional ByVal alignment As StringAlignment = StringAlignment.Near)
            Items.Add(New PageItem With {.X = x, .Y = y, .Width = width, .Text = text, .Size = size, .Alignment = alignment})
        End Sub

        Public Sub AddLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            Items.Add(New PageItem With {.X = x1, .Y = y1, .Width = x2 - x1, .Height = y2 - y1})
        End Sub

        ''' <summary>
        ''' Draws the page in the graphics' current units, taken as points (fontUnit: how font sizes are given).
        ''' </summary>
        Friend Sub Draw(ByVal g As Graphics, ByVal fontUnit As GraphicsUnit)
            For Each item As PageItem In Items
                If item.Text Is Nothing Then
                    g.DrawLine(Pens.Black, item.X, item.Y, item.X + item.Width, item.Y + item.Height)
                Else
                    Using font As New Font(PageItem.FontFamilyName, item.Size, fontUnit),
                          format As New StringFormat With {.Alignment = item.Alignment, .FormatFlags = StringFormatFlags.NoWrap}
                        g.DrawString(item.Text, font, Brushes.Black, New RectangleF(item.X, item.Y, item.Width, item.Size * 1.5F), format)
                    End Using
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A text (Text set) or a line (Text Nothing, from X, Y by Width, Height).
    ''' </summary>
    Public Class PageItem
        Friend Const FontFamilyName As String = "IPAGothic"
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Text As String
        Public Property Size As Single
        Public Property Alignment As StringAlignment
    End Class

    ''' <summary>
    ''' Prints the document's pages (all, or FromPage to ToPage when the range says so).
    ''' </summary>
    Public Class Printer
        Inherits PrintDocument

        Private ReadOnly mdoc As SectionDocument
        Private mintPage As Integer
        Private mintLastPage As Integer

        Friend Sub New(ByVal doc As SectionDocument)
            mdoc = doc
        End Sub

        Public Property PrinterName As String
            Get
                Return PrinterSettings.PrinterName
            End Get
            Set(ByVal value As String)
                PrinterSettings.PrinterName = value
            End Set
        End Property

        Protected Overrides Sub OnBeginPrint(ByVal e As PrintEventArgs)
            mintPage = 0
            mintLastPage = mdoc.Pages.Count - 1
            If PrinterSettings.PrintRange = PrintRange.SomePages Then
                mintPage = Math.Max(PrinterSettings.FromPage - 1, 0)
                mintLastPage = Math.Min(PrinterSettings.ToPage - 1, mintLastPage)
            End If
            If mdoc.Pages.Count > 0 Then
                ' A paper the page's own size (hundredths of an inch), upright: Mono hands CUPS a set Landscape
                ' as a turn, which it gives every page after the first
                DefaultPageSettings.Landscape = False
                DefaultPageSettings.PaperSize = New PaperSize("Custom", CInt(Math.Ceiling(mdoc.Pages(0).Width * 100 / 72)), CInt(Math.Ceiling(mdoc.Pages(0).Height * 100 / 72)))
            End If
            MyBase.OnBeginPrint(e)
        End Sub

        Protected Overrides Sub OnPrintPage(ByVal e As PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            If mintPage <= mintLastPage Then
                e.Graphics.PageUnit = GraphicsUnit.Point
                mdoc.Pages(mintPage).Draw(e.Graphics, GraphicsUnit.Point)
            End If
            mintPage += 1
            e.HasMorePages = mintPage <= mintLastPage
        End Sub
    End Class

End Namespace
