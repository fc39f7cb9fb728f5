-- Sample data for the chronological menu (a stand-in for the production database): patient
-- PT5001 with a record of every kind the menu lists, at ages from "just now" to years ago
-- (relative to the time of loading): three OP visits (one with a restricted doctor, one an
-- emergency), a discharged admission IP5001 and an admission IP5002 still open.

INSERT INTO doctor (do_code, salutation, doc_name, doc_qualification, doc_phone, dept_code, speciality, restricted_ts)
VALUES ('D51', 'Dr.', 'Nisha Thomas', 'MBBS, MD (Psych)', '0484 2200151', 'GM', 'Psychiatrist', 'Y');

INSERT INTO patient (pt_no, ptc_ptname, ptc_sex, ptd_dob, ptd_date, ptc_mobile, ptc_loadd1, ptc_nationality)
VALUES ('PT5001', 'Joseph Mathew', 'M', '1959-09-03', now() - interval '3 years 40 days', '9847015001', '21 Church Road, Kochi', 'INDIAN');

INSERT INTO op_visit (opn_key, pt_no, vsc_slno, do_code, vsd_date, mh_code, emergency, complaints, diagnosis) VALUES
 (5001, 'PT5001', 1, 'D2', now() - interval '400 days', 'MH1', 'N', 'Breathlessness', 'Hypertension'),
 (5002, 'PT5001', 2, 'D51', now() - interval '20 days', 'MH1', 'N', 'Low mood', 'Adjustment disorder'),
 (5003, 'PT5001', 3, 'D1', now() - interval '3 days 2 hours', 'MH1', 'Y', 'Chest pain', 'Unstable angina');

INSERT INTO admission (ip_no, pt_no, do_code, admission_date, discharge_date) VALUES
 ('IP5001', 'PT5001', 'D2', now() - interval '70 days', now() - interval '64 days'),
 ('IP5002', 'PT5001', 'D1', now() - interval '3 days', NULL);

INSERT INTO clinical_entry (pt_no, opip, ip_no, vsc_slno, opn_key, entry_type, ent_date, do_code, user_name) VALUES
 ('PT5001', 'IP', 'IP5001', NULL, NULL, 'Vital Signs', now() - interval '69 days', 'D2', 'NURSE LIJI'),
 ('PT5001', 'IP', 'IP5001', NULL, NULL, 'Doctors Orders', now() - interval '68 days 2 hours', 'D2', 'RAVI KUMAR'),
 ('PT5001', 'OP', NULL, 2, 5002, 'Nurses Assessment', now() - interval '20 days 30 minutes', 'D51', 'NURSE ANU'),
 ('PT5001', 'IP', 'IP5002', NULL, NULL, 'Vital Signs', now() - interval '1 day', 'D1', 'NURSE BINU'),
 ('PT5001', 'IP', 'IP5002', NULL, NULL, 'Vital Signs', now() - interval '5 hours', 'D1', 'NURSE BINU'),
 ('PT5001', 'IP', 'IP5002', NULL, NULL, 'Progress Notes: Nurses', now() - interval '90 minutes', 'D1', 'NURSE BINU'),
 ('PT5001', 'IP', 'IP5002', NULL, NULL, 'Doctors Orders', now() - interval '20 minutes', 'D1', 'ASHA MENON'),
 ('PT5001', 'IP', 'IP5002', NULL, NULL, 'Vital Signs', now() - interval '90 seconds', 'D1', 'NURSE BINU'),
 ('PT5001', 'IP', 'IP5002', NULL, NULL, 'Vital Signs', now() - interval '10 seconds', 'D1', 'NURSE BINU');

INSERT INTO ip_consult (opn_key, ip_no, pt_no, do_code, vsd_date, notes, user_name) VALUES
 (5101, 'IP5001', 'PT5001', 'D2', now() - interval '68 days', 'Settling on IV diuretics.', 'RAVI KUMAR'),
 (5102, 'IP5002', 'PT5001', 'D1', now() - interval '3 hours', 'Pain free overnight.', 'ASHA MENON');

INSERT INTO discharge_summary (ds_slno, ip_no, pt_no, do_code, ds_date, diagnosis, user_name)
VALUES (5201, 'IP5001', 'PT5001', 'D2', now() - interval '64 days', 'Decompensated heart failure', 'RAVI KUMAR');

INSERT INTO referral (req_slno, pt_no, opip, ip_no, vsc_slno, from_do_code, to_do_code, ref_type, ref_date, reason, user_name)
VALUES (5301, 'PT5001', 'OP', NULL, 3, 'D1', 'D2', 'Opinion', now() - interval '3 days 1 hour', 'Cardiology opinion', 'ASHA MENON');

INSERT INTO dynamic_page (edn_type, edc_repkey) VALUES ('DP51', 'Chest Pain Pathway');
INSERT INTO dynamic_page_data (edn_type, pt_no, hocode, opip, vsc_slno, do_code, dfd_date, usc_name)
VALUES ('DP51', 'PT5001', 'H1', 'OP', 3, 'D1', now() - interval '3 days 90 minutes', 'ASHA MENON');

INSERT INTO surgery_schedule (tb_slno, pt_no, opip, ip_no, do_code, surgery_date, ent_date, user_name)
VALUES (5401, 'PT5001', 'IP', 'IP5001', 'D2', now() - interval '67 days', now() - interval '69 days 3 hours', 'THEATRE DESK');

INSERT INTO operation_note (pt_no, opip, ip_no, do_code, operation_name, ot_date, onc_entryfrom)
VALUES ('PT5001', 'IP', 'IP5001', 'D2', 'Pacemaker implantation', now() - interval '67 days', 'IP');

INSERT INTO lab_result (pt_no, bill_no, do_code, test_name, result, unit, normal_range, result_date, user_name) VALUES
 ('PT5001', 'B5001', 'D51', 'TSH', '2.1', 'mIU/L', '0.4 - 4.0', now() - interval '19 days', 'LAB'),
 ('PT5001', 'B5001', 'D51', 'Sodium', '139', 'mmol/L', '135 - 145', now() - interval '19 days', 'LAB');
INSERT INTO radiology_result (pt_no, bill_no, do_code, study_name, report, result_date, user_name)
VALUES ('PT5001', 'R5001', 'D1', 'Chest X-ray PA', 'Cardiomegaly.', now() - interval '18 days', 'RAD');
