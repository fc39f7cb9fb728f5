-- Sample data for the patient record menu (a stand-in for the production database): U1's EMR
-- menu in category and episode order, and patient PT2001 (merged with PT2002) with an entry
-- for every menu case. U2 has no menu rows.

-- The EMR menu: a row per submenu; category_order drives "C", episode_order "E".
INSERT INTO emr_menu (menu_id, menu_name, menu_display_name, submenu_name, submenu_display_name, emc_param, edc_param, category_order, episode_order, submenu_order) VALUES
 (2001, 'Physical Files', 'Physical Files', NULL, NULL, NULL, NULL, 1, 2, 0),
 (2002, 'Registration Form', 'Registration', NULL, NULL, '&MenuId=PR02', NULL, 2, 1, 0),
 (2003, 'Consultation Record', 'Consultation Record', 'Treatment Summary', 'Treatment Summary', '&MenuId=PR03', NULL, 3, 9, 1),
 (2004, 'Consultation Record', 'Consultation Record', 'Nurses Assessment Summary', 'Nurses Assessment Summary', NULL, NULL, 3, 9, 2),
 (2005, 'Consultation Record', 'Consultation Record', 'Lab Results', 'Lab Results', NULL, NULL, 3, 9, 3),
 (2006, 'OP History Record', 'OP History Record', NULL, NULL, NULL, NULL, 4, 10, 0),
 (2007, 'Nurses Assessment Summary', 'Nurses Assessment Summary', NULL, NULL, NULL, NULL, 5, 13, 0),
 (2008, 'Forms', 'Forms', NULL, NULL, NULL, NULL, 6, 17, 0),
 (2010, 'Admission Record', 'Admission Record', 'Progress Notes: Nurses', 'Progress Notes: Nurses', NULL, '&AccessTS=Y', 7, 4, 1),
 (2011, 'Admission Record', 'Admission Record', 'Medication Sheet', 'Medication Sheet', NULL, NULL, 7, 4, 2),
 (2012, 'Admission Record', 'Admission Record', 'Infusion Transfusion Form', 'Infusion Transfusion Form', NULL, NULL, 7, 4, 3),
 (2013, 'Admission Record', 'Admission Record', 'History Examination & Treatment Plan', 'History, Examination & Treatment Plan', NULL, NULL, 7, 4, 4),
 (2014, 'Admission Record', 'Admission Record', 'Progress notes: Doctors', 'Progress Notes: Doctors', NULL, NULL, 7, 4, 5),
 (2015, 'Admission Record', 'Admission Record', 'Checklist', 'Checklist', NULL, NULL, 7, 4, 6),
 (2016, 'Admission Record', 'Admission Record', 'Doctors Orders', 'Doctors Orders', NULL, NULL, 7, 4, 7),
 (2017, 'Admission Record', 'Admission Record', 'Vital Signs', 'Vital Signs', NULL, NULL, 7, 4, 8),
 (2018, 'Admission Record', 'Admission Record', 'TPR', 'TPR Chart', NULL, NULL, 7, 4, 9),
 (2019, 'Admission Record', 'Admission Record', 'Pre-Cath Invgst', 'Pre-Cath Investigations', NULL, NULL, 7, 4, 10),
 (2020, 'Admission Record', 'Admission Record', 'Initial Assessment', 'Initial Assessment', NULL, NULL, 7, 4, 11),
 (2021, 'Admission Record', 'Admission Record', 'Pain Assessment', 'Pain Assessment', NULL, NULL, 7, 4, 12),
 (2022, 'Admission Record', 'Admission Record', 'Blood Sugar Chart', 'Blood Sugar Chart', NULL, NULL, 7, 4, 13),
 (2023, 'Admission Record', 'Admission Record', 'Braden Risk Assessment', 'Braden Risk Assessment', NULL, NULL, 7, 4, 14),
 (2024, 'Admission Record', 'Admission Record', 'Operation Notes', 'Operation Notes', NULL, NULL, 7, 4, 15),
 (2025, 'Admission Record', 'Admission Record', 'Patient Referrel', 'Patient Referral', NULL, NULL, 7, 4, 16),
 (2026, 'Admission Record', 'Admission Record', 'Intake Outtake Preview', 'Intake Output Chart', NULL, NULL, 7, 4, 17),
 (2027, 'Admission Record', 'Admission Record', 'Dietary Assessment', 'Dietary Assessment', NULL, NULL, 7, 4, 18),
 (2028, 'Admission Record', 'Admission Record', 'Dynamic Forms', 'Dynamic Forms', NULL, NULL, 7, 4, 19),
 (2030, 'Discharge Summary', 'Discharge Summary', NULL, NULL, NULL, NULL, 8, 5, 0),
 (2031, 'Discharge Summary html', 'Discharge Summary (View)', NULL, NULL, NULL, NULL, 9, 6, 0),
 (2032, 'Discharge Summary New', 'Discharge Summary New', NULL, NULL, NULL, NULL, 10, 7, 0),
 (2033, 'Emergency Record', 'Emergency Record', NULL, NULL, NULL, NULL, 11, 11, 0),
 (2034, 'Operation Notes', 'Operation Notes', NULL, NULL, NULL, NULL, 12, 15, 0),
 (2035, 'ER Assessment', 'ER Assessment', NULL, NULL, NULL, NULL, 13, 12, 0),
 (2036, 'Investigation Results', 'Investigation Results', NULL, NULL, NULL, NULL, 14, 3, 0),
 (2037, 'Immunization History', 'Immunization History', NULL, NULL, NULL, NULL, 15, 18, 0),
 (2038, 'Admission History', 'Admission History', NULL, NULL, NULL, NULL, 16, 8, 0),
 (2039, 'Consent', 'Consent', NULL, NULL, NULL, NULL, 17, 16, 0),
 (2040, 'Doctors Order OP', 'Doctors Order OP', NULL, NULL, NULL, NULL, 18, 14, 0),
 (2041, 'Diabetic Passport', 'Diabetic Passport', NULL, NULL, NULL, NULL, 19, 19, 0);
