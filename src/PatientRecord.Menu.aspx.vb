Imports System.Reflection
Imports System.Text
Imports System.Web
Imports Cylaza.Sysatro.CAS.Domain

Partial Class PR_PatientRecord
    Inherits System.Web.UI.Page

#Region "Load PR Menu"
    ''' <summary>
    ''' Builds the patient record menu as nested ul/li HTML and puts it into menuContainer. Returns
    ''' True when the menu was set and False when an exception was caught and logged. drpMenuOrder
    ''' "O" gives the chronological menu. Otherwise the menu rows come from GetEmrMenu, unless Page
    ''' asks for the saved entries of one checklist.
    ''' </summary>
    Private Function LoadPRMenu() As Boolean
        ' Most locals are shared by every menu case in one run. dt holds the user's menu rows, one
        ' row per submenu. In chronological mode it is never filled.
        Dim mnubll As New MenuBLL
        Dim genFun As New GenFunction
        Dim dt As New DataTable
        ' dt_RangeForOP and dt_RangeForIP are shared by all menu cases in one run. Consultation
        ' Record sets both. OP History Record and Nurses Assessment Summary overwrite
        ' dt_RangeForOP, so the value Investigation Results reads depends on which of these menus
        ' came before it in dt. If none did, it keeps the DateTime default.
        Dim dt_RangeForOP, dt_RangeForIP As DateTime
        ' str_visitdate and str_DoCode are filled only under Immunization History, from the newest
        ' OP visit. str_visitdate has no initial value, so with no OP visit it joins the link as
        ' empty text.
        Dim str_visitdate As String
        Dim sb_MenuHTML As New StringBuilder
        Dim str_Param As String = ""
        Dim pbl As New PatientBLL
        Dim ipbl As New InPatientBLL
        ' dt_Data is filled only in the grouped-menu branch. In checklist mode and chronological
        ' mode it stays an empty table.
        Dim dt_Data As New DataTable
        ' Each Admission Record submenu reassigns dt_IPDATA before reading it. Counts therefore
        ' never carry over from one admission or submenu to the next.
        Dim dt_IPDATA As New DataTable
        Dim str_DoCode As String = ""
        Dim dt_visidate As Date
        Try
            ' er_Ico is an inline red ER badge. For each visit, the Consultation Record loop
            ' copies it into str_ell_val when EmergencyVisit is Y and clears str_ell_val
            ' otherwise.
            Dim er_Ico As String = "<span class='' style='height:12px !important; width:15px !important; background-color:red !important; color:white !important; "
            er_Ico &= "padding:2px; padding-right: 0.25em; margin-left:5px; border-radius:3px;' title='Emergency Visit'>ER</span>"
            Dim str_ell_val As String = ""
            Dim str_SubMenuName As String
            Dim dt_FilteredSubmenu As DataTable
            ' Value O builds the chronological menu. Any other value is also passed to GetEmrMenu
            ' as its third argument.
            If drpMenuOrder.SelectedItem.Value <> "O" Then
                ' GetEmrMenu gets the user code and user name from the session. The grouped menu
                ' needs MenuName to be the first column of its result, because the distinct menu
                ' list comes from ItemArray(0) while every lookup filters on MenuName.
                dt = mnubll.GetEmrMenu(Session("UserCode"), Session("UserName"), drpMenuOrder.SelectedItem.Value)
                ' Page values EMROP, EMRIP, EMROPTREAT and CD switch to listing the saved entries
                ' of one checklist, handled in the Else branch below.
                If Request("Page") <> "EMROP" And Request("Page") <> "EMRIP" And Request("Page") <> "EMROPTREAT" And Request("Page") <> "CD" Then
                    ' dt_Data holds the record counters. Row 0 gives the patient-level lab and
                    ' radiology counts. Rows matched by ip_no give the counts for each admission.
                    dt_Data = ipbl.GetPatientRecordData(Request("pt_no"))
                    ' divPrMenu wraps the whole grouped menu. Each case appends one top-level li
                    ' to the MenuFirst list, and both are closed after the loop.
                    sb_MenuHTML.AppendLine("<div id='divPrMenu' style='overflow:auto'>")
                    sb_MenuHTML.AppendLine("<ul class='MenuFirst'>")
                    str_Param = ""
                    ' dt has one row per submenu, so the first column is made distinct to visit
                    ' each top-level menu once. Menus keep the order in which they first appear in
                    ' dt.
                    Dim lst_Args = dt.Rows.Cast(Of Object).[Select](Function(r) r.ItemArray(0)).Distinct().ToArray()
                    ' Each ItemArray(0) value is converted to String here. A DBNull in that column
                    ' cannot be converted, so it would throw and the Catch would drop the whole
                    ' menu.
                    For Each arg As String In lst_Args
                        ' The display name comes from the menu's first row. Because of & "", a
                        ' DBNull name becomes empty text and the heading label is blank.
                        str_SubMenuName = dt.Select("MenuName='" & arg & "'").FirstOrDefault.Item("MenuDisplayName") & ""
                        ' The menu's EMC_PARAM and EDC_PARAM are joined and added to every URL of
                        ' this menu right after another query value. They only form separate query
                        ' pairs when they begin with "&". An empty or DBNull value adds nothing,
                        ' because of the trailing & "".
                        str_Param = dt.Select("MenuName='" & arg & "'").FirstOrDefault.Item("EMC_PARAM") & ""
                        str_Param = str_Param & dt.Select("MenuName='" & arg & "'").FirstOrDefault.Item("EDC_PARAM") & ""
                        ' The lookups just before this already throw when no row matches, so this
                        ' check holds whenever it is reached. dt_FilteredSubmenu keeps its last
                        ' value across menus, and only Consultation Record reads it.
                        If dt.Select("MenuName='" & arg & "'").Length > 0 Then
                            ' The rows of this menu drive the visit-level items under Consultation
                            ' Record.
                            dt_FilteredSubmenu = dt.Select("MenuName='" & arg & "'").CopyToDataTable
                        End If
                        ' Each case label is upper-cased, so a menu name matches in any letter
                        ' case. A menu name with no case here produces no entry.
                        Select Case arg.ToString().ToUpper()
                            ' Physical Files is a single leaf with no data lookup. It appears
                            ' whenever the user's menu rows include it, with
                            ' permissionforhiding=yes and PR=Y fixed in its URL.
                            Case "Physical Files".ToUpper()
                                sb_MenuHTML.AppendLine("<li data-url='../emr/PatientFileAttachment.aspx?Pt_No=" & HtmlAttr(Request("Pt_No")) & "&permissionforhiding=yes&PR=Y" & str_Param & "'>")
                                sb_MenuHTML.AppendLine("<div class='divFirst'><label class='ClsName'><label class='ClsName'>" & str_SubMenuName & "</label></label></div>")
                                sb_MenuHTML.AppendLine("</li>")
                            ' Registration Form is also a leaf with no lookup. It opens CallForms
                            ' with FormName=Registration for the encoded Pt_No.
                            Case "Registration Form".ToUpper()
                                sb_MenuHTML.AppendLine("<li data-url='CallForms.aspx?FormName=Registration&pt_no=" & HtmlAttr(Request("Pt_No")) & "" & str_Param & "'>")
                                sb_MenuHTML.AppendLine("<div class='divFirst'><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                sb_MenuHTML.AppendLine("</li>")
                            ' Consultation Record lists the visits returned for the patient and
                            ' any related patients, in the order GetPatientVisitListData returns
                            ' them. Under each visit it adds the per-visit items named by this
                            ' menu's submenu rows.
                            Case "Consultation Record".ToUpper()
                                Dim dtOpCount As New DataTable
                                Dim opDbl As New OpConsultBLL
                                Dim ipdbl As New InPatientBLL
                                Dim db As New ClassDbFunctions
                                Dim ovbll As New VitalsBLL
                                Dim ds_VisitDate As New DataTable
                                Dim str_MainVisit As String = ""
                                Dim str_optvisit_data As String = ""
                                ' can_view_restrict_ts starts False and is passed to
                                ' GetOPConsultationData. Together with RestrictedDoc, it decides
                                ' both the visit markup and the Treatment Summary link.
                                Dim can_view_restrict_ts As Boolean = False
                                Dim relatedMnrs As New DataTable

                                Dim sbSubMenuList As String = ""
                                ' GetPatientRelations is called with Y for the requested patient.
                                ' Each returned row adds its PTC_SUBPTNO to the list that is
                                ' passed on.
                                relatedMnrs = pbl.GetPatientRelations(Request.QueryString("Pt_No"), "Y")
                                If relatedMnrs.Rows.Count > 0 Then
                                    ' Related patient numbers are joined with "','" between them
                                    ' and no outer quotes. Example: P1, P2, P3 become
                                    ' "P1','P2','P3". With no relations, only the requested
                                    ' patient number is passed.
                                    For Each drMnr As DataRow In relatedMnrs.Select
                                        If sbSubMenuList <> "" Then
                                            sbSubMenuList = sbSubMenuList & "','"
                                        End If
                                        sbSubMenuList = sbSubMenuList & drMnr("PTC_SUBPTNO").ToString
                                    Next
                                    dtOpCount = ipdbl.GetPatientVisitListData(sbSubMenuList, "", "", "", "PR")
                                Else
                                    ' With no relations, the raw Pt_No query value is passed on
                                    ' its own.
                                    dtOpCount = ipdbl.GetPatientVisitListData(Request.QueryString("Pt_No"), "", "", "", "PR")
                                End If

                                ' With no visits, both range dates keep their previous values, and
                                ' the DateTime default on the first use.
                                If dtOpCount.Rows.Count > 0 Then
                                    ' The earliest visit time goes to dt_RangeForOP and the latest
                                    ' to dt_RangeForIP. The per-visit Lab Results link uses the
                                    ' latest one.
                                    dt_RangeForOP = dtOpCount.Compute("min(VisitDateTime)", "")
                                    dt_RangeForIP = dtOpCount.Compute("max(VisitDateTime)", "")
                                End If
                                ' The heading is written only when at least one visit came back. A
                                ' patient with no visits gets no Consultation Record entry.
                                If dtOpCount.Rows.Count > 0 Then
                                    sb_MenuHTML.AppendLine("<li>")
                                    sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                    Dim dt_visi As Date = dtOpCount.Compute("min(VisitDateTime)", "")

                                    ' Each visit is wrapped in its own list. Its label shows the
                                    ' visit time and doctor, and the submenu items sit below it.
                                    For Each drOPCount As DataRow In dtOpCount.Rows
                                        ' EmergencyVisit is compared as text, so DBNull becomes
                                        ' empty and counts as a non-emergency visit.
                                        If drOPCount("EmergencyVisit").ToString() = "Y" Then
                                            str_ell_val = er_Ico
                                        Else
                                            str_ell_val = ""
                                        End If
                                        ' IIf treats a DBNull RestrictedDoc as N. For a restricted
                                        ' visit the user cannot view, hdnrestrictstat gets the
                                        ' CheckRestrictedStatus result for that visit's doctor.
                                        ' The other two branches write N. Only restricted visits
                                        ' get the red restricted icon.
                                        If IIf(IsDBNull(drOPCount("RestrictedDoc")), "N", drOPCount("RestrictedDoc")) = "Y" And can_view_restrict_ts = False Then
                                            str_optvisit_data = "<img src='../Img/restrictedtsred.png' class='blockeddoc'  title='Treatment Summary restricted'><input type='hidden' id='hdnrestrictstat' value='" & CheckRestrictedStatus(drOPCount("DOCODE")) & "'/>"
                                        ElseIf IIf(IsDBNull(drOPCount("RestrictedDoc")), "N", drOPCount("RestrictedDoc")) = "Y" And can_view_restrict_ts = True Then
                                            str_optvisit_data = "<img src='../Img/restrictedtsred.png' class='blockeddoc'  title='Treatment Summary restricted'><input type='hidden' id='hdnrestrictstat' value='N'/><span class='divSelect'></span>"
                                        Else
                                            str_optvisit_data = "<input type='hidden' id='hdnrestrictstat' value='N'/><span class='divSelect'></span>"
                                        End If
                                        ' Each visit opens its own MenuSecond list inside the
                                        ' outer one, holding one li for the visit. The three
                                        ' closing tags after the submenu loop end them in reverse
                                        ' order.
                                        sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                        sb_MenuHTML.AppendLine("<li>")
                                        ' The visit label shows the visit time in the dd MMM yyyy
                                        ' hh:mm:ss tt pattern, a 12-hour clock with seconds. The
                                        ' doctor's name is shown both as text and as the span's
                                        ' title.
                                        sb_MenuHTML.AppendLine("<div class='divSecond'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & genFun.GetDateString(drOPCount("VisitDateTime"), "dd MMM yyyy hh:mm:ss tt") & " </label><span style='font-size: 10px;color: #80BE68;padding: 2px;' title='Dr." & drOPCount("DoctorName") & "'>Dr." & drOPCount("DoctorName") & "</span></div>")
                                        sb_MenuHTML.AppendLine("<ul class='MenuThird'>")
                                        ' Only the Treatment Summary, Nurses Assessment Summary
                                        ' and Lab Results submenus give an item per visit. Other
                                        ' submenu names of this menu are passed over.
                                        For i As Integer = 0 To dt_FilteredSubmenu.Rows.Count - 1
                                            ' str_op_val is rebuilt for each submenu row, so each
                                            ' per-visit item carries its own EMC_PARAM. When
                                            ' EMC_PARAM is DBNull it stays empty, and the URL ends
                                            ' with a bare &.
                                            Dim str_op_val As String = "" 'Sub Menu Level Visit Date Filtering
                                            If IsDBNull(dt_FilteredSubmenu.Rows(i)("EMC_PARAM")) = False Then
                                                str_op_val = dt_FilteredSubmenu.Rows(i)("EMC_PARAM")
                                                ' A non-null EMC_PARAM must hold at least one
                                                ' character, because Substring(0, 1) on an empty
                                                ' string throws and the outer Catch then drops the
                                                ' whole menu. The leading "&" is removed because
                                                ' each URL below already ends with "&" before
                                                ' str_op_val. Example: "&x=1" becomes "x=1".
                                                If str_op_val.Substring(0, 1) = "&" Then
                                                    str_op_val = str_op_val.Remove(0, 1)
                                                End If
                                            End If
                                            ' Submenu display names are upper-cased before
                                            ' matching, so the stored letter case does not matter
                                            ' here. Admission Record submenus are matched
                                            ' differently.
                                            Select Case dt_FilteredSubmenu.Rows(i)("SUBMENUDISPLAYNAME").ToString().ToUpper()
                                                Case "Treatment Summary".ToUpper()
                                                    Dim dt_OP As New DataTable
                                                    ' The Treatment Summary item appears only when the
                                                    ' first returned row has a positive Opn_key. That
                                                    ' key is also passed on as opn_key.
                                                    dt_OP = ipdbl.GetOPConsultationData(Request.QueryString("Pt_No"), drOPCount("DoCode"), drOPCount("VisitSlNo"), can_view_restrict_ts)
                                                    ' When GetOPConsultationData returns Nothing or no
                                                    ' rows, the visit gets no Treatment Summary item,
                                                    ' but its heading is still written.
                                                    If Not IsNothing(dt_OP) Then
                                                        If dt_OP.Rows.Count > 0 Then
                                                            If dt_OP.Rows(0)("Opn_key") > 0 Then
                                                                ' The three branches build the same link and differ
                                                                ' only in data-restrict. For a restricted visit the
                                                                ' value comes from CheckRestrictedStatus for the
                                                                ' visit's doctor.
                                                                If IIf(IsDBNull(drOPCount("RestrictedDoc")), "N", drOPCount("RestrictedDoc")) = "Y" And can_view_restrict_ts = False Then
                                                                    ' The link takes the visit number and doctor from
                                                                    ' the visit row and the encoded Pt_No from the
                                                                    ' request. VisitDateTime has the time and VisitDate
                                                                    ' has only the date, and both are empty for a DBNull
                                                                    ' time. Then come the first consultation row's
                                                                    ' OPN_KEY, mode=PR& and str_op_val.
                                                                    sb_MenuHTML.AppendLine("<li data-restrict='" & CheckRestrictedStatus(drOPCount("DoCode")) & "' data-url='../EMR/TeatmentSummaryPrint.aspx?VisitNo=" & drOPCount("VisitSlNo") & "&DoCode=" & drOPCount("DoCode") & "&pt_no=" & HtmlAttr(Request("Pt_No")) _
                                                                                                  & "&VisitDateTime=" & If(IsDBNull(drOPCount("VisitDateTime")) = False, genFun.GetDateString(drOPCount("VisitDateTime"), "dd/MM/yyyy hh:mm:ss tt"), "") & "&VisitDate=" & If(IsDBNull(drOPCount("VisitDateTime")) = False, genFun.GetDateString(drOPCount("VisitDateTime"), "dd/MM/yyyy"), "") & "&opn_key=" & dt_OP.Rows(0)("OPN_KEY") & "&mode=PR&" & str_op_val & "'>")
                                                                ElseIf IIf(IsDBNull(drOPCount("RestrictedDoc")), "N", drOPCount("RestrictedDoc")) = "Y" And can_view_restrict_ts = True Then
                                                                    sb_MenuHTML.AppendLine("<li data-restrict='N' data-url='../EMR/TeatmentSummaryPrint.aspx?VisitNo=" & drOPCount("VisitSlNo") & "&DoCode=" & drOPCount("DoCode") & "&pt_no=" & HtmlAttr(Request("Pt_No")) _
                                                                                 & "&VisitDateTime=" & If(IsDBNull(drOPCount("VisitDateTime")) = False, genFun.GetDateString(drOPCount("VisitDateTime"), "dd/MM/yyyy hh:mm:ss tt"), "") & "&VisitDate=" & If(IsDBNull(drOPCount("VisitDateTime")) = False, genFun.GetDateString(drOPCount("VisitDateTime"), "dd/MM/yyyy"), "") & "&opn_key=" & dt_OP.Rows(0)("OPN_KEY") & "&mode=PR&" & str_op_val & "'>")
                                                                Else
                                                                    ' Here RestrictedDoc is written as it stands. A
                                                                    ' DBNull gives an empty data-restrict, and any value
                                                                    ' other than Y passes through unchanged.
                                                                    sb_MenuHTML.AppendLine("<li data-restrict='" & drOPCount("RestrictedDoc") & "' data-url='../EMR/TeatmentSummaryPrint.aspx?VisitNo=" & drOPCount("VisitSlNo") & "&DoCode=" & drOPCount("DoCode") & "&pt_no=" & HtmlAttr(Request("Pt_No")) _
                                                                                                  & "&VisitDateTime=" & If(IsDBNull(drOPCount("VisitDateTime")) = False, genFun.GetDateString(drOPCount("VisitDateTime"), "dd/MM/yyyy hh:mm:ss tt"), "") & "&VisitDate=" & If(IsDBNull(drOPCount("VisitDateTime")) = False, genFun.GetDateString(drOPCount("VisitDateTime"), "dd/MM/yyyy"), "") & "&opn_key=" & dt_OP.Rows(0)("OPN_KEY") & "&mode=PR&" & str_op_val & "'>")
                                                                End If
                                                                ' The item text is the submenu display name as
                                                                ' stored, not upper-cased.
                                                                sb_MenuHTML.AppendLine("<div class='divThird'><div class='divSelect'></div>" & dt_FilteredSubmenu.Rows(i)("SUBMENUDISPLAYNAME").ToString & "</div>")
                                                                sb_MenuHTML.AppendLine("</li>")
                                                            End If
                                                        End If
                                                    End If
                                                Case "Nurses Assessment Summary".ToUpper()
                                                    ' The doctor code comes from the request, not from
                                                    ' the visit row. Fdate and Tdate below are both the
                                                    ' first returned VisitDate, so the link covers that
                                                    ' single day.
                                                    ds_VisitDate = ovbll.GetNursesVisitDate(Request("pt_no"), drOPCount("VisitSlNo"), Request("DoCode"))
                                                    If Not ds_VisitDate Is Nothing Then
                                                        If ds_VisitDate.Rows.Count > 0 Then
                                                            ' Mhcode, DoCode and AssDoCode come from the visit
                                                            ' row, and AssDoCode repeats the visit's doctor.
                                                            ' EntryFrom is copied, encoded, from the request.
                                                            ' VisitDateTime and VisitDate come from the visit
                                                            ' time, while Tdate and Fdate use the nursing date.
                                                            sb_MenuHTML.AppendLine("<li data-url='../EMR/PrintPreview.aspx?Page=NURSEASSESSMENTSUMMARY&mode=PR&EntryFrom=" & HtmlAttr(Request("EntryFrom")) & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&VisitNo=" & drOPCount("VisitSlNo") _
                                                                                         & "&Mhcode=" & drOPCount("MhCode") & "&DoCode=" & drOPCount("DoCode") & "&AssDoCode=" & drOPCount("DoCode") & "&VisitDateTime=" & genFun.GetDateString(drOPCount("VisitDateTime"), "dd/MM/yyyy hh:mm:ss tt") _
                                                                                       & "&VisitDate=" & genFun.GetDateString(drOPCount("VisitDateTime"), "dd/MM/yyyy") & "&Tdate=" & genFun.GetDateString(ds_VisitDate.Rows(0)("VisitDate"), "dd/MM/yyyy") & "&Fdate=" & genFun.GetDateString(ds_VisitDate.Rows(0)("VisitDate"), "dd/MM/yyyy") & "&" & str_op_val & "'>")
                                                            sb_MenuHTML.AppendLine("<div class='divThird'><div class='divSelect'></div>" & dt_FilteredSubmenu.Rows(i)("SUBMENUDISPLAYNAME").ToString & "</div>")
                                                            sb_MenuHTML.AppendLine("</li>")
                                                        End If

                                                    End If

                                                Case "Lab Results".ToUpper()
                                                    ' Lab Results per visit depends on the patient-level
                                                    ' counts in row 0, so every visit shows it when any
                                                    ' lab or radiology result exists.
                                                    If dt_Data.Rows.Count > 0 Then
                                                        ' Or evaluates both sides, so row 0 of dt_Data must
                                                        ' have both LabResultCnt and RadResultCnt, even when
                                                        ' the first count is already positive.
                                                        If dt_Data.Rows(0).Item("LabResultCnt") > 0 Or dt_Data.Rows(0).Item("RadResultCnt") > 0 Then
                                                            Dim dt_VisitDate_fr_LabResltDate As String = ""
                                                            ' dt_visidate holds the time of the consultation
                                                            ' visit processed just before this one, set at the
                                                            ' end of each visit. For the first visit it is still
                                                            ' the Date default, so the latest visit time from
                                                            ' dt_RangeForIP is used. Tdate therefore depends on
                                                            ' the row order of dtOpCount.
                                                            If dt_visidate = Nothing Then
                                                                dt_VisitDate_fr_LabResltDate = genFun.GetDateString(dt_RangeForIP, "dd/MM/yyyy")
                                                            Else
                                                                dt_VisitDate_fr_LabResltDate = genFun.GetDateString(dt_visidate, "dd/MM/yyyy")
                                                            End If
                                                            ' Fdate is this visit's date, and Tdate is the text
                                                            ' chosen just above. VisitDate here includes the
                                                            ' time of day, unlike in the Treatment Summary link.
                                                            ' Page, CallFrom, OPIP, Cmodule, MenuId and MenuName
                                                            ' are fixed values, and cvslno is sent empty.
                                                            sb_MenuHTML.AppendLine("<li data-url='../emr/LabResults.aspx?Pt_No=" & HtmlAttr(Request("Pt_No")) & "&VisitNo=" & drOPCount("VisitSlNo") & "&DoCode=" & drOPCount("DoCode") _
                                                                                & "&VisitDate=" & genFun.GetDateString(drOPCount("VisitDateTime"), "dd/MM/yyyy hh:mm:ss tt") & "&Page=Treatment&Fdate=" & genFun.GetDateString(drOPCount("VisitDateTime"), "dd/MM/yyyy") _
                                                                                & "&Tdate=" & dt_VisitDate_fr_LabResltDate & "&CallFrom=PR&OPIP=OP&Cmodule=WE&cvslno=&MenuId=WE028&MenuName=Lab Results&" & str_op_val & "'>")
                                                            sb_MenuHTML.AppendLine("<div class='divThird'><div class='divSelect'></div>" & dt_FilteredSubmenu.Rows(i)("SUBMENUDISPLAYNAME").ToString & "</div>")
                                                            sb_MenuHTML.AppendLine("</li>")
                                                        End If
                                                    End If

                                            End Select
                                        Next
                                        ' These three tags close the MenuThird list, the visit's
                                        ' li and the visit's own MenuSecond list, in reverse of
                                        ' the order in which they were opened.
                                        sb_MenuHTML.AppendLine("</ul>")
                                        sb_MenuHTML.AppendLine("</li>")
                                        sb_MenuHTML.AppendLine("</ul>")
                                        ' The visit time is formatted to text and converted back
                                        ' to a Date under the current culture. The next visit's
                                        ' Lab Results link uses it as its Tdate.
                                        dt_visidate = genFun.GetDateString(drOPCount("VisitDateTime"), "dd MMM yyyy hh:mm:ss tt")


                                    Next
                                    ' Closes the list of visits and the Consultation Record li
                                    ' after the last visit.
                                    sb_MenuHTML.AppendLine("</ul>")
                                    sb_MenuHTML.AppendLine("</li>")

                                End If

                            ' OP History Record lists the OP visits of the patient and any related
                            ' patients. Each entry opens the treatment summary print for that
                            ' visit.
                            Case "OP History Record".ToUpper()
                                Dim dtOpCount As New DataTable
                                Dim opbl As New OpConsultBLL
                                Dim dt_VstNo_NH As New DataTable
                                Dim str_sub_ptno As String = ""
                                ' Same joining of related patient numbers as under Consultation
                                ' Record, here for the OP visit list.
                                dt_VstNo_NH = pbl.GetPatientRelations(Request.QueryString("Pt_No"), "Y")
                                If dt_VstNo_NH.Rows.Count > 0 Then
                                    For Each dr_VisitNo_NH As DataRow In dt_VstNo_NH.Select
                                        If str_sub_ptno <> "" Then
                                            str_sub_ptno = str_sub_ptno & "','"
                                        End If
                                        str_sub_ptno = str_sub_ptno & dr_VisitNo_NH("PTC_SUBPTNO").ToString
                                    Next
                                    ' GetOpVisits gets the joined numbers as a single string, an
                                    ' empty second argument and 0.
                                    dtOpCount = opbl.GetOpVisits(str_sub_ptno, "", 0)
                                Else
                                    dtOpCount = opbl.GetOpVisits(Request.QueryString("Pt_No"), "", 0)
                                End If

                                If dtOpCount.Rows.Count > 0 Then
                                    sb_MenuHTML.AppendLine("<li>")
                                    sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                    ' Newest visits are listed first.
                                    For Each dr_Consult As DataRow In dtOpCount.Select("", "VisitDate desc")
                                        Dim strMerged As String = ""
                                        ' An M badge marks a visit whose patient number differs
                                        ' from the requested one. The link then opens that other
                                        ' patient number.
                                        If Request("pt_no") <> dr_Consult("PatientNo") Then
                                            strMerged = "<span class='clsPrmergeOp' style='font-size: 10px;color: #ffc107;padding: 2px;font-weight:bold;border: 1px solid;' title='Merged Record'>M</span>"
                                        End If
                                        ' The link uses the visit row's PatientNo, so a merged
                                        ' visit opens under its own patient number. str_Param
                                        ' follows mode=PR directly, and data-opnkey repeats the
                                        ' row's OPN_KEY.
                                        sb_MenuHTML.AppendLine("<li data-url='../EMR/TeatmentSummaryPrint.aspx?VisitNo=" & dr_Consult("VisitSlNo") _
                                                              & "&DoCode=" & dr_Consult("DoCode") & "&pt_no=" & dr_Consult("PatientNo") & "&VisitDate=" & If(IsDBNull(dr_Consult("VisitDate")) = False, genFun.GetDateString(dr_Consult("VisitDate"), "dd/MM/yyyy"), "") & "&opn_key=" & dr_Consult("OPN_KEY") _
                                                                & "&mode=PR" & str_Param & "' data-opnkey='" & dr_Consult("OPN_KEY") & "'>")
                                        ' The label date uses dd MMM yyyy and is empty for a
                                        ' DBNull VisitDate. The M badge sits between the date and
                                        ' the doctor's name.
                                        sb_MenuHTML.AppendLine("<div class='divSecond'><div class='divSelect'></div><div class='ClsDesc'>" & If(IsDBNull(dr_Consult("VisitDate")) = False, genFun.GetDateString(dr_Consult("VisitDate"), "dd MMM yyyy"), "") & "</div>" & strMerged & "<span style='font-size: 10px;color: #80BE68;padding: 2px;' title='Dr." & dr_Consult("Doctor") & "'>Dr." & dr_Consult("Doctor") & "</span></div>")

                                        sb_MenuHTML.AppendLine("</li>")
                                    Next
                                    sb_MenuHTML.AppendLine("</ul>")
                                    sb_MenuHTML.AppendLine("</li>")
                                    ' This overwrites the earliest date set by Consultation
                                    ' Record. Investigation Results later uses dt_RangeForOP as
                                    ' its from-date, so moving this menu after Investigation
                                    ' Results changes that date.
                                    If dtOpCount.Rows.Count > 0 Then dt_RangeForOP = dtOpCount.Compute("min(visitdate)", "")
                                End If

                            ' Nurses Assessment Summary lists one entry per distinct nursing date,
                            ' in the order in which those dates first appear in ds_VisitDate.
                            Case "Nurses Assessment Summary".ToUpper()
                                Dim db As New ClassDbFunctions
                                Dim ovbll As New VitalsBLL

                                Dim ds_VisitDate As New DataTable
                                Dim strvisitdate As String = ""

                                ' The visit number is passed empty here, unlike the per-visit call
                                ' under Consultation Record, so dates from all visits are
                                ' returned.
                                ds_VisitDate = ovbll.GetNursesVisitDate(Request("pt_no"), "", Request("DoCode"))

                                If Not ds_VisitDate Is Nothing Then
                                    If ds_VisitDate.Rows.Count > 0 Then
                                        sb_MenuHTML.AppendLine("<li>")
                                        sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                        sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                        Dim arr_vDate() As String
                                        ds_VisitDate.Select()
                                        ' One entry per distinct vDate value. Example: rows for
                                        ' the same day at 09:00 and 14:00 give a single entry,
                                        ' built from the 14:00 row because of the "VisitDate desc"
                                        ' sort.
                                        arr_vDate = ds_VisitDate.Rows.Cast(Of Object).[Select](Function(r) CStr(r("vDate"))).Distinct().ToArray()
                                        For w As Integer = 0 To arr_vDate.Length - 1
                                            Dim dr_NA As DataRow
                                            dr_NA = ds_VisitDate.Select("vDate='" & arr_vDate(w) & "'", "VisitDate desc").FirstOrDefault
                                            ' VisitNo and DoCode come from the request, while
                                            ' Mhcode and AssDoCode come from the chosen row.
                                            ' VisitDate, Tdate and Fdate are all that row's date,
                                            ' so each link covers one day. str_Param comes right
                                            ' after the Fdate value.
                                            sb_MenuHTML.AppendLine("<li data-url='../EMR/PrintPreview.aspx?Page=NURSEASSESSMENTSUMMARY&EntryFrom=PR&pt_no=" & HtmlAttr(Request("Pt_No")) & "&VisitNo=" & HtmlAttr(Request("visitno")) & "&Mhcode=" & dr_NA("Mhcode") & "&DoCode=" & HtmlAttr(Request("DoCode")) & "&AssDoCode=" & dr_NA("Do_Code") _
                                                       & "&VisitDate=" & genFun.GetDateString(dr_NA("VisitDate"), "dd/MM/yyyy") & "&Tdate=" & genFun.GetDateString(dr_NA("VisitDate"), "dd/MM/yyyy") & "&Fdate=" & genFun.GetDateString(dr_NA("VisitDate"), "dd/MM/yyyy") & "" & str_Param & "'>")
                                            sb_MenuHTML.AppendLine("<div class='divSecond'><div class='divSelect'></div>" & genFun.GetDateString(dr_NA("VisitDate"), "dd MMM yyyy") & "</div>")
                                            sb_MenuHTML.AppendLine("</li>")
                                        Next
                                        sb_MenuHTML.AppendLine("</ul>")
                                        sb_MenuHTML.AppendLine("</li>")

                                        ' This is the third place that sets dt_RangeForOP, here to
                                        ' the earliest nursing assessment date. The last of these
                                        ' menus processed before Investigation Results decides the
                                        ' from-date for lab and radiology results.
                                        If ds_VisitDate.Rows.Count > 0 Then dt_RangeForOP = ds_VisitDate.Compute("min(visitDate)", "")
                                    End If
                                End If

                            ' Forms content is built in its own StringBuilder. The Forms heading
                            ' is written only when at least one checklist or saved dynamic page
                            ' produced output.
                            Case "Forms".ToUpper()
                                Dim ipbl_Ck As New InPatientBLL
                                Dim dt_Cklist As New DataTable
                                Dim sb As New StringBuilder
                                Dim Ck_MultiDt As New DataTable
                                ' GetCheckList returns every checklist. GetCheckListDate then runs
                                ' once per checklist, so there is one lookup for each defined
                                ' checklist, even when the patient has saved none of them.
                                dt_Cklist = ipbl_Ck.GetCheckList()
                                If dt_Cklist.Rows.Count > 0 Then
                                    For Each dr_Ck As DataRow In dt_Cklist.Select
                                        ' Mode "O" with an empty admission number asks for the
                                        ' patient's OP entries of this checklist.
                                        Ck_MultiDt = ipbl_Ck.GetCheckListDate(Request("Pt_No"), "", dr_Ck("Ck_Code"), "O")
                                        ' A checklist with no saved OP entries for this patient
                                        ' adds nothing, not even a heading.
                                        If Ck_MultiDt.Rows.Count > 0 Then
                                            ' A single-entry checklist links its own heading to
                                            ' the first saved entry and leaves its child list
                                            ' empty. Other checklists get a heading with one child
                                            ' per saved entry.
                                            If Ck_MultiDt.Rows(0)("CKC_SINGLEENTRY") = "Y" Then
                                                ' In the single-entry shape the li itself carries
                                                ' the link. Its serial comes from the first saved
                                                ' row, and VisitNo from that row's ip_no column.
                                                sb.AppendLine("<li data-url='../DynSave.aspx?FormCode=" & dr_Ck("Ck_Code") & "&serial=" & Ck_MultiDt.Rows(0)("ICN_SLNO") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&VisitNo=" & Ck_MultiDt.Rows(0)("ip_no") & "&docode=" & HtmlAttr(Request("docode")) & "&Callfrom=PR&Conn=ORA" & str_Param & "' >")
                                                ' vbProperCase capitalises each word. Example:
                                                ' "BLOOD CHECK" is shown as "Blood Check".
                                                sb.AppendLine("<div class='divThird'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName' style='font-size: 14px;'>" & StrConv(dr_Ck("CKS_NAME").ToString(), vbProperCase) & "</label></div>")
                                                sb.AppendLine("<ul class='MenuFourth'>")
                                            Else
                                                sb.AppendLine("<li>")
                                                sb.AppendLine("<div class='divThird'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName' style='font-size: 14px;'>" & StrConv(dr_Ck("CKS_NAME").ToString(), vbProperCase) & "</label></div>")
                                                sb.AppendLine("<ul class='MenuFourth'>")
                                                For Each dr_Ck_MultiDt As DataRow In Ck_MultiDt.Select
                                                    ' Each saved entry links with its own ICN_SLNO and
                                                    ' VSC_SLNO and is labelled with its entry date and
                                                    ' time.
                                                    sb.AppendLine("<li data-url='../DynSave.aspx?FormCode=" & dr_Ck("Ck_Code") & "&serial=" & dr_Ck_MultiDt("ICN_SLNO") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&VisitNo=" & dr_Ck_MultiDt("VSC_SLNO") & "&docode=" & HtmlAttr(Request("docode")) & "&Callfrom=PR&Conn=ORA" & str_Param & "' ><div class='divSelect'></div>")
                                                    sb.AppendLine(genFun.GetDateString(dr_Ck_MultiDt("ICD_ENTDATE"), "dd/MM/yyyy hh:mm:ss tt"))
                                                    sb.AppendLine("</li>")
                                                Next
                                            End If
                                            ' Both shapes share these closing tags for the
                                            ' MenuFourth list and the li.
                                            sb.AppendLine("</ul>")
                                            sb.AppendLine("</li>")
                                        End If
                                    Next

                                    ' DYNAMIC PAGE

                                    Dim cmn_bl As New EMRIPDynamicPageGenerationBLL
                                    Dim dt_CurrentNodes As New DataTable
                                    Dim strDt, strPageName As String
                                    ' Saved dynamic pages of type AllOther for OP are listed under
                                    ' Forms.
                                    dt_CurrentNodes = cmn_bl.GetEdnTypeofSavedData(Request("Pt_No"), "", "", Session("HoCode"), "", "AllOther", Nothing, "", "OP", "", "", "")
                                    Dim IsAdded As Boolean = False
                                    Dim isSubMainAdded As Boolean = False
                                    Dim dr_SubStart As DataRow = Nothing
                                    Dim dt_DynTree As New DataTable
                                    ' strPageName is set to Other before the loop. A first saved
                                    ' page with no PageStartFor_ row therefore links with
                                    ' PageAction=Other.
                                    strPageName = "Other"
                                    If Not IsNothing(dt_CurrentNodes) Then
                                        If dt_CurrentNodes.Rows.Count > 0 Then
                                            For r As Integer = 0 To dt_CurrentNodes.Rows.Count - 1
                                                strDt = ""
                                                strDt = genFun.GetDateString(dt_CurrentNodes.Rows(r)("DFD_DATE"), "dd/MM/yyyy")
                                                sb.AppendLine("<li>")
                                                ' Unlike the admission Dynamic Forms list, every
                                                ' saved row here gets its own heading, so two saves
                                                ' of the same page type appear as two headings.
                                                sb.AppendLine("<div class='divThird'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName' style='font-size: 14px;'>" & dt_CurrentNodes.Rows(r)("EDC_REPKEY") & "<label></div>")
                                                sb.AppendLine("<ul class='MenuFourth'>")
                                                ' GenerateTreeForType runs once for each saved row,
                                                ' with an empty second argument, even when several
                                                ' rows share a type.
                                                dt_DynTree = cmn_bl.GenerateTreeForType(dt_CurrentNodes.Rows(r)("EDN_TYPE"), "")
                                                ' The row whose EDC_DESC is "PageStartFor_" plus the
                                                ' page type supplies PageAction through
                                                ' EDC_CONTROLDATA. A DBNull value gives "Other".
                                                ' When no such row exists, strPageName keeps the
                                                ' value from the previous saved page.
                                                dr_SubStart = dt_DynTree.Select("EDC_DESC='PageStartFor_" & dt_CurrentNodes.Rows(r)("EDN_TYPE") & "'").FirstOrDefault
                                                If Not IsNothing(dr_SubStart) Then
                                                    strPageName = IIf(IsDBNull(dr_SubStart("EDC_CONTROLDATA")), "Other", dr_SubStart("EDC_CONTROLDATA"))
                                                End If
                                                If Not IsNothing(dt_DynTree) Then
                                                    If dt_DynTree.Rows.Count > 0 Then
                                                        ' The heading and its list above are written even
                                                        ' when the tree for this type has no rows. In that
                                                        ' case the list is left empty.
                                                        sb.AppendLine("<li data-url='../EMR/PrintPreview.aspx?Page=EMR_DYNAMICPAGEPRINT&PAGETYPE=" & dt_CurrentNodes.Rows(r)("EDN_TYPE") & "&PageFor=OP&PageAction=" & strPageName & "&DoCode=" & HtmlAttr(Request("docode")) & "&PT_NO=" & HtmlAttr(Request("Pt_No")) & "&IPNO=" & "&EntDate=" & genFun.GetDateString(dt_CurrentNodes.Rows(r)("DFD_DATE"), "dd/MM/yyyy hh:mm:ss tt") _
                                                  & "&ICNSLNO=" & dt_CurrentNodes.Rows(r)("DFC_SLNO") & "&PAGENAME=" & dt_CurrentNodes.Rows(r)("EDC_REPKEY") & "&UserName=" & dt_CurrentNodes.Rows(r)("USC_NAME") & "&VSCSLNO=" & IIf(IsDBNull(dt_CurrentNodes.Rows(r)("VSC_SLNO")), "", dt_CurrentNodes.Rows(r)("VSC_SLNO")) & "&CallFrom=PR" & "&Popup=Y'><div class='divSelect'></div>")
                                                        ' The entry text is the save date and time. Its link
                                                        ' sends IPNO empty, since these are OP pages, and
                                                        ' sends VSCSLNO empty when the visit serial is
                                                        ' DBNull.
                                                        sb.AppendLine(genFun.GetDateString(dt_CurrentNodes.Rows(r)("DFD_DATE"), "dd/MM/yyyy hh:mm:ss tt"))
                                                        sb.AppendLine("</li>")
                                                    End If
                                                End If
                                                sb.AppendLine("</ul>")
                                                sb.AppendLine("</li>")
                                            Next
                                        End If
                                    End If
                                    If sb.Length > 0 Then
                                        sb_MenuHTML.AppendLine("<li>")
                                        sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                        sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                        sb_MenuHTML.AppendLine(sb.ToString())
                                        sb_MenuHTML.AppendLine("</ul>")
                                        sb_MenuHTML.AppendLine("</li>")
                                    End If
                                End If

                            ' Admission Record lists the patient's admissions, newest first. Under
                            ' each admission it adds the items from this menu's submenu rows that
                            ' have data for that admission.
                            Case "Admission Record".ToUpper()
                                Dim dt_IP As New DataTable
                                Dim ipbl_Adm As New InPatientBLL
                                ' Only the requested patient's admissions are fetched. Related
                                ' patient numbers are not joined here, unlike in the visit and
                                ' discharge menus.
                                dt_IP = ipbl_Adm.GetPatientAdmissonsListForPrint(Request("Pt_No"), "")
                                If dt_IP.Rows.Count > 0 Then
                                    sb_MenuHTML.AppendLine("<li>")
                                    ' Clicking the Admission Record heading opens the admission
                                    ' form without an ip_no.
                                    sb_MenuHTML.AppendLine("<div class='divFirst' data-url='CallForms.aspx?FormName=Admission&pt_no=" & HtmlAttr(Request("Pt_No")) & "" & str_Param & "'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    ' Newest admissions are listed first. Each admission opens its
                                    ' own second-level list.
                                    For Each drIP As DataRow In dt_IP.Select("", "AdmissionDate desc")
                                        sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                        sb_MenuHTML.AppendLine("<li>")
                                        ' The admission's own heading opens the admission form
                                        ' with its ip_no. Its label is the admission date followed
                                        ' by the admitting doctor's name.
                                        sb_MenuHTML.AppendLine("<div class='divSecond' data-url='CallForms.aspx?FormName=Admission&pt_no=" & HtmlAttr(Request("Pt_No")) & "&ip_no=" & drIP("ip_no") & "" & str_Param & "'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & genFun.GetDateString(drIP("AdmissionDate"), "dd MMM yyyy") & " </label><span style='font-size: 10px;color: #80BE68;padding: 2px;' title='Dr." & drIP("DoctorName") & "'>Dr." & drIP("DoctorName") & "</span></div>")
                                        sb_MenuHTML.AppendLine("<ul class='MenuThird'>")
                                        Dim dr_Menu_Results As DataRow()
                                        Dim str_subMenuAccessTS As String = ""
                                        ' Only the rows of Admission Record drive the third level
                                        ' of each admission. The submenus are emitted in dt row
                                        ' order, once per admission.
                                        dr_Menu_Results = dt.Select("MenuName='Admission Record'")
                                        For Each dr As DataRow In dr_Menu_Results
                                            ' This starts from the EMC_PARAM of the menu's first
                                            ' row, the same value for every submenu. The next step
                                            ' appends the submenu's own EDC_PARAM.
                                            str_subMenuAccessTS = dt.Select("MenuName='" & arg & "'").FirstOrDefault.Item("EMC_PARAM") & ""
                                            ' The submenu's EDC_PARAM is looked up by SubMenuName
                                            ' over the whole of dt, not just Admission Record. If
                                            ' two menus share a submenu name, the first row in dt
                                            ' supplies it.
                                            str_subMenuAccessTS = str_subMenuAccessTS & dt.Select("SubMenuName='" & dr("SubMenuName").ToString & "'").FirstOrDefault.Item("EDC_PARAM") & ""
                                            ' Submenu names here are compared as stored, without
                                            ' the upper-casing used for top-level menu names. A
                                            ' submenu whose stored name differs from these labels
                                            ' in letter case or spelling gets no entry.
                                            Select Case dr("SubMenuName")
                                                Case "Progress Notes: Nurses"
                                                    If dt_Data.Rows.Count > 0 Then
                                                        ' CopyToDataTable throws when no dt_Data row carries
                                                        ' this ip_no, so GetPatientRecordData must return a
                                                        ' row for every admission that
                                                        ' GetPatientAdmissonsListForPrint lists. Otherwise
                                                        ' the outer Catch ends the whole menu and nothing is
                                                        ' shown. The same rule holds for every
                                                        ' "dt_Data.Select("ip_no=...")" below.
                                                        dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                        ' The item appears when this admission's
                                                        ' ProgressNursecnt is positive. The link's DoCode is
                                                        ' the admission's DO_CODE, not the request's.
                                                        If dt_IPDATA.Rows(0).Item("ProgressNursecnt") > 0 Then
                                                            sb_MenuHTML.AppendLine("<li data-url='CallForms.aspx?FormName=NursingNote" & "&ip_no=" & drIP("ip_no") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&DoCode=" & drIP("DO_CODE") & "" & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                            sb_MenuHTML.AppendLine(dr("SubmenuDisplayName"))
                                                            sb_MenuHTML.AppendLine("</li>")
                                                        End If
                                                    End If
                                                ' Medication Sheet checks MedSheetcnt and passes the
                                                ' admission as ipno.
                                                Case "Medication Sheet"
                                                    If dt_Data.Rows.Count > 0 Then
                                                        dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                        If dt_IPDATA.Rows(0).Item("MedSheetcnt") > 0 Then
                                                            sb_MenuHTML.AppendLine("<li data-url='../NS/MedicationSheet.aspx?CallFrom=PR&ipno=" & drIP("ip_no") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "" & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                            sb_MenuHTML.AppendLine(dr("SubmenuDisplayName"))
                                                            sb_MenuHTML.AppendLine("</li>")
                                                        End If
                                                    End If
                                                ' Infusion Transfusion Form checks InfusionFormcnt
                                                ' and passes the admission as IpNo.
                                                Case "Infusion Transfusion Form"
                                                    If dt_Data.Rows.Count > 0 Then
                                                        dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                        If dt_IPDATA.Rows(0).Item("InfusionFormcnt") > 0 Then
                                                            sb_MenuHTML.AppendLine("<li data-url='../NS/InfusionTransfusionSummaryPrint.aspx?IpNo=" & drIP("ip_no") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&CallFrom=PR" & str_subMenuAccessTS & "" & "'><div class='divSelect'></div>")
                                                            sb_MenuHTML.AppendLine(dr("SubmenuDisplayName"))
                                                            sb_MenuHTML.AppendLine("</li>")
                                                        End If
                                                    End If
                                                Case "History Examination & Treatment Plan"
                                                    Dim str_AccessType As String = ""
                                                    If dt_Data.Rows.Count > 0 Then
                                                        dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                        ' The item appears when either HisExam or
                                                        ' EMRDynamicPage is positive for this admission.
                                                        If dt_IPDATA.Rows(0).Item("HisExam") > 0 Or dt_IPDATA.Rows(0).Item("EMRDynamicPage") > 0 Then
                                                            ' type is "G" only when dynamic pages were saved for
                                                            ' this admission, and empty otherwise.
                                                            If dt_IPDATA.Rows(0).Item("EMRDynamicPage") > 0 Then str_AccessType = "G"
                                                            sb_MenuHTML.AppendLine("<li data-url='CallForms.aspx?FormName=History&IP_NO=" & drIP("ip_no") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&type=" & str_AccessType & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                            sb_MenuHTML.AppendLine(dr("SubmenuDisplayName"))
                                                            sb_MenuHTML.AppendLine("</li>")
                                                        End If
                                                    End If
                                                ' Unlike the cases before it, this case reads
                                                ' dt_Data with no row-count check. When dt_Data is
                                                ' empty, CopyToDataTable throws and the whole menu
                                                ' is dropped.
                                                Case "Progress notes: Doctors"
                                                    dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                    ' The heading appears only when ProgressDrcnt or
                                                    ' EMRDynamicPage is positive and EMR_IPAdmitList
                                                    ' also returns at least one entry.
                                                    If dt_IPDATA.Rows(0).Item("ProgressDrcnt") > 0 Or dt_IPDATA.Rows(0).Item("EMRDynamicPage") > 0 Then
                                                        Dim ipconBLL As New IPConsultBLL
                                                        Dim dtADntList As New DataTable
                                                        ' One child per entry returned for this admission.
                                                        ' Transferred takes precedence over Referred when
                                                        ' both flags are "Y".
                                                        dtADntList = ipconBLL.EMR_IPAdmitList(drIP("ip_no"), "", "", 0)
                                                        If dtADntList.Rows.Count > 0 Then
                                                            sb_MenuHTML.AppendLine("<li>")
                                                            sb_MenuHTML.AppendLine("<div class='divThird'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & dr("SubmenuDisplayName") & "</label></div>")
                                                            sb_MenuHTML.AppendLine("<ul class='MenuFourth'>")
                                                            For Each dr_dt As DataRow In dtADntList.Select
                                                                ' Each entry opens the IP treatment summary with
                                                                ' that entry's doctor and OPN_KEY, the admission
                                                                ' date as IpDate and the admission's ip_no.
                                                                sb_MenuHTML.AppendLine("<li data-url='../EMR/TeatmentSummaryPrint.aspx?Mode=IP&pt_no=" & HtmlAttr(Request("Pt_No")) & "&DoCode=" & dr_dt("DO_CODE") & "&opn_key=" & dr_dt("OPN_KEY") & "&IpDate=" & genFun.GetDateString(drIP("AdmissionDate"), "dd/MM/yyyy") & "&IPNO=" & drIP("ip_no") & "&CallFrom=PR" & str_subMenuAccessTS _
                                                                 & "' data-opnkey='" & dr_dt("OPN_KEY") & "' ><div class='divSelect'></div>")
                                                                If dr_dt("TRANSFERCONSULT") = "Y" Then
                                                                    sb_MenuHTML.AppendLine(genFun.GetDateString(dr_dt("VSD_DATE"), "dd/MM/yyyy") & " - Transferred")
                                                                Else
                                                                    If dr_dt("CROSSCONSULT") = "Y" Then
                                                                        sb_MenuHTML.AppendLine(genFun.GetDateString(dr_dt("VSD_DATE"), "dd/MM/yyyy") & " - Referred")
                                                                    Else
                                                                        sb_MenuHTML.AppendLine(genFun.GetDateString(dr_dt("VSD_DATE"), "dd/MM/yyyy"))
                                                                    End If
                                                                End If
                                                                sb_MenuHTML.AppendLine("</li>")
                                                            Next
                                                            sb_MenuHTML.AppendLine("</ul>")
                                                            sb_MenuHTML.AppendLine("</li>")
                                                        End If
                                                    End If
                                                ' Checklist repeats the GetCheckList query for each
                                                ' admission, then makes one GetCheckListDate call
                                                ' per checklist with mode I.
                                                Case "Checklist"
                                                    Dim ipbl_CkList As New InPatientBLL
                                                    Dim dt_Cklist As New DataTable
                                                    Dim Ck_MultiDt As New DataTable
                                                    dt_Cklist = ipbl_CkList.GetCheckList()
                                                    If dt_Cklist.Rows.Count > 0 Then
                                                        For Each dr_Ck As DataRow In dt_Cklist.Select
                                                            ' Mode "I" with this admission's ip_no. The
                                                            ' single-entry and multi-entry layout follows the OP
                                                            ' Forms checklists above.
                                                            Ck_MultiDt = ipbl_CkList.GetCheckListDate(Request("Pt_No"), drIP("ip_no"), dr_Ck("Ck_Code"), "I")
                                                            If Ck_MultiDt.Rows.Count > 0 Then
                                                                If Ck_MultiDt.Rows(0)("CKC_SINGLEENTRY") = "Y" Then
                                                                    ' The single-entry link takes AdmitDate, IPNO and
                                                                    ' docode from the admission row, while the OP Forms
                                                                    ' links take docode from the request.
                                                                    sb_MenuHTML.AppendLine("<li data-url='../DynSave.aspx?FormCode=" & dr_Ck("Ck_Code") & "&serial=" & Ck_MultiDt.Rows(0)("ICN_SLNO") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&AdmitDate=" & genFun.GetDateString(drIP("AdmissionDate"), "dd/MM/yyyy") + "&IPNO=" & drIP("ip_no") & "&docode=" & drIP("do_code") & "&Callfrom=PR&Conn=ORA" & str_subMenuAccessTS & "' >")
                                                                    ' Checklist names are shown as stored here, without
                                                                    ' the proper-case conversion used under Forms.
                                                                    sb_MenuHTML.AppendLine("<div class='divThird'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & dr_Ck("CKS_NAME") & "<label></div>")
                                                                    sb_MenuHTML.AppendLine("<ul class='MenuFourth'>")
                                                                Else
                                                                    sb_MenuHTML.AppendLine("<li>")
                                                                    sb_MenuHTML.AppendLine("<div class='divThird'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & dr_Ck("CKS_NAME") & "</label></div>")
                                                                    sb_MenuHTML.AppendLine("<ul class='MenuFourth'>")
                                                                    For Each dr_Ck_MultiDt As DataRow In Ck_MultiDt.Select
                                                                        sb_MenuHTML.AppendLine("<li data-url='../DynSave.aspx?FormCode=" & dr_Ck("Ck_Code") & "&serial=" & dr_Ck_MultiDt("ICN_SLNO") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&AdmitDate=" & genFun.GetDateString(drIP("AdmissionDate"), "dd/MM/yyyy") + "&IPNO=" & drIP("ip_no") & "&docode=" & drIP("do_code") & "&Callfrom=PR&Conn=ORA" & str_subMenuAccessTS & "' ><div class='divSelect'></div>")
                                                                        sb_MenuHTML.AppendLine(genFun.GetDateString(dr_Ck_MultiDt("ICD_ENTDATE"), "dd/MM/yyyy hh:mm:ss tt"))
                                                                        sb_MenuHTML.AppendLine("</li>")
                                                                    Next
                                                                End If
                                                                sb_MenuHTML.AppendLine("</ul>")
                                                                sb_MenuHTML.AppendLine("</li>")
                                                            End If
                                                        Next
                                                    End If


                                                ' Doctors Orders also reads dt_Data with no
                                                ' row-count check. It appears when ipinvgstOrdercnt
                                                ' or ipMedOrdercnt is positive, and its DoCode comes
                                                ' from the Docode query value, not from the
                                                ' admission.
                                                Case "Doctors Orders"
                                                    dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                    If dt_IPDATA.Rows(0).Item("ipinvgstOrdercnt") > 0 Or dt_IPDATA.Rows(0).Item("ipMedOrdercnt") > 0 Then
                                                        sb_MenuHTML.AppendLine("<li data-url='CallForms.aspx?FormName=DoctorsOrders&ip_no=" & drIP("ip_no") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&DoCode=" & HtmlAttr(Request("Docode")) & "" & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                        sb_MenuHTML.AppendLine(dr("SubmenuDisplayName"))
                                                        sb_MenuHTML.AppendLine("</li>")
                                                    End If
                                                ' Vital Signs reads dt_Data with no row-count check
                                                ' and appears when VitalSignscnt is positive.
                                                Case "Vital Signs"
                                                    dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                    If dt_IPDATA.Rows(0).Item("VitalSignscnt") > 0 Then
                                                        sb_MenuHTML.AppendLine("<li data-url='CallForms.aspx?FormName=VitalSigns&ip_no=" & drIP("ip_no") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "" & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                        sb_MenuHTML.AppendLine(dr("SubmenuDisplayName"))
                                                        sb_MenuHTML.AppendLine("</li>")
                                                    End If
                                                Case "TPR"
                                                    dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                    ' TPR uses the same counter as Vital Signs, so both
                                                    ' appear together for an admission.
                                                    If dt_IPDATA.Rows(0).Item("VitalSignscnt") > 0 Then
                                                        sb_MenuHTML.AppendLine("<li data-url='..\EMR\TPRChart.aspx?Pt_No=" & HtmlAttr(Request("Pt_No")) & "&IpNo=" & drIP("ip_no") & "&CallFrom=PR" & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                        sb_MenuHTML.AppendLine(dr("SubmenuDisplayName"))
                                                        sb_MenuHTML.AppendLine("</li>")
                                                    End If
                                                ' Pre-Cath Invgst needs a positive PreCathInvgstCnt
                                                ' and at least one master row from
                                                ' GetMasterDataForPatient. Each master row becomes
                                                ' one entry.
                                                Case "Pre-Cath Invgst"
                                                    dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                    If dt_IPDATA.Rows(0).Item("PreCathInvgstCnt") > 0 Then
                                                        Dim pc_bkl As New PreCatherizationBLL
                                                        Dim dt_PreCath As New DataTable
                                                        dt_PreCath = pc_bkl.GetMasterDataForPatient(Request("Pt_No"), drIP("ip_no"))
                                                        If Not dt_PreCath Is Nothing Then
                                                            If dt_PreCath.Rows.Count > 0 Then
                                                                sb_MenuHTML.AppendLine("<li>")
                                                                sb_MenuHTML.AppendLine("<div class='divThird' style='height:40px'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & dr("SubmenuDisplayName") & "</label></div>")
                                                                sb_MenuHTML.AppendLine("<ul class='MenuFourth'>")
                                                                For Each dr_PreCath As DataRow In dt_PreCath.Rows
                                                                    sb_MenuHTML.AppendLine("<li data-url='..\NS\PrecCatheterizationPreview.aspx?Pt_No=" & HtmlAttr(Request("Pt_No")) & "&IpNo=" & drIP("ip_no") & "&EnterDate=" & dr_PreCath("ENTRYDATE") & "&CallFrom=PR" & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                                    ' The entry date is shown only when present. The
                                                                    ' link gets the raw value in its default text form.
                                                                    If Not IsDBNull(dr_PreCath("ENTRYDATE")) Then sb_MenuHTML.AppendLine(dr_PreCath("ENTRYDATE"))
                                                                    sb_MenuHTML.AppendLine("</li>")
                                                                Next
                                                                sb_MenuHTML.AppendLine("</ul>")
                                                                sb_MenuHTML.AppendLine("</li>")
                                                            End If
                                                        End If
                                                    End If
                                                ' Initial Assessment, Pain Assessment, Blood Sugar
                                                ' Chart and Braden Risk Assessment each read dt_Data
                                                ' with no row-count check. Each shows one link when
                                                ' its own counter is positive.
                                                Case "Initial Assessment"
                                                    dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                    If dt_IPDATA.Rows(0).Item("InitialAssesscnt") > 0 Then
                                                        sb_MenuHTML.AppendLine("<li data-url='CallForms.aspx?FormName=InitialAssessment&ip_no=" & drIP("ip_no") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "" & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                        sb_MenuHTML.AppendLine(dr("SubmenuDisplayName"))
                                                        sb_MenuHTML.AppendLine("</li>")
                                                    End If
                                                Case "Pain Assessment"
                                                    dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                    If dt_IPDATA.Rows(0).Item("PainAssesscnt") > 0 Then
                                                        sb_MenuHTML.AppendLine("<li data-url='CallForms.aspx?FormName=PainAssessment&ip_no=" & drIP("ip_no") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "" & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                        sb_MenuHTML.AppendLine(dr("SubmenuDisplayName"))
                                                        sb_MenuHTML.AppendLine("</li>")
                                                    End If
                                                Case "Blood Sugar Chart"
                                                    dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                    If dt_IPDATA.Rows(0).Item("BloodSugarcnt") > 0 Then
                                                        sb_MenuHTML.AppendLine("<li data-url='CallForms.aspx?FormName=BloodSugarChart&ip_no=" & drIP("ip_no") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "" & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                        sb_MenuHTML.AppendLine(dr("SubmenuDisplayName"))
                                                        sb_MenuHTML.AppendLine("</li>")
                                                    End If
                                                Case "Braden Risk Assessment"
                                                    dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                    If dt_IPDATA.Rows(0).Item("BradenRiskcnt") > 0 Then
                                                        sb_MenuHTML.AppendLine("<li data-url='CallForms.aspx?FormName=BradenRiskAssessment&ip_no=" & drIP("ip_no") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "" & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                        sb_MenuHTML.AppendLine(dr("SubmenuDisplayName"))
                                                        sb_MenuHTML.AppendLine("</li>")
                                                    End If
                                                Case "Operation Notes"
                                                    Dim opbl As New OperationNotesBLL
                                                    Dim dt_Op As New DataTable
                                                    ' Operation notes are taken for this admission only.
                                                    ' The top-level Operation Notes menu asks for the OP
                                                    ' ones.
                                                    dt_Op = opbl.GetOperationDate(Request("pt_no"), "", "IP", drIP("ip_no"))
                                                    If dt_Op.Rows.Count > 0 Then
                                                        sb_MenuHTML.AppendLine("<li>")
                                                        sb_MenuHTML.AppendLine("<div class='divThird'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & dr("SubmenuDisplayName") & "</label></div>")
                                                        sb_MenuHTML.AppendLine("<ul class='MenuFourth'>")
                                                        For Each dr_Op As DataRow In dt_Op.Select
                                                            ' Each operation note links by its OTNOTE_CODE,
                                                            ' takes PageFor from ONC_ENTRYFROM and is labelled
                                                            ' with its operation date.
                                                            sb_MenuHTML.AppendLine("<li data-url='CallForms.aspx?FormName=OperationNotes&Ot_Code=" & dr_Op("OTNOTE_CODE") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&ip_no=" & drIP("ip_no") _
                                                                & "&PageFor=" & dr_Op("ONC_ENTRYFROM") & "" & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                            sb_MenuHTML.AppendLine(genFun.GetDateString(dr_Op("ot_date"), "dd/MM/yyyy"))
                                                            sb_MenuHTML.AppendLine("</li>")
                                                        Next
                                                        sb_MenuHTML.AppendLine("</ul>")
                                                        sb_MenuHTML.AppendLine("</li>")
                                                    End If


                                                ' Patient Referrel does not use dt_Data. It shows
                                                ' one link whenever GetPtDocReference returns rows
                                                ' for this patient and admission.
                                                Case "Patient Referrel"
                                                    Dim refbll As New ReferenceBLL
                                                    Dim dt_RefPt As New DataTable
                                                    dt_RefPt = refbll.GetPtDocReference(Request("pt_no"), drIP("ip_no"))
                                                    If dt_RefPt.Rows.Count > 0 Then
                                                        sb_MenuHTML.AppendLine("<li data-url='CallForms.aspx?FormName=PatientReferenceRequests&pt_no=" & HtmlAttr(Request("Pt_No")) & "&ip_no=" & drIP("ip_no") & "" & str_subMenuAccessTS & "'>")
                                                        sb_MenuHTML.AppendLine("<div class='divThird'><div class='divSelect'></div>" & dr("SubmenuDisplayName") & "</div>")
                                                        sb_MenuHTML.AppendLine("</li>")
                                                    End If

                                                ' Intake Outtake Preview has the dt_Data row-count
                                                ' check and appears when InoutCount is positive.
                                                Case "Intake Outtake Preview"
                                                    If dt_Data.Rows.Count > 0 Then
                                                        dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                        If dt_IPDATA.Rows(0).Item("InoutCount") > 0 Then
                                                            sb_MenuHTML.AppendLine("<li data-url='../NS/NSPrintpreview.aspx?Page=InTakeOutTakePreview&IPNo=" & drIP("ip_no") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&DoCode=" & drIP("do_code") & "&CallFrom=PR" & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                            sb_MenuHTML.AppendLine(dr("SubmenuDisplayName"))
                                                            sb_MenuHTML.AppendLine("</li>")
                                                        End If
                                                    End If

                                                ' Dietary Assessment appears when either Npocnt or
                                                ' Stopdietcnt is positive for this admission.
                                                Case "Dietary Assessment"
                                                    If dt_Data.Rows.Count > 0 Then
                                                        dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                        If dt_IPDATA.Rows(0).Item("Npocnt") > 0 Or dt_IPDATA.Rows(0).Item("Stopdietcnt") > 0 Then
                                                            sb_MenuHTML.AppendLine("<li data-url='../Dietary/DTPrintPreview.aspx?Page=DTASSESSMENTSUMMARY&VisitIPNo=" & drIP("ip_no") & "&OPIP=IP&pt_no=" & HtmlAttr(Request("Pt_No")) & "&DoCode=" & drIP("do_code") & "&CallFrom=PR" & str_subMenuAccessTS & "'><div class='divSelect'></div>")
                                                            sb_MenuHTML.AppendLine(dr("SubmenuDisplayName"))
                                                            sb_MenuHTML.AppendLine("</li>")
                                                        End If
                                                    End If
                                                Case "Dynamic Forms"
                                                    ' load only IF Saved Data present
                                                    If dt_Data.Rows.Count > 0 Then
                                                        dt_IPDATA = dt_Data.Select("ip_no='" & drIP("ip_no") & "'", "").CopyToDataTable
                                                        If dt_IPDATA.Rows(0).Item("DynamicPageOther") > 0 Or dt_IPDATA.Rows(0).Item("DynamicPageOther") > 0 Then

                                                            Dim cmn_bl As New EMRIPDynamicPageGenerationBLL
                                                            Dim dt_CurrentNodes As New DataTable
                                                            Dim strDt As String
                                                            ' Only AllOther pages saved for this admission in IP
                                                            ' mode are listed.
                                                            dt_CurrentNodes = cmn_bl.GetEdnTypeofSavedData(Request("Pt_No"), "", "", Session("HoCode"), drIP("ip_no"), "AllOther", Nothing, "", "IP", "", "", "")
                                                            Dim isSubMainAdded As Boolean = False
                                                            Dim isMainAdded As Boolean = False
                                                            Dim dr_SubStart As DataRow = Nothing
                                                            Dim dt_DynTree As New DataTable
                                                            Dim strPageName As String = "Other"
                                                            Dim strVisit As String = ""
                                                            Dim IsAdded As Boolean = False
                                                            For r As Integer = 0 To dt_CurrentNodes.Rows.Count - 1
                                                                strDt = ""
                                                                strDt = genFun.GetDateString(dt_CurrentNodes.Rows(r)("DFD_DATE"), "dd/MM/yyyy")
                                                                ' Consecutive rows with the same EDN_TYPE share one
                                                                ' heading. strVisit holds the previous row's type,
                                                                ' and a change of type closes the previous group
                                                                ' first. Example: types A, A, B give heading A with
                                                                ' two entries and heading B with one. Types A, B, A
                                                                ' give three headings, because only adjacent rows
                                                                ' are grouped.
                                                                If strVisit <> "" And strVisit <> dt_CurrentNodes.Rows(r)("EDN_TYPE").ToString Then
                                                                    sb_MenuHTML.AppendLine("</ul>")
                                                                    sb_MenuHTML.AppendLine("</li>")
                                                                    IsAdded = False
                                                                End If
                                                                ' The tree is fetched again for each saved row, even
                                                                ' when the type matches the previous row's.
                                                                dt_DynTree = cmn_bl.GenerateTreeForType(dt_CurrentNodes.Rows(r)("EDN_TYPE"), "")
                                                                If Not IsNothing(dt_DynTree) Then
                                                                    If dt_DynTree.Rows.Count > 0 Then
                                                                        ' A heading opens only for a type whose tree has
                                                                        ' rows. A type with an empty tree gets no heading
                                                                        ' and no entries, yet strVisit still moves to that
                                                                        ' type at the end of the row.
                                                                        If strVisit <> dt_CurrentNodes.Rows(r)("EDN_TYPE").ToString Then
                                                                            sb_MenuHTML.AppendLine("<li>")
                                                                            sb_MenuHTML.AppendLine("<div class='divThird'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & dt_CurrentNodes.Rows(r)("EDC_REPKEY") & "</label></div>")
                                                                            sb_MenuHTML.AppendLine("<ul class='MenuFourth'>")
                                                                            IsAdded = True
                                                                        End If
                                                                        ' dr_SubStart is looked up only when the tree has
                                                                        ' rows. Otherwise it keeps the previous row's value,
                                                                        ' and the entry test then fails on the empty tree.
                                                                        dr_SubStart = dt_DynTree.Select("EDC_DESC='PageStartFor_" & dt_CurrentNodes.Rows(r)("EDN_TYPE") & "'").FirstOrDefault
                                                                        If Not IsNothing(dr_SubStart) Then
                                                                            strPageName = IIf(IsDBNull(dr_SubStart("EDC_CONTROLDATA")), "Other", dr_SubStart("EDC_CONTROLDATA"))
                                                                        End If
                                                                        isSubMainAdded = True
                                                                    End If
                                                                End If
                                                                ' An entry is written only when the current type's
                                                                ' tree has rows and a PageStartFor_ row was found
                                                                ' for it. isSubMainAdded stays True once any earlier
                                                                ' type had a tree, so on its own it does not decide
                                                                ' this.
                                                                If isSubMainAdded AndAlso Not IsNothing(dt_DynTree) AndAlso dt_DynTree.Rows.Count > 0 AndAlso Not IsNothing(dr_SubStart) Then
                                                                    ' IP entries carry PageFor=IP and the admission's
                                                                    ' do_code and ip_no. Unlike the OP Forms entries,
                                                                    ' they have no VSCSLNO.
                                                                    sb_MenuHTML.AppendLine("<li data-url='../EMR/PrintPreview.aspx?Page=EMR_DYNAMICPAGEPRINT&PAGETYPE=" & dt_CurrentNodes.Rows(r)("EDN_TYPE") & "&PageFor=IP&PageAction=" & strPageName & "&DoCode=" & drIP("do_code") & "&PT_NO=" & HtmlAttr(Request("Pt_No")) & "&IPNO=" & drIP("ip_no") & "&EntDate=" & genFun.GetDateString(dt_CurrentNodes.Rows(r)("DFD_DATE"), "dd/MM/yyyy hh:mm:ss tt") _
                                                                  & "&ICNSLNO=" & dt_CurrentNodes.Rows(r)("DFC_SLNO") & "&PAGENAME=" & dt_CurrentNodes.Rows(r)("EDC_REPKEY") & "&UserName=" & dt_CurrentNodes.Rows(r)("USC_NAME") & "&CallFrom=PR" & "&Popup=Y" & "'>")
                                                                    sb_MenuHTML.AppendLine(genFun.GetDateString(dt_CurrentNodes.Rows(r)("DFD_DATE"), "dd/MM/yyyy hh:mm:ss tt"))
                                                                    sb_MenuHTML.AppendLine("<div class='divSelect'></div></li>")
                                                                End If
                                                                strVisit = dt_CurrentNodes.Rows(r)("EDN_TYPE").ToString
                                                            Next

                                                            ' IsAdded is True while a group is open. The last
                                                            ' group has no following type change to close it, so
                                                            ' it is closed here.
                                                            If IsAdded = True Then
                                                                sb_MenuHTML.AppendLine("</ul>")
                                                                sb_MenuHTML.AppendLine("</li>")
                                                            End If
                                                        End If
                                                    End If
                                            End Select
                                        Next
                                        ' Closes the admission's MenuThird list, its li and the
                                        ' admission's own MenuSecond list.
                                        sb_MenuHTML.AppendLine("</ul>")
                                        sb_MenuHTML.AppendLine("</li>")
                                        sb_MenuHTML.AppendLine("</ul>")
                                    Next
                                    ' Closes the Admission Record li after the last admission.
                                    sb_MenuHTML.AppendLine("</li>")
                                End If


                            ' Discharge Summary groups summaries by admission: a top entry for the
                            ' admitting doctor's summary, with the other doctors' summaries of the
                            ' same admission nested below it.
                            Case "Discharge Summary".ToUpper()
                                Dim ipDisbl As New IPDischargeBLL
                                Dim dt_DisSummary As New DataTable
                                Dim dtls As New DischargeSummaryBLL
                                Dim dt_Main As New DataTable
                                Dim Main_vstno As String = ""

                                ' Same joining of related patient numbers, passed to
                                ' GetDischargeDate.
                                dt_Main = pbl.GetPatientRelations(Request.QueryString("Pt_No"), "Y")
                                If dt_Main.Rows.Count > 0 Then
                                    For Each dr As DataRow In dt_Main.Select
                                        If Main_vstno <> "" Then
                                            Main_vstno = Main_vstno & "','"
                                        End If
                                        Main_vstno = Main_vstno & dr("PTC_SUBPTNO").ToString
                                    Next
                                    dt_DisSummary = ipDisbl.GetDischargeDate(Main_vstno, "", "", "", "")
                                Else
                                    dt_DisSummary = ipDisbl.GetDischargeDate(Request("pt_no"), "", "", "", "")
                                End If
                                If dt_DisSummary.Rows.Count > 0 Then
                                    sb_MenuHTML.AppendLine("<li>")
                                    sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                    ' Main entries are the summaries whose discharging doctor is
                                    ' the admitting doctor. Summaries written by other doctors are
                                    ' nested below them.
                                    For Each dr As DataRow In dt_DisSummary.Select("DischargeDoCode=IPADMISSDoCode")
                                        sb_MenuHTML.AppendLine("<li >")
                                        ' The top entry's link uses the row's own PatientID, so a
                                        ' related patient's admission opens under that number. Its
                                        ' label is the admission date followed by the doctor's
                                        ' name.
                                        sb_MenuHTML.AppendLine("<div class='divSecond' data-url='../EMR/IPDischargeSummary.aspx?IpNo=" & dr("ip_no") & "&pt_no=" & dr("PatientID") & "&DsSlno=" & dr("Ds_Slno") & "" & str_Param & "'><div class='divSelect'></div>" _
                                                          & genFun.GetDateString(dr("ADMISSIONDATE"), "dd MMM yyyy") & " <span style='font-size: 10px;color: #80BE68;padding: 2px;' title='Dr." & dr("DoctorName") & "'>Dr." & dr("DoctorName") & "</span></div>")
                                        sb_MenuHTML.AppendLine("<ul class='MenuThird'>")
                                        ' Children are the other doctors' summaries of the same
                                        ' admission.
                                        For Each dr_ds As DataRow In dt_DisSummary.Select("DischargeDoCode<>IPADMISSDoCode and IPADMISSDoCode='" & dr("IPADMISSDoCode") & "' and ip_no='" & dr("ip_no") & "'")
                                            ' Child links keep the parent's ip_no and PatientID
                                            ' and change only DsSlno to the child's serial.
                                            sb_MenuHTML.AppendLine("<li data-url='../EMR/IPDischargeSummary.aspx?IpNo=" & dr("ip_no") & "&pt_no=" & dr("PatientID") & "&DsSlno=" & dr_ds("Ds_Slno") & "" & str_Param & "'>")
                                            If Not IsDBNull(dr_ds("Trd_date")) Then
                                                ' A transfer date shows as "Transfer - " followed by
                                                ' the day and month only.
                                                sb_MenuHTML.AppendLine("<div class='divThird'><div class='divSelect'></div>" & "Transfer - " & genFun.GetDateString(dr_ds("Trd_date"), "dd MMM") & " <span style='font-size: 10px;color: #80BE68;padding: 2px;' title='Dr." & dr_ds("DoctorName") & "'>Dr." & dr_ds("DoctorName") & "</span></div>")
                                            Else
                                                ' Without a transfer date, the cross visit date is
                                                ' looked up for this patient and discharging doctor.
                                                ' If none is found, the item keeps its link but
                                                ' shows no text.
                                                Dim dtCrosVisNo As DataTable
                                                dtCrosVisNo = dtls.SearchDischargeSummary(dr("PatientID"), dr_ds("DischargeDoCode"), Nothing, Nothing, Nothing, Nothing, "Y", "N")
                                                If Not dtCrosVisNo Is Nothing Then
                                                    If dtCrosVisNo.Rows.Count > 0 Then
                                                        If Not IsDBNull(dtCrosVisNo.Rows(0)("trd_date")) Then
                                                            ' "Cross visit" and trd_date are joined with no
                                                            ' space between them, and the date keeps its default
                                                            ' text form instead of a set format.
                                                            sb_MenuHTML.AppendLine("<div class='divThird'><div class='divSelect'></div>" & "Cross visit" & dtCrosVisNo.Rows(0)("trd_date") & "<span style='font-size: 10px;color: #80BE68;padding: 2px;' title='Dr." & dr_ds("DoctorName") & "'>Dr." & dr_ds("DoctorName") & "</span></div>")
                                                        End If
                                                    End If
                                                End If
                                            End If
                                            sb_MenuHTML.AppendLine("</li>")
                                        Next
                                        sb_MenuHTML.AppendLine("</ul>")
                                    Next
                                    sb_MenuHTML.AppendLine("</ul>")
                                    sb_MenuHTML.AppendLine("</li>")
                                End If

                            ' Discharge Summary html lists the summaries that
                            ' SearchDischargeSummary finds for the patient and any related
                            ' patients, one entry per row that has a DS_SLNO.
                            Case "Discharge Summary html".ToUpper()
                                Dim ipDisbl As New IPDischargeBLL
                                Dim dt_summary As New DataTable
                                Dim dtls As New DischargeSummaryBLL
                                Dim dt_Visit As New DataTable
                                Dim dt_main As New DataTable
                                Dim Main_vstno As String = ""

                                ' Same joining of related patient numbers; with no relations the
                                ' requested patient number is used on its own.
                                dt_main = pbl.GetPatientRelations(Request.QueryString("Pt_No"), "Y")
                                If dt_main.Rows.Count > 0 Then
                                    For Each dr As DataRow In dt_main.Select 'getting sub patient numbers
                                        If Main_vstno <> "" Then
                                            Main_vstno = Main_vstno & "','"
                                        End If
                                        Main_vstno = Main_vstno & dr("PTC_SUBPTNO").ToString
                                    Next
                                Else
                                    Main_vstno = Request("pt_no")
                                End If
                                ' The last two arguments here are Y and Y. The cross-visit lookup
                                ' under Discharge Summary passes Y and N.
                                dt_summary = dtls.SearchDischargeSummary(Main_vstno, "", Nothing, Nothing, Nothing, Nothing, "Y", "Y")
                                If dt_summary.Rows.Count > 0 Then
                                    sb_MenuHTML.AppendLine("<li>")
                                    sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                    ' Only rows with a discharge summary serial become entries.
                                    For Each dr_vst As DataRow In dt_summary.Select("DS_SLNO is not null")
                                        Dim str_Path As String = ""
                                        ' An M badge marks a summary saved under a related patient
                                        ' number. The link uses that number.
                                        If Request("pt_no") <> dr_vst("ptno") Then
                                            str_Path = "<span class='clsPrmergeOp' style='font-size: 10px;color: #ffc107;padding: 2px;font-weight:bold;border: 1px solid;' title='Merged Record'>M</span>"
                                        End If
                                        sb_MenuHTML.AppendLine("<li >")
                                        ' The link takes pt_no, IpNo, CvSlno, TrSlno, AdmitDate,
                                        ' DoCode and DsSlno from the summary row, with AdmitDate
                                        ' in its default text form. NewCall, NewMode,
                                        ' BrandNameOnly and ViewType are fixed.
                                        sb_MenuHTML.AppendLine("<div class='divSecond' data-url='../EMR/IPDiscahrgeSummaryDynamicView.aspx?pt_no=" & dr_vst("ptno") & "&IpNo=" & dr_vst("ip_no") & " &NewCall=Y&NewMode=Y&BrandNameOnly=Y&ViewType=D" & "&CvSlno=" & dr_vst("Cv_Slno") & "&TrSlno=" & dr_vst("Tr_Slno") & " &OPIP=IP" & "&AdmitDate=" & dr_vst("IPD_DATE") & " &DoCode=" & dr_vst("do_code") & "&DsSlno=" & dr_vst("Ds_Slno") & " &CallFrom=PR" & str_Param _
                            & "'><div class='divSelect'></div>" & genFun.GetDateString(dr_vst("ipd_date"), "dd MMM yyyy") & "" & str_Path & "<span style='font-size: 10px;color: #80BE68;padding: 2px;' title='Dr." & dr_vst("doc_name") & "'>Dr." & dr_vst("doc_name") & "</span></div>")
                                        ' A cross visit and a transfer both read the same trd_date
                                        ' column. A row can show both labels.
                                        If Not IsDBNull(dr_vst("CV_SLNO")) Then
                                            ' The cross-visit sub-list opens whenever CV_SLNO is
                                            ' present, but its label appears only when trd_date is
                                            ' present as well, so the sub-item can be blank.
                                            sb_MenuHTML.AppendLine("<ul class='MenuThird'>")
                                            sb_MenuHTML.AppendLine("<li>")
                                            If Not IsDBNull(dr_vst("trd_date")) Then
                                                sb_MenuHTML.AppendLine("<div class='divThird'><div class='divSelect'></div>" & "Cross visit-" & dr_vst("trd_date") & "<span style='font-size: 10px;color: #80BE68;padding: 2px;' title='Dr." & dr_vst("doc_name") & "'>Dr." & dr_vst("doc_name") & "</span></div>")
                                            End If
                                            sb_MenuHTML.AppendLine("</ul>")
                                        End If
                                        ' Transfers work the same way: TR_SLNO opens the sub-list
                                        ' and trd_date fills its label.
                                        If Not IsDBNull(dr_vst("TR_SLNO")) Then
                                            sb_MenuHTML.AppendLine("<ul class='MenuThird'>")
                                            sb_MenuHTML.AppendLine("<li>")
                                            If Not IsDBNull(dr_vst("trd_date")) Then
                                                sb_MenuHTML.AppendLine("<div class='divThird'><div class='divSelect'></div>" & "Transfer-" & dr_vst("trd_date") & "<span style='font-size: 10px;color: #80BE68;padding: 2px;' title='Dr." & dr_vst("doc_name") & "'>Dr." & dr_vst("doc_name") & "</span></div>")
                                            End If
                                            sb_MenuHTML.AppendLine("</li>")
                                            sb_MenuHTML.AppendLine("</ul>")
                                        End If
                                        sb_MenuHTML.AppendLine("</li>")
                                    Next
                                    sb_MenuHTML.AppendLine("</ul>")
                                    sb_MenuHTML.AppendLine("</li>")
                                End If

                            Case "Discharge Summary New".ToUpper()
                                Dim ipDisbl As New IPDischargeBLL
                                Dim dt_summary As New DataTable
                                Dim dtls As New DischargeSummaryBLL
                                Dim dt_main As New DataTable
                                Dim IpMmainvstno As String = ""

                                ' Same joining of related patient numbers as the html discharge
                                ' summary above.
                                dt_main = pbl.GetPatientRelations(Request.QueryString("Pt_No"), "Y")
                                If dt_main.Rows.Count > 0 Then
                                    For Each dr As DataRow In dt_main.Select 'getting sub patient numbers
                                        If IpMmainvstno <> "" Then
                                            IpMmainvstno = IpMmainvstno & "','"
                                        End If
                                        IpMmainvstno = IpMmainvstno & dr("PTC_SUBPTNO").ToString
                                    Next
                                Else
                                    IpMmainvstno = Request("pt_no")
                                End If
                                ' The search arguments match those of the html variant exactly.
                                dt_summary = dtls.SearchDischargeSummary(IpMmainvstno, "", Nothing, Nothing, Nothing, Nothing, "Y", "Y")
                                If dt_summary.Rows.Count > 0 Then
                                    sb_MenuHTML.AppendLine("<li>")
                                    sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                    ' Same layout as the html discharge summary above, without
                                    ' NewCall, NewMode, BrandNameOnly and ViewType in the link.
                                    For Each dr_vst As DataRow In dt_summary.Select("DS_SLNO is not null")
                                        Dim str_Path As String = ""
                                        If Request("pt_no") <> dr_vst("ptno") Then
                                            str_Path = "<span class='clsPrmergeOp' style='font-size: 10px;color: #ffc107;padding: 2px;font-weight:bold;border: 1px solid;' title='Merged Record'>M</span>"
                                        End If
                                        sb_MenuHTML.AppendLine("<li >")
                                        ' pt_no and IpNo are read through the PtNo and Ip_No
                                        ' column names. DataRow lookup by name falls back to a
                                        ' case-insensitive match, so these resolve to the same
                                        ' columns as ptno and ip_no.
                                        sb_MenuHTML.AppendLine("<div class='divSecond' data-url='../EMR/IPDiscahrgeSummaryDynamicView.aspx?pt_no=" & dr_vst("PtNo") & "&IpNo=" & dr_vst("Ip_No") & "&CvSlno=" & dr_vst("Cv_Slno") & "&TrSlno=" & dr_vst("Tr_Slno") & " &OPIP=IP" & "&AdmitDate=" & dr_vst("IPD_DATE") & " &DoCode=" & dr_vst("do_code") & "&DsSlno=" & dr_vst("Ds_Slno") & " &CallFrom=PR" & str_Param _
                            & "'><div class='divSelect'></div>" & genFun.GetDateString(dr_vst("ipd_date"), "dd MMM yyyy") & "" & str_Path & " <span style='font-size: 10px;color: #80BE68;padding: 2px;' title='Dr." & dr_vst("doc_name") & "'>Dr." & dr_vst("doc_name") & "</span></div>")
                                        If Not IsDBNull(dr_vst("CV_SLNO")) Then
                                            sb_MenuHTML.AppendLine("<ul class='MenuThird'>")
                                            sb_MenuHTML.AppendLine("<li>")
                                            If Not IsDBNull(dr_vst("trd_date")) Then
                                                sb_MenuHTML.AppendLine("<div class='divThird'><div class='divSelect'></div>" & "Cross visit-" & dr_vst("trd_date") & "<span style='font-size: 10px;color: #80BE68;padding: 2px;'  title='Dr." & dr_vst("doc_name") & "'>Dr." & dr_vst("doc_name") & "</span></div>")
                                            End If
                                            sb_MenuHTML.AppendLine("</li>")
                                            sb_MenuHTML.AppendLine("</ul>")
                                        End If
                                        If Not IsDBNull(dr_vst("TR_SLNO")) Then
                                            sb_MenuHTML.AppendLine("<ul class='MenuThird'>")
                                            sb_MenuHTML.AppendLine("<li>")
                                            If Not IsDBNull(dr_vst("trd_date")) Then
                                                sb_MenuHTML.AppendLine("<div class='divThird'><div class='divSelect'></div>" & "Transfer-" & dr_vst("trd_date") & "<span style='font-size: 10px;color: #80BE68;padding: 2px;'  title='Dr." & dr_vst("doc_name") & "'>Dr." & dr_vst("doc_name") & "</span></div>")
                                            End If
                                            sb_MenuHTML.AppendLine("</li>")
                                            sb_MenuHTML.AppendLine("</ul>")
                                        End If
                                        sb_MenuHTML.AppendLine("</li>")
                                    Next
                                    sb_MenuHTML.AppendLine("</ul>")
                                    sb_MenuHTML.AppendLine("</li>")
                                End If


                            ' Emergency Record uses only the requested patient's OP visits, not
                            ' related patients, and keeps those that have a disposal recorded.
                            Case "Emergency Record".ToUpper()
                                Dim dt_OP_Consult As New DataTable
                                Dim opbl As New OpConsultBLL
                                Dim dt_op As New DataTable
                                dt_OP_Consult = opbl.GetOpVisits(Request("Pt_No"), "", 0)
                                ' CopyToDataTable throws on an empty row set, so the count of rows
                                ' with a disposal is checked before copying.
                                If dt_OP_Consult.Select("OPC_DISPOSAL is not null").Count > 0 Then
                                    dt_op = dt_OP_Consult.Select("OPC_DISPOSAL is not null").CopyToDataTable
                                    sb_MenuHTML.AppendLine("<li>")
                                    sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                    ' Newest first. Each link adds er=1 and mode=PR and repeats
                                    ' OPN_KEY in data-opnkey.
                                    For Each dr_Consult As DataRow In dt_op.Select("", "VisitDate desc")
                                        sb_MenuHTML.AppendLine("<li data-url='../EMR/TeatmentSummaryPrint.aspx?VisitNo=" & dr_Consult("VisitSlNo") _
                          & "&DoCode=" & dr_Consult("DoCode") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&VisitDate=" & genFun.GetDateString(dr_Consult("VisitDate"), "dd/MM/yyyy") & "&opn_key=" & dr_Consult("OPN_KEY") _
                            & "&er=1&mode=PR" & str_Param & "'  data-opnkey='" & dr_Consult("OPN_KEY") & "'>")
                                        sb_MenuHTML.AppendLine("<div class='divSecond'><div class='divSelect'></div>" & genFun.GetDateString(dr_Consult("VisitDate"), "dd MMM yyyy") & " <span style='font-size: 10px;color: #80BE68;padding: 2px;'  title='Dr." & dr_Consult("Doctor") & "'>Dr." & dr_Consult("Doctor") & "</span></div>")
                                        sb_MenuHTML.AppendLine("</li>")
                                    Next
                                    sb_MenuHTML.AppendLine("</ul>")
                                    sb_MenuHTML.AppendLine("</li>")

                                End If

                            Case "Operation Notes".ToUpper()
                                Dim opbl As New OperationNotesBLL
                                Dim dt_Op As New DataTable
                                ' OP operation notes, with no admission number.
                                dt_Op = opbl.GetOperationDate(Request("pt_no"), "", "OP", "")
                                If dt_Op.Rows.Count > 0 Then
                                    sb_MenuHTML.AppendLine("<li>")
                                    sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                    For Each dr_Op As DataRow In dt_Op.Rows
                                        sb_MenuHTML.AppendLine("<li >")
                                        ' Each note's heading holds its link directly, with
                                        ' mode=OP and PageFor taken from ONC_ENTRYFROM. The
                                        ' MenuThird list after it stays empty.
                                        sb_MenuHTML.AppendLine("<div class='divSecond' data-url='CallForms.aspx?FormName=OperationNotes&mode=OP&Ot_Code=" & dr_Op("OTNOTE_CODE") & "&pt_no=" & HtmlAttr(Request("Pt_No")) _
                                                                           & "&PageFor=" & dr_Op("ONC_ENTRYFROM") & "" & str_Param & "'><div class='divSelect'></div>" & genFun.GetDateString(dr_Op("ot_date"), "dd MMM yyyy") & "</div>")
                                        sb_MenuHTML.AppendLine("<ul class='MenuThird'>")
                                        sb_MenuHTML.AppendLine("</ul>")
                                    Next
                                    sb_MenuHTML.AppendLine("</ul>")
                                    sb_MenuHTML.AppendLine("</li>")

                                End If
                            ' ER Assessment lists the rows from CheckERforPR. Each link sends
                            ' vsd_date in its default text form, while the label formats it as dd
                            ' MMM yyyy.
                            Case "ER Assessment".ToUpper()
                                Dim pbl1 As New PrescriptionBLL
                                Dim dt_PD As New DataTable
                                dt_PD = pbl1.CheckERforPR(Request("pt_no"))
                                If dt_PD.Rows.Count > 0 Then
                                    sb_MenuHTML.AppendLine("<li>")
                                    sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                    For Each dr_PD As DataRow In dt_PD.Rows
                                        sb_MenuHTML.AppendLine("<li >")
                                        sb_MenuHTML.AppendLine("<div class='divSecond' data-url='CallForms.aspx?FormName=ER-Assessment&mode=OP&opn_key=" & dr_PD("OPN_KEY") & "&pt_no=" & HtmlAttr(Request("Pt_No")) _
                                                                           & "&vsd_date=" & dr_PD("VSD_DATE") & "" & str_Param & "'><div class='divSelect'></div>" & genFun.GetDateString(dr_PD("VSD_DATE"), "dd MMM yyyy") & "</div>")
                                        sb_MenuHTML.AppendLine("<ul class='MenuThird'>")
                                        sb_MenuHTML.AppendLine("</ul>")
                                    Next
                                    sb_MenuHTML.AppendLine("</ul>")
                                    sb_MenuHTML.AppendLine("</li>")

                                End If
                            ' Shown only when row 0 of dt_Data reports lab or radiology results.
                            ' Each of the two links appears only for its own count.
                            Case "Investigation Results".ToUpper()
                                If dt_Data.Rows.Count > 0 Then
                                    ' Or evaluates both counts, so row 0 must have both columns.
                                    If dt_Data.Rows(0).Item("LabResultCnt") > 0 Or dt_Data.Rows(0).Item("RadResultCnt") > 0 Then
                                        sb_MenuHTML.AppendLine("<li>")
                                        sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                        sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                        Dim strDocode As String = Request("Docode")
                                        If dt_Data.Rows(0).Item("LabResultCnt") > 0 Then
                                            sb_MenuHTML.AppendLine("<li >")
                                            ' When the formatted from-date is empty, the latest
                                            ' admission date is used as the from-date instead.
                                            ' Tdate is always today.
                                            If Not String.IsNullOrEmpty(genFun.GetDateString(dt_RangeForOP, "dd/MM/yyyy")) Then
                                                sb_MenuHTML.AppendLine("<div class='divSecond' data-url='../emr/LabResults.aspx?Pt_No=" & HtmlAttr(Request("Pt_No")) & "&Page=Treatment&Fdate=" & genFun.GetDateString(dt_RangeForOP, "dd/MM/yyyy") & "&Tdate=" & genFun.GetDateString(Date.Today, "dd/MM/yyyy") & "&CallFrom=PR&DoCode=" & HtmlAttr(Request("DoCode")) & "" & str_Param & "' ><div class='divSelect'></div>Lab Results</div>")
                                            Else
                                                Dim dt_PrcDatamtref As New DataTable
                                                Dim dt_lsdate As Date
                                                ' The fallback reuses the shared ipbl instance
                                                ' created at the start of the method.
                                                dt_PrcDatamtref = ipbl.GetPatientAdmissonsListForPrint(Request("Pt_No"), "")
                                                ' Compute over an empty admission list returns
                                                ' DBNull, which cannot become a Date. This fallback
                                                ' therefore needs at least one admission, or the
                                                ' outer Catch drops the menu.
                                                dt_lsdate = dt_PrcDatamtref.Compute("max(AdmissionDate)", "")
                                                sb_MenuHTML.AppendLine("<div class='divSecond' data-url='../emr/LabResults.aspx?Pt_No=" & HtmlAttr(Request("Pt_No")) & "&Page=Treatment&Fdate=" & genFun.GetDateString(dt_lsdate, "dd/MM/yyyy") & "&Tdate=" & genFun.GetDateString(Date.Today, "dd/MM/yyyy") & "&CallFrom=PR&DoCode=" & HtmlAttr(Request("DoCode")) & "" & str_Param & "'><div class='divSelect'></div>Lab Results</div>")
                                            End If
                                            sb_MenuHTML.AppendLine("</li>")
                                        End If
                                        If dt_Data.Rows(0).Item("RadResultCnt") > 0 Then
                                            sb_MenuHTML.AppendLine("<li >")
                                            ' Radiology Results always takes dt_RangeForOP as its
                                            ' from-date, with no admission fallback.
                                            sb_MenuHTML.AppendLine("<div class='divSecond' data-url='../emr/RadiologyResults.aspx?Pt_No=" & HtmlAttr(Request("Pt_No")) & "&Page=Treatment&Fdate=" & genFun.GetDateString(dt_RangeForOP, "dd/MM/yyyy") & "&Tdate=" & genFun.GetDateString(Date.Today, "dd/MM/yyyy") & "&CallFrom=PR&DoCode=" & HtmlAttr(Request("DoCode")) & "" & str_Param & "'><div class='divSelect'></div>Radiology Results</div>")
                                            sb_MenuHTML.AppendLine("</li>")
                                        End If
                                        sb_MenuHTML.AppendLine("</ul>")
                                        sb_MenuHTML.AppendLine("</li>")
                                    End If
                                End If
                            ' Immunization History is a single heading that links straight to the
                            ' immunization print. It is shown only when LoadImmunization returns
                            ' rows.
                            Case "Immunization History".ToUpper()
                                Dim immbk As New ImmunizationBLL
                                Dim dt_Imm, dt_OpCount As New DataTable
                                Dim dt_Imm_Date As DataTable
                                Dim opbl As New OpConsultBLL
                                dt_Imm = immbk.LoadImmunization(Request("PT_NO"), "", False, False, "PR", "")
                                If dt_Imm.Rows.Count > 0 Then
                                    ' The OP visit lookup runs even when the request already gives
                                    ' DoCode and VisitDate. Its result is used only in the Else
                                    ' branch that follows.
                                    dt_OpCount = opbl.GetOpVisits(Request("Pt_No"), "", 0)
                                    If dt_OpCount.Rows.Count > 0 Then
                                        ' The newest OP visit supplies the default doctor and
                                        ' visit date.
                                        dt_Imm_Date = dt_OpCount.Select("", "VisitDate desc").CopyToDataTable
                                        str_visitdate = genFun.GetDateString(dt_Imm_Date.Rows(0)("VisitDate"), "dd/MM/yyyy")
                                        ' DoCode is taken from the newest visit as stored, without
                                        ' encoding.
                                        str_DoCode = dt_Imm_Date.Rows(0)("DoCode")
                                    End If
                                    sb_MenuHTML.AppendLine("<li>")
                                    ' Doctor and visit date come from the request only when both
                                    ' are given. Otherwise the latest OP visit supplies them, and
                                    ' with no OP visits both stay empty in the link.
                                    If Request("DoCode") <> "" AndAlso Request("VisitDate") <> "" Then
                                        sb_MenuHTML.AppendLine("<div data-url='../EMR/PrintPreview.aspx?Page=IMMUNIZATIONDET&PT_NO=" & HtmlAttr(Request("PT_NO")) & "&DoCode=" & HtmlAttr(Request("DoCode")) & "&VisitDate=" & HtmlAttr(Request("VisitDate")) _
                                                               & "&er=1&mode=PR" & str_Param & "' class='divFirst'><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    Else
                                        sb_MenuHTML.AppendLine("<div data-url='../EMR/PrintPreview.aspx?Page=IMMUNIZATIONDET&PT_NO=" & HtmlAttr(Request("PT_NO")) & "&DoCode=" & str_DoCode & "&VisitDate=" & str_visitdate _
                                                                & "&er=1&mode=PR" & str_Param & "' class='divFirst'><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    End If
                                    sb_MenuHTML.AppendLine("</li>")
                                End If
                            ' Admission History is fetched with mode OP. Each row becomes an entry
                            ' labelled with its AHD_VSDDATE, and the doctor span is left empty.
                            Case "Admission History".ToUpper()
                                Dim opbl As New OpConsultBLL
                                Dim dt_AdmHist As New DataTable
                                dt_AdmHist = opbl.GetAdmissionHistory(Request("PT_NO"), "", "OP")
                                If dt_AdmHist.Rows.Count > 0 Then
                                    sb_MenuHTML.AppendLine("<li>")
                                    sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                    For Each dr_AdmHist As DataRow In dt_AdmHist.Rows
                                        ' DoCode and VisitNo come from the history row's Do_Code
                                        ' and VSC_SLNO, and OPIP is fixed at OP.
                                        sb_MenuHTML.AppendLine("<li data-url='../EMR/PrintPreview.aspx?Page=ADMISSIONHISTORY&PT_NO=" & HtmlAttr(Request("PT_NO")) & "&DoCode=" & dr_AdmHist("Do_Code") _
                                                               & "&Popup=Y&VisitNo=" & dr_AdmHist("VSC_SLNO") & "&OPIP=OP" & str_Param & "' >")
                                        sb_MenuHTML.AppendLine("<div class='divSecond'><div class='divSelect'></div><div class='ClsDesc'>" & genFun.GetDateString(dr_AdmHist("AHD_VSDDATE"), "dd/MM/yyyy") & " </div><span style='font-size: 10px;color: #80BE68;padding: 2px;' ></span></div>")
                                        sb_MenuHTML.AppendLine("</li>")
                                    Next
                                    sb_MenuHTML.AppendLine("</ul>")
                                    sb_MenuHTML.AppendLine("</li>")
                                End If

                            ' Consent lists the rows from LoadConsent, each labelled with its
                            ' SURGERY_DATE.
                            Case "Consent".ToUpper()
                                Dim opbl As New InvestigationBLL
                                Dim dt_Consent As New DataTable
                                dt_Consent = opbl.LoadConsent(Request("PT_NO"), "", "", 0)
                                If dt_Consent.Rows.Count > 0 Then
                                    sb_MenuHTML.AppendLine("<li>")
                                    sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                    For Each dr_Consent As DataRow In dt_Consent.Rows
                                        ' VSC_SLNO is sent twice, once as VisitNo and once as
                                        ' IpNo. Type carries Selection_Type, and ConsentCode
                                        ' carries the row's CONSENTCODE.
                                        sb_MenuHTML.AppendLine("<li data-url='../EMR/PrintPreview.aspx?Page=INFORMEDCONSENT&PT_NO=" & HtmlAttr(Request("PT_NO")) & "&DoCode=" & dr_Consent("Do_Code") _
                                                               & "&Popup=Y&VisitNo=" & dr_Consent("VSC_SLNO") & "&ConsentCode=" & dr_Consent("CONSENTCODE") & "&Type=" & dr_Consent("Selection_Type") & "&IpNo=" & dr_Consent("VSC_SLNO") & str_Param & "' >")
                                        sb_MenuHTML.AppendLine("<div class='divSecond'><div class='divSelect'></div><div class='ClsDesc'>" & genFun.GetDateString(dr_Consent("SURGERY_DATE"), "dd/MM/yyyy") & " </div><span style='font-size: 10px;color: #80BE68;padding: 2px;' ></span></div>")
                                        sb_MenuHTML.AppendLine("</li>")
                                    Next
                                    sb_MenuHTML.AppendLine("</ul>")
                                    sb_MenuHTML.AppendLine("</li>")
                                End If
                            ' Doctors Order OP lists the patient's investigation rows. Each one
                            ' links to the investigation print with Type=All.
                            Case "Doctors Order OP".ToUpper()
                                Dim opbl As New InvestigationBLL
                                Dim dt_Inv As New DataTable
                                dt_Inv = opbl.GetInvestigationDetails(Request("PT_NO"))
                                If dt_Inv.Rows.Count > 0 Then
                                    sb_MenuHTML.AppendLine("<li>")
                                    sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                    sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                    For Each dr_Inv As DataRow In dt_Inv.Rows
                                        sb_MenuHTML.AppendLine("<li data-url='../EMR/PrintPreview.aspx?Page=INVESTIGATIONDET&PT_NO=" & HtmlAttr(Request("PT_NO")) & "&OpnKey=" & dr_Inv("OPN_KEY") & "&DoCode=" & dr_Inv("DO_CODE") & "&Type=All" & str_Param & "' >")
                                        ' The doctor's name is proper-cased in the text but left
                                        ' as stored in the title.
                                        sb_MenuHTML.AppendLine("<div class='divSecond'><div class='divSelect'></div><div class='ClsDesc'>" & genFun.GetDateString(dr_Inv("VSD_DATE"), "dd/MM/yyyy") & " </div><span style='font-size: 10px;color: #80BE68;padding: 2px;'  title='Dr." & dr_Inv("doc_name") & "'>Dr." & StrConv(dr_Inv("doc_name").ToString(), vbProperCase) & "</span></div>")
                                        sb_MenuHTML.AppendLine("</li>")
                                    Next
                                    sb_MenuHTML.AppendLine("</ul>")
                                    sb_MenuHTML.AppendLine("</li>")
                                End If
                            Case "Diabetic Passport".ToUpper()
                                Dim db As New ClassDbFunctions
                                Dim setBLL As New SettingsBLL
                                Dim dt_DiaPs As New DataTable
                                Dim str_fld_name As String = ""
                                ' The Diabetic Passport entry appears only when passport settings
                                ' exist. It does not depend on saved patient data.
                                dt_DiaPs = setBLL.GetDiabeticPassportSettings()
                                If dt_DiaPs IsNot Nothing Then
                                    If dt_DiaPs.Rows.Count > 0 Then
                                        sb_MenuHTML.AppendLine("<li>")
                                        sb_MenuHTML.AppendLine("<div class='divFirst'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & str_SubMenuName & "</label></div>")
                                        sb_MenuHTML.AppendLine("<ul class='MenuSecond'>")
                                        ' The single child repeats the menu's display name and
                                        ' links to the passport page with the encoded Pt_No and
                                        ' DoCode.
                                        sb_MenuHTML.AppendLine("<li data-url='../EMR/DiabeticPassport.aspx?&pt_no=" & HtmlAttr(Request("Pt_No")) & "&DoCode=" & HtmlAttr(Request("DoCode")) & "" & str_Param & "'>")
                                        sb_MenuHTML.AppendLine("<div class='divSecond'><div class='divSelect'></div>" & str_SubMenuName & "</div>")
                                        sb_MenuHTML.AppendLine("</li>")
                                        sb_MenuHTML.AppendLine("</ul>")
                                        sb_MenuHTML.AppendLine("</li>")
                                    End If
                                End If
                        End Select
                    Next
                    ' Closes the MenuFirst list and divPrMenu after the last menu.
                    sb_MenuHTML.AppendLine("</ul>")
                    sb_MenuHTML.AppendLine("</div>")
                Else
                    Dim ipbl_CkDesc As New InPatientBLL
                    Dim dt_SubTree, dt_CkDesc As New DataTable
                    ' In checklist mode the heading is the CKL_NAME of the first row. Every row
                    ' becomes one dated entry.
                    dt_CkDesc = ipbl_CkDesc.GetCheckListDesc(Request("Pt_No"), Request("Ck_Code"))
                    ' Checklist mode uses a fixed 500px scroll area in place of divPrMenu.
                    sb_MenuHTML.AppendLine("<div style='height:500px;overflow:auto'>")
                    sb_MenuHTML.AppendLine("<ul class='MenuFirst'>")
                    If dt_CkDesc.Rows.Count > 0 Then
                        sb_MenuHTML.AppendLine("<li>")
                        sb_MenuHTML.AppendLine("<div class='divSecond'><img src='../img/EMRPlus.png' class='ClsExpand ClsPrPlus' /><div class='divSelect'></div><label class='ClsName'>" & dt_CkDesc.Rows(0)("CKL_NAME") & "<label></div>")
                        sb_MenuHTML.AppendLine("<ul class='MenuThird'>")
                        For Each dr As DataRow In dt_CkDesc.Select
                            ' OP pages pass the visit number and visit date. EMRIP passes the
                            ' admission number and admit date instead.
                            If Request("Page") = "EMROP" Or Request("Page") = "EMROPTREAT" Or Request("Page") = "CD" Then
                                ' Only serial comes from the row. FormCode, VisitNo, docode and
                                ' Visidate are copied, encoded, from the request.
                                sb_MenuHTML.AppendLine("<li data-url='../DynSave.aspx?FormCode=" & HtmlAttr(Request("Ck_Code")) & "&serial=" & dr("ICN_SLNO") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&VisitNo=" & HtmlAttr(Request("VisitNo")) & "&docode=" & HtmlAttr(Request("docode")) & "&Visidate=" & HtmlAttr(Request("Visidate")) & "&Callfrom=PR&Conn=ORA' ><div class='divSelect'></div>")
                            Else
                                sb_MenuHTML.AppendLine("<li data-url='../DynSave.aspx?FormCode=" & HtmlAttr(Request("Ck_Code")) & "&serial=" & dr("ICN_SLNO") & "&pt_no=" & HtmlAttr(Request("Pt_No")) & "&IpNo=" & HtmlAttr(Request("IpNo")) & "&docode=" & HtmlAttr(Request("docode")) & "&AdmitDate=" & HtmlAttr(Request("AdmitDate")) & "&Callfrom=PR&Conn=ORA' ><div class='divSelect'></div>")
                            End If
                            ' Each entry is labelled with its ICD_ENTDATE date and time.
                            sb_MenuHTML.AppendLine(genFun.GetDateString(dr("ICD_ENTDATE"), "dd/MM/yyyy hh:mm:ss tt"))
                            sb_MenuHTML.AppendLine("</li>")
                        Next
                        sb_MenuHTML.AppendLine("</ul>")
                        sb_MenuHTML.AppendLine("</li>")
                    End If
                    ' The outer list and scroll area are written even when GetCheckListDesc
                    ' returns no rows, which leaves an empty list.
                    sb_MenuHTML.AppendLine("</ul>")
                    sb_MenuHTML.AppendLine("</div>")
                End If
                ' dt is loaded before the Page test, so this check also governs checklist mode. A
                ' user with no menu rows gets the no-rights message even when only checklist
                ' entries were asked for.
                If dt.Rows.Count > 0 Then
                    ' The built string replaces menuContainer's contents in a single assignment.
                    menuContainer.InnerHtml = sb_MenuHTML.ToString
                Else
                    menuContainer.InnerHtml = "<div style='margin-top:10px;padding-left:10px;font-size:12px;'>There is no menu available for you. You have no rights !<div>"
                End If
            Else 'Chronological order
                ' Chronological order is built by Load_chronologicalorder instead of the menu
                ' cases above.
                sb_MenuHTML = sb_MenuHTML.Append(Load_chronologicalorder())
                ' An empty chronological result shows the same no-rights message as the grouped
                ' menu.
                If sb_MenuHTML.ToString <> "" Then
                    menuContainer.InnerHtml = sb_MenuHTML.ToString
                Else
                    menuContainer.InnerHtml = "<div style='margin-top:10px;padding-left:10px;font-size:12px;'>There is no menu available for you. You have no rights !<div>"
                End If
            End If
            ' The height script is registered after the menu HTML is set, so it measures the new
            ' menu.
            RunScript("PrMenuheight();", True)

            ' InnerHtml is assigned only after the whole string is built. An exception anywhere
            ' above therefore leaves menuContainer as it was, never with a half-built menu.
            Return True
        Catch ex As Exception
            ' Any failure in any menu case is logged here with the raw URL and reported to the
            ' caller as False. One bad row hides the entire menu, not just its own entry.
            genFun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            ' False tells the caller the menu was not rebuilt, and the page keeps whatever
            ' menuContainer held before.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Encodes request values before they go into the single-quoted data-url attributes. A missing
    ''' request value is Nothing, which concatenates as empty text.
    ''' </summary>
    Private Shared Function HtmlAttr(ByVal value As String) As String
        ' HtmlAttributeEncode turns & and quote characters into entities. The browser decodes them
        ' when it reads data-url, so the value reaches the URL as it was sent.
        Return HttpUtility.HtmlAttributeEncode(value)
    End Function
#End Region

End Class
