-- Schema of the dietary quick view (PostgreSQL). The start command loads it; it can be run again.

-- CSC: the service centres that book diets.
CREATE TABLE IF NOT EXISTS csc (
    csc_code varchar(10) PRIMARY KEY,
    csc_desc varchar(100) NOT NULL
);

-- DTC: the diet types that can be booked.
CREATE TABLE IF NOT EXISTS dtc (
    dtc_code varchar(10) PRIMARY KEY,
    dtc_desc varchar(100) NOT NULL
);

-- DPC: a booking's status; code 'C' is a cancelled booking.
CREATE TABLE IF NOT EXISTS dpc (
    dpc_code varchar(10) PRIMARY KEY,
    dpc_desc varchar(100) NOT NULL
);

-- DBC: the diet bookings. dbc_diettype 'V' is veg; dbc_approval and dbc_billed are 'Y' or 'N'.
CREATE TABLE IF NOT EXISTS dbc (
    dbc_id serial PRIMARY KEY,
    dbc_date date NOT NULL,
    dbc_diettype char(1) NOT NULL,
    dbc_approval char(1) NOT NULL DEFAULT 'N',
    dbc_billed char(1) NOT NULL DEFAULT 'N',
    dbc_csc_code varchar(10) NOT NULL REFERENCES csc,
    dbc_dtc_code varchar(10) NOT NULL REFERENCES dtc,
    dbc_dpc_code varchar(10) NOT NULL REFERENCES dpc
);

-- DDC: the daily diet chart, in the order of ddc_order.
CREATE TABLE IF NOT EXISTS ddc (
    ddc_order integer PRIMARY KEY,
    ddc_description varchar(200) NOT NULL
);
