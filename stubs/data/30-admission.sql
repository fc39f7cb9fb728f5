-- Sample hospital data (a stand-in for the production database): patient PT3001 (also filed under
-- PT3002, merged into PT3001's record) and the admissions IP3001 (an entry of every kind, a transfer
-- and a cross visit), IP3002 (vital signs only) and IP3003 (under PT3002), with their discharge summaries.
INSERT INTO doctor (do_code, salutation, doc_name, doc_qualification, doc_phone, dept_code, speciality)
VALUES ('D31', 'Dr.', 'Suresh Nair', 'MBBS, DM', '0484 2200131', 'GM', 'Nephrologist');

INSERT INTO patient (pt_no, ptc_ptname, ptc_sex, ptd_dob, ptd_date, ptc_mobile, ptc_loadd1, ptc_loadd2, ptc_nationality)
VALUES ('PT3001', 'Thomas Varghese', 'M', '1961-04-12', now() - interval '3 years', '9847000301', '14 Church Lane', 'Kochi', 'Indian'),
       ('PT3002', 'Thomas Varghese', 'M', '1961-04-12', now() - interval '5 years', '9847000301', '14 Church Lane', 'Kochi', 'Indian');
INSERT INTO patient_relation (pt_no, ptc_subptno) VALUES ('PT3001', 'PT3001'), ('PT3001', 'PT3002');

INSERT INTO admission VALUES
    ('IP3001', 'PT3001', 'D1', now() - interval '10 days', now() - interval '2 days'),
    ('IP3002', 'PT3001', 'D2', now() - interval '40 days', now() - interval '35 days'),
    ('IP3003', 'PT3002', 'D2', now() - interval '400 days', now() - interval '395 days');

INSERT INTO clinical_entry (slno, pt_no, opip, ip_no, entry_type, ent_date, do_code, user_name)
SELECT 3000 + n, 'PT3001', 'IP', 'IP3001', t, now() - interval '9 days' + n * interval '2 hours', 'D1', 'MARY JOSEPH'
FROM unnest(ARRAY['Progress Notes: Nurses', 'Medication Sheet', 'Infusion Transfusion Form',
    'History Examination & Treatment Plan', 'Doctors Orders', 'Investigation Order', 'Vital Signs',
    'Initial Assessment', 'Pain Assessment', 'Blood Sugar Chart', 'Braden Risk Assessment',
    'Intake Output', 'NPO', 'Stop Diet']) WITH ORDINALITY AS k(t, n);
INSERT INTO clinical_entry (slno, pt_no, opip, ip_no, entry_type, ent_date, do_code, user_name)
VALUES (3021, 'PT3001', 'IP', 'IP3002', 'Vital Signs', now() - interval '39 days', 'D2', 'MARY JOSEPH');

-- Doctors' progress notes: the admitting doctor's, the one the patient was transferred to, a referred one.
INSERT INTO ip_consult (opn_key, ip_no, pt_no, do_code, vsd_date, transferconsult, crossconsult, notes, user_name) VALUES
    (3001, 'IP3001', 'PT3001', 'D1', now() - interval '9 days', 'N', 'N', 'Chest pain, admitted for evaluation', 'ASHA MENON'),
    (3002, 'IP3001', 'PT3001', 'D2', now() - interval '7 days', 'Y', 'N', 'Taken over for angiography', 'RAVI KUMAR'),
    (3003, 'IP3001', 'PT3001', 'D31', now() - interval '6 days', 'N', 'Y', 'Renal function reviewed', 'SURESH NAIR');
INSERT INTO pre_cath_invgst VALUES (3001, 'PT3001', 'IP3001', 'D2', now() - interval '8 days', 'Coronary angiography', 'Creatinine normal', 'RAVI KUMAR');
INSERT INTO referral VALUES (3001, 'PT3001', 'IP', 'IP3001', NULL, 'D1', 'D31', 'Opinion', now() - interval '6 days 2 hours', 'Renal opinion before contrast', 'ASHA MENON');
INSERT INTO ip_transfer VALUES (3001, 'IP3001', 'PT3001', 'D1', 'D2', now() - interval '7 days');
INSERT INTO cross_visit VALUES (3001, 'IP3001', 'PT3001', 'D31', now() - interval '6 days');
INSERT INTO discharge_summary VALUES
    (3001, 'IP3001', 'PT3001', 'D1', now() - interval '2 days', NULL, NULL, 'Unstable angina', 'ASHA MENON'),
    (3002, 'IP3001', 'PT3001', 'D2', now() - interval '2 days', 3001, NULL, 'Single vessel disease, stented', 'RAVI KUMAR'),
    (3003, 'IP3001', 'PT3001', 'D31', now() - interval '2 days', NULL, 3001, 'Renal function normal', 'SURESH NAIR'),
    (3004, 'IP3002', 'PT3001', 'D2', now() - interval '35 days', NULL, NULL, 'Atrial fibrillation', 'RAVI KUMAR'),
    (3005, 'IP3003', 'PT3002', 'D2', now() - interval '395 days', NULL, NULL, 'Hypertension', 'RAVI KUMAR');

-- The admission's checklists (a single-entry and a multi-entry one), dynamic pages and operation note.
INSERT INTO checklist VALUES ('CK31', 'SURGICAL SAFETY CHECKLIST', 'Y'), ('CK32', 'DAILY NURSING CHECKLIST', 'N');
INSERT INTO checklist_entry (icn_slno, ck_code, pt_no, ip_no, do_code, icd_entdate) VALUES
    (3001, 'CK31', 'PT3001', 'IP3001', 'D2', now() - interval '5 days 3 hours'),
    (3002, 'CK32', 'PT3001', 'IP3001', 'D1', now() - interval '8 days'),
    (3003, 'CK32', 'PT3001', 'IP3001', 'D1', now() - interval '7 days');
INSERT INTO dynamic_page VALUES ('IP31FALL', 'Fall Risk Assessment', 'AllOther'), ('IP31HIST', 'Admission History Sheet', 'History');
INSERT INTO dynamic_page_tree VALUES ('IP31FALL', 1, 'PageStartFor_IP31FALL', 'FallRisk'), ('IP31FALL', 2, 'Morse score', NULL),
    ('IP31HIST', 1, 'PageStartFor_IP31HIST', 'History'), ('IP31HIST', 2, 'Presenting complaint', NULL);
INSERT INTO dynamic_page_data (dfc_slno, edn_type, pt_no, hocode, opip, ip_no, do_code, dfd_date, usc_name) VALUES
    (3001, 'IP31FALL', 'PT3001', 'H1', 'IP', 'IP3001', 'D1', now() - interval '9 days', 'MARY JOSEPH'),
    (3002, 'IP31FALL', 'PT3001', 'H1', 'IP', 'IP3001', 'D1', now() - interval '4 days', 'MARY JOSEPH'),
    (3003, 'IP31HIST', 'PT3001', 'H1', 'IP', 'IP3001', 'D1', now() - interval '10 days', 'ASHA MENON');
INSERT INTO operation_note (otnote_code, pt_no, opip, ip_no, do_code, operation_name, ot_date, onc_entryfrom)
VALUES (3001, 'PT3001', 'IP', 'IP3001', 'D2', 'Coronary angioplasty', now() - interval '5 days', 'IP');
