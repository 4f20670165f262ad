-- Tables of the blood stock situation page, loaded when the site's database is first created.
CREATE TABLE hospital (
    hocode       text PRIMARY KEY,
    hospitalname text NOT NULL,
    address      text NOT NULL DEFAULT ''
);

CREATE TABLE userprofile (
    usercode text PRIMARY KEY,
    username text NOT NULL,
    hocode   text NOT NULL REFERENCES hospital
);

-- Display order follows bgc_code.
CREATE TABLE bloodgroup (
    bgc_code  integer PRIMARY KEY,
    bgc_alias text NOT NULL UNIQUE
);

INSERT INTO bloodgroup VALUES (1, 'A+'), (2, 'A-'), (3, 'B+'), (4, 'B-'), (5, 'AB+'), (6, 'AB-'), (7, 'O+'), (8, 'O-');

-- One row per component of a bag.
CREATE TABLE bloodstock (
    bagno         text NOT NULL,
    hocode        text NOT NULL REFERENCES hospital,
    bgc_code      integer NOT NULL REFERENCES bloodgroup,
    componentname text NOT NULL,
    bleeddate     date NOT NULL,
    expirydate    date NOT NULL,
    PRIMARY KEY (bagno, componentname)
);

-- One row per cross-matched unit.
CREATE TABLE crossmatch (
    bagno    text NOT NULL,
    hocode   text NOT NULL REFERENCES hospital,
    bgc_code integer NOT NULL REFERENCES bloodgroup
);
