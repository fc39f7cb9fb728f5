Namespace Cylaza.Sysatro.PdfGenerator
    Public Class PDFGenerator
        Public Property SourceHtmlString As String
        Public Property ErrorString As String = ""
        Public Function GeneratePdfDocumentAsByte(ByVal a As Boolean) As Byte()
            Return Nothing
        End Function
        Public Function MergePDFs(ByVal pdfs As List(Of Byte())) As Byte()
            Return Nothing
        End Function
    End Class
End Namespace
