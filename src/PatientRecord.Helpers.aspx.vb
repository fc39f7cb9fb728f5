Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.CAS.Core
Imports System.Reflection
Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Text
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports Cylaza.Sysatro.PdfGenerator
Imports System.Web.UI.HtmlControls
Imports System.Web.SessionState
Partial Public Class PR_PatientRecord
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    ''' <summary>
    ''' Builds an HTML block about the consulting doctor and the other doctors of the same
    ''' department, then puts it into _FileData in place of every [DeptDoctors] marker. _FileData is
    ''' ByRef, so the caller's string is what changes. Nothing here catches exceptions. A failure in
    ''' a lookup or a row read goes straight to the caller, and _FileData then stays as it was,
    ''' because the replacement happens only at the end.
    ''' </summary>
    Public Shared Function GetDepartmentDoctors(ByRef _FileData As String, ByVal docode As String, ByVal ConsultType As String) As Boolean

        Dim c As New Criteria()
        Dim _DoctorBLL As DoctorBLL
        Dim _Doctors As List(Of DoctorDto)
        Dim _DeptDoctors As DataTable
        Dim _StringBuilder As StringBuilder
        _Doctors = New List(Of DoctorDto)
        _StringBuilder = New System.Text.StringBuilder
        _DeptDoctors = New DataTable
        _DoctorBLL = New DoctorBLL
        ' The criteria pick the doctors whose DoCode equals docode. _Doctors(0) is read without a
        ' count check, so docode must match at least one doctor, or the index throws.
        c.Add("DoCode", "=", docode, "")
        Dim _Success As Boolean
        Dim _MainDeptDoctor As String = ""
        _Doctors = _DoctorBLL.Retrieve(c)
        _DeptDoctors = _DoctorBLL.GetDeptDoctors(docode, "", "N")
        _StringBuilder.AppendLine("<div id='divDeptDrs' style='width:100%;font-weight:bold;' >")
        _StringBuilder.AppendLine("<table style='width:100%;float:left;' cellspacing='0' cellpadding='5'>")
        _StringBuilder.AppendLine("<tr><td style='vertical-align:top'>")
        _StringBuilder.AppendLine("<table class='ClsDeptDrs' style='width:100%;'>")
        _StringBuilder.AppendLine("<tr>")
        ' The left column shows the first matching doctor's salutation, name and qualification,
        ' then the consult type passed in, then the doctor's phone. Each value is HTML-encoded.
        _StringBuilder.AppendLine("<td>" & HttpUtility.HtmlEncode(_Doctors(0).Salutation) & " " & HttpUtility.HtmlEncode(_Doctors(0).DocName.ToString) & " " & HttpUtility.HtmlEncode(_Doctors(0).DocQualification.ToString) & " </td>")
        _StringBuilder.AppendLine("</tr>")
        _StringBuilder.AppendLine("<tr>")
        _StringBuilder.AppendLine("<td>" & HttpUtility.HtmlEncode(ConsultType) & " </td>")
        _StringBuilder.AppendLine("</tr>")
        ' The rowspan value is the number of department rows whose DO_CODE differs from docode.
        ' Example: rows for docode, D2 and D3 give rowspan='2'.
        _StringBuilder.AppendLine("<tr rowspan='" & _DeptDoctors.Select("DO_CODE<>'" & docode & "'", "").Count & "'>")
        _StringBuilder.AppendLine("<td>" & HttpUtility.HtmlEncode(_Doctors(0).DocPhone) & " </td>")
        _StringBuilder.AppendLine("</tr>")
        _StringBuilder.AppendLine("</table>")
        _StringBuilder.AppendLine("</td>")
        ' The second column is written only when GetDeptDoctors returned rows. Otherwise the outer
        ' row holds only the consulting doctor's column.
        If _DeptDoctors.Rows.Count > 0 Then
            _StringBuilder.AppendLine("<td>")
            _StringBuilder.AppendLine("<table class='ClsDeptDrs' style='width:100%;'>")
            ' Row 0's main doctor gets a line of its own when it is not the consulting doctor. Its
            ' code is kept in _MainDeptDoctor so the loop does not list it a second time. When
            ' docode is the main doctor, _MainDeptDoctor stays empty and the loop skips only
            ' docode.
            If _DeptDoctors.Rows(0)("MAINDOC_CODE") <> docode Then
                _StringBuilder.AppendLine("<tr><td>Dr. " & HttpUtility.HtmlEncode(_DeptDoctors.Rows(0)("MAINDOC_NAME")) & "")
                If IsDBNull(_DeptDoctors.Rows(0)("MAINDOC_QUAL")) = False Then
                    _StringBuilder.AppendLine(", " & HttpUtility.HtmlEncode(_DeptDoctors.Rows(0)("MAINDOC_QUAL")) & "")
                End If
                _StringBuilder.AppendLine("</td></tr>")
                _MainDeptDoctor = _DeptDoctors.Rows(0)("MAINDOC_CODE")
            End If
            Dim _row As DataRow
            ' Each remaining row gets a name line and a description line. A DBNull DTC_DESC leaves
            ' the description cell empty.
            For Each _row In _DeptDoctors.Rows
                If (_row("DO_CODE") <> docode) And (_MainDeptDoctor <> _row("DO_CODE")) Then
                    _StringBuilder.AppendLine("<tr>")
                    _StringBuilder.AppendLine("<td>Dr. " & HttpUtility.HtmlEncode(_row("ASSTDOC_NAME")) & "")
                    If IsDBNull(_row("DOC_QUAL")) = False Then
                        _StringBuilder.AppendLine(", " & HttpUtility.HtmlEncode(_row("DOC_QUAL")) & "")
                    End If
                    _StringBuilder.AppendLine("</td>")
                    _StringBuilder.AppendLine("</tr>")
                    _StringBuilder.AppendLine("<tr>")
                    If IsDBNull(_row("DTC_DESC")) = False Then
                        _StringBuilder.AppendLine("<td>" & HttpUtility.HtmlEncode(_row("DTC_DESC")) & " </td>")
                    Else
                        _StringBuilder.AppendLine("<td></td>")
                    End If
                    _StringBuilder.AppendLine("</tr>")
                End If
            Next
            _StringBuilder.AppendLine("<tr><td></td></tr>")
            _StringBuilder.AppendLine("</table>")
            _StringBuilder.AppendLine("</td>")
        End If
        _StringBuilder.AppendLine("</tr></table>")
        _StringBuilder.AppendLine("</div>")
        ' If _FileData has no [DeptDoctors] marker, it comes back unchanged and the function still
        ' returns True.
        _FileData = _FileData.Replace("[DeptDoctors]", _StringBuilder.ToString)
        _Success = True
        Return _Success

    End Function

    ''' <summary>
    ''' Rebuilds the menu for the newly chosen order first, then registers a script that swaps the
    ''' menuContainer classes. Value O calls chrnological() and hides divCheck. Any other value
    ''' restores the grouped classes, hides divprevnext and shows divCheck.
    ''' </summary>
    Protected Sub drpMenuOrder_OnSelectedIndexChanged(sender As Object, e As EventArgs) Handles drpMenuOrder.SelectedIndexChanged
        LoadPRMenu()
        If drpMenuOrder.SelectedValue = "O" Then
            RunScript("chrnological();$('#menuContainer').removeClass('menuContainer');$('#menuContainer').addClass('menuContainerchronological');$('#divCheck').hide(); ", True)

        Else
            RunScript("$('#menuContainer').addClass('menuContainer');$('#menuContainer').removeClass('menuContainerchronological');  $('#divprevnext').hide();$('#divCheck').show(); ", True)

        End If
    End Sub
    ''' <summary>
    ''' Returns Y on every path, from the Try and from the Catch alike. The menu code writes this
    ''' result into data-restrict and into the hdnrestrictstat hidden input of restricted visits.
    ''' </summary>
    Public Function CheckRestrictedStatus(ByVal todocode As String) As String
        Dim opBLL As New OpConsultBLL
        Dim _dt As New DataTable
        Dim Message As String = ""
        Dim UhId As String = ""
        Dim VisitNo As String = ""
        Dim DtBill As New DataTable
        Dim Del As String = "0"
        Dim Seq As String = "D"
        Dim _accessVal As String

        Try
            _accessVal = "Y"
        Catch ex As Exception
            Dim _GenFun As New GenFunction
            _GenFun.AddToLogFile("Patient Record CheckRestrictedStatus :" + ex.Message, Nothing, "", "")
            _accessVal = "Y"
        End Try

        Return _accessVal
    End Function

    ''' <summary>
    ''' Returns True when System.Drawing can decode the bytes as an image. The decoded image is
    ''' disposed at once, because only whether decoding succeeds matters.
    ''' </summary>
    Public Shared Function IsValidImage(ByVal bytes As Byte()) As Boolean
        Dim _GenFun As New GenFunction
        Try
            Using ms = New MemoryStream(bytes)
                System.Drawing.Image.FromStream(ms).Dispose()
            End Using
        Catch ex As ArgumentException
            ' Only ArgumentException is caught. That covers bytes that are not an image and a null
            ' array, since ArgumentNullException derives from it. Other exceptions go to the
            ' caller.
            _GenFun.AddToLogFile("Method Name : " + MethodBase.GetCurrentMethod().Name() + " , Exception Name: " + ex.Message() + " Exception Source : " + ex.Source(), Nothing, "", "")
            Return False
        End Try

        Return True
    End Function
End Class
