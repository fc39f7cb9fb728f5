Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class InPatientBLL
        ' The Admission Record counters that count an admission's clinical_entry rows, and their entry_type.
        Private Shared ReadOnly EntryCounters As String(,) = {
            {"ProgressNursecnt", "Progress Notes: Nurses"}, {"MedSheetcnt", "Medication Sheet"},
            {"InfusionFormcnt", "Infusion Transfusion Form"}, {"HisExam", "History Examination & Treatment Plan"},
            {"ipinvgstOrdercnt", "Investigation Order"}, {"ipMedOrdercnt", "Doctors Orders"},
            {"VitalSignscnt", "Vital Signs"}, {"InitialAssesscnt", "Initial Assessment"},
            {"PainAssesscnt", "Pain Assessment"}, {"BloodSugarcnt", "Blood Sugar Chart"},
            {"BradenRiskcnt", "Braden Risk Assessment"}, {"InoutCount", "Intake Output"},
            {"Npocnt", "NPO"}, {"Stopdietcnt", "Stop Diet"}}

        ''' <summary>
        ''' The record counters: a first row (ip_no NULL) and a row per admission of the patient, each with
        ''' the patient's LabResultCnt and RadResultCnt and the admission's counts of its kinds of entries.
        ''' </summary>
        Public Function GetPatientRecordData(ByVal ptNo As String) As DataTable
            Dim values As New List(Of Object) From {ptNo, "AllOther"}
            Dim sql As New Text.StringBuilder("SELECT a.ip_no")
            For i As Integer = 0 To EntryCounters.GetLength(0) - 1
                values.Add(EntryCounters(i, 1))
                sql.Append($", count(e.slno) FILTER (WHERE e.entry_type = @p{i + 2})::int AS {EntryCounters(i, 0)}")
            Next
            sql.Append(", (SELECT count(*) FROM lab_result WHERE pt_no = @p0)::int AS LabResultCnt" &
                ", (SELECT count(*) FROM radiology_result WHERE pt_no = @p0)::int AS RadResultCnt" &
                ", (SELECT count(*) FROM ip_consult c WHERE c.ip_no = a.ip_no)::int AS ProgressDrcnt" &
                ", (SELECT count(*) FROM pre_cath_invgst p WHERE p.ip_no = a.ip_no)::int AS PreCathInvgstCnt" &
                ", (SELECT count(*) FROM dynamic_page_data d JOIN dynamic_page g ON g.edn_type = d.edn_type" &
                " WHERE d.ip_no = a.ip_no AND g.page_group <> @p1)::int AS EMRDynamicPage" &
                ", (SELECT count(*) FROM dynamic_page_data d JOIN dynamic_page g ON g.edn_type = d.edn_type" &
                " WHERE d.ip_no = a.ip_no AND g.page_group = @p1)::int AS DynamicPageOther" &
                " FROM (SELECT NULL::text AS ip_no UNION ALL SELECT ip_no FROM admission WHERE pt_no = @p0) a" &
                " LEFT JOIN clinical_entry e ON e.ip_no = a.ip_no GROUP BY a.ip_no ORDER BY a.ip_no NULLS FIRST")
            Return New ClassDbFunctions().GetDataTable(sql.ToString(), values.ToArray())
        End Function

        ''' <summary>The patient's admissions, newest first, with the admitting doctor.</summary>
        Public Function GetPatientAdmissonsListForPrint(ByVal ptNo As String, ByVal ipNo As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT a.ip_no, a.do_code, a.admission_date AS AdmissionDate, d.doc_name AS DoctorName" &
                " FROM admission a JOIN doctor d ON d.do_code = a.do_code WHERE a.pt_no = @p0 ORDER BY a.admission_date DESC", ptNo)
        End Function
    End Class
End Namespace
