' Stand-in for ActiveReports' PDF export: writes the document's pages to a PDF file through
' PDFsharp, with Debian's IPA Gothic for the text (PDFsharp's own font lookup calls Windows).
Imports System.ComponentModel
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf
Imports GrapeCity.ActiveReports.Document.Section

Namespace GrapeCity.ActiveReports.Export.Pdf.Section

    <Flags>
    Public Enum PdfPermissions
        None = 0
        AllowPrint = 4
        AllowModifyContents = 8
        AllowCopy = 16
        AllowModifyAnnotations = 32
        AllowFillIn = 256
        AllowAccessibleReaders = 512
        AllowAssembly = 1024
    End Enum

    Public Class PdfSecurity
        Public Property Permissions As PdfPermissions
    End Class

    Public Class PdfExport
        Inherits Component

        Public ReadOnly Property Security As New PdfSecurity

        Public Sub Export(ByVal document As SectionDocument, ByVal filePath As String)
            If GlobalFontSettings.FontResolver Is Nothing Then
                GlobalFontSettings.FontResolver = New IpaFontResolver
            End If
            Dim options As New XPdfFontOptions(PdfFontEncoding.Unicode)
            Using pdf As New PdfDocument
                For Each page As Page In document.Pages
                    Dim pdfPage As PdfPage = pdf.AddPage()
                    pdfPage.Width = XUnit.FromPoint(page.Width)
                    pdfPage.Height = XUnit.FromPoint(page.Height)
                    Using gfx As XGraphics = XGraphics.FromPdfPage(pdfPage)
                        For Each item As PageItem In page.Items
                            If item.Text Is Nothing Then
                                gfx.DrawLine(XPens.Black, item.X, item.Y, item.X + item.Width, item.Y + item.Height)
                            Else
                                Dim format As XStringFormat = XStringFormats.TopLeft
                                If item.Alignment = StringAlignment.Center Then format = XStringFormats.TopCenter
                                If item.Alignment = StringAlignment.Far Then format = XStringFormats.TopRight
                                ' This stub draws every text in regular black IPA Gothic, whatever
                                ' the report set, unlike ActiveReports, which keeps each control's
                                ' own font, style and color.
                                gfx.DrawString(item.Text, New XFont(PageItem.FontFamilyName, item.Size, XFontStyle.Regular, options),
                                               XBrushes.Black, New XRect(item.X, item.Y, item.Width, item.Size * 1.5), format)
                            End If
                        Next
                    End Using
                Next
                pdf.Save(filePath)
            End Using
        End Sub

        Private Class IpaFontResolver
            Implements IFontResolver

            Public Function ResolveTypeface(ByVal familyName As String, ByVal isBold As Boolean, ByVal isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
                Return New FontResolverInfo(PageItem.FontFamilyName)
            End Function

            Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
                Return File.ReadAllBytes("/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf")
            End Function
        End Class
    End Class

End Namespace
