-- Stand-in for the hospital system's modules that write the audit log: sample rows dated
-- today and a few days back, relative to the day it is loaded.
INSERT INTO AUDIT_MODULE (SHT_NAME, MODL_NAME) VALUES
    ('OP', 'Out Patient'), ('IP', 'In Patient'), ('LB', 'Laboratory'), ('PH', 'Pharmacy');

INSERT INTO PATIENT_AUDIT (APD_DATE, APC_MODULE, APC_DOCNO, PT_NO, IPNO, APC_TYPE, APC_ACTION, APC_BEFORE, APC_AFTER, APC_USER) VALUES
    (CURRENT_DATE + time '08:15', 'OP', 'OPB/1001', 'HO00000123', '',           'Bill',         'M', 'Amount 500',      'Amount 450',      'asha'),
    (CURRENT_DATE + time '09:40', 'LB', 'LAB/2001', 'HO00000123', '',           'Lab Order',    'C', 'CBC, LFT',        '',                'ravi'),
    (CURRENT_DATE + time '11:05', 'IP', 'ADM/3001', 'HO00000456', 'HO00000077', 'Admission',    'M', 'Ward 3, Bed 12',  'Ward 4, Bed 2',   'asha'),
    (CURRENT_DATE + time '14:30', 'PH', 'PHS/4001', 'HO00000789', 'HO00000078', 'Drug Issue',   'C', 'Paracetamol x10', '',                'meena'),
    (CURRENT_DATE - 2 + time '10:00', 'OP', 'OPB/0990', 'HO00000456', '',       'Registration', 'M', 'Phone 98400',     'Phone 98411',     'ravi'),
    (CURRENT_DATE - 5 + time '16:20', 'IP', 'ADM/2950', 'HO00000789', 'HO00000070', 'Discharge', 'C', 'Discharged',     '',                'meena');
