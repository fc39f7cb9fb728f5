Namespace Cylaza.Sysatro.CAS.Domain
    Partial Public Class PatientBLL
        ''' <summary>
        ''' Every saved record of the patient, OP and IP, newest first: one row per registration,
        ''' OP visit, clinical entry, dynamic page, operation note, surgery booking, lab and
        ''' radiology bill. SLNO is the admission number (IP) or the visit number (OP), as text;
        ''' ADMITDATE is the admission's date (IP) or the visit's; DISCHARGE is the discharge date
        ''' of the row's admission; OPNKEY is the record's own key.
        ''' </summary>
        Public Function GetChronologicalMenuforPR(ByVal ptNo As String) As DataTable
            Return New ClassDbFunctions().GetDataTable(
                "SELECT u.entdate, u.menuname, u.page, u.slno, a.discharge_date AS discharge, u.opip," &
                " coalesce(a.admission_date, v.vsd_date) AS admitdate, coalesce(u.username, '') AS username," &
                " coalesce(d.restricted_ts, 'N')::text AS restricteddoc, u.docode, u.opnkey," &
                " coalesce(v.emergency, 'N')::text AS emergency, d.doc_name AS doctor, u.edn_type, u.dynamicpage, v.mh_code AS mhcode" &
                " FROM (SELECT ptd_date AS entdate, 'Registration Form' AS menuname, 'Registration Form' AS page, 'OP' AS opip," &
                "  NULL AS slno, NULL::int AS vsc_slno, NULL AS docode, NULL AS username, pt_no AS opnkey, NULL AS edn_type, NULL AS dynamicpage" &
                "  FROM patient WHERE pt_no = @p0 AND ptd_date IS NOT NULL" &
                " UNION ALL SELECT vsd_date, 'OP History Record', 'OP History Record', 'OP', vsc_slno::text, vsc_slno, do_code, NULL, opn_key::text, NULL, NULL" &
                "  FROM op_visit WHERE pt_no = @p0" &
                " UNION ALL SELECT ent_date, CASE WHEN entry_type = 'Nurses Assessment Summary' THEN entry_type ELSE 'Admission Record' END, entry_type," &
                "  opip::text, coalesce(ip_no, vsc_slno::text), vsc_slno, do_code, user_name, slno::text, NULL, NULL FROM clinical_entry WHERE pt_no = @p0" &
                " UNION ALL SELECT min(result_date), 'Investigation Results', 'Lab Results', 'OP', NULL, NULL, min(do_code), min(user_name), bill_no, NULL, NULL" &
                "  FROM lab_result WHERE pt_no = @p0 GROUP BY bill_no" &
                " UNION ALL SELECT min(result_date), 'Investigation Results', 'Radiology Results', 'OP', NULL, NULL, min(do_code), min(user_name), bill_no, NULL, NULL" &
                "  FROM radiology_result WHERE pt_no = @p0 GROUP BY bill_no" &
                " UNION ALL SELECT f.dfd_date, 'Admission Record', 'Dynamic Forms', f.opip::text, coalesce(f.ip_no, f.vsc_slno::text), f.vsc_slno, f.do_code, f.usc_name," &
                "  f.dfc_slno::text, f.edn_type, p.edc_repkey FROM dynamic_page_data f LEFT JOIN dynamic_page p ON p.edn_type = f.edn_type WHERE f.pt_no = @p0" &
                " UNION ALL SELECT ot_date, 'Operation Notes', 'Operation Note', opip::text, ip_no, NULL, do_code, NULL, otnote_code::text, NULL, NULL" &
                "  FROM operation_note WHERE pt_no = @p0" &
                " UNION ALL SELECT ent_date, 'Surgery Schedule', 'Surgery Schedule', opip::text, coalesce(ip_no, vsc_slno::text), vsc_slno, do_code, user_name, tb_slno::text, NULL, NULL" &
                "  FROM surgery_schedule WHERE pt_no = @p0) u" &
                " LEFT JOIN admission a ON u.opip = 'IP' AND a.ip_no = u.slno" &
                " LEFT JOIN op_visit v ON u.opip = 'OP' AND v.pt_no = @p0 AND v.vsc_slno = u.vsc_slno" &
                " LEFT JOIN doctor d ON d.do_code = u.docode ORDER BY u.entdate DESC", ptNo)
        End Function
    End Class
End Namespace
