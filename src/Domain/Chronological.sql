-- Surgery bookings (the theatre's schedule), listed in the chronological menu as Surgery Schedule.
CREATE TABLE surgery_schedule (
    tb_slno       integer PRIMARY KEY,
    pt_no         text NOT NULL,
    opip          char(2) NOT NULL,      -- OP or IP
    ip_no         text,
    vsc_slno      integer,
    do_code       text,
    surgery_date  timestamp,
    ent_date      timestamp NOT NULL,    -- when the booking was saved
    user_name     text
);
