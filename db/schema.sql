-- Tables of the marking page, with a few rows. Loaded afresh by run.sh.
CREATE TABLE account_master (
    nacc_code integer PRIMARY KEY,
    cacc_desc varchar(100) NOT NULL
);

CREATE TABLE bill_counter (
    bc_code varchar(10) PRIMARY KEY,
    bcc_desc varchar(100) NOT NULL,
    ou_code varchar(10) NOT NULL
);

CREATE TABLE procedure_category (
    ho_code varchar(10) NOT NULL,
    pc_code varchar(10) NOT NULL,
    pc_desc varchar(100) NOT NULL,
    nacc_code integer REFERENCES account_master,
    marked_date date,
    PRIMARY KEY (ho_code, pc_code)
);

INSERT INTO account_master VALUES
    (4001, 'Laboratory Income'), (4002, 'Radiology Income'), (4003, 'Cardiology Income'),
    (4004, 'Pharmacy Sales'), (4005, 'Consultation Fees');

INSERT INTO bill_counter VALUES
    ('BC01', 'Main OP Counter', 'OU01'), ('BC02', 'Casualty Counter', 'OU01'),
    ('BC03', 'Pharmacy Counter', 'OU02'), ('BC04', 'IP Billing Counter', 'OU02');

-- HO01 has more categories than one grid page, some marked and some pending;
-- HO02 has all of its categories marked; HO03 has one of each.
INSERT INTO procedure_category VALUES
    ('HO01', 'PC01', 'Radiology X-Ray', 4002, '2026-11-02'),
    ('HO01', 'PC02', 'Cardiology ECG', 4003, '2026-11-03'),
    ('HO01', 'PC03', 'Pharmacy Drugs', NULL, NULL),
    ('HO01', 'PC04', 'Consultation', NULL, NULL),
    ('HO02', 'PC01', 'Radiology X-Ray', 4002, '2026-10-01'),
    ('HO02', 'PC02', 'Consultation', 4005, '2026-10-01'),
    ('HO03', 'PC01', 'Consultation', NULL, NULL),
    ('HO03', 'PC02', 'Pharmacy Drugs', 4004, '2026-12-01');

INSERT INTO procedure_category
    SELECT 'HO01', 'PC' || (n + 10), 'Laboratory Test ' || n, NULL, NULL FROM generate_series(1, 12) n;
