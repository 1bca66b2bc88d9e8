-- The crossmatch page's tables, with sample rows.
CREATE TABLE blood_component (
    bc_code varchar(10) PRIMARY KEY,
    bc_name varchar(60) NOT NULL,
    bcn_defaultbloodvolume integer NOT NULL,
    bcn_exptype varchar(10) NOT NULL,
    bcn_explimit integer NOT NULL
);
CREATE TABLE patient (
    pt_no varchar(20) PRIMARY KEY,
    salutation varchar(10) NOT NULL,
    firstname varchar(60) NOT NULL,
    ptc_sex varchar(1) NOT NULL,
    dob date NOT NULL,
    address varchar(200) NOT NULL,
    ho_code varchar(10) NOT NULL
);
CREATE TABLE blood_request (
    br_code varchar(20) PRIMARY KEY,
    pt_no varchar(20) NOT NULL REFERENCES patient,
    ho_code varchar(10) NOT NULL,
    bloodgroup varchar(10) NOT NULL,
    pending boolean NOT NULL DEFAULT true
);
CREATE TABLE request_component (
    br_code varchar(20) REFERENCES blood_request,
    bc_code varchar(10) REFERENCES blood_component,
    PRIMARY KEY (br_code, bc_code)
);
CREATE TABLE bag_stock (
    bag_no varchar(20) PRIMARY KEY,
    bc_code varchar(10) NOT NULL REFERENCES blood_component,
    bloodgroup varchar(10) NOT NULL,
    expiry date NOT NULL
);
CREATE TABLE crossmatch_marking (
    slno serial PRIMARY KEY,
    br_code varchar(20) NOT NULL REFERENCES blood_request,
    bag_no varchar(20) NOT NULL REFERENCES bag_stock,
    pt_no varchar(20) NOT NULL REFERENCES patient,
    user_code varchar(20) NOT NULL,
    ho_code varchar(10) NOT NULL,
    marked_on timestamp NOT NULL DEFAULT now(),
    cancelled boolean NOT NULL DEFAULT false
);

INSERT INTO blood_component VALUES
    ('PRBC', 'Packed Red Cells', 350, 'Days', 42),
    ('FFP', 'Fresh Frozen Plasma', 200, 'Days', 365);
INSERT INTO patient VALUES
    ('P1001', 'Mr.', 'Arun Kumar', 'M', '1980-04-12', '12 Lake Road, Kochi', 'H1'),
    ('P1002', 'Mrs.', 'Lakshmi Nair', 'F', '1992-09-30', '4 Hill View, Temple Rd & Market Jn, Kochi', 'H1'),
    ('P2001', 'Mr.', 'Joseph Mathew', 'M', '1975-01-20', '8 Beach Road, Alappuzha', 'H2');
INSERT INTO blood_request VALUES
    ('BR001', 'P1001', 'H1', 'O+', true),
    ('BR002', 'P1002', 'H1', 'A+', true),
    ('BR003', 'P2001', 'H2', 'B+', false);
INSERT INTO request_component VALUES
    ('BR001', 'PRBC'), ('BR001', 'FFP'), ('BR002', 'PRBC'), ('BR003', 'PRBC');
INSERT INTO bag_stock VALUES
    ('BAG101', 'PRBC', 'O+', current_date + 30),
    ('BAG102', 'PRBC', 'O+', current_date + 30),
    ('BAG103', 'FFP', 'O+', current_date + 300),
    ('BAG201', 'PRBC', 'A+', current_date + 30),
    ('BAG202', 'PRBC', 'A+', current_date + 30);
INSERT INTO crossmatch_marking (br_code, bag_no, pt_no, user_code, ho_code) VALUES ('BR002', 'BAG202', 'P1002', 'U001', 'H1');
