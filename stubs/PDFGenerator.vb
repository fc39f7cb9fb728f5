Imports System.IO
Imports System.Text.RegularExpressions
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html.simpleparser

' Stand-in for the maker's HTML-to-PDF library, which is not served: only the members the page calls,
' handing on to iTextSharp (HtmlWorker lays the HTML out, PdfCopy merges). A failure goes to ErrorString.
Namespace Cylaza.Sysatro.PdfGenerator
    Public Class PDFGenerator
        Implements IImageProvider

        Public Property SourceHtmlString As String
        Public Property ErrorString As String = ""

        Public Function GeneratePdfDocumentAsByte(ByVal a As Boolean) As Byte()
            Dim props As New System.util.NullValueDictionary(Of String, Object)
            props("img_provider") = Me
            ' This port of HtmlWorker takes a heading's size index for points and a font-size in % for points: give them in points.
            Dim style As New StyleSheet
            For h As Integer = 1 To 6
                style.LoadTagStyle("h" & h, "size", ChainedProperties.FontSizes(6 - h).ToString())
            Next
            Dim html As String = Regex.Replace(SourceHtmlString, "font-size:\s*(\d+)%", Function(m) "font-size:" & CInt(m.Groups(1).Value) * 12 \ 100 & "pt")
            Return Write(Sub(doc, stream)
                             PdfWriter.GetInstance(doc, stream)
                             doc.Open()
                             For Each element As IElement In HtmlWorker.ParseToList(New StringReader(html), style, props)
                                 doc.Add(element)
                             Next
                         End Sub)
        End Function

        Public Function MergePDFs(ByVal pdfs As List(Of Byte())) As Byte()
            Return Write(Sub(doc, stream)
                             Dim copy As New PdfCopy(doc, stream)
                             doc.Open()
                             For Each pdf As Byte() In pdfs
                                 Dim reader As New PdfReader(pdf)
                                 For p As Integer = 1 To reader.NumberOfPages
                                     copy.AddPage(copy.GetImportedPage(reader, p))
                                 Next
                             Next
                         End Sub)
        End Function

        ' Fills a new A4 document and gives its bytes; Nothing, with the reason in ErrorString, on failure.
        Private Function Write(ByVal fill As Action(Of Document, Stream)) As Byte()
            Try
                Using stream As New MemoryStream()
                    Dim doc As New Document(PageSize.A4, 36, 36, 36, 36)
                    fill(doc, stream)
                    doc.Close()
                    Return stream.ToArray()
                End Using
            Catch ex As Exception
                ErrorString = ex.Message
                Return Nothing
            End Try
        End Function

        ' The slip embeds the signature as a data: URI, which HtmlWorker cannot load by itself.
        Private Function GetImage(ByVal src As String, ByVal h As System.util.INullValueDictionary(Of String, String), ByVal cprops As ChainedProperties, ByVal doc As IDocListener) As Image Implements IImageProvider.GetImage
            Dim i As Integer = src.IndexOf("base64,")
            If src.StartsWith("data:") AndAlso i > 0 Then Return Image.GetInstance(Convert.FromBase64String(src.Substring(i + 7)))
            Return Nothing
        End Function
    End Class
End Namespace
