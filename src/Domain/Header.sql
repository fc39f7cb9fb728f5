-- The patient header's own tables: allergies and the users' menu rights.

-- A patient's allergy: type D (a medicine: genericname, medicineitem) or X (other: algytype, otherallergy).
CREATE TABLE allergies (
    slno          serial PRIMARY KEY,
    pt_no         text NOT NULL,
    allergy_type  char(1) NOT NULL,
    genericname   text,
    medicineitem  text,
    algytype      text,
    otherallergy  text
);

-- A right a user holds in a module: a menu or a right such as PATRECPRINTRIGHT.
CREATE TABLE user_menu_right (
    hocode          text NOT NULL,
    usercode        text NOT NULL,
    module          text NOT NULL,
    menu_type       text NOT NULL,
    cmenu_uniqueid  text NOT NULL
);
