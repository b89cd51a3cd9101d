' Stand-in for the ActiveReports report renderer, which is not rebuilt here: a report lays
' itself out into pages of text and lines (LayoutReport), which the document holds, prints,
' shows in the viewer and exports to PDF.
Namespace GrapeCity.ActiveReports

    Public Class SectionReport
        Public ReadOnly Property Document As New Document.Section.SectionDocument

        Public Sub Run()
            Run(False)
        End Sub

        ''' <summary>
        ''' Lays the report out anew into Document.Pages.
        ''' </summary>
        Public Sub Run(ByVal syncDocument As Boolean)
            Document.Pages.Clear()
            LayoutReport(syncDocument)
            Document.OnPagesChanged()
        End Sub

        ''' <summary>
        ''' The report adds its pages to Document.Pages here.
        ''' </summary>
        Protected Overridable Sub LayoutReport(ByVal syncDocument As Boolean)
        End Sub
    End Class

End Namespace
