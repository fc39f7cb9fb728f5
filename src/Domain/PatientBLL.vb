Namespace Cylaza.Sysatro.CAS.Domain
    Public Class PatientBLL
        ''' <summary>
        ''' The patient's row, with the age parts (years, months, days; 0 without a date of birth)
        ''' and the age text PtAge ("34Y 2M") worked out from ptd_dob today.
        ''' </summary>
        Public Function GetPatientById(ByVal ptNo As String, ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT p.*, coalesce(extract(year FROM g)::int, 0) AS ptn_yearage," &
                " coalesce(extract(month FROM g)::int, 0) AS ptn_monthage, coalesce(extract(day FROM g)::int, 0) AS ptn_dayage," &
                " extract(year FROM g)::int || 'Y ' || extract(month FROM g)::int || 'M' AS ptage" &
                " FROM patient p, age(current_date, p.ptd_dob) g WHERE p.pt_no = @p0", ptNo)
        End Function

        Public Function SavePatientRemarks(ByVal ptNo As String, ByVal remarks As String, ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String, ByVal e As String) As Boolean
            Return New ClassDbFunctions().ExecuteNonQuery("UPDATE patient SET ptalertremarks = @p1 WHERE pt_no = @p0", ptNo, remarks) > 0
        End Function

        ''' <summary>The patient numbers (PTC_SUBPTNO) merged into the patient's record.</summary>
        Public Function GetPatientRelations(ByVal ptNo As String, ByVal active As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT ptc_subptno FROM patient_relation WHERE pt_no = @p0 AND active = @p1 ORDER BY ptc_subptno", ptNo, active)
        End Function

        ''' <summary>
        ''' Every saved record of the patient, OP and IP, newest first: the registration, OP visits,
        ''' clinical entries of the kinds the chronological menu lists, doctors' progress notes,
        ''' discharge summaries, referrals, dynamic pages, operation notes, surgery bookings and lab
        ''' and radiology bills. SLNO is the admission number (IP) or the visit number (OP) as text;
        ''' ADMITDATE is the admission's date (IP) or the visit's (OP); DISCHARGE is the discharge
        ''' date of the row's admission; OPNKEY is the record's own key.
        ''' </summary>
        Public Function GetChronologicalMenuforPR(ByVal ptNo As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT u.entdate, u.menuname, u.page, u.slno, a.discharge_date AS discharge, u.opip," &
                " coalesce(a.admission_date, v.vsd_date) AS admitdate, coalesce(u.username, '') AS username," &
                " coalesce(d.restricted_ts, 'N')::text AS restricteddoc, u.docode, u.opnkey," &
                " coalesce(v.emergency, 'N')::text AS emergency, d.doc_name AS doctor, u.edn_type, u.dynamicpage, v.mh_code AS mhcode" &
                " FROM (SELECT ptd_date AS entdate, 'Registration Form' AS menuname, 'Registration Form' AS page, 'OP' AS opip," &
                "  NULL AS slno, NULL AS docode, NULL AS username, pt_no AS opnkey, NULL AS edn_type, NULL AS dynamicpage" &
                "  FROM patient WHERE pt_no = @p0 AND ptd_date IS NOT NULL" &
                " UNION ALL SELECT vsd_date, 'OP History Record', 'OP History Record', 'OP', vsc_slno::text, do_code, NULL, opn_key::text, NULL, NULL" &
                "  FROM op_visit WHERE pt_no = @p0" &
                " UNION ALL SELECT ent_date, CASE entry_type WHEN 'Nurses Assessment' THEN 'Nurses Assessment Summary' ELSE 'Admission Record' END," &
                "  CASE entry_type WHEN 'Nurses Assessment' THEN 'Nurses Assessment Summary' ELSE entry_type END, opip::text, coalesce(ip_no, vsc_slno::text)," &
                "  do_code, user_name, slno::text, NULL, NULL FROM clinical_entry WHERE pt_no = @p0 AND entry_type = ANY(@p1)" &
                " UNION ALL SELECT vsd_date, 'Admission Record', 'Progress notes: Doctors', 'IP', ip_no, do_code, user_name, opn_key::text, NULL, NULL" &
                "  FROM ip_consult WHERE pt_no = @p0" &
                " UNION ALL SELECT ds_date, 'Discharge Summary', 'Discharge Summary', 'IP', ip_no, do_code, user_name, ds_slno::text, NULL, NULL" &
                "  FROM discharge_summary WHERE pt_no = @p0" &
                " UNION ALL SELECT ref_date, 'Admission Record', 'Referral History', opip::text, coalesce(ip_no, vsc_slno::text), to_do_code, user_name," &
                "  req_slno::text, ref_type, NULL FROM referral WHERE pt_no = @p0" &
                " UNION ALL SELECT f.dfd_date, 'Admission Record', 'Dynamic Forms', f.opip::text, coalesce(f.ip_no, f.vsc_slno::text), f.do_code, f.usc_name," &
                "  f.dfc_slno::text, f.edn_type, p.edc_repkey FROM dynamic_page_data f LEFT JOIN dynamic_page p ON p.edn_type = f.edn_type WHERE f.pt_no = @p0" &
                " UNION ALL SELECT ot_date, 'Operation Notes', 'Operation Note', opip::text, ip_no, do_code, NULL, otnote_code::text, NULL, NULL" &
                "  FROM operation_note WHERE pt_no = @p0" &
                " UNION ALL SELECT ent_date, 'Surgery Schedule', 'Surgery Schedule', opip::text, coalesce(ip_no, vsc_slno::text), do_code, user_name, tb_slno::text, NULL, NULL" &
                "  FROM surgery_schedule WHERE pt_no = @p0" &
                " UNION ALL SELECT min(result_date), 'Investigation Results', 'Lab Results', 'OP', NULL, min(do_code), min(user_name), bill_no, NULL, NULL" &
                "  FROM lab_result WHERE pt_no = @p0 GROUP BY bill_no" &
                " UNION ALL SELECT min(result_date), 'Investigation Results', 'Radiology Results', 'OP', NULL, min(do_code), min(user_name), bill_no, NULL, NULL" &
                "  FROM radiology_result WHERE pt_no = @p0 GROUP BY bill_no) u" &
                " LEFT JOIN admission a ON u.opip = 'IP' AND a.ip_no = u.slno" &
                " LEFT JOIN op_visit v ON u.opip = 'OP' AND v.pt_no = @p0 AND v.vsc_slno::text = u.slno" &
                " LEFT JOIN doctor d ON d.do_code = u.docode ORDER BY u.entdate DESC",
                ptNo, New String() {"Vital Signs", "Progress Notes: Nurses", "Doctors Orders", "Nurses Assessment"})
        End Function
    End Class
End Namespace
