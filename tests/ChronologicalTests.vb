Imports System.Text.RegularExpressions

''' <summary>The chronological menu (drpMenuOrder "O") and the relative-date headings of its entries.</summary>
Public Class ChronologicalTests
    ''' <summary>Switches the patient's record to chronological order; gives its list (the page stays in client.Html).</summary>
    Private Shared Function Chronology(ByVal client As PageClient, ByVal ptNo As String) As String
        ' Signs in, then posts back drpMenuOrder with "O". The returned slice runs from the
        ' ulchronology marker to the first closing list and div after it.
        client.SignIn("U1", PageClient.RecordUrl(ptNo))
        Dim html As String = client.PostBack("drpMenuOrder", New Dictionary(Of String, String) From {{"drpMenuOrder", "O"}})
        Dim start As Integer = html.IndexOf("id='ulchronology'")
        Return html.Substring(start, html.IndexOf("</ul></div>", start) - start)
    End Function

    <Fact>
    Public Sub ChronologicalOrderListsEveryRecordUnderDateHeadingsAndCategoryBringsTheMenuBack()
        Dim client As New PageClient()
        Dim list As String = Chronology(client, "PT5001")
        Dim html As String = client.Html
        Assert.Contains("$('#menuContainer').addClass('menuContainerchronological');$('#divCheck').hide();", html)
        ' PT5001's 22 records, each an entry, and an Admission entry for each of its two admissions.
        Assert.Equal(24, Regex.Matches(list, "<li ").Count)
        Dim headings = Regex.Matches(list, "font-weight:bold;'>([^<]+)</div>").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
        ' Headings are relative to now, so SkipWhile drops any headings before "1 days ago" and
        ' the rest are compared in order.
        Assert.Equal({"1 days ago", "3 days ago", "3 weeks ago", "2 Months ago", "1 years ago", "3 years ago"}, headings.SkipWhile(Function(h) h <> "1 days ago"))
        ' The open admission's entries show, its Admission entry follows them; the discharged one's
        ' Admission entry heads its hidden entries.
        Dim openAdmission As Integer = list.IndexOf("FormName=Admission&pt_no=PT5001&ip_no=IP5002")
        ' All of IP5002's entries come before its Admission entry, which in turn comes before the
        ' Reference Request entry.
        Assert.True(list.LastIndexOf("ip_no=IP5002&pt_no=PT5001") < openAdmission AndAlso openAdmission < list.IndexOf("Reference Request"))
        Assert.Contains("<li  class='classIP5001' id='admit'", list)
        ' The discharged admission's entries carry display:none and the nextprev class next to
        ' their classIP5001 group.
        Assert.Contains("<li  style='display:none;' class='nextprev classIP5001'  data-url='../EMR/IPDiscahrgeSummaryDynamicView.aspx?IpNo=IP5001", list)
        ' The emergency visit's ER mark, the restricted doctor's visit, the registration with its menu's EMC_PARAM.
        Assert.Contains("title='Emergency Visit'>ER</span>", list)
        Assert.Contains("data-restrict='Y' data-url='../EMR/TeatmentSummaryPrint.aspx?VisitNo=2&DoCode=D51", list)
        Assert.Contains("title='Treatment Summary restricted'", list)
        Assert.Contains("&Page=EM&CallModule=WE&MenuId=PR02'", list)

        ' Posting back "C" removes the chronological list, restores divPrMenu, and the registered
        ' script removes the chronological class and shows divCheck again.
        html = client.PostBack("drpMenuOrder", New Dictionary(Of String, String) From {{"drpMenuOrder", "C"}})
        Assert.DoesNotContain("id='ulchronology'", html)
        Assert.Contains("<div id='divPrMenu'", html)
        Assert.Contains("$('#menuContainer').removeClass('menuContainerchronological');  $('#divprevnext').hide();$('#divCheck').show();", html)
    End Sub

    <Fact>
    Public Sub AnOpenAdmissionWithTheOldestRowsGetsItsAdmissionEntryAndStoredNamesShowAsText()
        ' Sets up an open admission (no discharge date) with one dynamic page entry whose page
        ' name and user name hold markup. Both must come back HTML-encoded as text. Finally
        ' removes the rows in reverse order of insertion.
        Dim db As New ClassDbFunctions()
        Try
            db.ExecuteNonQuery("INSERT INTO patient (pt_no, ptc_ptname) VALUES ('PT5002', 'ANNA JOHN')")
            db.ExecuteNonQuery("INSERT INTO admission VALUES ('IP5003', 'PT5002', 'D1', now() - interval '2 days', NULL)")
            db.ExecuteNonQuery("INSERT INTO dynamic_page (edn_type, edc_repkey) VALUES ('DP52', 'Sepsis <b>Bundle</b>')")
            db.ExecuteNonQuery("INSERT INTO dynamic_page_data (edn_type, pt_no, hocode, opip, ip_no, do_code, dfd_date, usc_name)" &
                " VALUES ('DP52', 'PT5002', 'H1', 'IP', 'IP5003', 'D1', now() - interval '1 day', 'NURSE <i>RIYA</i>')")
            Dim list As String = Chronology(New PageClient(), "PT5002")
            Assert.Contains("FormName=Admission&pt_no=PT5002&ip_no=IP5003", list)
            Assert.Contains(">Sepsis &lt;b&gt;Bundle&lt;/b&gt;<br/>", list)
            Assert.Contains("NURSE &lt;i&gt;RIYA&lt;/i&gt;</span>", list)
        Finally
            db.ExecuteNonQuery("DELETE FROM dynamic_page_data WHERE pt_no = 'PT5002'")
            db.ExecuteNonQuery("DELETE FROM dynamic_page WHERE edn_type = 'DP52'")
            db.ExecuteNonQuery("DELETE FROM admission WHERE pt_no = 'PT5002'")
            db.ExecuteNonQuery("DELETE FROM patient WHERE pt_no = 'PT5002'")
        End Try
    End Sub

    <Fact>
    Public Sub PrettyDateNamesTheAgeInTheLargestUnit()
        Dim page As New PR_PatientRecord()
        ' Each span is subtracted from Now just before GetPrettyDate reads Now again, so the
        ' elapsed time is slightly longer than the key. Worked cases: 13 hours is 0.54 days, which
        ' CInt rounds to 1, giving "1 days ago". 90 minutes is 5400 s, under 7200, giving "1 hour
        ' ago". 7 days is 7 / 7 = 1, rounded up to 1, giving "1 weeks ago".
        Dim cases As New Dictionary(Of TimeSpan, String) From {
            {TimeSpan.FromDays(800), "2 years ago"}, {TimeSpan.FromDays(366), "1 years ago"},
            {TimeSpan.FromDays(65), "2 Months ago"}, {TimeSpan.FromDays(31), "1 Months ago"},
            {TimeSpan.FromDays(10), "2 weeks ago"}, {TimeSpan.FromDays(7), "1 weeks ago"},
            {TimeSpan.FromDays(6), "6 days ago"}, {TimeSpan.FromHours(13), "1 days ago"},
            {TimeSpan.FromHours(3), "3 hours ago"}, {TimeSpan.FromMinutes(90), "1 hour ago"},
            {TimeSpan.FromMinutes(10), "10 minutes ago"}, {TimeSpan.FromSeconds(90), "1 minute ago"},
            {TimeSpan.FromSeconds(5), "just now"}}
        For Each c In cases
            Assert.Equal(c.Value, page.GetPrettyDate(DateTime.Now - c.Key))
        Next
    End Sub
End Class
