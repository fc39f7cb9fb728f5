-- Sample hospital data (a stand-in for the production database): the hospital, its settings,
-- departments, the doctors and users that every part's sample data shares.
INSERT INTO hospital VALUES ('H1', 'City General Hospital', '12 Harbour Road', 'Kochi 682001', '0484 2200100', '0484 2200101', 'info@citygeneral.example');
INSERT INTO hospital_settings VALUES ('../Documents', '0484 2200199', 'Care beyond cure');
INSERT INTO department VALUES ('GM', 'GENERAL MEDICINE'), ('CA', 'CARDIOLOGY');
INSERT INTO doctor (do_code, salutation, doc_name, doc_qualification, doc_phone, dept_code, speciality)
VALUES ('D1', 'Dr.', 'Asha Menon', 'MBBS, MD', '0484 2200111', 'GM', 'Physician'),
       ('D2', 'Dr.', 'Ravi Kumar', 'MBBS, DM', '0484 2200112', 'CA', 'Cardiologist');
-- U1 is the user the sign-in stand-in signs in when none is named.
INSERT INTO users VALUES ('U1', 'ASHA MENON', 'H1', 'D1'),
                         ('U2', 'RAVI KUMAR', 'H1', 'D2');
