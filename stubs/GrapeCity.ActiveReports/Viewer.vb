' Stand-in for the ActiveReports viewer control: shows the document's pages one under another
' at the zoom asked, under a real ToolStrip.
Imports GrapeCity.ActiveReports.Document.Section

Namespace GrapeCity.Viewer.Common.Model
    Public Enum ViewType
        Normal
    End Enum
End Namespace

Namespace GrapeCity.ActiveReports.Viewer.Win

    Public Class Viewer
        Inherits UserControl

        Public ReadOnly Property ReportViewer As New ReportViewerSettings(Me)
        Public ReadOnly Property TableOfContents As New TableOfContentsSettings
        Public ReadOnly Property Toolbar As New ViewerToolbar

        Private WithEvents mdoc As SectionDocument
        Private WithEvents mpnlPages As New PagesPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
        Private Const C_間隔 As Integer = 10

        Public Sub New()
            Controls.Add(mpnlPages)
            Toolbar.ToolStrip.Dock = DockStyle.Top
            Controls.Add(Toolbar.ToolStrip)
        End Sub

        ''' <summary>
        ''' Once its window exists, the viewer has its form repaint, so that the form sizes itself
        ''' around it before it is shown.
        ''' </summary>
        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            If FindForm() IsNot Nothing Then FindForm().Invalidate()
        End Sub

        Public Property Document As SectionDocument
            Get
                Return mdoc
            End Get
            Set(ByVal value As SectionDocument)
                mdoc = value
                mdoc_PagesChanged()
            End Set
        End Property

        Friend Sub mdoc_PagesChanged() Handles mdoc.PagesChanged
            Dim intWidth As Integer = 0
            Dim intHeight As Integer = C_間隔
            If mdoc IsNot Nothing Then
                For Each page As Page In mdoc.Pages
                    intWidth = Math.Max(intWidth, fncPixel(page.Width))
                    intHeight += fncPixel(page.Height) + C_間隔
                Next
            End If
            mpnlPages.AutoScrollMinSize = New Size(intWidth + C_間隔 * 2, intHeight)
            mpnlPages.Invalidate()
        End Sub

        Private Function fncPixel(ByVal sngPoint As Single) As Integer
            Return CInt(sngPoint * ReportViewer.Zoom * 96 / 72)
        End Function

        Private Sub mpnlPages_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles mpnlPages.Paint
            If mdoc Is Nothing Then Exit Sub
            Dim intTop As Integer = C_間隔 + mpnlPages.AutoScrollPosition.Y
            For Each page As Page In mdoc.Pages
                Dim rect As New Rectangle(C_間隔 + mpnlPages.AutoScrollPosition.X, intTop, fncPixel(page.Width), fncPixel(page.Height))
                e.Graphics.FillRectangle(Brushes.White, rect)
                Dim state As Drawing2D.GraphicsState = e.Graphics.Save()
                e.Graphics.TranslateTransform(rect.X, rect.Y)
                e.Graphics.ScaleTransform(ReportViewer.Zoom * e.Graphics.DpiX / 72, ReportViewer.Zoom * e.Graphics.DpiY / 72)
                e.Graphics.PageUnit = GraphicsUnit.Pixel
                page.Draw(e.Graphics, GraphicsUnit.Pixel)
                e.Graphics.Restore(state)
                intTop += rect.Height + C_間隔
            Next
        End Sub

        Private Sub mpnlPages_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles mpnlPages.MouseDown
            Focus()
        End Sub

        Private Class PagesPanel
            Inherits Panel
            Public Sub New()
                DoubleBuffered = True
                ResizeRedraw = True
            End Sub
        End Class
    End Class

    Public Class ReportViewerSettings
        Private ReadOnly mviewer As Viewer
        Private msngZoom As Single = 1

        Friend Sub New(ByVal viewer As Viewer)
            mviewer = viewer
        End Sub

        ''' <summary>
        ''' CurrentPage, MultiplePageCols, MultiplePageRows and ViewType are only stored and nothing
        ''' here reads them, so pages always stack in one column; in ActiveReports they pick the
        ''' page shown and the multi-page layout.
        ''' </summary>
        Public Property CurrentPage As Integer
        Public Property MultiplePageCols As Integer
        Public Property MultiplePageRows As Integer
        Public Property ViewType As GrapeCity.Viewer.Common.Model.ViewType

        Public Property Zoom As Single
            Get
                Return msngZoom
            End Get
            Set(ByVal value As Single)
                msngZoom = value
                mviewer.mdoc_PagesChanged()
            End Set
        End Property
    End Class

    Public Class TableOfContentsSettings
        Public Property Text As String
        Public Property Width As Integer
    End Class

    Public Class ViewerToolbar
        ''' <summary>
        ''' The ToolStrip starts with no items, whereas the ActiveReports viewer toolbar comes with
        ''' its own print, zoom and paging buttons.
        ''' </summary>
        Public ReadOnly Property ToolStrip As New ToolStrip
    End Class

End Namespace
