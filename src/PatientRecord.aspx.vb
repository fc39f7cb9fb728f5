Imports System.Web.UI
Imports Cylaza.Sysatro.CAS.Domain
Imports System.Math

Partial Class PR_PatientRecord
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to these controls. Page_Load sets
    ''' hdnHidePrint to "Y" when the print right is missing, and the query string adjusts BtnBack,
    ''' DivRightCloseButton and divRightPanel.
    ''' </summary>
    Protected WithEvents DivRightCloseButton As HtmlControls.HtmlGenericControl
    Protected WithEvents divRightPanel As HtmlControls.HtmlGenericControl
    Protected WithEvents btnSaveRemarks As HtmlControls.HtmlInputButton
    Protected WithEvents hdnHidePrint As HtmlControls.HtmlInputHidden
    Protected WithEvents BtnBack As HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Turns the time since d into a phrase in the largest fitting unit. Both counts come from
    ''' CInt, which rounds to nearest rather than truncating. So 13 hours is 0.54 days, dayDiff
    ''' becomes 1 and the result is "1 days ago"; only spans up to about half a day reach the
    ''' same-day branch. A d up to half a day ahead gives a negative secDiff and reads "just now";
    ''' further ahead, no branch applies and Nothing is returned.
    ''' </summary>
    Public Function GetPrettyDate(ByVal d As DateTime) As String
        Dim strPrettyDate As String = Nothing

        ' 1.
        ' Get time span elapsed since the date.
        Dim s As TimeSpan = DateTime.Now.Subtract(d)

        ' 2.
        ' Get total number of days elapsed.
        Dim dayDiff As Integer = CInt((s.TotalDays))

        ' 3.
        ' Get total number of seconds elapsed.
        Dim secDiff As Integer = CInt((s.TotalSeconds))

        ' Years are tested before months, so exactly 365 days falls to the months branch: 365 / 31
        ' = 11.77, floored to "11 Months ago". 366 days gives "1 years ago". Days 1 to 6 print as
        ' they are, and 7 to 30 as weeks rounded up, so 10 / 7 = 1.43 becomes "2 weeks ago".
        If dayDiff > 365 Then
            strPrettyDate = String.Format("{0} years ago", Floor(Convert.ToInt16(dayDiff) / 365))
        ElseIf dayDiff >= 31 Then
            ' Months count as 31 days and are floored: 65 days is 65 / 31 = 2.09, so "2 Months
            ' ago".
            strPrettyDate = String.Format("{0} Months ago", Floor(Convert.ToInt16(dayDiff) / 31))
        ElseIf dayDiff < 7 AndAlso dayDiff > 0 Then
            ' Format in between days.
            strPrettyDate = String.Format("{0} days ago", dayDiff)
        ElseIf dayDiff < 31 AndAlso dayDiff > 6 Then
            ' Format in between weeks.
            strPrettyDate = String.Format("{0} weeks ago", Ceiling(Convert.ToDouble(dayDiff) / 7))
        ElseIf dayDiff = 0 Then
            ' Handle same-day times.
            If secDiff < 60 Then
                ' Less than one minute ago.
                strPrettyDate = "just now"
            ElseIf secDiff < 120 Then
                ' Less than 2 minutes ago.
                strPrettyDate = "1 minute ago"
            ElseIf secDiff < 3600 Then
                ' Less than one hour ago.
                strPrettyDate = String.Format("{0} minutes ago", Floor(Convert.ToDouble(secDiff) / 60))
            ElseIf secDiff < 7200 Then
                ' Less than 2 hours ago.
                strPrettyDate = "1 hour ago"
            ElseIf secDiff < 86400 Then
                ' Less than one day ago.
                strPrettyDate = String.Format("{0} hours ago", Floor(Convert.ToDouble(secDiff) / 3600))
            End If
        End If
        Return strPrettyDate
    End Function

    'Function to Show Desired Menu
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Runs on every request, postbacks included, so the print button is hidden again after
        ' each refresh. The true flag wraps the script in a ready handler so #btnPrintAll exists
        ' when it runs.
        If CheckPrintRights() = False Then
            RunScript("$('#btnPrintAll').css('display', 'none');", True)
            hdnHidePrint.Value = "Y"
        End If

        ' Menu, patient details, panels and allergies load only on the first request; after that
        ' they reload only through the refresh button handlers below.
        If (Not IsPostBack) Then
            Dim obj As New GenFunction
            ' A local request flagged PRSERVICE=Y gets the session user code PRSERVICE instead of
            ' going through GenFunction.CheckSession.
            If Request("PRSERVICE") = "Y" AndAlso Request.IsLocal Then
                Session("UserCode") = "PRSERVICE"
            Else
                obj.CheckSession()
            End If
            LoadPRMenu()
            LoadPatientInfo()
            FixPanels()
            LoadAllergies()
            ' Request gives Nothing for an absent parameter, and VB string comparison treats
            ' Nothing as equal to "". So the Back button also hides when Page is missing, not only
            ' when it is empty.
            If Request("Page") = "" Then
                BtnBack.Visible = False
            End If
            ' When called from NS, the right panel has no close button and is stretched to fill
            ' the window from the top.
            If Request("CallFrom") = "NS" Then
                DivRightCloseButton.Visible = False
                divRightPanel.Style("top") = "0px"
                divRightPanel.Style("height") = "100%"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves only when pt_no is non-empty; the five empty strings fill the remaining arguments. On
    ''' success the save button is hidden and the remarks display shown. Exceptions are logged with
    ''' the method name and raw URL and are not rethrown.
    ''' </summary>
    Private Function SavePatientRemarks() As Boolean
        Dim bllPatient As New PatientBLL
        Try
            Dim PtNo As String = Request("pt_no")
            If PtNo.Length > 0 Then
                If bllPatient.SavePatientRemarks(PtNo, txtRemarks.Value.Trim, "", "", "", "", "") Then
                    btnSaveRemarks.Style("display") = "none"
                    DivRemarks.Style("display") = "block"
                End If
            End If
        Catch ex As Exception
            Dim obj As New GenFunction
            obj.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Function
    Protected Sub btnRefreshAllergy_ServerClick(sender As Object, e As EventArgs) Handles btnRefreshAllergy.ServerClick
        LoadAllergies()
        LoadPatientInfo()
    End Sub

    Protected Sub btnRefreshPatientInfo_ServerClick(sender As Object, e As EventArgs) Handles btnRefreshPatientInfo.ServerClick
        LoadPatientInfo()
    End Sub

    ''' <summary>
    ''' Returns to the caller named by Page and passes on that caller's keys: admission keys for
    ''' IP-side pages, visit keys for OP-side ones. EMROP, WE and EM share one target; CD, CR and
    ''' EMRSEARCHCD share another. Any other value makes no redirect, so the page just renders
    ''' again.
    ''' </summary>
    Protected Sub BtnBack_ServerClick(sender As Object, e As EventArgs) Handles BtnBack.ServerClick
        Dim FromPage As String = Request("Page")
        If FromPage = "NS" Then
            Response.Redirect("../NS/PatientMenu.aspx?pt_no=" & Request("pt_no") + "&IpNo=" + Request("IpNo") + "&DoCode=" + Request("DoCode") + "&AdmitDate=" + Request("AdmitDate"))
        ElseIf FromPage = "EMR" Then
            Response.Redirect("../EMR/IpConsult.aspx?pt_no=" & Request("pt_no") + "&IpNo=" + Request("IpNo") + "&DoCode=" + Request("DoCode") + "&Admitdate=" + Request("Admitdate") + "&CvSlno=" + Request("CvSlno") + "&TrSlno=" + Request("TrSlno"))
        ElseIf FromPage = "DS" Then
            Response.Redirect("../DischargeSummary/DSConsult.aspx?pt_no=" & Request("pt_no") + "&IpNo=" + Request("IpNo") + "&DoCode=" + Request("DoCode") + "&Admitdate=" + Request("Admitdate") + "&CvSlno=" + Request("CvSlno") + "&TrSlno=" + Request("TrSlno"))
        ElseIf FromPage = "EMROP" OrElse FromPage = "WE" Then
            Response.Redirect("../EMR/OPConsult.aspx?pt_no=" & Request("pt_no") + "&VisitNo=" + Request("VisitNo") + "&DoCode=" + Request("DoCode") + "&VisitDate=" + Request("VisitDate"))
        ElseIf FromPage = "EMRIP" Then
            Response.Redirect("../EMR/IPConsult.aspx?pt_no=" & Request("pt_no") + "&IpNo=" + Request("IpNo") + "&DoCode=" + Request("DoCode") + "&AdmitDate=" + Request("AdmitDate"))
        ElseIf FromPage = "EM" Then
            Response.Redirect("../EMR/OPConsult.aspx?pt_no=" & Request("pt_no") + "&VisitNo=" + Request("VisitNo") + "&DoCode=" + Request("DoCode") + "&VisitDate=" + Request("VisitDate"))
        ElseIf FromPage = "CD" OrElse FromPage = "CR" Then
            Response.Redirect("../CareDesk/OPConsult.aspx?pt_no=" & Request("pt_no") + "&VisitNo=" + Request("VisitNo") + "&DoCode=" + Request("DoCode") + "&VisitDate=" + Request("VisitDate") + "&VisitStatus=" + Request("VisitStatus"))
        ElseIf FromPage = "EMRSEARCHCD" Then
            Response.Redirect("../CareDesk/OPConsult.aspx?pt_no=" & Request("pt_no") + "&VisitNo=" + Request("VisitNo") + "&DoCode=" + Request("DoCode") + "&VisitDate=" + Request("VisitDate") + "&VisitStatus=" + Request("VisitStatus"))
        ElseIf FromPage = "MD" Then
            Response.Redirect("../MRD/MRDPatientMenu.aspx?pt_no=" & Request("pt_no") + "&VisitNo=" + Request("VisitNo") + "&DoCode=" + Request("DoCode") + "&VisitDate=" + Request("VisitDate") + "&OPIP=" + Request("OPIP"))
        ElseIf FromPage = "MRD" Then
            Response.Redirect("../MRD/MRDPatientMenu.aspx?pt_no=" & Request("pt_no") + "&IpNo=" + Request("IpNo") + "&DoCode=" + Request("DoCode") + "&Admitdate=" + Request("Admitdate") + "&CvSlno=" + Request("CvSlno") + "&TrSlno=" + Request("TrSlno") + "&OPIP=" + Request("OPIP"))
        ElseIf FromPage = "IPMODULE" Then
            Response.Redirect("../IP/IPPatientDetail.aspx?pt_no=" & Request("pt_no") + "&IpNo=" + Request("IpNo") + "&DoCode=" + Request("DoCode") + "&AdmitDate=" + Request("AdmitDate") + "&from=" + Request("from"))
        End If
    End Sub

    Protected Sub btnSaveRemarks_ServerClick(sender As Object, e As EventArgs) Handles btnSaveRemarks.ServerClick
        SavePatientRemarks()
    End Sub

    ''' <summary>
    ''' addScriptTag wraps the script in a jQuery ready handler; the final True on registration is
    ''' what adds the script tags. The key joins a seconds timestamp with Rnd so that blocks
    ''' registered in the same request get distinct keys, because a repeated type and key is
    ''' registered only once.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {   " + Script + "});"
        End If
        ScriptManager.RegisterClientScriptBlock(Me, Me.[GetType](), System.DateTime.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(1500)), Script, True)
    End Sub

    ''' <summary>
    ''' Sets the session user code to "PR" when the hidden session control posts back.
    ''' </summary>
    Protected Sub hdnSession_ServerClick(sender As Object, e As EventArgs) Handles hdnSession.ServerClick
        Session("UserCode") = "PR"
    End Sub

    ''' <summary>
    ''' True only when the user's menu data for "WE" has a row with CMENU_UNIQUEID PATRECPRINTRIGHT.
    ''' An empty table or any exception gives False, and Page_Load then hides printing.
    ''' </summary>
    Private Function CheckPrintRights() As Boolean
        Dim bllMenu As New MenuBLL
        Dim dtData As New DataTable
        Try
            dtData = bllMenu.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "WE", "S", "")
            If dtData.Rows.Count > 0 Then
                Dim drArr As DataRow() = dtData.Select("CMENU_UNIQUEID='PATRECPRINTRIGHT'")
                If drArr.Length > 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Dim obj As New GenFunction
            obj.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return False
        End Try
    End Function

End Class
