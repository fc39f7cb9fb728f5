Imports System.Text.RegularExpressions

''' <summary>The record's category-wise menu of PT3001 (merged with PT3002) for U1.</summary>
Public Class AdmissionMenuPage
    ''' <summary>
    ''' Filled once by the fixture and shared by every test in AdmissionMenuTests, so all of them
    ''' read the same signed-in render of PT3001.
    ''' </summary>
    Public ReadOnly Menu As String

    Public Sub New()
        Dim client As New PageClient
        client.SignIn("U1", PageClient.RecordUrl("PT3001"))
        Menu = MenuTests.MenuOf(client.Html)
    End Sub
End Class

Public Class AdmissionMenuTests
    Implements IClassFixture(Of AdmissionMenuPage)

    Private ReadOnly menu As String

    Public Sub New(ByVal page As AdmissionMenuPage)
        menu = page.Menu
    End Sub

    ''' <summary>A top-level menu, from its label to the next top-level menu.</summary>
    Private Function Section(ByVal label As String) As String
        ' Lazily matches from the label up to the next top-level divFirst or the closing section
        ' tag, so later menus never leak into a section. An unknown label gives an empty string.
        Return Regex.Match(menu, "'ClsName'>" & Regex.Escape(label) & "</label>[\s\S]*?(?=class='divFirst'|</section>)").Value
    End Function

    ''' <summary>One admission's submenus under Admission Record.</summary>
    Private Function Admission(ByVal ipNo As String) As String
        ' Starts at this admission's Admission link and stops before the next MenuSecond list or
        ' the end of the section, so each admission's submenus are checked on their own.
        Return Regex.Match(Section("Admission Record"), "FormName=Admission&pt_no=PT3001&ip_no=" & ipNo & "[\s\S]*?(?=<ul class='MenuSecond'>|$)").Value
    End Function

    <Fact>
    Public Sub AdmissionRecordAndDischargeSummariesListThePatientsAdmissions()
        ' Newest admission first; IP3001 has an entry of every kind, shown in the menu rows' order.
        Assert.Matches("ip_no=IP3001[\s\S]*ip_no=IP3002", Section("Admission Record"))
        ' Joining the labels with [\s\S]* makes one ordered match, which fails if any submenu is
        ' missing or out of order. The trailing </label> pins the last entry to its exact label.
        Assert.Matches(String.Join("[\s\S]*", {"Progress Notes: Nurses", "Medication Sheet", "Infusion Transfusion Form",
            "History, Examination & Treatment Plan", "Progress Notes: Doctors", "DAILY NURSING CHECKLIST", "SURGICAL SAFETY CHECKLIST",
            "Doctors Orders", "Vital Signs", "TPR Chart", "Pre-Cath Investigations", "Initial Assessment", "Pain Assessment",
            "Blood Sugar Chart", "Braden Risk Assessment", "Operation Notes", "Patient Referral", "Intake Output Chart",
            "Dietary Assessment", "Fall Risk Assessment</label>"}), Admission("IP3001"))
        ' Fall Risk Assessment under IP3001 is reached through two links that carry the same page
        ' type and action.
        Assert.Equal(2, Regex.Matches(Admission("IP3001"), "PAGETYPE=IP31FALL&PageFor=IP&PageAction=FallRisk&").Count)
        For Each label As String In {"Discharge Summary", "Discharge Summary (View)", "Discharge Summary New"}
            ' Each of the three discharge summary menus holds five DsSlno links in total.
            Assert.Equal(5, Regex.Matches(Section(label), "DsSlno=\d+").Count)
        Next
    End Sub

    <Fact>
    Public Sub DischargeSummariesNestOtherDoctorsUnderTheAdmittingDoctorsAndLabelTransferAndCrossVisit()
        ' Discharge Summary: the admitting doctors' summaries are the entries; D2's (a transfer) and
        ' D31's (a cross visit) nest under D1's.
        Dim ds As String = Section("Discharge Summary")
        ' Only the divSecond entries count as top level here: 3001, 3004 and 3005, in that order.
        Assert.Equal({"3001", "3004", "3005"}, Regex.Matches(ds, "class='divSecond'[^>]*DsSlno=(\d+)").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
        ' 3001's entry is followed directly by a MenuThird list. That list holds 3002, labelled
        ' Transfer with day and month, then 3003, labelled Cross visit with date and time, each
        ' with its doctor's name.
        Assert.Matches("DsSlno=3001'[^\n]*Dr.Asha Menon</span></div>\n<ul class='MenuThird'>\n" &
            "<li [^\n]*DsSlno=3002'>\n[^\n]*Transfer - \d\d \w{3} <span[^\n]*Dr.Ravi Kumar</span></div>\n</li>\n" &
            "<li [^\n]*DsSlno=3003'>\n[^\n]*Cross visit\d\d/\d\d/\d{4} [\d:]+<span[^\n]*Dr.Suresh Nair</span></div>\n</li>\n</ul>", ds)
        ' 3004 and 3005 have no nested summaries, but each still renders an empty MenuThird list.
        Assert.Equal(2, Regex.Matches(ds, "<ul class='MenuThird'>\n</ul>").Count)
        ' The viewed and new summaries: one entry each, the transfer and the cross visit labelled under
        ' their own, and the M badge on the summary filed under the merged number PT3002 only.
        For Each label As String In {"Discharge Summary (View)", "Discharge Summary New"}
            Dim view As String = Section(label)
            Assert.Matches("&DoCode=D2&DsSlno=3002 [^\n]*\n<ul class='MenuThird'>\n<li>\n[^\n]*Transfer-\d\d/\d\d/\d{4} ", view)
            Assert.Matches("&DoCode=D31&DsSlno=3003 [^\n]*\n<ul class='MenuThird'>\n<li>\n[^\n]*Cross visit-\d\d/\d\d/\d{4} ", view)
            ' Exactly two nested lists appear in these menus: the transfer's and the cross
            ' visit's.
            Assert.Equal(2, Regex.Matches(view, "MenuThird").Count)
            Assert.Matches("pt_no=PT3002&IpNo=IP3003[^\n]*title='Merged Record'", view)
            Assert.Equal(1, Regex.Matches(view, "title='Merged Record'").Count)
        Next
    End Sub

    <Fact>
    Public Sub EachAdmissionNestsOnlyItsOwnOtherDoctorsSummaries()
        ' Builds a patient with two admissions, each with a summary from D1 and one from another
        ' doctor. The test then checks that every other summary nests under its own IpNo. Finally
        ' deletes in reverse order of insertion, even when an assertion fails.
        Dim db As New ClassDbFunctions()
        Try
            db.ExecuteNonQuery("INSERT INTO patient (pt_no, ptc_ptname) VALUES ('PT3009', 'MARIA DAS')")
            db.ExecuteNonQuery("INSERT INTO admission VALUES ('IP3091', 'PT3009', 'D1', now() - interval '90 days', now() - interval '85 days')," &
                " ('IP3092', 'PT3009', 'D1', now() - interval '30 days', now() - interval '25 days')")
            db.ExecuteNonQuery("INSERT INTO discharge_summary (ds_slno, ip_no, pt_no, do_code, ds_date) VALUES (3091, 'IP3091', 'PT3009', 'D1', now())," &
                " (3092, 'IP3091', 'PT3009', 'D2', now()), (3093, 'IP3092', 'PT3009', 'D1', now()), (3094, 'IP3092', 'PT3009', 'D31', now())")
            Dim client As New PageClient
            client.SignIn("U1", PageClient.RecordUrl("PT3009"))
            Dim children = Regex.Matches(client.Html, "<li data-url='../EMR/IPDischargeSummary.aspx\?IpNo=(\w+)&pt_no=PT3009&DsSlno=(\d+)").
                Cast(Of Match).Select(Function(m) m.Groups(1).Value & " " & m.Groups(2).Value)
            ' Newest admission first: IP3092's child 3094 comes before IP3091's child 3092.
            Assert.Equal({"IP3092 3094", "IP3091 3092"}, children)
        Finally
            db.ExecuteNonQuery("DELETE FROM discharge_summary WHERE pt_no = 'PT3009'")
            db.ExecuteNonQuery("DELETE FROM admission WHERE pt_no = 'PT3009'")
            db.ExecuteNonQuery("DELETE FROM patient WHERE pt_no = 'PT3009'")
        End Try
    End Sub

    <Fact>
    Public Sub DoctorsProgressNotesAreLabelledTransferredOrReferred()
        ' Dates in the labels are replaced with "date", so the expectation holds whatever day the
        ' rows carry.
        Dim notes = Regex.Matches(Admission("IP3001"), "data-opnkey='(\d+)' ><div class='divSelect'></div>\n([^\n]*)\n").
            Cast(Of Match).Select(Function(m) m.Groups(1).Value & " " & Regex.Replace(m.Groups(2).Value, "\d\d/\d\d/\d{4}", "date"))
        Assert.Equal({"3001 date", "3002 date - Transferred", "3003 date - Referred"}, notes)
    End Sub

    <Fact>
    Public Sub AdmissionSubmenusWithoutEntriesAreLeftOut()
        ' IP3002 has vital signs only: Vital Signs and TPR (the same counter) show, nothing else.
        Dim items = Regex.Matches(Admission("IP3002"), "<li data-url='([^?']*)").Cast(Of Match).Select(Function(m) m.Groups(1).Value)
        ' Only the vital signs form and the TPR chart remain; every other admission submenu is
        ' left out because it has no entries.
        Assert.Equal({"CallForms.aspx", "..\EMR\TPRChart.aspx"}, items)
        Assert.Contains("FormName=VitalSigns&ip_no=IP3002", Admission("IP3002"))
    End Sub
End Class
