Imports Cylaza.Mediware.CAS.Domain
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Text


Partial Public Class PR_PatientRecord
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Builds the patient's chronology as one HTML string: a div holding a ul, with a grey header
    ''' whenever the day changes and one li per recognised entry, whose data-url names the page that
    ''' shows it. Rows are walked once in the order the query returns them. Admissions are tracked
    ''' from row to row through opip, visitsno, ipclass and ipstyle. The result is an empty string
    ''' when the patient has no rows or when any step throws.
    ''' </summary>
    Public Function Load_chronologicalorder() As String
        Dim MhMenu As New MenuBLL
        Dim MhMenutbl As New DataTable
        Dim EmrTBL As DataTable
        Dim EmrSubMenuTBL As DataTable
        Dim sEMTHEaderMenu As String
        Dim objgen As GenFunction
        Dim strPath As String
        Dim ToRestrictTS As String
        Dim vPt_no As String
        Dim ptBLL As PatientBLL
        Dim ptDTLsTBL As DataTable
        Dim InptBLL As InPatientBLL
        Dim ipadmitdat As String
        Dim ipadmitdr As String
        Dim VitalSTR As String
        ' Collects the markup of every item in row order. It is returned only if the whole loop
        ' finishes.
        Dim strchrono As New StringBuilder
        Dim StrComm As String = ""
        ptBLL = New PatientBLL
        InptBLL = New InPatientBLL
        EmrSubMenuTBL = New DataTable
        EmrTBL = New DataTable
        ToRestrictTS = ""
        ipadmitdat = ""
        ipadmitdr = ""
        VitalSTR = ""
        vPt_no = ""
        Dim vUrl As String = ""
        objgen = New GenFunction
        ' Markup of the red ER badge. It is appended only to OP Treatment Summary items whose
        ' EMERGENCY column is "Y".
        strPath = "<span class='' style='height:12px !important; width:15px !important; background-color:red !important; color:white !important; "
        strPath = strPath + "padding:2px; padding-right: 0.25em; margin-left:5px; border-radius:3px;' title='Emergency Visit'>ER</span>"
        Dim DOCODE As String = ""
        Dim visitdat As String = ""
        ' Sent as PageAction in every Dynamic Forms link; nothing in this method changes it.
        Dim pagetype As String = "Other"
        ' State carried from row to row: visitsno is the SLNO of the admission being tracked,
        ' ipclass is the class "class"+SLNO that tags its entries, and ipstyle decides whether
        ' they start hidden. opip is "IP" only while an undischarged admission still awaits its
        ' Admission item.
        Dim visitsno As String = ""
        Dim ipclass As String = ""
        Dim opip As String = ""
        Dim ipstyle As String = "style='display:none;'"
        ' Pages listed here are looked up in the menu by MenuName alone; for any other page,
        ' SUBMENUNAME must also equal the row's PAGE.
        Dim strlst As New List(Of String)
        strlst.Add("OP History Record")
        strlst.Add("Lab Results")
        strlst.Add("Referral History")
        strlst.Add("Registration Form")
        strlst.Add("Nurses Assessment Summary")
        strlst.Add("Radiology Results")
        Try


            ' The user's EMR menu is read once and then searched for every row to find the
            ' EMC_PARAM that some links carry.
            EmrTBL = MhMenu.GetEmrMenu(Session("UserCode"), Session("UserName"), "C")

            ' A header is written each time a row's day differs from the previous dated row's, so
            ' a day repeats if its rows are not adjacent. The admission grouping likewise depends
            ' on an admission's rows following one another.
            ptDTLsTBL = ptBLL.GetChronologicalMenuforPR(Request.Item("Pt_No"))
            If ptDTLsTBL.Rows.Count > 0 Then
                strchrono.AppendLine("<div class='chronolog'>  ")
                strchrono.AppendLine("<ul class='MenuFirst' id='ulchronology'>")
                For Each drChrono As DataRow In ptDTLsTBL.Rows
                    ' A row without ENTDATE writes no header and stays under the last one.
                    ' visitdat starts empty, so the first dated row always opens a header; for
                    ' example, rows dated 10, 10 and 11 March give two headers.
                    If Not IsDBNull(drChrono.Item("ENTDATE")) Then
                        If Not visitdat = GetPrettyDate(CDate(drChrono.Item("ENTDATE"))) Then
                            visitdat = GetPrettyDate(CDate(drChrono.Item("ENTDATE")))
                            strchrono.AppendLine("")
                            strchrono.AppendLine("<div style='background-color:#cecece;padding:3px;font-weight:bold;'>" + visitdat + "</div>")
                        End If
                    End If
                    Dim dtmenuname As New DataTable
                    ' Quotes are doubled because DataTable.Select parses the filter with
                    ' single-quoted literals. For PAGE "Lab Results" the filter is
                    ' MenuName='<menu>' only; for PAGE "Vital Signs" it also requires
                    ' SUBMENUNAME='Vital Signs'.
                    Dim drmn() As DataRow = EmrTBL.Select("MenuName='" & drChrono.Item("MENUNAME").ToString.Replace("'", "''") & "' " & IIf(strlst.Contains(drChrono.Item("PAGE").ToString), "", "AND SUBMENUNAME='" & drChrono.Item("PAGE").ToString.Replace("'", "''") & "'"))
                    If drmn.Length > 0 Then
                        ' CopyToDataTable throws on an empty sequence, so it is called only when
                        ' something matched. Otherwise dtmenuname stays an empty table with no
                        ' rows.
                        dtmenuname = drmn.CopyToDataTable
                    End If


                    Dim emc_PRM As String = ""
                    If dtmenuname.Rows.Count > 0 Then
                        If Not IsDBNull(dtmenuname.Rows(0).Item("EMC_PARAM")) Then
                            emc_PRM = dtmenuname.Rows(0).Item("EMC_PARAM")
                            ' The Length check keeps Substring from throwing on an empty value.
                            ' Only the first matching row counts, and a single leading "&" is
                            ' removed because the links append emc_PRM after their own "&":
                            ' "&Mode=V" becomes "Mode=V". No match or a null EMC_PARAM leaves
                            ' emc_PRM empty.
                            If emc_PRM.Length > 0 AndAlso emc_PRM.Substring(0, 1) = "&" Then
                                emc_PRM = emc_PRM.Remove(0, 1)
                            End If
                        End If
                    End If
                    ' Closes an open admission. The previous rows left opip "IP", and this row's
                    ' SLNO (empty when null) differs from visitsno, so that admission's Admission
                    ' item is written now, before this row's own item, from the date and user
                    ' saved when the admission was first seen. Further rows of the same admission
                    ' keep it pending.
                    If opip = "IP" And visitsno <> IIf(Not IsDBNull(drChrono.Item("SLNO")), drChrono.Item("SLNO"), "") Then

                        strchrono.AppendLine("<li     data-url='CallForms.aspx?FormName=Admission&pt_no=" + HttpUtility.HtmlEncode(Request.Item("Pt_No")) + "&ip_no=" + visitsno + "' >")
                        strchrono.AppendLine("<div class='divFirst' ><img class='vitalch' src='../img/Admit.png'  title='Admission'>Admission<br/>")
                        ' ipadmitdat and ipadmitdr belong to the admission being closed, not to
                        ' the current row.
                        strchrono.AppendLine("<span class='chrodet'>" + objgen.GetDateString(ipadmitdat, "dd MMM yyyy hh:mm:ss tt") + "&nbsp&nbsp " + HttpUtility.HtmlEncode(ipadmitdr) + "</span></div>")
                        strchrono.AppendLine("</li>")
                    End If

                    ' A discharged admission. Its first row, whose SLNO differs from visitsno,
                    ' writes the Admission item at the top; this row and later rows of it get
                    ' ipclass "class"+SLNO and a hidden style, so its entries start hidden and
                    ' share one class. When DISCHARGE holds empty text, neither inner branch runs
                    ' and ipclass and ipstyle keep what the previous row set.
                    If Not IsDBNull(drChrono.Item("DISCHARGE")) AndAlso drChrono.Item("OPIP") = "IP" Then
                        opip = ""
                        If drChrono.Item("DISCHARGE").ToString <> "" Then
                            If drChrono.Item("SLNO") <> visitsno Then
                                visitsno = drChrono.Item("SLNO")
                                ipclass = "class" + visitsno
                                ' The Admission item carries the same class as its entries but no
                                ' ipstyle, so it stays visible while they start hidden.
                                strchrono.AppendLine("<li  class='" & ipclass & "' id='admit'  data-url='CallForms.aspx?FormName=Admission&pt_no=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&ip_no=" & drChrono.Item("SLNO") & "' >")
                                strchrono.AppendLine("<div class='divFirst' style='background-color:rgb(250, 250, 250) !important;'><input class='hid' value='H' type='hidden' /><img class='vitalch' src='../img/Admit.png'  title='Admission'>Admission<br/>")
                                strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ADMITDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                                strchrono.AppendLine("</li>")
                                ipstyle = "style='display:none;'"
                            Else
                                ipclass = "class" + visitsno
                                ipstyle = "style='display:none;'"
                            End If
                        End If
                    ElseIf IsDBNull(drChrono.Item("DISCHARGE")) AndAlso drChrono.Item("OPIP") = "IP" Then
                        opip = "IP"
                        visitsno = drChrono.Item("SLNO")
                        ipadmitdat = drChrono.Item("ADMITDATE")
                        ipadmitdr = drChrono.Item("USERNAME")
                        ipclass = ""
                        ipstyle = ""
                    Else
                        opip = ""
                        ipclass = ""
                        ipstyle = ""
                    End If
                    ' ToRestrictTS is rebuilt for every row but used only by the OP History Record
                    ' item. A restricted row gets the red icon plus a hidden input holding
                    ' CheckRestrictedStatus for the row's DOCODE; any other row gets a hidden "N".
                    If IIf(IsDBNull(drChrono.Item("RestrictedDoc")), "N", drChrono.Item("RestrictedDoc")) = "Y" Then
                        ToRestrictTS = "<img src='../Img/restrictedtsred.png' class='blockeddoc'  title='Treatment Summary restricted'><input type='hidden' class ='restrict' id='hdnrestrictstat' value='" + CheckRestrictedStatus(drChrono.Item("DOCODE")) + "'/>"
                    Else
                        ToRestrictTS = "<input type='hidden' id='hdnrestrictstat' class ='restrict' value='N'/>"
                    End If

                    ' PAGE is upper-cased and compared with upper-cased literals, so "Progress
                    ' notes: Doctors" also matches "Progress Notes: Doctors". A PAGE that matches
                    ' no branch adds no item, though it has already written any date header and
                    ' updated the admission state above.
                    Dim strmn As String = drChrono.Item("PAGE").ToString.ToUpper
                    If strmn = "Vital Signs".ToUpper Then

                        ' Vital Signs, Nursing Notes and Doctors' progress notes always take
                        ' ipstyle and ipclass, so they start hidden inside a discharged admission.
                        strchrono.AppendLine("<li " & ipstyle & "  class='nextprev " & ipclass & "' data-url='CallForms.aspx?FormName=VitalSigns&ip_no=" & drChrono.Item("SLNO") & "&pt_no=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&" & VitalSTR & "'>")
                        strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'><img class='vitalch' src='../img/finished-2.png'  title='Vital Signs'>Vital Signs<br/>")
                        strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                        strchrono.AppendLine("</li>")
                    ElseIf strmn = "Progress Notes: Nurses".ToUpper Then

                        ' The note is identified by the row's OPNKEY, sent as NTSLNO.
                        strchrono.AppendLine("<li " & ipstyle & "  class='nextprev " & ipclass & "' data-url='CallForms.aspx?FormName=NursingNote&ip_no=" & drChrono.Item("SLNO") & "&pt_no=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&NTSLNO=" &
                                             drChrono.Item("OPNKEY") & "&" & VitalSTR & "'>")
                        strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'><img class='vitalch' src='../img/Description.png'  title='Nursing Notes'>Nursing Notes<br/>")
                        strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                        strchrono.AppendLine("</li>")
                    ElseIf strmn = "OP History Record".ToUpper Then
                        ' For a restricted visit, data-restrict carries CheckRestrictedStatus's
                        ' answer; otherwise it carries the raw RestrictedDoc value. Both links
                        ' guard ADMITDATE and ENTDATE against null and send an empty VisitDateTime
                        ' or VisitDate instead.
                        If IIf(IsDBNull(drChrono.Item("RestrictedDoc")), "N", drChrono.Item("RestrictedDoc")) = "Y" Then
                            strchrono.AppendLine("<li class='nextprev' data-restrict='" & CheckRestrictedStatus(drChrono.Item("DOCODE")) & "' data-url='../EMR/TeatmentSummaryPrint.aspx?VisitNo=" & drChrono.Item("SLNO") & "&DoCode=" & drChrono.Item("DOCODE") & "&pt_no=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&VisitDateTime=" & If(Not IsDBNull(drChrono.Item("ADMITDATE")), objgen.GetDateString(drChrono.Item("ADMITDATE"), "dd/MM/yyyy hh:mm:ss tt"), "") & "&VisitDate=" & If(Not IsDBNull(drChrono.Item("ENTDATE")), objgen.GetDateString(drChrono.Item("ENTDATE"), "dd/MM/yyyy"), "") & "&opn_key=" & drChrono.Item("OPNKEY") & "&mode=PR&" & VitalSTR & "'>")
                        Else
                            strchrono.AppendLine("<li class='nextprev' data-restrict='" & drChrono.Item("RestrictedDoc") & "' data-url='../EMR/TeatmentSummaryPrint.aspx?VisitNo=" & drChrono.Item("SLNO") & "&DoCode=" & drChrono.Item("DOCODE") & "&pt_no=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&VisitDateTime=" & If(Not IsDBNull(drChrono.Item("ADMITDATE")), objgen.GetDateString(drChrono.Item("ADMITDATE"), "dd/MM/yyyy hh:mm:ss tt"), "") & "&VisitDate=" & If(Not IsDBNull(drChrono.Item("ENTDATE")), objgen.GetDateString(drChrono.Item("ENTDATE"), "dd/MM/yyyy"), "") & "&opn_key=" & drChrono.Item("OPNKEY") & "&mode=PR&" & VitalSTR & "'>")
                        End If

                        ' OP Treatment Summary items take neither ipstyle nor ipclass, so they
                        ' show even among a discharged admission's hidden entries.
                        strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'><img class='vitalch' src='../img/TreatmentSum.png'  title='Treatment Summary'>OP Treatment Summary " & IIf(drChrono.Item("EMERGENCY") = "Y", strPath, "") & ToRestrictTS & " <br/> <span class='chronoDr' > By " &
                                             drChrono.Item("DOCTOR") & "</span><br/>")
                        strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                        strchrono.AppendLine("</li>")
                    ElseIf strmn = "Dynamic Forms".ToUpper Then
                        ' Dynamic Forms, Discharge Summary, Referral History, Doctors Orders, Lab
                        ' Results and Radiology Results take ipstyle and ipclass only when the
                        ' row's OPIP is "IP". OP rows of these pages stay visible and unclassed.
                        strchrono.AppendLine("<li " & IIf(drChrono.Item("OPIP") = "IP", ipstyle, "") & " class='nextprev " & IIf(drChrono.Item("OPIP") = "IP", ipclass, "") & "'  data-url='../EMR/PrintPreview.aspx?Page=EMR_DYNAMICPAGEPRINT&PAGETYPE=" & drChrono.Item("EDN_TYPE") & "&PageFor=" & drChrono.Item("OPIP") & "&PageAction=" & pagetype & "&DoCode=" & drChrono.Item("DOCODE") & "&PT_NO=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&IPNO=" & drChrono.Item("SLNO") & "&EntDate=" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd/MM/yyyy hh:mm:ss tt") & "&ICNSLNO=" & drChrono.Item("OPNKEY") & "&PAGENAME=" & HttpUtility.HtmlEncode(drChrono.Item("DYNAMICPAGE")) & "&UserName=" & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "&CallFrom=PR" & "&Popup=N&" & VitalSTR & "'>")
                        strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'>" & HttpUtility.HtmlEncode(drChrono.Item("DYNAMICPAGE")) & "<br/>")
                        strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                        strchrono.AppendLine("</li>")
                    ElseIf strmn = "Progress notes: Doctors".ToUpper Then

                        ' IpDate comes from ADMITDATE, while PnDatetime and SelDate both come from
                        ' ENTDATE in two different formats.
                        strchrono.AppendLine("<li " & ipstyle & "  class='nextprev " & ipclass & "' data-url='../EMR/TeatmentSummaryPrint.aspx?Mode=IP&pt_no=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&DoCode=" & drChrono.Item("DOCODE") & "&opn_key=" & drChrono.Item("OPNKEY") & "&IpDate=" & objgen.GetDateString(drChrono.Item("ADMITDATE"), "dd/MM/yyyy") & "&IPNO=" & drChrono.Item("SLNO") & "&PnDatetime=" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&CallFrom=PR&SelDate=" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd/MM/yyyy") & "&" & VitalSTR & "&titledisplay=Doctors Orders' >")
                        strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'><img class='vitalch' src='../img/PatientLog.png'  title='Progress notes: Doctors'>" & drChrono.Item("PAGE") & "<br/><span class='chronoDr' > <span class='chronoDr' > By " &
                                             drChrono.Item("DOCTOR") & "</span></span><br/>")
                        strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                        strchrono.AppendLine("</li>")
                    ElseIf strmn = "Registration Form".ToUpper Then
                        ' Unlike the other items, this link takes VisitNo, DoCode and VisitDate
                        ' from the page request rather than from the row.
                        strchrono.AppendLine("<li class='nextprev' data-url='CallForms.aspx?FormName=Registration&pt_no=" + HttpUtility.HtmlEncode(Request.Item("Pt_No")) + "&VisitNo=" + HttpUtility.HtmlEncode(Request.Item("VisitNo")) + "&DoCode=" + HttpUtility.HtmlEncode(Request.Item("DoCode")) + "&VisitDate=" + HttpUtility.HtmlEncode(Request.Item("VisitDate")) + "&Page=EM&CallModule=WE&" & emc_PRM & "' class='RegistrationForm'>")
                        strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'><img class='vitalch' src='../img/CopyIcon.png' width='18px'  title='Registration Form'>Registration Form<br/>")
                        strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                        strchrono.AppendLine("</li>")
                    ElseIf strmn = "Nurses Assessment Summary".ToUpper Then


                        ' DOCODE is sent as both DoCode and AssDoCode, SLNO as both VisitNo and
                        ' IPNO, and ENTDATE's date as both VisitDate and Tdate. Fdate gets
                        ' ADMITDATE unformatted.
                        strchrono.AppendLine("<li class='nextprev' data-url='../EMR/PrintPreview.aspx?Page=NURSEASSESSMENTSUMMARY&mode=PR&EntryFrom=" & HttpUtility.HtmlEncode(Request.Item("EntryFrom")) & "&pt_no=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&VisitNo=" & drChrono.Item("SLNO") & "&Mhcode=" & drChrono.Item("MHCODE") & "&DoCode=" & drChrono.Item("DOCODE") & "&AssDoCode=" & drChrono.Item("DOCODE") & "&VisitDateTime=" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd/MM/yyyy hh:mm:ss tt") & "&VisitDate=" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd/MM/yyyy") & "&Tdate=" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd/MM/yyyy") & "&Fdate=" & drChrono.Item("ADMITDATE") & "&IPNO=" & drChrono.Item("SLNO") & "&" & VitalSTR & "'>")
                        strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'><img class='vitalch' src='../img/Nurse.png' width='18px'  title='Nurses Assessment Summary'>Nurses Assessment Summary<br/>")
                        strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                        strchrono.AppendLine("</li>")

                        'Discharge Summary is Loaded here.
                    ElseIf strmn = "Discharge Summary".ToUpper Then


                        ' The summary is identified by OPNKEY, sent as DsSlno, and the menu's
                        ' EMC_PARAM is appended after it.
                        strchrono.AppendLine("<li  " & IIf(drChrono.Item("OPIP") = "IP", ipstyle, "") & " class='nextprev " & IIf(drChrono.Item("OPIP") = "IP", ipclass, "") & "'  data-url='../EMR/IPDiscahrgeSummaryDynamicView.aspx?IpNo=" & drChrono.Item("SLNO") & "&pt_no=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&DsSlno=" & drChrono.Item("OPNKEY") & "&NewCall=Y&NewMode=Y&BrandNameOnly=Y&ViewType=D&CallFrom=PR&DoCode=" & drChrono.Item("DOCODE") & "&" & emc_PRM & "'>")
                        strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'><img class='vitalch' src='../img/dietsummary.png'  title='Discharge Summary'>Discharge Summary<br/> <span class='chronoDr' > By " & drChrono.Item("DOCTOR") & "</span><br/>")
                        strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                        strchrono.AppendLine("</li>")
                    ElseIf strmn = "Referral History".ToUpper Then
                        strchrono.AppendLine("<li " & IIf(drChrono.Item("OPIP") = "IP", ipstyle, "") & " class='nextprev " & IIf(drChrono.Item("OPIP") = "IP", ipclass, "") & "' data-url='../emr/PatientReferenceHistory.aspx?Pt_No=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&permissionforhiding=yes&MenuName=Reference History&PR=Y&EntryFrom=PRC&hsptl_head=Y&VREQSLNO=" & drChrono.Item("OPNKEY") & "&" & emc_PRM & "'>")
                        ' Names such as edn_type and opnkey find their columns even though other
                        ' lookups use upper case, because DataRow lookup by column name ignores
                        ' case when no two columns differ only in case.
                        strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'><img class='vitalch' src='../img/Ref.ico'  title='Reference History'>Reference Request<br/><span class='chronoDr'>(" & drChrono.Item("edn_type") & ") </span><br/> <span class='chronoDr' > to " & drChrono.Item("DOCTOR") & "</span><br/>")
                        strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                        strchrono.AppendLine("</li>")

                    ElseIf strmn = "Doctors Orders".ToUpper Then
                        ' DoCode here is the request's Docode, not the row's DOCODE, and OPNKEY is
                        ' sent as SLNO.
                        strchrono.AppendLine("<li  " & IIf(drChrono.Item("OPIP") = "IP", ipstyle, "") & " class='nextprev " & IIf(drChrono.Item("OPIP") = "IP", ipclass, "") & "'   data-url='CallForms.aspx?FormName=DoctorsOrders&ip_no=" & drChrono.Item("SLNO") & "&pt_no=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&DoCode=" & HttpUtility.HtmlEncode(Request.Item("Docode")) & "&EntryFrom=PRC&SLNO=" & drChrono.Item("OPNKEY") & "&" & VitalSTR & "'>")
                        strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'><img class='vitalch' src='../img/Arrived.png'  title='Doctors Orders'>Doctors Order <br/> <span class='chronoDr' > By " & drChrono.Item("DOCTOR") & "</span><br/>")
                        strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                        strchrono.AppendLine("</li>")
                    ElseIf strmn = "Lab Results".ToUpper Then
                        ' OPNKEY is sent as BillNo; Radiology Results below builds the same link
                        ' against its own page.
                        strchrono.AppendLine("<li " & IIf(drChrono.Item("OPIP") = "IP", ipstyle, "") & " class='nextprev " & IIf(drChrono.Item("OPIP") = "IP", ipclass, "") & "'   data-url='../emr/LabResults.aspx?Pt_No=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&Page=Treatment&BillNo=" & drChrono.Item("opnkey") & "&CallFrom=PR" & "&DoCode=" & HttpUtility.HtmlEncode(Request.Item("DoCode")) & "&" & emc_PRM & "'>")
                        strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'><img class='vitalch' src='../img/labresult-icon.png'  title='Lab Reslts'>Lab Results <br/>")
                        strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                        strchrono.AppendLine("</li>")

                        'Radiology results are loaded here.
                    ElseIf strmn = "Radiology Results".ToUpper Then
                        strchrono.AppendLine("<li " & IIf(drChrono.Item("OPIP") = "IP", ipstyle, "") & " class='nextprev " & IIf(drChrono.Item("OPIP") = "IP", ipclass, "") & "'   data-url='../emr/RadiologyResults.aspx?Pt_No=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&Page=Treatment&BillNo=" & drChrono.Item("opnkey") & "&CallFrom=PR" & "&DoCode=" & HttpUtility.HtmlEncode(Request.Item("DoCode")) & "&" & emc_PRM & "'>")
                        strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'><img class='vitalch' src='../img/RdioResult.png'  title='Radiology Reslts'>Radiology Results <br/>")
                        strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                        strchrono.AppendLine("</li>")

                    ElseIf strmn = "Surgery Schedule".ToUpper Then
                        ' Surgery Schedule and Operation Note take ipclass but never ipstyle, so
                        ' they stay visible even inside a discharged admission. AdmitDate is sent
                        ' unformatted.
                        strchrono.AppendLine("<li  class='nextprev " & ipclass & "' data-url='../Theatre/THprint.aspx?Page=THbookingInfo&Pt_No=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&DoCode=" & drChrono.Item("DOCODE") & "&Tbslno=" & drChrono.Item("OPNKEY") & "&AdmitDate=" & drChrono.Item("AdmitDate") & "&OPIP=" & drChrono.Item("OPIP") & "&IpNo=" & drChrono.Item("SLNO") & "&" & VitalSTR & "'>")
                        strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'><img class='vitalch' src='../img/SurgeryRequest.png'  title='Surgery Schedule'>Surgery Schedule<br/>")
                        strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                        strchrono.AppendLine("</li>")
                    ElseIf strmn = "Operation Note".ToUpper Then
                        ' Only this branch skips rows without ENTDATE; every other branch formats
                        ' ENTDATE regardless.
                        If Not IsDBNull(drChrono.Item("ENTDATE")) Then
                            strchrono.AppendLine("<li  class='nextprev " & ipclass & "' data-url='CallForms.aspx?FormName=OperationNotes&OT_CODE=" & drChrono.Item("OPNKEY") & "&IPNO=" & drChrono.Item("SLNO") & "&pt_no=" & HttpUtility.HtmlEncode(Request.Item("Pt_No")) & "&" & VitalSTR & "'>")
                            strchrono.AppendLine("<div class='divFirst' style='background-color:white !important;'><img class='vitalch' src='../img/Surgery.png' width='18px'  title='Operation Note'>Operation Note<br/>")
                            strchrono.AppendLine("<span class='chrodet'>" & objgen.GetDateString(drChrono.Item("ENTDATE"), "dd MMM yyyy hh:mm:ss tt") & "&nbsp&nbsp " & HttpUtility.HtmlEncode(drChrono.Item("USERNAME")) & "</span></div>")
                            strchrono.AppendLine("</li>")
                        End If

                    End If

                Next
                ' An admission still open when the rows run out gets its Admission item here, last
                ' in the list. Without this step, a patient whose final rows belong to an
                ' undischarged admission would have no Admission item for it.
                If opip = "IP" Then
                    strchrono.AppendLine("<li     data-url='CallForms.aspx?FormName=Admission&pt_no=" + HttpUtility.HtmlEncode(Request.Item("Pt_No")) + "&ip_no=" + visitsno + "' >")
                    strchrono.AppendLine("<div class='divFirst' ><img class='vitalch' src='../img/Admit.png'  title='Admission'>Admission<br/>")
                    strchrono.AppendLine("<span class='chrodet'>" + objgen.GetDateString(ipadmitdat, "dd MMM yyyy hh:mm:ss tt") + "&nbsp&nbsp " + HttpUtility.HtmlEncode(ipadmitdr) + "</span></div>")
                    strchrono.AppendLine("</li>")
                End If
                ' The ul and div are closed only when rows existed. With no rows the builder stays
                ' empty and the method returns an empty string.
                strchrono.AppendLine("</ul></div>")
            End If


            sEMTHEaderMenu = strchrono.ToString
        Catch ex As Exception
            ' A failure logs the method name, the message and the request URL. The partly built
            ' markup is then discarded, so the caller gets an empty string rather than a
            ' half-built list.
            objgen.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , " + "Exception: " + ex.Message + " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            sEMTHEaderMenu = ""
        End Try
        Return sEMTHEaderMenu
    End Function

End Class
