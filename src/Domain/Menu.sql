-- The patient record menu's own tables: the EMR menu and users' rights to it, checklists, dynamic
-- pages, operation notes, immunizations, consents, investigation orders and the diabetic passport.

-- One row per menu and submenu (submenu_name NULL for a menu without submenus).
CREATE TABLE emr_menu (
    menu_id               integer PRIMARY KEY,
    menu_name             text NOT NULL,
    menu_display_name     text NOT NULL,
    submenu_name          text,
    submenu_display_name  text,
    emc_param             text,              -- NULL or not empty
    edc_param             text,
    category_order        integer NOT NULL,
    episode_order         integer NOT NULL,
    submenu_order         integer NOT NULL DEFAULT 0
);

-- The menu rows each user may see.
CREATE TABLE user_menu (
    usercode  text NOT NULL,
    menu_id   integer NOT NULL
);

CREATE TABLE checklist (
    ck_code          text PRIMARY KEY,
    cks_name         text NOT NULL,
    ckc_singleentry  char(1) NOT NULL DEFAULT 'N'
);

-- A saved entry of a checklist, for an OP visit (ip_no NULL) or an admission.
CREATE TABLE checklist_entry (
    icn_slno     serial PRIMARY KEY,
    ck_code      text NOT NULL,
    pt_no        text NOT NULL,
    ip_no        text,
    vsc_slno     integer,
    do_code      text,
    icd_entdate  timestamp NOT NULL
);

-- A dynamic page type and the nodes of its tree.
CREATE TABLE dynamic_page (
    edn_type    text PRIMARY KEY,
    edc_repkey  text NOT NULL,               -- the page's name
    page_group  text NOT NULL DEFAULT 'AllOther'
);

CREATE TABLE dynamic_page_tree (
    edn_type         text NOT NULL,
    edc_slno         integer NOT NULL,
    edc_desc         text NOT NULL,
    edc_controldata  text
);

-- A saved dynamic page, for an OP visit (ip_no NULL) or an admission.
CREATE TABLE dynamic_page_data (
    dfc_slno  serial PRIMARY KEY,
    edn_type  text NOT NULL,
    pt_no     text NOT NULL,
    hocode    text NOT NULL,
    opip      char(2) NOT NULL,               -- OP or IP
    ip_no     text,
    vsc_slno  integer,
    do_code   text,
    dfd_date  timestamp NOT NULL,
    usc_name  text
);

CREATE TABLE operation_note (
    otnote_code     serial PRIMARY KEY,
    pt_no           text NOT NULL,
    opip            char(2) NOT NULL,         -- OP or IP
    ip_no           text,
    do_code         text,
    operation_name  text,
    ot_date         timestamp NOT NULL,
    onc_entryfrom   text
);

CREATE TABLE immunization (
    slno        serial PRIMARY KEY,
    pt_no       text NOT NULL,
    vaccine     text NOT NULL,
    given_date  timestamp NOT NULL,
    do_code     text
);

CREATE TABLE consent (
    slno            serial PRIMARY KEY,
    pt_no           text NOT NULL,
    consentcode     text NOT NULL,
    selection_type  text,
    vsc_slno        integer,
    do_code         text,
    surgery_date    timestamp NOT NULL
);

-- Investigations ordered at an OP consultation.
CREATE TABLE investigation_order (
    slno       serial PRIMARY KEY,
    pt_no      text NOT NULL,
    opn_key    integer NOT NULL,
    test_name  text NOT NULL
);

CREATE TABLE diabetic_passport_setting (
    fld_name    text PRIMARY KEY,
    fld_label   text NOT NULL,
    sort_order  integer NOT NULL
);
