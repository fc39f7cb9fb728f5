Imports System.Web

Namespace Cylaza.Sysatro.CAS.Domain
    Public Class OpConsultBLL
        ''' <summary>The OP visits of the given patient numbers (joined P1','P2), newest first.</summary>
        Public Function GetOpVisits(ByVal ptNos As String, ByVal doCode As String, ByVal visitSlNo As Integer) As DataTable
            ' The ptNos string is split into an array, and CObj keeps that array as the single @p0
            ' for = ANY. The doCode and visitSlNo arguments do not narrow the list.
            Return New ClassDbFunctions().GetDataTable(
                "SELECT v.pt_no AS PatientNo, v.vsc_slno AS VisitSlNo, v.do_code AS DoCode, v.vsd_date AS VisitDate, v.opn_key," &
                " d.doc_name AS Doctor, v.opc_disposal FROM op_visit v JOIN doctor d ON d.do_code = v.do_code" &
                " WHERE v.pt_no = ANY(@p0) ORDER BY v.vsd_date DESC", CObj(ClassDbFunctions.SplitPatientNumbers(ptNos)))
        End Function

        ''' <summary>The admission histories taken from the patient (opip "OP": at OP visits).</summary>
        Public Function GetAdmissionHistory(ByVal ptNo As String, ByVal doCode As String, ByVal opip As String) As DataTable
            ' The entry type is passed as a third parameter rather than written into the SQL. Only
            ' the patient and opip filter the rows; doCode is not used.
            Return New ClassDbFunctions().GetDataTable(
                "SELECT do_code, vsc_slno, ent_date AS ahd_vsddate FROM clinical_entry" &
                " WHERE pt_no = @p0 AND opip = @p1 AND entry_type = @p2 ORDER BY ent_date DESC", ptNo, opip, "Admission History")
        End Function

        ''' <summary>The OP consultation of the key; Nothing when there is none.</summary>
        Public Function GetOpConsultation(ByVal opnKey As String) As OpConsultDto
            ' CInt throws on a key that is not an integer, before any query runs.
            Dim dt As DataTable = New ClassDbFunctions().GetDataTable("SELECT * FROM op_visit WHERE opn_key = @p0", CInt(opnKey))
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r As DataRow = dt.Rows(0)
            ' PatientNo, DoctorCode and VisitDate are converted without a DBNull check, so those
            ' columns must hold values. MLC keeps the raw value, DBNull included, and
            ' MedicationHistory becomes "" for NULL.
            Return New OpConsultDto With {.OpnKey = r("opn_key").ToString(), .PatientNo = r("pt_no"), .DoctorCode = r("do_code"), .VisitDate = r("vsd_date"),
                .VisitSlNo = r("vsc_slno").ToString(), .MLC = r("mlc"), .MedicationHistory = r("medication_history") & ""}
        End Function

        ''' <summary>The consultation's treatment summary as HTML: complaints, diagnosis, notes and the prescription.</summary>
        Public Function EMR_LoadTreatment_Sum(ByVal ptNo As String, ByVal doCode As String, ByVal opnKey As String, ByVal a4 As String, ByVal visitSlNo As String, ByVal a6 As String, ByVal a7 As String, ByVal visitDate As String, ByVal a9 As String, ByVal a10 As String, ByVal a11 As String, ByVal a12 As String, ByVal a13 As String, ByVal a14 As String, ByVal a15 As String, ByVal a16 As String) As String
            Dim db As New ClassDbFunctions
            Dim html As String = ""
            ' One query fetches the three text parts, and the loop runs once per op_visit row with
            ' the key, so an unknown key leaves the text section empty.
            For Each r As DataRow In db.GetDataTable("SELECT complaints, diagnosis, notes FROM op_visit WHERE opn_key = @p0", CInt(opnKey)).Rows
                For Each part In {"Complaints", "Diagnosis", "Notes"}
                    ' Each non-empty part gets a heading with its name and its text HTML-encoded,
                    ' always in the order Complaints, Diagnosis, Notes.
                    If r(part) & "" <> "" Then html &= "<h4>" & part & "</h4><p>" & HttpUtility.HtmlEncode(r(part)) & "</p>"
                Next
            Next
            ' The prescription lines, in slno order, become a table. HtmlTable gives "" when there
            ' are none, which the next line checks so that no empty heading is written.
            Dim rx As String = GenFunction.HtmlTable(db.GetDataTable("SELECT medicine AS ""Medicine"", dose AS ""Dose"", frequency AS ""Frequency""," &
                " duration AS ""Duration"", remarks AS ""Remarks"" FROM prescription WHERE opn_key = @p0 ORDER BY slno", CInt(opnKey)))
            If rx <> "" Then html &= "<h4>Prescription</h4>" & rx
            ' The result is "" when the key has neither text parts nor prescription lines.
            Return html
        End Function
    End Class
End Namespace
