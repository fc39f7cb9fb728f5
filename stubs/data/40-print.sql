-- Sample data for printing OP records (a stand-in for the production database): patient PT4001 with
-- two OP consultations (4001, 4002), their doctor D41 (with a signature image) in the unit of D42 with
-- D43, the prescriptions, and lab and radiology results on the visit days.
INSERT INTO doctor (do_code, salutation, doc_name, doc_qualification, doc_phone, dept_code, speciality, signature)
VALUES ('D41', 'Dr.', 'Nisha Varma', 'MBBS, MD', '0484 2200141', 'GM', 'Physician',
        decode('iVBORw0KGgoAAAANSUhEUgAAADAAAAAQCAAAAAB1xaNtAAAAS0lEQVR42sWS0QoAIAgD7/9/2igISibMl/LNnZNYEs3ig4FZcnQBpKwcaEKhV2ALJjgWWIDUhGpuL1ENHbF2n+0Ekwy96DE+9/HxDZahba/mbheQAAAAAElFTkSuQmCC', 'base64')),
       ('D42', 'Dr.', 'Thomas Mathew', 'MBBS, MD, FRCP', '0484 2200142', 'GM', 'Physician', NULL),
       ('D43', 'Dr.', 'Anil Varghese', NULL, '0484 2200143', 'GM', 'Physician', NULL);
INSERT INTO dept_doctor VALUES ('D42', 'D42', 'Head of Unit'), ('D42', 'D41', 'Consultant'), ('D42', 'D43', 'Junior Consultant');
INSERT INTO doctor_settings (do_code, dr_consult_type, default_doc_label) VALUES ('D41', 'Consultant Physician', 'Consultant');

INSERT INTO patient (pt_no, ptc_ptname, ptc_sex, ptd_dob, ptd_date, ptc_mobile, ptc_lophone, ptc_email,
    ptc_loadd1, ptc_loadd2, ptc_loadd3, ptc_loadd4, ptc_lopin, occupation, sourceofinformation, ptc_nationality,
    ptc_civilcardno, religion, region, marritalstatus, nextofkin, kinrelation)
VALUES ('PT4001', 'PRIYA SURESH', 'F', current_date - interval '45 years 3 months', now() - interval '2 years',
        '9847040001', '0484 2404001', 'priya.suresh@example.com', '7 LAKE ROAD', 'VYTTILA', 'ERNAKULAM', 'KERALA',
        '682019', 'ACCOUNTANT', 'Self', 'Indian', 'B4001001', 'Christian', 'South', 'Married', 'Suresh Jacob', 'Husband');

INSERT INTO op_visit (opn_key, pt_no, vsc_slno, do_code, vsd_date, mlc, complaints, diagnosis, notes, medication_history) VALUES
 (4001, 'PT4001', 1, 'D41', current_date - 10 + time '09:30', 'N', 'Headache and giddiness for a week',
  'Essential hypertension', 'BP 160/100. Advised low-salt diet and review in one week.', 'Paracetamol 500 mg as needed'),
 (4002, 'PT4001', 2, 'D41', current_date - 3 + time '10:15', 'Y', 'Fall at home, bruise on the left knee',
  'Contusion of the left knee', 'No fracture on X-ray. BP 138/88 on treatment.', 'Amlodipine 5 mg once daily since the last visit');
INSERT INTO prescription (opn_key, medicine, dose, frequency, duration, remarks) VALUES
 (4001, 'Amlodipine 5 mg', '1 tablet', 'Once daily', '30 days', 'After breakfast'),
 (4002, 'Amlodipine 5 mg', '1 tablet', 'Once daily', '30 days', NULL),
 (4002, 'Diclofenac gel 1%', 'Apply thinly', 'Three times daily', '5 days', 'On the bruise');

INSERT INTO lab_result (pt_no, do_code, test_name, result, unit, normal_range, result_date) VALUES
 ('PT4001', 'D41', 'Serum Creatinine', '0.9', 'mg/dL', '0.6 - 1.1', current_date - 10 + time '11:00'),
 ('PT4001', 'D41', 'Haemoglobin', '12.8', 'g/dL', '12 - 15', current_date - 3 + time '11:00');
INSERT INTO radiology_result (pt_no, do_code, study_name, report, result_date) VALUES
 ('PT4001', 'D41', 'X-Ray Left Knee AP/Lateral', 'No fracture or dislocation. Soft tissue swelling.', current_date - 3 + time '11:30');
