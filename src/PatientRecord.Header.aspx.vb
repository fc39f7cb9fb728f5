' Fills the header of a patient record page from the patient number in the request, using
' PatientBLL for demographics, SettingsBLL for image and panel settings, and AllergiesBLL for
' allergies. The patient row is written into pairs of HTML controls: name, age, date of birth,
' contact, address, remarks, occupation, photo and VIP icons. Allergies become a numbered,
' HTML-encoded table that is shown only when it has rows. The doctor's setting in session decides
' which panel clicks are queued as client script. Errors are logged and not rethrown, so the page
' renders with whatever was filled before the failure.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports Cylaza.Sysatro.CAS.Core
Imports Cylaza.Sysatro.CAS.Domain
Imports System.IO
Imports System.Web.Services

Partial Public Class PR_PatientRecord
    Inherits System.Web.UI.Page

    Protected WithEvents lblVisitDate As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents imgPhoto As HtmlImage
    Protected WithEvents imgVIP As HtmlImage
    Protected WithEvents imgVVIP As HtmlImage

    Protected WithEvents lblPatientId As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblPatientName As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblPatientAge As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblPatientDob As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblPatientContact As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblpatientInsurance As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblPatientAddress As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblPatientOccupation As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtRemarks As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents DivRemarks As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents DivAlergy As System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' These four get the same id, name, date of birth and age text as their lblPatient
    ''' counterparts, so both places on the page always match.
    ''' </summary>
    Protected WithEvents lblid As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblname As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbldob As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblAge As System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' Reads pt_no from the request; if it is absent, patno.Length throws and the catch only logs
    ''' it, leaving every control at its markup default.
    ''' </summary>
    Private Function LoadPatientInfo() As Boolean
        Dim BLLPatient As New PatientBLL
        Dim dt As New DataTable
        Dim objGen As New GenFunction
        Dim strAge As String
        Dim objSettingBll As New SettingsBLL
        Dim objSetting As New HospitalSettingsDto
        Try
            objSetting = objSettingBll.GetHospitalSettings()
            Dim patno As String = Request.Item("pt_no")
            If patno.Length > 0 Then
                ' Only the first returned row is used; an empty result makes Rows(0) throw, and
                ' the catch block handles it.
                dt = BLLPatient.GetPatientById(patno.Trim(), String.Empty, String.Empty, String.Empty, String.Empty)
                lblPatientId.InnerText = dt.Rows(0)("PT_NO")
                lblid.InnerText = dt.Rows(0)("PT_NO")
                lblPatientName.InnerText = StrConv(dt.Rows(0)("PTC_PTNAME"), Global.Microsoft.VisualBasic.VbStrConv.ProperCase)
                lblname.InnerText = StrConv(dt.Rows(0)("PTC_PTNAME"), Global.Microsoft.VisualBasic.VbStrConv.ProperCase)
                ' strAge is reused three times: for the formatted date of birth, then for the sex
                ' and age text, then for the address, so it is cleared before each new use.
                strAge = objGen.GetDateString(dt.Rows(0)("PTD_DOB"), "dd/MM/yyyy")
                lblPatientDob.InnerText = strAge
                lblVisitDate.InnerText = Request.Item("VisitDate")
                ' This is a plain string comparison against today formatted as dd/MM/yyyy, so a
                ' VisitDate in any other format, such as one without leading zeros, is also
                ' flagged as a back-dated visit.
                If Request.Item("VisitDate") <> objGen.GetDateString(Date.Today, "dd/MM/yyyy") Then
                    RunScript(" $(document).ready(function () {$('#divVisitInfo').css('background-color', 'rgb(245, 11, 11)');});", False)
                    RunScript(" $(document).ready(function () {$('#divVisitInfo').attr('title', 'Back Date Visit');});", False)
                End If
                ' An empty date-of-birth string hides the duplicate label on the client instead of
                ' showing a blank.
                If strAge <> "" Then
                    lbldob.InnerText = strAge
                Else
                    RunScript(" $(document).ready(function () {$('#lbldob').hide();});", False)
                End If
                strAge = ""
                ' A null sex leaves the text empty, and any code other than F, M or T becomes
                ' "Other".
                If Not IsDBNull(dt.Rows(0)("PTC_SEX")) Then
                    If dt.Rows(0)("PTC_SEX") = "F" Then
                        strAge = "Female"
                    ElseIf dt.Rows(0)("PTC_SEX") = "M" Then
                        strAge = "Male"
                    ElseIf dt.Rows(0)("PTC_SEX") = "T" Then
                        strAge = "Transgender"
                    Else
                        strAge = "Other"
                    End If
                End If
                ' Each age part is added only when above zero, so sex M with 34 years, 2 months
                ' and 0 days gives "Male" then "Male/ 34Y" then "Male/ 34Y 2M". With null sex, 0
                ' years and 5 months it gives just "5M".
                If dt.Rows(0)("PTN_YEARAGE") > 0 Then
                    If strAge <> "" Then strAge = strAge + "/ "
                    strAge = strAge & dt.Rows(0)("PTN_YEARAGE") & "Y"
                End If
                If dt.Rows(0)("PTN_MONTHAGE") > 0 Then
                    If strAge <> "" Then strAge = strAge + " "
                    strAge = strAge & dt.Rows(0)("PTN_MONTHAGE") & "M"
                End If
                If dt.Rows(0)("PTN_DAYAGE") > 0 Then
                    If strAge <> "" Then strAge = strAge + " "
                    strAge = strAge & dt.Rows(0)("PTN_DAYAGE") & "D"
                End If

                lblPatientAge.InnerText = strAge
                lblAge.InnerText = strAge
                ' IIf evaluates both branches before choosing, and its Object result is assigned
                ' to the label text.
                lblPatientContact.InnerText = IIf(IsDBNull(dt.Rows(0)("PTC_MOBILE")), "", "Contacts : " & dt.Rows(0)("PTC_MOBILE"))
                lblpatientInsurance.InnerText = IIf(IsDBNull(dt.Rows(0)("PTC_INSURANCECOMPANY")), "", dt.Rows(0)("PTC_INSURANCECOMPANY"))
                strAge = ""
                ' Every non-null address part is followed by ", ". Trim removes the final space
                ' and Substring drops the trailing comma. For example, "park road" and "400"
                ' become "park road, 400, ", then "park road, 400,", then "Park Road, 400".
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD1")) Then
                    strAge = dt.Rows(0)("PTC_LOADD1") & ", "
                End If
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD2")) Then
                    strAge = strAge & dt.Rows(0)("PTC_LOADD2") & ", "
                End If
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD3")) Then
                    strAge = strAge & dt.Rows(0)("PTC_LOADD3") & ", "
                End If
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD4")) Then
                    strAge = strAge & dt.Rows(0)("PTC_LOADD4") & ", "
                End If
                If Not IsDBNull(dt.Rows(0)("PTC_LOPIN")) Then
                    strAge = strAge & dt.Rows(0)("PTC_LOPIN") & ", "
                End If
                strAge = strAge.Trim
                If strAge.Length > 0 Then
                    strAge = StrConv(strAge.Substring(0, strAge.Length - 1), Global.Microsoft.VisualBasic.VbStrConv.ProperCase)
                End If
                lblPatientAddress.InnerText = strAge
                ' The remarks box stays hidden unless the patient has alert remarks.
                DivRemarks.Style.Item("display") = "none"
                If Not IsDBNull(dt.Rows(0)("PtAlertRemarks")) Then
                    txtRemarks.InnerText = StrConv(dt.Rows(0)("PtAlertRemarks"), Global.Microsoft.VisualBasic.VbStrConv.ProperCase)
                    DivRemarks.Style.Item("display") = "block"
                Else
                    txtRemarks.InnerText = ""
                    DivRemarks.Style.Item("display") = "none"
                End If
                If Not IsDBNull(dt.Rows(0)("OCCUPATION")) Then
                    lblPatientOccupation.Visible = True
                    lblPatientOccupation.InnerText = StrConv(dt.Rows(0)("OCCUPATION"), Global.Microsoft.VisualBasic.VbStrConv.ProperCase)
                Else
                    ' Visible False stops the server control from rendering at all, so the blank
                    ' text is never sent.
                    lblPatientOccupation.InnerText = " "
                    lblPatientOccupation.Visible = False
                End If
                If Not IsDBNull(dt.Rows(0)("PatientPhoto")) Then
                    ' The photo source is set only when a file name exists; otherwise the image
                    ' keeps whatever Src the markup gave it.
                    imgPhoto.Src = objSetting.WebImagePath & "\PatientPhoto\" & dt.Rows(0)("PatientPhoto")
                End If
            End If
            ' This runs outside the patient-number block but is guarded by the row count. Code VI
            ' shows the VIP icon, VV shows the VVIP icon, and other values change neither.
            If dt.Rows.Count > 0 Then
                If Not IsDBNull(dt.Rows(0)("PTC_PTTYPE")) Then
                    If dt.Rows(0)("PTC_PTTYPE") = "VI" Then
                        imgVIP.Visible = True
                    ElseIf dt.Rows(0)("PTC_PTTYPE") = "VV" Then
                        imgVVIP.Visible = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' Logs the method name, message and raw URL, then swallows the exception.
            objGen.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Function

    ''' <summary>
    ''' Looks up the doctor's settings by the DoCode session value. FixedConsultPanel 1 clicks the
    ''' dialog title image, 2 clicks the patient info pin image, 3 clicks both, and any other value
    ''' queues nothing.
    ''' </summary>
    Private Sub FixPanels()
        Dim objDoSettings As New DoctorSettingsDto
        Dim objDoSettingsBLL As New SettingsBLL
        objDoSettings = objDoSettingsBLL.GetDoctorSettings(Session("DoCode"))
        Select Case objDoSettings.FixedConsultPanel
            Case 1
                RunScript("$('img','#DivDialogTitle').click();", True)
            Case 2
                RunScript("$('img','#divPinPatientInfo').click();", True)
            Case 3
                RunScript("$('img','#DivDialogTitle').click();$('img','#divPinPatientInfo').click();", True)
        End Select
    End Sub

    ''' <summary>
    ''' Builds the allergy panel from two RetrieveAsDt calls that differ only in their third
    ''' argument. A missing pt_no throws at Length, and the catch block logs it and returns False.
    ''' </summary>
    Private Function LoadAllergies() As Boolean
        Dim objAllergy As New AllergiesBLL
        Dim drAllergies As DataRow
        Dim drMediAllergies As DataRow
        Dim dtAllergies As New DataTable
        Dim dtMediAllergies As DataTable
        Dim strAllergy As String = ""
        Dim sb As New System.Text.StringBuilder
        Dim serialnumber As Integer = 0
        Try
            Dim patno As String = Request.Item("pt_no")
            If patno.Length > 0 Then
                dtAllergies = objAllergy.RetrieveAsDt(patno, 50, "D")
                dtMediAllergies = objAllergy.RetrieveAsDt(patno, 50, "X")
                ' The heading count is the sum of both tables' rows, so it matches the number of
                ' table lines written below.
                sb.Append("<h1 class='AllergyTitle'>Allergies ( " & dtAllergies.Rows.Count + dtMediAllergies.Rows.Count & " Nos. )</h1>")
                sb.Append("<div  style='max-height:190px;overflow:auto;margin-top:5px;padding:4px;'>")
                sb.Append("<table style='width:100%'>")

                ' serialnumber carries across both loops, so numbering is continuous. For example,
                ' two rows from the first table and one from the second are numbered 1., 2. and 3.
                For Each drAllergies In dtAllergies.Select
                    If strAllergy.Length > 0 Then strAllergy = strAllergy & "<br/>"
                    serialnumber = serialnumber + 1
                    sb.Append("<tr>")
                    sb.Append("<td style='padding-right:8px;vertical-align:top;border-bottom:1px solid rgb(230, 230, 230);color:gray'>" & serialnumber & ".")
                    sb.Append("</td><td style='vertical-align:top;border-bottom:1px solid rgb(230, 230, 230);word-break: break-word;'>")
                    ' The text is proper-cased and then HTML-encoded before being appended,
                    ' because the whole string is later set as InnerHtml; encoding makes data
                    ' characters display as text rather than markup. MedicineItem is added in
                    ' parentheses only when it is not null.
                    sb.Append(Server.HtmlEncode(StrConv(drAllergies.Item("GenericName") & IIf(IsDBNull(drAllergies.Item("MedicineItem")), "", " (" & drAllergies.Item("MedicineItem") & ") "), Global.Microsoft.VisualBasic.VbStrConv.ProperCase)))

                    sb.Append("</td></tr>")
                Next
                For Each drMediAllergies In dtMediAllergies.Select
                    If strAllergy.Length > 0 Then strAllergy = strAllergy & "<br/>"
                    serialnumber = serialnumber + 1
                    sb.Append("<tr>")
                    sb.Append("<td style='padding-right:8px;vertical-align:top;border-bottom:1px solid rgb(230, 230, 230);color:gray'>" & serialnumber & ".")
                    sb.Append("</td><td style='vertical-align:top;border-bottom:1px solid rgb(230, 230, 230);word-break: break-word;'>")
                    ' Rows from the second table show ALGYTYPE followed by OTHERALLERGY in
                    ' parentheses.
                    sb.Append(Server.HtmlEncode(StrConv(drMediAllergies.Item("ALGYTYPE") & " (" & drMediAllergies.Item("OTHERALLERGY") & ") ", Global.Microsoft.VisualBasic.VbStrConv.ProperCase)))

                    sb.Append("</td></tr>")
                Next
                sb.Append("</table>")
                sb.Append("</div>")
                ' The HTML is assigned even when there are no rows, but the container is rendered
                ' only when at least one row was numbered.
                DivAlergy.InnerHtml = sb.ToString
                If serialnumber > 0 Then
                    DivAlergy.Visible = True
                Else
                    DivAlergy.Visible = False
                End If
            End If
        Catch ex As Exception
            ' This is the only explicit return value. When there is no error, the function ends
            ' without setting one, so it returns the default for Boolean.
            Dim objGen As New GenFunction
            objGen.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return False
        End Try
    End Function

End Class
