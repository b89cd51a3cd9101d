' Stand-in for ActiveReports' print call: prints a document, after a print dialog when asked.
Namespace GrapeCity.ActiveReports

    Public Module PrintExtension
        ''' <summary>
        ''' This stub ignores showProgressDialog and usePrintingThread, which ActiveReports honors.
        ''' </summary>
        Public Function Print(ByVal document As Document.Section.SectionDocument, ByVal showPrintDialog As Boolean,
                              ByVal showProgressDialog As Boolean, ByVal usePrintingThread As Boolean) As Boolean
            If showPrintDialog Then
                Using dlg As New PrintDialog With {.Document = document.Printer, .AllowSomePages = True}
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        Return False
                    End If
                End Using
            End If
            document.Printer.Print()
            Return True
        End Function
    End Module

End Namespace
