-- Schema of the audit log that the page reads (OutPatientBLL).
CREATE TABLE AUDIT_MODULE (
    SHT_NAME  varchar(10) PRIMARY KEY,
    MODL_NAME varchar(100) NOT NULL
);

CREATE TABLE PATIENT_AUDIT (
    APD_DATE   timestamp NOT NULL,
    APC_MODULE varchar(10) NOT NULL REFERENCES AUDIT_MODULE,
    APC_DOCNO  varchar(30),
    PT_NO      varchar(20),
    IPNO       varchar(20),
    APC_TYPE   varchar(50),
    APC_ACTION char(1) NOT NULL,
    APC_BEFORE text,
    APC_AFTER  text,
    APC_USER   varchar(50)
);
