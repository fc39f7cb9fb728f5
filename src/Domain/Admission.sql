-- The admission record's own tables: doctors' progress notes, pre-catheterisation investigations,
-- referrals, transfers, cross visits and discharge summaries.
-- An admission's other entries are clinical_entry rows (Schema.sql, opip 'IP', ip_no set) whose
-- entry_type is one of: 'Progress Notes: Nurses', 'Medication Sheet', 'Infusion Transfusion Form',
-- 'History Examination & Treatment Plan', 'Doctors Orders' (medication orders), 'Investigation Order',
-- 'Vital Signs', 'Initial Assessment', 'Pain Assessment', 'Blood Sugar Chart',
-- 'Braden Risk Assessment', 'Intake Output', 'NPO', 'Stop Diet'.

-- A doctor's progress note in an admission (Progress notes: Doctors).
CREATE TABLE ip_consult (
    opn_key          integer PRIMARY KEY,
    ip_no            text NOT NULL,
    pt_no            text NOT NULL,
    do_code          text NOT NULL,
    vsd_date         timestamp NOT NULL,
    transferconsult  char(1) NOT NULL DEFAULT 'N',   -- Y: by a doctor the patient was transferred to
    crossconsult     char(1) NOT NULL DEFAULT 'N',   -- Y: by a doctor the patient was referred to
    notes            text,
    user_name        text
);

-- A pre-catheterisation investigation record of an admission (Pre-Cath Invgst).
CREATE TABLE pre_cath_invgst (
    slno            integer PRIMARY KEY,
    pt_no           text NOT NULL,
    ip_no           text NOT NULL,
    do_code         text,
    entry_date      timestamp NOT NULL,
    procedure_name  text,
    remarks         text,
    user_name       text
);

-- A referral of the patient to another doctor, from an OP visit or an admission.
CREATE TABLE referral (
    req_slno      integer PRIMARY KEY,
    pt_no         text NOT NULL,
    opip          char(2) NOT NULL,          -- OP or IP
    ip_no         text,
    vsc_slno      integer,
    from_do_code  text NOT NULL,
    to_do_code    text NOT NULL,
    ref_type      text NOT NULL,             -- e.g. 'Opinion', 'Shared care'
    ref_date      timestamp NOT NULL,
    reason        text,
    user_name     text
);

-- An admitted patient's transfer to another doctor's care.
CREATE TABLE ip_transfer (
    tr_slno       integer PRIMARY KEY,
    ip_no         text NOT NULL,
    pt_no         text NOT NULL,
    from_do_code  text NOT NULL,
    to_do_code    text NOT NULL,
    trd_date      timestamp NOT NULL
);

-- A cross visit: another doctor sees an admitted patient.
CREATE TABLE cross_visit (
    cv_slno   integer PRIMARY KEY,
    ip_no     text NOT NULL,
    pt_no     text NOT NULL,
    do_code   text NOT NULL,
    cvd_date  timestamp NOT NULL
);

-- A discharge summary, by the admitting doctor or by the doctor of a transfer (tr_slno) or of a
-- cross visit (cv_slno).
CREATE TABLE discharge_summary (
    ds_slno    integer PRIMARY KEY,
    ip_no      text NOT NULL,
    pt_no      text NOT NULL,
    do_code    text NOT NULL,
    ds_date    timestamp NOT NULL,
    tr_slno    integer,
    cv_slno    integer,
    diagnosis  text,
    user_name  text
);
