-- The tables Check-In Monitor reads, in their plainest form. The host owns the database; this
-- creates one for a try or a test: psql -d checkins -f src/Schema.sql

-- One row: the schema version (the program needs one above 10.2.4611) and the help page's address.
CREATE TABLE app_info (
    version text NOT NULL,
    help_url text NOT NULL
);
INSERT INTO app_info VALUES ('10.2.4612', 'https://help.example.com/check-in-monitor');

CREATE TABLE person (
    id serial PRIMARY KEY,
    full_name text NOT NULL,
    photo bytea
);

CREATE TABLE work_area (
    id serial PRIMARY KEY,
    name text NOT NULL
);

-- check_in_type: 0 in, 1 out. check_in_source: 0 on one's own, 1 a child checked in by someone else.
-- The moment is check_in_minutes after the start of check_in_date.
CREATE TABLE check_in (
    id serial PRIMARY KEY,
    school_id integer NOT NULL,
    person_id integer NOT NULL REFERENCES person,
    checked_in_by_id integer REFERENCES person,
    work_area_id integer REFERENCES work_area,
    check_in_date date NOT NULL DEFAULT CURRENT_DATE,
    check_in_minutes integer NOT NULL,
    check_in_type integer NOT NULL DEFAULT 0,
    check_in_source integer NOT NULL DEFAULT 0
);

-- The check-ins each user has dismissed from the list.
CREATE TABLE dismissed_check_in (
    check_in_id integer NOT NULL REFERENCES check_in,
    user_id integer NOT NULL,
    PRIMARY KEY (check_in_id, user_id)
);
