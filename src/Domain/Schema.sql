-- The hospital database's core tables (PostgreSQL), shared by the page's parts.
-- Each part's own tables are in the other .sql files of this folder, loaded after this one.

CREATE TABLE hospital (
    hocode       text PRIMARY KEY,
    ho_name      text NOT NULL,
    ho_address1  text,
    ho_address2  text,
    ho_phone     text,
    ho_fax       text,
    ho_email     text
);

-- One row: the settings of the whole site.
CREATE TABLE hospital_settings (
    web_image_path          text,
    emergency_phone_number  text,
    hospital_slogan         text
);

CREATE TABLE department (
    dept_code  text PRIMARY KEY,
    dept_name  text NOT NULL
);

CREATE TABLE doctor (
    do_code           text PRIMARY KEY,
    salutation        text,
    doc_name          text NOT NULL,
    doc_qualification text,
    doc_phone         text,
    dept_code         text,
    speciality        text,
    restricted_ts     char(1) NOT NULL DEFAULT 'N',   -- Y: the doctor's treatment summaries are restricted
    signature         bytea
);

CREATE TABLE doctor_settings (
    do_code                        text PRIMARY KEY,
    fixed_consult_panel            integer NOT NULL DEFAULT 0,
    hide_treatment_summ_hosp_head  char(1) NOT NULL DEFAULT 'N',
    hide_treatment_summ_dr_head    char(1) NOT NULL DEFAULT 'N',
    dr_consult_type                text,
    default_doc_label              text
);

CREATE TABLE users (
    usercode  text PRIMARY KEY,
    username  text NOT NULL,
    hocode    text NOT NULL,
    docode    text
);

CREATE TABLE patient (
    pt_no                 text PRIMARY KEY,
    ptc_ptname            text NOT NULL,
    ptc_sex               char(1),
    ptd_dob               date,
    ptd_date              timestamp,          -- registration date
    ptc_mobile            text,
    ptc_lophone           text,
    ptc_email             text,
    ptc_insurancecompany  text,
    ptc_loadd1            text,
    ptc_loadd2            text,
    ptc_loadd3            text,
    ptc_loadd4            text,
    ptc_lopin             text,
    ptalertremarks        text,
    occupation            text,
    patientphoto          text,
    ptc_pttype            text,
    sourceofinformation   text,
    ptc_nationality       text,
    ptc_civilcardno       text,
    religion              text,
    region                text,
    marritalstatus        text,
    nextofkin             text,
    kinrelation           text
);

-- Patient numbers merged into one record: each row names a number (ptc_subptno) that belongs
-- to pt_no's record, pt_no itself included.
CREATE TABLE patient_relation (
    pt_no        text NOT NULL,
    ptc_subptno  text NOT NULL,
    active       char(1) NOT NULL DEFAULT 'Y'
);

-- An OP visit and its consultation.
CREATE TABLE op_visit (
    opn_key             integer PRIMARY KEY,
    pt_no               text NOT NULL,
    vsc_slno            integer NOT NULL,      -- the visit's serial number
    do_code             text NOT NULL,
    vsd_date            timestamp NOT NULL,    -- the visit's date and time
    mh_code             text,
    emergency           char(1) NOT NULL DEFAULT 'N',
    opc_disposal        text,
    mlc                 char(1) NOT NULL DEFAULT 'N',
    complaints          text,
    diagnosis           text,
    notes               text,
    medication_history  text
);

CREATE TABLE admission (
    ip_no           text PRIMARY KEY,
    pt_no           text NOT NULL,
    do_code         text NOT NULL,
    admission_date  timestamp NOT NULL,
    discharge_date  timestamp
);

-- A saved entry of one kind of record (entry_type: 'Vital Signs', 'Progress Notes: Nurses',
-- 'Medication Sheet', ...), for an OP visit (vsc_slno) or an admission (ip_no).
CREATE TABLE clinical_entry (
    slno        serial PRIMARY KEY,
    pt_no       text NOT NULL,
    opip        char(2) NOT NULL,          -- OP or IP
    ip_no       text,
    vsc_slno    integer,
    opn_key     integer,
    entry_type  text NOT NULL,
    ent_date    timestamp NOT NULL,
    do_code     text,
    user_name   text
);

CREATE TABLE lab_result (
    slno          serial PRIMARY KEY,
    pt_no         text NOT NULL,
    bill_no       text,
    do_code       text,
    test_name     text NOT NULL,
    result        text,
    unit          text,
    normal_range  text,
    result_date   timestamp NOT NULL,
    user_name     text
);

CREATE TABLE radiology_result (
    slno          serial PRIMARY KEY,
    pt_no         text NOT NULL,
    bill_no       text,
    do_code       text,
    study_name    text NOT NULL,
    report        text,
    result_date   timestamp NOT NULL,
    user_name     text
);
