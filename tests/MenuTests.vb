Imports System.Text.RegularExpressions

''' <summary>The record's menu of PT2001 (merged with PT2002) for U1, category-wise and episode-wise.</summary>
Public Class MenuPages
    Public ReadOnly Category, Episode As String

    Public Sub New()
        Dim client As New PageClient
        client.SignIn("U1", PageClient.RecordUrl("PT2001"))
        Category = MenuTests.MenuOf(client.Html)
        client.PostBack("drpMenuOrder", New Dictionary(Of String, String) From {{"drpMenuOrder", "E"}})
        Episode = MenuTests.MenuOf(client.Html)
    End Sub
End Class

Public Class MenuTests
    Implements IClassFixture(Of MenuPages)

    Private ReadOnly pages As MenuPages

    Public Sub New(ByVal pages As MenuPages)
        Me.pages = pages
    End Sub

    Public Shared Function MenuOf(ByVal html As String) As String
        Return Regex.Match(html, "<section id=""menuContainer""[\s\S]*?</section>").Value
    End Function

    Private Shared Function Open(ByVal userCode As String, ByVal url As String) As String
        Dim client As New PageClient
        client.SignIn(userCode, url)
        Return MenuOf(client.Html)
    End Function

    ''' <summary>The top-level menus' labels in the order shown.</summary>
    Private Shared Function TopMenus(ByVal menu As String) As String()
        Return Regex.Matches(menu, "class='divFirst'.*?<label class='ClsName'>(?:<label class='ClsName'>)?([^<]+)</label>").
            Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    Private Shared Function Day(ByVal daysAgo As Integer) As String
        Return Date.Today.AddDays(-daysAgo).ToString("dd\/MM\/yyyy")
    End Function

    <Fact>
    Public Sub CategoryWiseMenuListsEveryMenuWithEntriesInCategoryOrder()
        Assert.Equal(New String() {"Physical Files", "Registration", "Consultation Record", "OP History Record",
            "Nurses Assessment Summary", "Forms", "Admission Record", "Emergency Record", "Operation Notes", "ER Assessment",
            "Investigation Results", "Immunization History", "Admission History", "Consent", "Doctors Order OP",
            "Diabetic Passport"}, TopMenus(pages.Category))
        Assert.Contains("CallForms.aspx?FormName=Registration&pt_no=PT2001&MenuId=PR02'", pages.Category)
    End Sub

    <Fact>
    Public Sub EpisodeWiseMenuPostsBackInEpisodeOrder()
        Assert.Equal(New String() {"Registration", "Physical Files", "Investigation Results", "Admission Record",
            "Admission History", "Consultation Record", "OP History Record", "Emergency Record", "ER Assessment",
            "Nurses Assessment Summary", "Doctors Order OP", "Operation Notes", "Consent", "Forms",
            "Immunization History", "Diabetic Passport"}, TopMenus(pages.Episode))
    End Sub

    <Fact>
    Public Sub ChecklistModeListsTheChecklistsEntriesForOpAndIpPages()
        Dim op As String = Open("U1", PageClient.RecordUrl("PT2001", "&Page=EMROP&Ck_Code=CK22&Visidate=" & Day(5)))
        Assert.Contains("<label class='ClsName'>BLOOD TRANSFUSION CHECK<label>", op)
        Assert.Equal(2, Regex.Matches(op, "DynSave\.aspx\?FormCode=CK22&serial=\d+&pt_no=PT2001&VisitNo=1&docode=D1&Visidate=" & Day(5)).Count)
        Dim ip As String = Open("U1", PageClient.RecordUrl("PT2001", "&Page=EMRIP&Ck_Code=CK22&IpNo=IP2001&AdmitDate=" & Day(60)))
        Assert.Equal(2, Regex.Matches(ip, "&IpNo=IP2001&docode=D1&AdmitDate=" & Day(60) & "&Callfrom=PR").Count)
    End Sub

    <Fact>
    Public Sub VisitsOfMergedNumbersAreBadgedAndRestrictedDoctorsMarked()
        ' OP History Record: only PT2002's visit carries the M badge and opens PT2002.
        Dim history As String = Regex.Match(pages.Category, "OP History Record</label>[\s\S]*?(?=class='divFirst')").Value
        Assert.Equal(1, Regex.Matches(history, "title='Merged Record'").Count)
        Assert.Matches("pt_no=PT2002&VisitDate=[^']*&opn_key=2004[^\n]*\n.*title='Merged Record'", history)
        ' Consultation Record: D21's treatment summary is restricted, the others are not.
        Assert.Contains("data-restrict='Y' data-url='../EMR/TeatmentSummaryPrint.aspx?VisitNo=2&DoCode=D21", pages.Category)
        Assert.Equal(2, Regex.Matches(pages.Category, "data-restrict='N'").Count)
        ' Nurses Assessment Summary: two assessments on one day give one entry.
        Dim nurses As String = Regex.Match(pages.Category, "<label class='ClsName'>Nurses Assessment Summary</label>[\s\S]*?</ul>").Value
        Assert.Equal(2, Regex.Matches(nurses, "<li ").Count)
    End Sub

    <Fact>
    Public Sub FormsLinkSingleEntryChecklistsDirectlyAndGiveEachSavedPageItsHeading()
        Dim forms As String = Regex.Match(pages.Category, "<label class='ClsName'>Forms</label>[\s\S]*?(?=class='divFirst')").Value
        ' Single entry: the heading links the entry and its list stays empty; multi entry: one item each.
        Assert.Matches("<li data-url='../DynSave.aspx\?FormCode=CK21&serial=\d+[^\n]*\n[^\n]*Fall Risk Checklist</label></div>\n<ul class='MenuFourth'>\n</ul>", forms)
        Assert.Matches("<li>\n[^\n]*Blood Transfusion Check</label></div>\n<ul class='MenuFourth'>\n(<li data-url='../DynSave.aspx\?FormCode=CK22[^\n]*\n[^\n]*\n</li>\n){2}</ul>", forms)
        ' Dynamic pages: two saves of one type give two headings; a tree without its PageStartFor_ row
        ' keeps the previous page's action; a type without a tree keeps an empty list.
        Assert.Equal(2, Regex.Matches(forms, "Wound Assessment<label>").Count)
        Assert.Contains("PAGETYPE=DP22&PageFor=OP&PageAction=WoundCare&", forms)
        Assert.Contains("Pain Score<label></div>" & vbLf & "<ul class='MenuFourth'>" & vbLf & "</ul>", forms)
    End Sub

    <Fact>
    Public Sub InvestigationResultsFromDateFollowsTheMenusBeforeIt()
        ' Category order: the nurses assessments (last menu before it) give the from-date.
        Assert.Contains("LabResults.aspx?Pt_No=PT2001&Page=Treatment&Fdate=" & Day(30) & "&Tdate=" & Day(0), pages.Category)
        Assert.Contains("RadiologyResults.aspx?Pt_No=PT2001&Page=Treatment&Fdate=" & Day(30) & "&", pages.Category)
        ' Episode order: no visit menu came before, so Lab Results falls back to the latest admission.
        Assert.Contains("LabResults.aspx?Pt_No=PT2001&Page=Treatment&Fdate=" & Day(60) & "&Tdate=" & Day(0), pages.Episode)
        Assert.Contains("RadiologyResults.aspx?Pt_No=PT2001&Page=Treatment&Fdate=&", pages.Episode)
    End Sub

    <Fact>
    Public Sub ImmunizationHistoryTakesDoctorAndDateFromRequestElseLatestVisit()
        Assert.Contains("Page=IMMUNIZATIONDET&PT_NO=PT2001&DoCode=D1&VisitDate=" & Day(0) & "&", pages.Category)
        Dim noDate As String = Open("U1", PageClient.RecordUrl("PT2001", "", ""))
        Assert.Contains("Page=IMMUNIZATIONDET&PT_NO=PT2001&DoCode=D2&VisitDate=" & Day(5) & "&", noDate)
    End Sub

    <Fact>
    Public Sub UserWithoutMenuRowsGetsTheNoRightsNotice()
        Dim menu As String = Open("U2", PageClient.RecordUrl("PT2001"))
        Assert.Contains("There is no menu available for you. You have no rights !", menu)
        Assert.DoesNotContain("divPrMenu", menu)
    End Sub
End Class
