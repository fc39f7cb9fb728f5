Namespace Cylaza.Sysatro.CAS.Domain
    Public Class InPatientBLL
        Private Const CheckListEntries As String = " FROM checklist_entry e JOIN checklist c ON c.ck_code = e.ck_code WHERE e.pt_no = @p0 AND e.ck_code = @p1"

        ''' <summary>The OP visits of the given patient numbers (joined P1','P2), newest first.</summary>
        Public Function GetPatientVisitListData(ByVal ptNos As String, ByVal a As String, ByVal b As String, ByVal c As String, ByVal mode As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT v.vsd_date AS VisitDateTime, v.emergency AS EmergencyVisit, d.restricted_ts AS RestrictedDoc, v.do_code AS DoCode," &
                " d.doc_name AS DoctorName, v.vsc_slno AS VisitSlNo, v.mh_code AS MhCode" &
                " FROM op_visit v JOIN doctor d ON d.do_code = v.do_code WHERE v.pt_no = ANY(@p0) ORDER BY v.vsd_date DESC",
                CObj(ClassDbFunctions.SplitPatientNumbers(ptNos)))
        End Function

        ''' <summary>The consultation (Opn_key) of one visit of the patient with the doctor.</summary>
        Public Function GetOPConsultationData(ByVal ptNo As String, ByVal doCode As String, ByVal visitSlNo As String, ByVal canViewRestricted As Boolean) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT opn_key FROM op_visit WHERE pt_no = @p0 AND do_code = @p1 AND vsc_slno::text = @p2", ptNo, doCode, visitSlNo)
        End Function

        Public Function GetCheckList() As DataTable
            Return New ClassDbFunctions().GetDataTable("SELECT ck_code, cks_name FROM checklist ORDER BY cks_name")
        End Function

        ''' <summary>
        ''' The patient's saved entries of a checklist: mode "I" those of admission ipNo, otherwise
        ''' the OP ones.
        ''' </summary>
        Public Function GetCheckListDate(ByVal ptNo As String, ByVal ipNo As String, ByVal ckCode As String, ByVal mode As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT e.icn_slno, e.ip_no, e.vsc_slno, e.icd_entdate, c.ckc_singleentry" & CheckListEntries &
                " AND CASE WHEN @p2 = 'I' THEN e.ip_no = @p3 ELSE e.ip_no IS NULL END ORDER BY e.icd_entdate",
                ptNo, ckCode, mode, ipNo)
        End Function

        ''' <summary>All saved entries of the patient for a checklist, with its name (CKL_NAME).</summary>
        Public Function GetCheckListDesc(ByVal ptNo As String, ByVal ckCode As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT c.cks_name AS ckl_name, e.icn_slno, e.icd_entdate" & CheckListEntries & " ORDER BY e.icd_entdate", ptNo, ckCode)
        End Function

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
