-- The print part's tables: a consultation's prescription, and the doctors of each unit.

CREATE TABLE prescription (
    slno       serial PRIMARY KEY,
    opn_key    integer NOT NULL,
    medicine   text NOT NULL,
    dose       text,
    frequency  text,
    duration   text,
    remarks    text
);

-- A unit headed by main_do_code: one row for each of its doctors (the head too), with his designation.
CREATE TABLE dept_doctor (
    main_do_code  text NOT NULL,
    do_code       text NOT NULL,
    dtc_desc      text
);
