-- The tables the print page reads. Dates are text (e.g. 2026-12-01 10:30), amounts are DOUBLE (Mono.Data.Sqlite reads REAL as Single).
CREATE TABLE hospital (HospitalName TEXT, HospitalAddress1 TEXT, HospitalAddress2 TEXT, HospitalAddress3 TEXT,
    HospitalAddress4 TEXT, HospitalDecimal INTEGER);
CREATE TABLE currency (CURRANCY TEXT, COINNOTATION TEXT);
CREATE TABLE outlet (OU_CODE TEXT PRIMARY KEY, OU_NAME TEXT, HO_CODE TEXT);
CREATE TABLE patient (PT_NO TEXT PRIMARY KEY, PTC_PTNAME TEXT, PtAge TEXT, PTC_LOADD1 TEXT, PTC_LOADD2 TEXT,
    PTC_MOBILE TEXT, IP_No TEXT, doc_name TEXT, PAN_NO TEXT);
-- An advance receipt and its payment lines.
CREATE TABLE advance_receipt (ARSLNO TEXT PRIMARY KEY, AR_no TEXT, ARD_DATE TEXT, PT_NO TEXT, PTC_NAME TEXT, Age TEXT,
    add1 TEXT, add2 TEXT, add3 TEXT, add4 TEXT, IP_NO TEXT, IPD_DATE TEXT, DOC_NAME TEXT, DPC_DESC TEXT, BDC_NO TEXT,
    NSC_DESC TEXT, ARC_DESCRIPTION TEXT, ARN_AMOUNT DOUBLE, USC_ALIAS TEXT);
CREATE TABLE advance_payment (ARSLNO TEXT REFERENCES advance_receipt, cashtype TEXT, ARC_CHEQUNO TEXT,
    ARC_CHEQDATE TEXT, ARC_CARDNAME TEXT, total DOUBLE);
-- One row per line of a petty cash voucher; PCC_CANCEL is 'C' for a cancelled voucher.
CREATE TABLE petty_cash (PCCSLNO TEXT, PC_NO TEXT, PCD_DATE TEXT, cashtype TEXT, PCC_CANCEL TEXT,
    pcc_desc TEXT, totamt DOUBLE);
-- The final bill and the IP receipt that grants its discount.
CREATE TABLE bill (DMCSLNO TEXT PRIMARY KEY, DMN_finalPTPAYABLE DOUBLE, ADVCH DOUBLE, DMN_CREDIT DOUBLE, DMN_RECVD DOUBLE);
CREATE TABLE ip_receipt (IRCSLNO TEXT PRIMARY KEY, PT_NO TEXT, IRD_DATE TEXT, IRC_DESC TEXT, DM_NO TEXT, Billdate TEXT,
    IRN_TOTAL DOUBLE, IRN_DISCOUNT DOUBLE, USC_ALIAS TEXT);
