Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Web

''' <summary>The record's header, allergies, print rights, fixed panels, session and Back.</summary>
Public Class PatientHeaderTests

    ''' <summary>A client signed in as the user, on the patient's record.</summary>
    Private Shared Function Open(ByVal ptNo As String, Optional ByVal user As String = "U1") As PageClient
        ' SignIn follows the redirect back to the record, so the returned client's Html is already
        ' that patient's page.
        Dim client As New PageClient()
        client.SignIn(user, PageClient.RecordUrl(ptNo))
        Return client
    End Function

    ''' <summary>The text inside the element with the id, or Nothing when it is not rendered.</summary>
    Private Shared Function Text(ByVal html As String, ByVal id As String) As String
        ' The capture stops at the first "<", so it takes only leading text. The result is Nothing
        ' when the id is absent and "" when the element is rendered empty; tests assert each case
        ' separately.
        Dim m As Match = Regex.Match(html, "id=""" & id & """[^>]*>([^<]*)")
        Return If(m.Success, HttpUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    Private Shared Sub Sql(ByVal text As String)
        ' Tests use this to change rows that the page reads back, and callers undo their changes
        ' in a Finally block.
        Call New ClassDbFunctions().ExecuteNonQuery(text)
    End Sub

    <Fact>
    Public Sub OpeningTheRecordSignsInAndShowsTheHeader()
        Dim client As New PageClient()
        ' There is no SignIn call here. The assertion below checks that, after any redirects, the
        ' client still ends on the record address with its full query string.
        Dim html As String = client.Get(PageClient.RecordUrl("PT1001", "&Page=EMROP&CallFrom=NS", "01/01/2020"))
        Assert.EndsWith("PR/PatientRecord.aspx?pt_no=PT1001&VisitNo=1&DoCode=D1&VisitDate=01/01/2020&Page=EMROP&CallFrom=NS", client.Url.ToString())
        Assert.Equal("Lakshmi Nair", Text(html, "lblPatientName"))
        ' Worked example: 410 months is 34 years 2 months, which matches the "34Y 2M" age asserted
        ' in SexAndAgeTextSkipMissingParts; the extra 5 days fall in the days part.
        Dim dob As String = Date.Today.AddMonths(-410).AddDays(-5).ToString("dd/MM/yyyy")
        Assert.Equal(dob, Text(html, "lblPatientDob"))
        Assert.Equal(dob, Text(html, "lbldob"))
        ' The absence of this hide script is what keeps the second date-of-birth label visible.
        Assert.DoesNotContain("$('#lbldob').hide();", html)
        Assert.Equal("Contacts : 9847012345", Text(html, "lblPatientContact"))
        Assert.Equal("Star Health", Text(html, "lblpatientInsurance"))
        Assert.Equal("School Teacher", Text(html, "lblPatientOccupation"))
        Assert.Equal("Allergic To Penicillin, Diabetic", Text(html, "txtRemarks"))
        ' The display:block suffix marks the remarks panel as shown when remarks exist; PT1002,
        ' which has none, gets display:none.
        Assert.Matches("id=""DivRemarks"" style=""[^""]*;display:block;""", html)
        Assert.Contains("src=""../Documents\PatientPhoto\PT1001.png"" id=""imgPhoto""", html)
        Assert.Contains("id=""imgVIP""", html)
        Assert.Contains("Back Date Visit", html)
        Assert.Contains("id=""BtnBack""", html)
        Assert.DoesNotContain("id=""DivRightCloseButton""", html)
        ' Today's visit, no Page, no CallFrom; PRSERVICE=Y needs no sign-in.
        html = New PageClient().Get(PageClient.RecordUrl("PT1001", "&PRSERVICE=Y"))
        ' This check proves the header loaded without any sign-in.
        Assert.Equal("PT1001", Text(html, "lblPatientId"))
        Assert.DoesNotContain("Back Date Visit", html)
        Assert.DoesNotContain("id=""BtnBack""", html)
        ' Service mode swaps Back and the back-date link for a close button.
        Assert.Contains("id=""DivRightCloseButton""", html)
    End Sub

    <Fact>
    Public Sub RefreshShowsWhatTheDatabaseHoldsNow()
        Dim client As PageClient = Open("PT1006")
        ' Nothing means the allergy panel is not rendered, so the later count of 1 can only come
        ' from the inserted row.
        Assert.Null(Text(client.Html, "DivAlergy"))
        Try
            ' The rows are changed after the page has loaded, so only the refresh postbacks can
            ' bring them onto the page.
            Sql("INSERT INTO allergies (pt_no, allergy_type, genericname) VALUES ('PT1006', 'D', 'IBUPROFEN')")
            Sql("UPDATE patient SET ptc_ptname = 'GEORGE K THOMAS' WHERE pt_no = 'PT1006'")
            client.PostBack("btnRefreshAllergy")
            Assert.Contains("Allergies ( 1 Nos. )", client.Html)
            Assert.Contains("Ibuprofen", client.Html)
            ' The name is stored in upper case but shown in title case, and the allergy refresh
            ' reloads it as well.
            Assert.Equal("George K Thomas", Text(client.Html, "lblPatientName"))
            Sql("UPDATE patient SET ptc_ptname = 'GEORGE THOMAS' WHERE pt_no = 'PT1006'")
            client.PostBack("btnRefreshPatientInfo")
            Assert.Equal("George Thomas", Text(client.Html, "lblPatientName"))
        Finally
            ' Runs even when an assertion fails, so other tests still see PT1006 with no allergies
            ' and its original name.
            Sql("DELETE FROM allergies WHERE pt_no = 'PT1006'")
            Sql("UPDATE patient SET ptc_ptname = 'GEORGE THOMAS' WHERE pt_no = 'PT1006'")
        End Try
    End Sub

    <Fact>
    Public Sub SavedRemarksAreStoredAndShown()
        Dim client As PageClient = Open("PT1006")
        ' Ticks make the text unique per run, so the final check cannot pass on remarks saved by
        ' an earlier run.
        Dim remarks As String = "needs wheelchair " & Date.Now.Ticks
        client.PostBack("btnSaveRemarks", New Dictionary(Of String, String) From {{"txtRemarks", remarks}})
        Assert.Matches("id=""DivRemarks"" style=""[^""]*;display:block;""", client.Html)
        ' Fetching the same address again proves the remarks were stored, not just echoed back.
        ' Words come back title-cased, for example "needs wheelchair 123" becomes "Needs
        ' Wheelchair 123", so the digits are compared as they are.
        Assert.Equal("Needs Wheelchair " & remarks.Split(" "c)(2), Text(client.Get(client.Url.ToString()), "txtRemarks"))
    End Sub

    <Fact>
    Public Sub BackGoesToTheScreenThatPageNames()
        ' Each Page code maps to a fragment of the expected redirect. XX is not mapped, so no
        ' redirect is expected and the page comes back with status OK.
        Dim targets As New Dictionary(Of String, String) From {
            {"NS", "/NS/PatientMenu.aspx?pt_no=PT1001&IpNo=IP9&"}, {"EMR", "/EMR/IpConsult.aspx?pt_no=PT1001&IpNo=IP9&"},
            {"DS", "/DischargeSummary/DSConsult.aspx?pt_no=PT1001&IpNo=IP9&"}, {"EMROP", "/EMR/OPConsult.aspx?pt_no=PT1001&VisitNo=1&"},
            {"WE", "/EMR/OPConsult.aspx?pt_no=PT1001&VisitNo=1&"}, {"EMRIP", "/EMR/IPConsult.aspx?pt_no=PT1001&IpNo=IP9&"},
            {"EM", "/EMR/OPConsult.aspx?pt_no=PT1001&VisitNo=1&"}, {"CD", "/CareDesk/OPConsult.aspx?pt_no=PT1001&VisitNo=1&"},
            {"CR", "/CareDesk/OPConsult.aspx?pt_no=PT1001&VisitNo=1&"}, {"EMRSEARCHCD", "/CareDesk/OPConsult.aspx?pt_no=PT1001&VisitNo=1&"},
            {"MD", "/MRD/MRDPatientMenu.aspx?pt_no=PT1001&VisitNo=1&"}, {"MRD", "/MRD/MRDPatientMenu.aspx?pt_no=PT1001&IpNo=IP9&"},
            {"IPMODULE", "/IP/IPPatientDetail.aspx?pt_no=PT1001&IpNo=IP9&"}, {"XX", Nothing}}
        Dim client As PageClient = Open("PT1001")
        For Each target In targets
            ' IpNo is always sent, so each target shows whether that screen takes the admission
            ' number or the visit number.
            client.Get(PageClient.RecordUrl("PT1001", "&IpNo=IP9&Page=" & target.Key))
            ' With follow False, the redirect is left unfollowed and its target stays readable in
            ' Location.
            client.PostBack("BtnBack", follow:=False)
            If target.Value Is Nothing Then
                Assert.Equal(Net.HttpStatusCode.OK, client.Status)
            Else
                Assert.Contains(target.Value, client.Location)
            End If
        Next
    End Sub

    <Fact>
    Public Sub SessionButtonSignsThePageUserIn()
        Dim client As PageClient = Open("PT1001")
        ' A hidden field with no value means printing is allowed before the session postback.
        Assert.Contains("id=""hdnHidePrint"" type=""hidden"" /", client.Html)
        client.PostBack("hdnSession")
        ' The user "PR" holds no print right.
        client.Get(client.Url.ToString())
        Assert.Contains("id=""hdnHidePrint"" type=""hidden"" value=""Y""", client.Html)
    End Sub

    <Fact>
    Public Sub SexAndAgeTextSkipMissingParts()
        Dim client As PageClient = Open("PT1001")
        ' StartsWith is used because the days part depends on today's date.
        Assert.StartsWith("Female/ 34Y 2M ", Text(client.Html, "lblPatientAge"))
        Dim expected As New Dictionary(Of String, String) From {
            {"PT1002", "Male/ 40Y"}, {"PT1003", "Transgender 12D"}, {"PT1004", "Other"}, {"PT1005", "8Y"}}
        For Each patient In expected
            Assert.Equal(patient.Value, Text(client.Get(PageClient.RecordUrl(patient.Key)), "lblPatientAge"))
        Next
    End Sub

    <Fact>
    Public Sub AddressAndOptionalPartsFollowThePatient()
        Dim client As PageClient = Open("PT1002")
        Assert.Equal("Mg Road, Kerala, 682011", Text(client.Html, "lblPatientAddress"))
        ' Empty and absent differ here: the insurance label is rendered blank, while the
        ' occupation label is not rendered at all.
        Assert.Equal("", Text(client.Html, "lblpatientInsurance"))
        Assert.Matches("id=""DivRemarks"" style=""[^""]*;display:none;""", client.Html)
        Assert.Null(Text(client.Html, "lblPatientOccupation"))
        Assert.Contains("src=""../Img/nophoto.png"" id=""imgPhoto""", client.Html)
        Assert.Contains("id=""imgVVIP""", client.Html)
        Assert.DoesNotContain("id=""imgVIP""", client.Html)
        client.Get(PageClient.RecordUrl("PT1003"))
        Assert.Equal("", Text(client.Html, "lblPatientAddress"))
        Assert.Equal("", Text(client.Html, "lblPatientContact"))
        Assert.DoesNotContain("id=""imgVVIP""", client.Html)
    End Sub

    <Fact>
    Public Sub AllergiesAreNumberedAcrossBothLists()
        Dim client As PageClient = Open("PT1001")
        Assert.Contains("Allergies ( 3 Nos. )", client.Html)
        ' The numbering continues from the first list into the second, giving 1, 2 and 3 rather
        ' than restarting.
        Assert.Matches("1\.</td>[^>]*>Amoxicillin \(Moxikind 500\) </td>.*2\.</td>[^>]*>Aspirin</td>.*3\.</td>[^>]*>Food \(Peanuts\) </td>", client.Html)
        client.Get(PageClient.RecordUrl("PT1002"))
        Assert.Matches("Allergies \( 1 Nos\. \).*1\.</td>[^>]*>Environment \(Dust Mites\) </td>", client.Html)
        client.Get(PageClient.RecordUrl("PT1003"))
        Assert.Null(Text(client.Html, "DivAlergy"))
    End Sub

    <Fact>
    Public Sub PrintRightAndFixedPanelsFollowTheSignedInUser()
        ' User, its doctor's fixed panel (0 none, 1 dialog, 2 patient info, 3 both), print right.
        For Each user In {Tuple.Create("U1", 1, True), Tuple.Create("U2", 2, False), Tuple.Create("U11", 3, False), Tuple.Create("U12", 0, False)}
            Dim html As String = Open("PT1001", user.Item1).Html
            Assert.Equal(user.Item3, html.Contains("id=""hdnHidePrint"" type=""hidden"" /"))
            Assert.Equal(Not user.Item3, html.Contains("$('#btnPrintAll').css('display', 'none');"))
            ' The dialog panel opens for codes 1 and 3, and the patient-info panel for codes 2 and
            ' 3; code 3 opens both.
            Assert.Equal(user.Item2 = 1 Or user.Item2 = 3, html.Contains("$('img','#DivDialogTitle').click();"))
            Assert.Equal(user.Item2 >= 2, html.Contains("$('img','#divPinPatientInfo').click();"))
        Next
    End Sub

    <Fact>
    Public Sub MissingPtNoIsLoggedAndThePageStillServed()
        ' The tick value makes the log line from this run distinguishable from earlier ones.
        Dim probe As String = "Probe=" & Date.Now.Ticks
        Dim client As PageClient = Open("PT1001")
        ' The request has no pt_no. The page must still answer OK with a blank patient ID, and the
        ' logged error line must carry this request's probe.
        client.Get(PageClient.Site & "PR/PatientRecord.aspx?VisitNo=1&DoCode=D1&" & probe)
        Assert.Equal(Net.HttpStatusCode.OK, client.Status)
        Assert.Equal("", Text(client.Html, "lblPatientId").Trim())
        Assert.Contains(File.ReadAllLines(PageClient.LogFile), Function(line) line.Contains("Method : LoadPatientInfo") AndAlso line.Contains(probe))
    End Sub
End Class
