Imports System.IO
Imports System.Web.Script.Serialization
Imports iTextSharp.text.pdf

''' <summary>Printing the selected OP records as one PDF, and the page's public PDF helpers.</summary>
Public Class PrintTests

    ''' <summary>Posts the keys to the page method as the page's script does; gives the answer's "d".</summary>
    Private Shared Function Print(ByVal keys As String, Optional ByVal query As String = "") As String
        ' Every print signs in as U1 on PT4001's record first, so the page method runs inside a
        ' signed-in session.
        Dim client As New PageClient()
        client.SignIn("U1", PageClient.RecordUrl("PT4001"))
        ' The keys arrive already quoted as JSON strings. The query string only tags the request
        ' so that its log line can be found.
        Dim json As String = client.PostJson(PageClient.Site & "PR/PatientRecord.aspx/PrintOpRecord" & query, "{""sOpnkey"":[" & keys & "]}")
        ' The page method's result sits under "d". A JSON null deserializes to Nothing, which is
        ' what the unknown-key test asserts.
        Return New JavaScriptSerializer().Deserialize(Of Dictionary(Of String, String))(json)("d")
    End Function

    ''' <summary>The text strings of every page's content, joined.</summary>
    Private Shared Function PdfText(ByVal reader As PdfReader) As String
        Dim sb As New Text.StringBuilder()
        For p As Integer = 1 To reader.NumberOfPages
            ' Only literal string tokens from each page's raw content stream are joined, so
            ' assertions look for short phrases.
            Dim tokens As New PrTokeniser(reader.GetPageContent(p))
            While tokens.NextToken()
                If tokens.TokenType = PrTokeniser.TK_STRING Then sb.Append(tokens.StringValue)
            End While
        Next
        Return sb.ToString()
    End Function

    <Fact>
    Public Sub PrintingTwoConsultationsGivesOnePdfWithBothSlips()
        ' The answer is the PDF encoded as Base64.
        Dim reader As New PdfReader(Convert.FromBase64String(Print("""4001"",""4002""")))
        Dim text As String = PdfText(reader)
        ' The check is at least 2 because each of the two slips could take more than one page.
        Assert.True(reader.NumberOfPages >= 2)
        Assert.Contains("Name: Priya Suresh", text)
        Assert.Contains("Essential hypertension", text)
        Assert.Contains("Contusion of the left knee", text)
        Assert.Contains("Diclofenac gel 1%", text)
        Assert.Contains("X-Ray Left Knee AP/Lateral", text)
        ' Each slip heads its doctor with that doctor's own consult type.
        Assert.Equal(2, text.Split({"Consultant Physician"}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact>
    Public Sub ADoctorWithoutASignatureLeavesNoSignPlaceholder()
        Dim text As String = PdfText(New PdfReader(Convert.FromBase64String(Print("""5001"""))))
        Assert.Contains("Dr. Ravi Kumar", text)
        Assert.DoesNotContain("[Sign]", text)
    End Sub

    <Fact>
    Public Sub AnUnknownKeyAnswersNullAndIsLogged()
        Dim probe As String = "?probe=" & Date.Now.Ticks
        Assert.Null(Print("""999999""", probe))
        Assert.Contains(File.ReadAllLines(PageClient.LogFile), Function(line) line.Contains("Method : PrintOpRecord") AndAlso line.Contains(probe))
    End Sub

    <Fact>
    Public Sub DepartmentDoctorsListTheUnitBesideTheDoctor()
        ' A member of the unit: the unit's head first, then the other members with their designations.
        Dim html As String = "<p>[DeptDoctors]</p>"
        ' The placeholder in html is replaced in place, so the method must take it by reference. A
        ' True result is asserted alongside the text.
        Assert.True(PR_PatientRecord.GetDepartmentDoctors(html, "D41", "Consultant Physician"))
        Assert.Contains("Dr. Nisha Varma MBBS, MD", html)
        Assert.Contains("Consultant Physician", html)
        ' The unit's head must come before the other members.
        Assert.True(html.IndexOf("Dr. Thomas Mathew") < html.IndexOf("Dr. Anil Varghese"))
        Assert.Contains("Junior Consultant", html)
        Assert.DoesNotContain("Head of Unit", html)
        ' A member is followed here by their qualifications, never directly by a closing tag.
        Assert.DoesNotContain("Dr. Nisha Varma<", html)
        ' The head himself: no head row, every other member listed.
        html = "[DeptDoctors]"
        PR_PatientRecord.GetDepartmentDoctors(html, "D42", "")
        ' When D42 itself is passed, the head's name appears exactly once, since no separate head
        ' row is added.
        Assert.Equal(1, html.Split({"Thomas Mathew"}, StringSplitOptions.None).Length - 1)
        Assert.Contains("<td>Consultant </td>", html)
        Assert.Contains("Dr. Anil Varghese", html)
    End Sub

    <Fact>
    Public Sub IsValidImageTellsAnImageFromOtherBytes()
        Dim sig As DataTable = New DoctorBLL().GetDoctorSignature("D41")
        ' A stored signature for D41 must be recognised as an image, while plain ASCII bytes must
        ' not.
        Assert.True(PR_PatientRecord.IsValidImage(sig.Rows(0)("sig")))
        Assert.False(PR_PatientRecord.IsValidImage(Text.Encoding.ASCII.GetBytes("not an image")))
    End Sub

    <Fact>
    Public Sub PdfHelpersMakeAPageAndCombineFiles()
        ' CreatePDF2 builds a one-page document; written to two files, it makes the combined file
        ' two pages long.
        Dim one As Byte() = PR_PatientRecord.CreatePDF2()
        Assert.Contains("My Document", PdfText(New PdfReader(one)))
        Dim files As New List(Of String)
        For i As Integer = 1 To 2
            files.Add(Path.GetTempFileName())
            File.WriteAllBytes(files.Last(), one)
        Next
        Dim combined As String = Path.GetTempFileName()
        ' The merged result is written to the given output path, which is then read back as a
        ' single document.
        PR_PatientRecord.CombineMultiplePDFs(files, combined)
        Dim reader As New PdfReader(combined)
        Assert.Equal(2, reader.NumberOfPages)
        Assert.Contains("Testing the iText pdf.", PdfText(reader))
    End Sub
End Class