INSERT INTO user_menu (usercode, menu_id) SELECT 'U1', menu_id FROM emr_menu;

-- D21's treatment summaries are restricted.
INSERT INTO doctor (do_code, salutation, doc_name, doc_qualification, doc_phone, dept_code, speciality, restricted_ts)
VALUES ('D21', 'Dr.', 'Suresh Pillai', 'MBBS, MD (Psych)', '0484 2200121', 'GM', 'Psychiatrist', 'Y');

-- PT2001 and its older number PT2002, merged into one record.
INSERT INTO patient (pt_no, ptc_ptname, ptc_sex, ptd_dob, ptd_date, ptc_mobile, ptc_loadd1, ptc_nationality)
VALUES ('PT2001', 'Meera Nair', 'F', '1968-04-12', current_date - 800, '9847012001', '7 Lake View, Kochi', 'INDIAN'),
       ('PT2002', 'Meera Nair', 'F', '1968-04-12', current_date - 1500, '9847012001', '7 Lake View, Kochi', 'INDIAN');
INSERT INTO patient_relation (pt_no, ptc_subptno) VALUES ('PT2001', 'PT2001'), ('PT2001', 'PT2002');

-- Visits: a routine one, one with the restricted doctor, an emergency one, and one under PT2002.
INSERT INTO op_visit (opn_key, pt_no, vsc_slno, do_code, vsd_date, mh_code, emergency, opc_disposal, complaints, diagnosis) VALUES
 (2001, 'PT2001', 1, 'D1', current_date - 30 + time '10:00', 'MH1', 'N', NULL, 'Fever, cough', 'Bronchitis'),
 (2002, 'PT2001', 2, 'D21', current_date - 20 + time '11:30', 'MH1', 'N', NULL, 'Poor sleep', 'Insomnia'),
 (2003, 'PT2001', 3, 'D2', current_date - 5 + time '22:15', 'MH1', 'Y', 'Discharged home', 'Chest pain', 'Gastritis'),
 (2004, 'PT2002', 1, 'D2', current_date - 400 + time '09:00', 'MH1', 'N', NULL, 'Palpitations', 'Sinus tachycardia');

INSERT INTO admission (ip_no, pt_no, do_code, admission_date) VALUES ('IP2001', 'PT2001', 'D1', current_date - 60 + time '08:00');

-- Two nurses assessments on the first visit's day, one on the emergency visit; an admission
-- history taken at the first visit; an ER assessment of the emergency visit.
INSERT INTO clinical_entry (pt_no, opip, vsc_slno, opn_key, entry_type, ent_date, do_code, user_name) VALUES
 ('PT2001', 'OP', 1, 2001, 'Nurses Assessment', current_date - 30 + time '09:00', 'D1', 'NURSE ANU'),
 ('PT2001', 'OP', 1, 2001, 'Nurses Assessment', current_date - 30 + time '14:00', 'D1', 'NURSE ANU'),
 ('PT2001', 'OP', 3, 2003, 'Nurses Assessment', current_date - 5 + time '22:30', 'D2', 'NURSE BINU'),
 ('PT2001', 'OP', 1, 2001, 'Admission History', current_date - 30 + time '10:20', 'D1', 'ASHA MENON'),
 ('PT2001', 'OP', 3, 2003, 'ER Assessment', current_date - 5 + time '22:20', 'D2', 'RAVI KUMAR');

