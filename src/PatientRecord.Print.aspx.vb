Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.CAS.Core
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing.Image
Imports System.Web.UI.HtmlControls
Partial Class PR_PatientRecord
    Inherits System.Web.UI.Page

    <System.Web.Services.WebMethod()> _
    Public Shared Function PrintOpRecord(ByVal sOpnkey() As String) As String
        Dim strEndDate, sDate, path As String
        Dim sFile As System.IO.FileInfo
        Dim objStreamReader As System.IO.StreamReader
        Dim docSpeciality As String
        Dim errorString As String
        Dim mergedPdf As Byte()
        Dim objgen As New GenFunction
        Try
            Dim ResPostOpstr As String = ""
            Dim objOpConsultBll As New OpConsultBLL()
            Dim objOpConsultDto As New OpConsultDto()
            Dim objPatientBll As New PatientBLL
            Dim objHospitalBLL As New HospitalBLL
            Dim objDt As New DataTable()
            Dim objCriteria As New Criteria
            Dim RespStr As String = ""
            Dim RespDocStr As String = ""
            Dim objSign As New DoctorDto
            Dim objDocs As New List(Of DoctorDto)
            Dim objDoc As New DataTable
            Dim objDoctorBll As New DoctorBLL
            Dim objSettingsBLL As New SettingsBLL
            Dim objGen1 As New GenFunction()
            Dim IsElec As String = "N"
            Dim objDoctorSettingsDto As New DoctorSettingsDto()
            Dim objHospitalSettingsDto As New HospitalSettingsDto()
            Dim objPDFGenerator As New Cylaza.Sysatro.PdfGenerator.PDFGenerator
            Dim lstPdfs As New List(Of System.[Byte]())
            ' Every consultation key gets its own pass. If the array is empty, the loop body never
            ' runs and MergePDFs receives an empty list. Each pass adds at most one PDF to
            ' lstPdfs, in the order of sOpnkey.
            path = System.Web.HttpContext.Current.Server.MapPath("~") + "\Documents\Temp\"
            For i As Integer = 0 To sOpnkey.Length - 1
                objOpConsultDto = objOpConsultBll.GetOpConsultation(sOpnkey(i))
                ' strEndDate is the visit date as dd/MM/yyyy. It is passed as both the start and
                ' the end date of the lab and radiology queries below, so those queries cover only
                ' the day of this visit.
                strEndDate = objgen.GetDateString(objOpConsultDto.VisitDate, "dd/MM/yyyy")

                ' The template is read from disk again on every pass because the placeholder
                ' replacements below overwrite RespStr. HtmlDecode turns entity-encoded markup in
                ' the file into literal text before any bracketed placeholder is matched.
                Dim sAbsFilePath As String = System.Web.HttpContext.Current.Server.MapPath("~") & "\html\"
                sFile = New System.IO.FileInfo(sAbsFilePath & "TreatmentSlip.html")
                objStreamReader = sFile.OpenText()
                RespStr = System.Web.HttpContext.Current.Server.HtmlDecode(objStreamReader.ReadToEnd())
                objStreamReader.Close()
                ' IsElec is not reset inside the loop. Once one pass finds the marker, it stays
                ' "Y" for the rest of the call.
                If RespStr.IndexOf("PDFFORMAT") > 0 Then
                    IsElec = "Y"
                End If

                ' Only row 0 of the patient table is used. If no row comes back, the whole
                ' patient, doctor and hospital block below is skipped, and those bracketed
                ' placeholders stay in the printed text.
                objDt = objPatientBll.GetPatientById(objOpConsultDto.PatientNo, "", "", "", "")
                ' The shared criteria object is cleared on each pass so the DoCode filter from the
                ' previous consultation does not pile up with the new one.
                objCriteria.Clear()

                ' The consultation is loaded again by its own key, and the DTO from the loop head
                ' is replaced by this fresh copy before the doctor code is read.
                objOpConsultDto = objOpConsultBll.GetOpConsultation(objOpConsultDto.OpnKey)
                objCriteria.Add("DoCode", "=", objOpConsultDto.DoctorCode.Trim(), "")
                objDocs = objDoctorBll.Retrieve(objCriteria)
                ' objDocs(0) expects the doctor lookup to return at least one match. An empty list
                ' throws, the outer Catch handles it, and the whole call returns Nothing rather
                ' than a partial PDF.
                objDoctorSettingsDto = objSettingsBLL.GetDoctorSettings(objDocs(0).DoCode)

                If objDt.Rows.Count > 0 Then
                    objGen1.HospitalInformation(RespStr, System.Web.HttpContext.Current.Session("HoCode"))
                    RespStr = RespStr.Replace("[Patient Treatment Summary]", "Patient Treatment Summary")
                    RespStr = RespStr.Replace("[PatientID]", objDt.Rows(0)("PT_NO"))
                    RespStr = RespStr.Replace("[PatientName]", StrConv(objDt.Rows(0)("PTC_PTNAME"), VbStrConv.ProperCase))
                    ' A comma joins the two address parts only when both are present. For example,
                    ' "12 Main St" with a null second part gives just "12 Main St", because a
                    ' DBNull value turns into an empty string.
                    If Not IsDBNull(objDt.Rows(0)("PTC_LOADD1")) And Not IsDBNull(objDt.Rows(0)("PTC_LOADD2")) Then
                        RespStr = RespStr.Replace("[Address1]", objDt.Rows(0)("PTC_LOADD1").ToString() & "," & objDt.Rows(0)("PTC_LOADD2").ToString())
                    Else
                        RespStr = RespStr.Replace("[Address1]", objDt.Rows(0)("PTC_LOADD1").ToString() & objDt.Rows(0)("PTC_LOADD2").ToString())
                    End If
                    If Not IsDBNull(objDt.Rows(0)("PTC_LOADD3")) And Not IsDBNull(objDt.Rows(0)("PTC_LOADD4")) Then
                        RespStr = RespStr.Replace("[Address2]", objDt.Rows(0)("PTC_LOADD3").ToString() & "," & objDt.Rows(0)("PTC_LOADD4").ToString())
                    Else
                        RespStr = RespStr.Replace("[Address2]", objDt.Rows(0)("PTC_LOADD3").ToString() & objDt.Rows(0)("PTC_LOADD4").ToString())
                    End If
                    ' The sex code maps F to Female, O to Other and T to Transgender. Any other
                    ' value, including "M" or an empty one, prints as Male.
                    RespStr = RespStr.Replace("[Sex]", IIf(objDt.Rows(0)("PTC_SEX") = "F", "Female", IIf(objDt.Rows(0)("PTC_SEX") = "O", "Other", IIf(objDt.Rows(0)("PTC_SEX") = "T", "Transgender", "Male"))))
                    ''Count Age
                    If Not IsDBNull(objDt.Rows(0)("PtAge")) Then
                        RespStr = RespStr.Replace("[Age]", objDt.Rows(0)("PtAge"))
                    Else
                        RespStr = RespStr.Replace("[Age]", "")
                    End If
                    ' The template receives "0" in this slot when the doctor setting hides the
                    ' hospital heading, and an empty string otherwise.
                    If objDoctorSettingsDto.HideTreatmentSummHospitalHead = "Y" Then
                        RespStr = RespStr.Replace("[DispHospHead]", "0")
                    Else
                        RespStr = RespStr.Replace("[DispHospHead]", "")
                    End If

                    If (objDoctorSettingsDto.HideTreatmentSummDrHead <> "Y") Then
                        ' The doctor and department heading is filled only when the doctor's
                        ' settings do not hide it. It uses the first matched doctor's code and
                        ' that doctor's consultation type.
                        GetDepartmentDoctors(RespStr, objDocs(0).DoCode, objDoctorSettingsDto.DrConsultType)
                    End If
                    If IsDBNull(objDt.Rows(0)("PTD_DOB")) Then
                        RespStr = RespStr.Replace("[DOB]", "")
                    Else
                        ' The invariant culture keeps slashes as the date separators whatever
                        ' culture the server runs under.
                        RespStr = RespStr.Replace("[DOB]", CDate(objDt.Rows(0)("PTD_DOB")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture))
                    End If
                    RespStr = RespStr.Replace("[DoVisit]", objgen.GetDateString(objOpConsultDto.VisitDate, "dd/MM/yyyy"))
                    RespStr = RespStr.Replace("[Home]", objDt.Rows(0)("PTC_LOPHONE").ToString())
                    RespStr = RespStr.Replace("[Work]", objDt.Rows(0)("PT_NO"))
                    RespStr = RespStr.Replace("[Email]", objDt.Rows(0)("PTC_EMAIL").ToString())
                    RespStr = RespStr.Replace("[Mobile]", objDt.Rows(0)("PTC_MOBILE").ToString())
                    RespStr = RespStr.Replace("[DoctorName]", objDocs(0).Salutation & " " & objDocs(0).DocName.ToString())
                    ' A blank doctor code clears both the code and the signature slots. Otherwise
                    ' the stored signature image is looked up for that code.
                    If objOpConsultDto.DoctorCode.Trim.Length > 0 Then
                        RespStr = RespStr.Replace("[DoCode]", objOpConsultDto.DoctorCode)
                        Dim objDoctorsignature As New DataTable
                        objDoctorsignature = objDoctorBll.GetDoctorSignature(objOpConsultDto.DoctorCode)
                        If objDoctorsignature.Rows.Count > 0 Then
                            ' DataRow column names are matched without regard to case, so "sig"
                            ' and "SIG" refer to the same column. The image is used only when the
                            ' column holds a non-null, non-empty byte array.
                            If Not IsDBNull(objDoctorsignature.Rows(0)("sig")) AndAlso DirectCast(objDoctorsignature.Rows(0)("sig"), Byte()).Length > 0 Then
                                Dim signImage As Byte() = DirectCast(objDoctorsignature.Rows(0)("SIG"), Byte())
                                Dim signatureStream As IO.MemoryStream
                                Dim signatureImage As System.Web.UI.HtmlControls.HtmlImage
                                Dim imgSig As String
                                ' Only bytes that pass IsValidImage are embedded. The data URI is
                                ' always labelled image/png, whatever format the bytes are in.
                                If IsValidImage(signImage) Then
                                    signatureStream = New IO.MemoryStream(signImage)
                                    signatureImage = New System.Web.UI.HtmlControls.HtmlImage
                                    ' The signature is inlined as a Base64 data URI, so the PDF
                                    ' renderer needs no image file or URL to show it.
                                    imgSig = "data:image/png;base64," & Convert.ToBase64String(signatureStream.ToArray(), 0, signatureStream.ToArray.Length)
                                    RespStr = RespStr.Replace("[Sign]", "<span> <img src='" + imgSig + "' alt=''/></span>")
                                End If
                            End If
                        End If
                        ' This clears the placeholder whenever no valid signature was embedded
                        ' above. After a successful embed, the text no longer contains "[Sign]",
                        ' so this line matches nothing.
                        RespStr = RespStr.Replace("[Sign]", "")
                    Else
                        RespStr = RespStr.Replace("[DoCode]", "")
                        RespStr = RespStr.Replace("[Sign]", "")
                    End If
                    RespStr = RespStr.Replace("[Nurse]", "")
                    docSpeciality = objDoctorSettingsDto.DefaultDocLabel
                    ' An empty label from the doctor settings falls back to "Doctor" for the
                    ' "[Doctor Label]" slot.
                    If docSpeciality.Length <= 0 Then docSpeciality = "Doctor"
                    If objDoctorSettingsDto.HideTreatmentSummHospitalHead = "Y" Then
                        RespStr = RespStr.Replace("[DispHospHead]", "0")
                    Else
                        RespStr = RespStr.Replace("[DispHospHead]", "")
                    End If
                    RespStr = RespStr.Replace("[Doctor Label]", docSpeciality)

                    ' Hospital settings are fetched again on each pass. Empty emergency-number and
                    ' slogan values become empty strings, so the brackets never print.
                    objHospitalSettingsDto = objSettingsBLL.GetHospitalSettings()
                    If objHospitalSettingsDto.EmergencyPhoneNumber <> "" Then
                        RespStr = RespStr.Replace("[EmergencyNo]", objHospitalSettingsDto.EmergencyPhoneNumber)
                    Else
                        RespStr = RespStr.Replace("[EmergencyNo]", "")
                    End If

                    If objHospitalSettingsDto.HospitalSlogan <> "" Then
                        RespStr = RespStr.Replace("[Slogan]", objHospitalSettingsDto.HospitalSlogan)
                    Else
                        RespStr = RespStr.Replace("[Slogan]", "")
                    End If
                    RespStr = RespStr.Replace("[DocQualification]", objDocs(0).DocQualification.ToString())
                    RespStr = RespStr.Replace("[Speciality]", StrConv(objDocs(0).DepartmentName.ToString(), VbStrConv.ProperCase))
                    RespStr = RespStr.Replace("[SpecialityOnly]", objDocs(0).Speciality.ToString())
                    RespStr = RespStr.Replace("[SourceOfInromation]", objDt.Rows(0)("SOURCEOFINFORMATION").ToString())
                    RespStr = RespStr.Replace("[Nationality]", objDt.Rows(0)("PTC_NATIONALITY").ToString())
                    If Not IsDBNull(objDt.Rows(0)("PTC_CIVILCARDNO")) Then
                        RespStr = RespStr.Replace("[NationalityID]", objDt.Rows(0)("PTC_CIVILCARDNO").ToString())
                    Else
                        RespStr = RespStr.Replace("[NationalityID]", "")
                    End If
                    RespStr = RespStr.Replace("[Religion]", objDt.Rows(0)("RELIGION").ToString())
                    RespStr = RespStr.Replace("[Region]", objDt.Rows(0)("REGION").ToString())
                    RespStr = RespStr.Replace("[Occupation]", objDt.Rows(0)("OCCUPATION").ToString())
                    RespStr = RespStr.Replace("[MStatus]", objDt.Rows(0)("MARRITALSTATUS").ToString())
                    RespStr = RespStr.Replace("[NextKin]", objDt.Rows(0)("NEXTOFKIN").ToString())
                    RespStr = RespStr.Replace("[Relation]", objDt.Rows(0)("KINRELATION").ToString())
                    ' The print timestamp uses the server's local clock in 12-hour form with
                    ' AM/PM, for example "05/03/2024 02:07:09 PM".
                    RespStr = RespStr.Replace("[PrintDate]", DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture))
                    If IsDBNull(objDt.Rows(0)("PTD_DATE")) Then
                        sDate = ""
                    Else
                        sDate = CDate(objDt.Rows(0)("PTD_DATE")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                    End If
                    RespStr = RespStr.Replace("[RegDate]", sDate)
                    RespStr = RespStr.Replace("[UserName]", StrConv(CStr(System.Web.HttpContext.Current.Session("UserName")), VbStrConv.ProperCase))
                End If
                ' The bold MLC marker appears only when the flag is exactly "Y". Any other value,
                ' or DBNull, removes the placeholder.
                If Not IsDBNull(objOpConsultDto.MLC) Then
                    If objOpConsultDto.MLC = "Y" Then
                        RespStr = RespStr.Replace("[MLC]", "<span style='font-size:140%;font-weight:bold;'>MLC</span>")
                    Else
                        RespStr = RespStr.Replace("[MLC]", "")
                    End If
                Else
                    RespStr = RespStr.Replace("[MLC]", "")
                End If
                Dim sw As New IO.StringWriter
                Dim hw As New HtmlTextWriter(sw)
                Dim LabResp, RadlgyResp As String
                RadlgyResp = ""
                LabResp = ""
                ' The treatment-summary HTML returned here becomes the main body that goes into
                ' "[Treatment]".
                ResPostOpstr = objOpConsultBll.EMR_LoadTreatment_Sum(objOpConsultDto.PatientNo, objOpConsultDto.DoctorCode, objOpConsultDto.OpnKey, "", objOpConsultDto.VisitSlNo, "N", "N", objgen.GetDateString(objOpConsultDto.VisitDate, "dd/MM/yyyy"), "N", "", "", objOpConsultDto.VisitSlNo, "", "P", "", "N")

                ''EMR-HTML Code'

                'Medication History
                Dim MedicationHistory As String = ""
                ' Medication history is added as its own table after the treatment summary, and
                ' only when the text is non-empty. The text is inserted as raw HTML.
                If Not String.IsNullOrEmpty(objOpConsultDto.MedicationHistory) Then
                    MedicationHistory = "<table class='TableData' style='width:100%;'>"
                    MedicationHistory = MedicationHistory & "<tbody><tr>"
                    MedicationHistory = MedicationHistory & "<td colspan='2' class='PrintSubTitle'>Medication History</td>"
                    MedicationHistory = MedicationHistory & "</tr>"
                    MedicationHistory = MedicationHistory & " <tr>"
                    MedicationHistory = MedicationHistory & "<td colspan='2' align='left'><div style='white-space: normal;'>" + objOpConsultDto.MedicationHistory + "</td>"
                    MedicationHistory = MedicationHistory & "</tr></table>"
                End If
                ' Placeholders with no content in this printout are replaced with empty strings so
                ' their bracketed names do not reach the PDF.
                RespStr = RespStr.Replace("[Treatment]", ResPostOpstr + MedicationHistory)
                RespStr = RespStr.Replace("[Dynamic]", "")
                RespStr = RespStr.Replace("[DynamicPageConsultation]", "")
                RespStr = RespStr.Replace("[TeleAdvice]", "")


                '***Lab***
                Dim objLblResultBll As New LabResultBLL

                ' Lab results are requested for this patient and doctor, and the date range is
                ' limited to the visit day.
                LabResp = objLblResultBll.LoadLabResult(objOpConsultDto.DoctorCode, objOpConsultDto.PatientNo,
                                                               "", "", strEndDate, strEndDate, "", "", "", "",
                                                                "", "WE",
                                                                "", "", "", "", "WE", "", "D", "N",
                                                                False, False, "", "", "", "N").ToString()
                ' The lab output can contain complete HTML documents. Before it can sit inside the
                ' template, the heading is prepended and the document wrappers are stripped out.
                If (LabResp <> "") Then
                    LabResp = "<h3 class='PrintSubTitle' >Lab Result</h3> <br/>" & LabResp
                    Dim sFirstIndex, sLastIndex As Integer
                    ' Each of the eleven passes removes at most one DOCTYPE-to-</title> block, one
                    ' style block and one XML declaration. The +8 is the length of "</title>" and
                    ' "</style>", and the +2 is the length of "?>". For example, a DOCTYPE at
                    ' index 40 with "</title>" at index 200 removes 168 characters, from index 40
                    ' through 207.
                    For iPass As Integer = 0 To 10
                        sFirstIndex = LabResp.IndexOf("<!DOCTYPE html")
                        sLastIndex = LabResp.IndexOf("</title>")
                        If sFirstIndex >= 0 And sLastIndex >= 0 Then
                            LabResp = LabResp.Remove(sFirstIndex, sLastIndex - sFirstIndex + 8)
                        End If
                        sFirstIndex = LabResp.IndexOf("<style")
                        sLastIndex = LabResp.IndexOf("</style>")
                        If sFirstIndex >= 0 And sLastIndex >= 0 Then
                            LabResp = LabResp.Remove(sFirstIndex, sLastIndex - sFirstIndex + 8)
                        End If
                        sFirstIndex = LabResp.IndexOf("<?xml version")
                        sLastIndex = LabResp.IndexOf("?>")
                        If sFirstIndex >= 0 And sLastIndex >= 0 Then
                            LabResp = LabResp.Remove(sFirstIndex, sLastIndex - sFirstIndex + 2)
                        End If
                    Next
                    ' Any bare wrapper tags left after the loop are dropped so the lab fragment
                    ' nests inside the template's body.
                    LabResp = LabResp.Replace("<style>", "")
                    LabResp = LabResp.Replace("</style>", "")
                    LabResp = LabResp.Replace("<body>", "")
                    LabResp = LabResp.Replace("</body>", "")
                    LabResp = LabResp.Replace("<head>", "")
                    LabResp = LabResp.Replace("</head>", "")
                    LabResp = LabResp.Replace("<html>", "")
                    LabResp = LabResp.Replace("</html>", "")
                End If
                RespStr = RespStr.Replace("[Lab]", LabResp)

                '***Radiology***
                RadlgyResp = objLblResultBll.LoadRadiologyResult(objOpConsultDto.DoctorCode, "N", "", strEndDate, strEndDate, "", "", "", "", "", "", "Y", "", "").ToString().Trim()
                ' Whitespace-only radiology output was trimmed to empty and skips this block. Here
                ' the wrapper blocks are searched for only once, not in a loop.
                If (RadlgyResp <> "") Then

                    Dim sFirstIndex, sLastIndex As Integer
                    sFirstIndex = RadlgyResp.IndexOf("<!DOCTYPE html")
                    sLastIndex = RadlgyResp.IndexOf("</title>")
                    If sFirstIndex >= 0 And sLastIndex >= 0 Then
                        ' Removing sLastIndex - sFirstIndex + 14 characters takes out "</title>"
                        ' plus the six characters that follow it.
                        RadlgyResp = RadlgyResp.Remove(sFirstIndex, sLastIndex - sFirstIndex + 14)
                    End If
                    sFirstIndex = RadlgyResp.IndexOf("<?xml version")
                    sLastIndex = RadlgyResp.IndexOf("?>")
                    If sFirstIndex >= 0 And sLastIndex >= 0 Then
                        RadlgyResp = RadlgyResp.Remove(sFirstIndex, sLastIndex - sFirstIndex + 8)
                    End If
                    ' The combined closing sequence is removed before the single-tag replacements.
                    ' Otherwise they would leave the stray "<br />" between "</body>" and
                    ' "</html>" behind.
                    RadlgyResp = RadlgyResp.Replace("</body><br /></html>", "")
                    RadlgyResp = RadlgyResp.Replace("<style>", "")
                    RadlgyResp = RadlgyResp.Replace("</style>", "")
                    RadlgyResp = RadlgyResp.Replace("<body>", "")
                    RadlgyResp = RadlgyResp.Replace("</body>", "")
                    RadlgyResp = RadlgyResp.Replace("<head>", "")
                    RadlgyResp = RadlgyResp.Replace("</head>", "")
                    RadlgyResp = RadlgyResp.Replace("<html>", "")
                    RadlgyResp = RadlgyResp.Replace("</html>", "")
                    ' The clear:both div makes the radiology heading start below any floated
                    ' content above it.
                    RadlgyResp = "<div style='clear:both;'></div><h3 class='PrintSubTitle' >Radiology Result</h3> <br/><div>" & RadlgyResp & "</div>"
                End If
                RespStr = RespStr.Replace("[Details]", RadlgyResp)

                ' These are plain substring replacements on the whole page. Any text containing
                ' "TableData", "TableHead", "TSDashBoard" or "LGBorder" is renamed to the
                ' DS-prefixed print variants, including inside longer class names.
                RespStr = RespStr.Replace("TableData", "DSTableData")
                RespStr = RespStr.Replace("TableHead", "DSTableHead")
                RespStr = RespStr.Replace("TSDashBoard", "DSTSDashBoard")
                RespStr = RespStr.Replace("LGBorder", "DSTSLGBorder")
                ' "<h4" also matches opening tags that carry attributes. The added class sits
                ' before those attributes, so every h4 heading becomes a PrintSubTitle h3.
                RespStr = RespStr.Replace("<h4", "<h3 class='PrintSubTitle'")
                RespStr = RespStr.Replace("</h4>", "</h3>")
                ' Non-breaking spaces are deleted rather than turned into spaces, so words that
                ' were separated only by "&nbsp;" run together.
                RespStr = RespStr.Replace("&nbsp;", "")
                ' One generator instance serves every pass. Its source HTML is overwritten each
                ' time, and its bytes are kept only when they are not Nothing, so the merged file
                ' can have fewer sections than keys.
                objPDFGenerator.SourceHtmlString = RespStr
                Dim pdfBytes() As Byte = objPDFGenerator.GeneratePdfDocumentAsByte(False)
                If Not IsNothing(pdfBytes) Then
                    lstPdfs.Add(pdfBytes)
                End If
                ' A new list is built on every pass, so Session "PrData" always holds a
                ' one-element JSON array for the consultation just printed. For the third of five
                ' keys it has CurrentCount 3 and TotalCount 5.
                Dim objresult As ArrayList = New ArrayList()
                Dim objressult As New PatientRecordDto
                objressult.Type = "OPHIST"
                objressult.Slno = objOpConsultDto.OpnKey
                objressult.TotalCount = sOpnkey.Length
                objressult.CurrentCount = i + 1
                errorString = objPDFGenerator.ErrorString
                ' A non-empty generator error marks this consultation "E", clears the response and
                ' logs the error with the consultation key. ErrorString is then reset so the next
                ' pass does not inherit the error. Bytes already added to lstPdfs stay in the
                ' merge.
                If (Trim(errorString).Length > 0) Then
                    objressult.Success = "E"
                    objPDFGenerator.ErrorString = ""
                    System.Web.HttpContext.Current.Response.Clear()
                    objGen1.AddToLogFile("PrintOpRecord:" & errorString & "_Opnkey_" & objOpConsultDto.OpnKey, Nothing, "", "")
                Else
                    objressult.Success = "S"
                End If
                objresult.Add(objressult)
                Dim js As New System.Web.Script.Serialization.JavaScriptSerializer()
                System.Web.HttpContext.Current.Session("PrData") = js.Serialize(objresult)
            Next
            ' The per-consultation PDFs are merged in key order. On success, the progress entry is
            ' removed and the merged PDF is returned as Base64. If the merge returns Nothing,
            ' control falls through to the final Return Nothing and "PrData" stays in the session.
            mergedPdf = objPDFGenerator.MergePDFs(lstPdfs)
            If Not IsNothing(mergedPdf) Then
                System.Web.HttpContext.Current.Session.Remove("PrData")
                Return Convert.ToBase64String(mergedPdf)
            End If

        Catch ex As Exception
            ' Any exception during the loop or the merge drops the progress entry, logs the method
            ' name, message and request URL, and returns Nothing. The caller sees the same result
            ' as a failed merge.
            System.Web.HttpContext.Current.Session.Remove("PrData")
            objgen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                      " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return Nothing
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a fixed four-element, letter-size sample PDF with 50-point margins entirely in memory
    ''' and returns its bytes.
    ''' </summary>
    Public Shared Function CreatePDF2() As Byte()
        Dim pdfbytes As Byte()

        ' Create the PDF iTextSharp.text.Document and tie it to the iTextSharp.text.pdf.PdfWriter
        ' Pagesize Can Be Set To Legal, Letter, A4 Etc.
        Dim doc As New iTextSharp.text.Document(iTextSharp.text.PageSize.LETTER, 50, 50, 50, 50)
        ' Create a Memory Stream that will hold the PDF document. Any Stream could be used here.
        Using mystream As New System.IO.MemoryStream()

            ' The writer must be bound to the document and stream before doc.Open(). Otherwise
            ' nothing added later is written to the stream.
            Dim pdfwriter1 As iTextSharp.text.pdf.PdfWriter = iTextSharp.text.pdf.PdfWriter.GetInstance(doc, mystream)

            'Open The PDF iTextSharp.text.Document
            doc.Open()

            ' Add A Elements
            Dim paragraph As New iTextSharp.text.Paragraph("My Document")
            paragraph.Alignment = iTextSharp.text.Element.ALIGN_CENTER
            Dim paragraph2 As New iTextSharp.text.Paragraph("Testing the iText pdf.")
            ' vbLf puts a line break inside the phrase, so "New line here." starts on its own
            ' line.
            Dim phrase As New iTextSharp.text.Phrase("This is a phrase but testing some formatting also. " + vbLf + "New line here.")
            Dim chunk As New iTextSharp.text.Chunk("This is a chunk.")

            ' Add the elements to the PDF iTextSharp.text.Document
            doc.Add(paragraph)
            doc.Add(paragraph2)
            doc.Add(phrase)
            doc.Add(chunk)

            'Close the PDF iTextSharp.text.Document
            doc.Close()
            ' doc.Close() runs before ToArray because closing the document writes the PDF's final
            ' structures to the stream. MemoryStream.ToArray still works after the writer has
            ' closed the stream.
            pdfbytes = mystream.ToArray
        End Using

        Return pdfbytes
    End Function
    ''' <summary>
    ''' Copies every page of each input file, in list order, into outFile. FileMode.Create replaces
    ''' any file already at that path.
    ''' </summary>
    Public Shared Sub CombineMultiplePDFs(ByVal fileNames As List(Of String), ByVal outFile As String)
        ' step 1: creation of a document-object
        Dim document As New iTextSharp.text.Document()
        ' step 2: we create a writer that listens to the document
        Using stream As New System.IO.FileStream(outFile, System.IO.FileMode.Create)
            Dim writer As New iTextSharp.text.pdf.PdfCopy(document, stream)
            If writer Is Nothing Then
                Return
            End If
            ' step 3: we open the document
            document.Open()
            For Each fileName As String In fileNames
                ' we create a reader for a certain document
                Dim reader As New iTextSharp.text.pdf.PdfReader(fileName)
                ' Named destinations are consolidated before the pages are imported, so internal
                ' link targets in each source survive the copy.
                reader.ConsolidateNamedDestinations()
                ' step 4: we add content
                For i As Integer = 1 To reader.NumberOfPages
                    ' PDF page numbers run from 1 to NumberOfPages, which is why this loop does
                    ' not start at 0.
                    Dim page As iTextSharp.text.pdf.PdfImportedPage = writer.GetImportedPage(reader, i)
                    writer.AddPage(page)
                Next
                Dim form As iTextSharp.text.pdf.PRAcroForm = reader.AcroForm
                reader.Close()
            Next
            ' step 5: we close the document and writer
            writer.Close()
            document.Close()
        End Using
    End Sub
End Class
