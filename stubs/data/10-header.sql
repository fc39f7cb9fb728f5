-- Sample data (a stand-in for the production database) for the patient header: patients PT1001..,
-- their allergies, users' print rights and the doctors' fixed panels.
-- PT1001 is the full patient; the others take the header's other branches (sex code, zero age parts,
-- missing address parts, no remarks / occupation / photo / allergies, patient type).
INSERT INTO patient (pt_no, ptc_ptname, ptc_sex, ptd_dob, ptd_date, ptc_mobile, ptc_lophone, ptc_email,
    ptc_insurancecompany, ptc_loadd1, ptc_loadd2, ptc_loadd3, ptc_loadd4, ptc_lopin, ptalertremarks, occupation,
    patientphoto, ptc_pttype, sourceofinformation, ptc_nationality, ptc_civilcardno, religion, region,
    marritalstatus, nextofkin, kinrelation)
VALUES ('PT1001', 'LAKSHMI NAIR', 'F', current_date - interval '34 years 2 months 5 days', now() - interval '3 years',
        '9847012345', '0484 2301234', 'lakshmi.nair@example.com', 'Star Health', '12 MAIN STREET', 'KADAVANTHRA',
        'ERNAKULAM', 'KERALA', '682020', 'ALLERGIC TO PENICILLIN, DIABETIC', 'SCHOOL TEACHER', 'PT1001.png', 'VI',
        'Self', 'Indian', 'A1234567', 'Hindu', 'South', 'Married', 'Suresh Nair', 'Husband'),
       ('PT1002', 'JOHN MATHEW', 'M', current_date - interval '40 years', now() - interval '1 year',
        '9847054321', NULL, NULL, NULL, NULL, 'MG ROAD', NULL, 'KERALA', '682011', NULL, NULL,
        NULL, 'VV', NULL, 'Indian', NULL, NULL, NULL, NULL, NULL, NULL),
       ('PT1003', 'ANU RAJ', 'T', current_date - 12, now(), NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL,
        NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
       ('PT1004', 'SAM PETER', 'O', NULL, now(), NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL,
        NULL, NULL, NULL, 'GN', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
       ('PT1005', 'BABY OF MARY', NULL, current_date - interval '8 years', now(), NULL, NULL, NULL, NULL, NULL, NULL,
        NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
       ('PT1006', 'GEORGE THOMAS', 'M', current_date - interval '52 years', now(), '9847099999', NULL, NULL, NULL,
        'RIVER VIEW', NULL, NULL, NULL, NULL, NULL, 'FARMER', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);

INSERT INTO allergies (pt_no, allergy_type, genericname, medicineitem, algytype, otherallergy)
VALUES ('PT1001', 'D', 'AMOXICILLIN', 'MOXIKIND 500', NULL, NULL),
       ('PT1001', 'D', 'ASPIRIN', NULL, NULL, NULL),
       ('PT1001', 'X', NULL, NULL, 'FOOD', 'PEANUTS'),
       ('PT1002', 'X', NULL, NULL, 'ENVIRONMENT', 'DUST MITES');

-- Doctors D11 and D12, signed in as U11 and U12, for the other fixed-panel settings.
INSERT INTO doctor (do_code, salutation, doc_name, doc_qualification, dept_code, speciality)
VALUES ('D11', 'Dr.', 'Meera Das', 'MBBS', 'GM', 'Physician'),
       ('D12', 'Dr.', 'Arun Pillai', 'MBBS', 'GM', 'Physician');
INSERT INTO users VALUES ('U11', 'MEERA DAS', 'H1', 'D11'), ('U12', 'ARUN PILLAI', 'H1', 'D12');
INSERT INTO doctor_settings (do_code, fixed_consult_panel, default_doc_label)
VALUES ('D1', 1, 'Consultant'), ('D2', 2, NULL), ('D11', 3, NULL), ('D12', 0, NULL);

-- U1 may print the record; the other users may not.
INSERT INTO user_menu_right VALUES ('H1', 'U1', 'WE', 'S', 'PATRECPRINTRIGHT');