INSERT INTO lab_result (pt_no, bill_no, do_code, test_name, result, unit, normal_range, result_date, user_name) VALUES
 ('PT2001', 'B2001', 'D1', 'Haemoglobin', '11.2', 'g/dL', '12 - 15', current_date - 30 + time '13:00', 'LAB'),
 ('PT2001', 'B2003', 'D1', 'Troponin I', '0.01', 'ng/mL', '< 0.04', current_date - 5 + time '23:00', 'LAB');
INSERT INTO radiology_result (pt_no, bill_no, do_code, study_name, report, result_date, user_name)
VALUES ('PT2001', 'B2001', 'D1', 'Chest X-ray PA', 'No active lung lesion.', current_date - 30 + time '12:00', 'RAD');

-- Checklists: a single-entry one with one saved entry and a multi-entry one with two.
INSERT INTO checklist (ck_code, cks_name, ckc_singleentry) VALUES ('CK21', 'FALL RISK CHECKLIST', 'Y'), ('CK22', 'BLOOD TRANSFUSION CHECK', 'N');
INSERT INTO checklist_entry (ck_code, pt_no, vsc_slno, do_code, icd_entdate) VALUES
 ('CK21', 'PT2001', 1, 'D1', current_date - 30 + time '10:30'),
 ('CK22', 'PT2001', 1, 'D1', current_date - 30 + time '10:40'),
 ('CK22', 'PT2001', 3, 'D1', current_date - 5 + time '22:40');

-- Dynamic pages: DP21 with a full tree, DP22 whose tree has no PageStartFor_ row, DP23 with no tree.
INSERT INTO dynamic_page (edn_type, edc_repkey) VALUES ('DP21', 'Wound Assessment'), ('DP22', 'Diet Plan'), ('DP23', 'Pain Score');
INSERT INTO dynamic_page_tree (edn_type, edc_slno, edc_desc, edc_controldata) VALUES
 ('DP21', 1, 'PageStartFor_DP21', 'WoundCare'), ('DP21', 2, 'Wound site', 'text'), ('DP22', 1, 'Meal plan', 'text');
INSERT INTO dynamic_page_data (edn_type, pt_no, hocode, opip, vsc_slno, do_code, dfd_date, usc_name) VALUES
 ('DP21', 'PT2001', 'H1', 'OP', 1, 'D1', current_date - 30 + time '11:00', 'ASHA MENON'),
 ('DP21', 'PT2001', 'H1', 'OP', 2, 'D21', current_date - 20 + time '12:00', 'SURESH PILLAI'),
 ('DP22', 'PT2001', 'H1', 'OP', 3, 'D1', current_date - 5 + time '23:10', 'ASHA MENON'),
 ('DP23', 'PT2001', 'H1', 'OP', 3, 'D1', current_date - 5 + time '23:20', 'ASHA MENON');

INSERT INTO operation_note (pt_no, opip, do_code, operation_name, ot_date, onc_entryfrom)
VALUES ('PT2001', 'OP', 'D1', 'Excision of sebaceous cyst', current_date - 15 + time '15:00', 'OP');

INSERT INTO immunization (pt_no, vaccine, given_date, do_code) VALUES
 ('PT2001', 'Tetanus toxoid', current_date - 30 + time '10:50', 'D1'), ('PT2001', 'Influenza', current_date - 20 + time '12:10', 'D21');

INSERT INTO consent (pt_no, consentcode, selection_type, vsc_slno, do_code, surgery_date)
VALUES ('PT2001', 'CN21', 'Surgery', 1, 'D1', current_date - 15 + time '14:00');

INSERT INTO investigation_order (pt_no, opn_key, test_name) VALUES
 ('PT2001', 2001, 'Haemoglobin'), ('PT2001', 2001, 'Chest X-ray PA'), ('PT2001', 2003, 'Troponin I');

INSERT INTO diabetic_passport_setting (fld_name, fld_label, sort_order) VALUES
 ('HBA1C', 'HbA1c', 1), ('FBS', 'Fasting blood sugar', 2), ('EYE', 'Eye examination', 3);
