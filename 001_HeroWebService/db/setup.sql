-- Setup: what the setup windows read and write beside schema.sql

-- the site's settings (Misc, ConfigDataSet 32): Misc edits the one row there is and can't start without it
INSERT INTO config (ignorebillablewait, letter1wait, letter2wait, obecwindow, noauditappointment, noauditattachment,
  noauditdomain, noauditencounter, noauditinvoice, noauditlab, noauditpatient, noauditprovider, noauditread,
  noauditreferral, noauditrx, noaudittask, noautoincchartno, norasdisconnect, deleted)
SELECT 0, 0, 0, 0, FALSE, FALSE, FALSE, FALSE, FALSE, FALSE, FALSE, FALSE, FALSE, FALSE, FALSE, FALSE, FALSE, FALSE, FALSE
  WHERE NOT EXISTS (SELECT 1 FROM config);

-- insurers (Insurer, FindInsurer; InsurerDataSet 24): the insurer with its IDs, and its name, address and phone numbers
CREATE TABLE IF NOT EXISTS "insurer" (
  insurerid serial PRIMARY KEY,
  "deleted" boolean
);
CREATE TABLE IF NOT EXISTS "insurerid" (
  insureridid serial PRIMARY KEY,
  "insurerid" integer,
  "identifier" text
);
CREATE TABLE IF NOT EXISTS "insurerassignor" (
  insurerassignorid serial PRIMARY KEY,
  "insureridid" integer,
  "universe" text
);
CREATE TABLE IF NOT EXISTS "insureridtype" (
  insureridtypeid serial PRIMARY KEY,
  "insureridid" integer
);
CREATE TABLE IF NOT EXISTS "insurersite" (
  insurersiteid serial PRIMARY KEY,
  "insureridid" integer,
  "namespace" text,
  "universe" text
);
ALTER TABLE "name" ADD IF NOT EXISTS "insurerid" integer;
ALTER TABLE "address" ADD IF NOT EXISTS "insurerid" integer;
ALTER TABLE "phoneno" ADD IF NOT EXISTS "insurerid" integer;

-- the drug master (Drug, FindDrug; DrugDataSet 22): a generic with its DINs, form, route, ingredients and the
-- providers (Role) who keep it as a favourite
ALTER TABLE "druggeneric" ADD IF NOT EXISTS "brandname" text;
ALTER TABLE "druggeneric" ADD IF NOT EXISTS "seq" text;
ALTER TABLE "druggeneric" ADD IF NOT EXISTS "deleted" boolean;
ALTER TABLE "drugdin" ADD IF NOT EXISTS "druggenericid" integer;
ALTER TABLE "drugdin" ADD IF NOT EXISTS "din" text;
CREATE TABLE IF NOT EXISTS "manufacturer" (
  manufacturerid serial PRIMARY KEY,
  "drugdinid" integer,
  "description" text
);
CREATE TABLE IF NOT EXISTS "form" (
  formid serial PRIMARY KEY,
  "druggenericid" integer,
  "codetable" text,
  "description" text
);
CREATE TABLE IF NOT EXISTS "route" (
  routeid serial PRIMARY KEY,
  "druggenericid" integer,
  "codetable" text,
  "description" text
);
ALTER TABLE "drugingredientlist" ADD IF NOT EXISTS "druggenericid" integer;
ALTER TABLE "role" ADD IF NOT EXISTS "druggenericid" integer;
ALTER TABLE "role" ADD IF NOT EXISTS "brandname" text;
-- a provider's favourites (FindDrug reads its ProviderDataSet as DrugDataSet): the master drugs with a role of the
-- provider's number, which the favourites Insert adds
CREATE OR REPLACE FUNCTION providerdrugread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT DISTINCT role.druggenericid FROM role JOIN roleid ON roleid.roleid = role.roleid
  WHERE role.druggenericid IS NOT NULL AND NOT COALESCE(role.deleted, FALSE)
    AND roleid.identifier = ANY (CAST(xpath('//RoleID/Identifier/text()', p_in) AS text[]))
$$ LANGUAGE sql STABLE;

-- procedure fees (Fee, FeeDataSet 11), colour codes (CodeComplex, CodeComplexDataSet 23) and super codes
-- (SuperCode, SuperCodeDataSet 29): each holds its own Code row
CREATE TABLE IF NOT EXISTS "fee" (
  feeid serial PRIMARY KEY,
  "amt1" numeric,
  "amt1old" numeric,
  "amt2" numeric,
  "amt2old" numeric,
  "amt3" numeric,
  "amt3old" numeric,
  "amt4" numeric,
  "amt5" numeric,
  "amt5old" numeric,
  "baseanesth" integer,
  "baseanesthold" integer,
  "baseassist" integer,
  "baseassistold" integer,
  "effectivedate" timestamp,
  "premium" numeric,
  "premiumold" numeric,
  "requireadmitted" boolean,
  "requirediagnosis" boolean,
  "requirefacility" boolean,
  "requirerefering" boolean,
  "restrictcount" integer,
  "restrictmaxdays" integer,
  "restrictmaxyears" integer,
  "restrictminyears" integer,
  "restrictperiod" integer,
  "restrictstay" integer,
  "substitute" text,
  "deleted" boolean
);
ALTER TABLE "code" ADD IF NOT EXISTS "feeid" integer;
CREATE TABLE IF NOT EXISTS "codecomplex" (
  codecomplexid serial PRIMARY KEY,
  "data1" integer,
  "data2" integer,
  "deleted" boolean
);
ALTER TABLE "code" ADD IF NOT EXISTS "codecomplexid" integer;
-- the colours of the lists (Setup›Colour): a COLOR code for each colour that the program's Color(...) calls name, white
-- (as a code that is missing gives) until the site sets it
DO $$
DECLARE v_code text[];
BEGIN
  FOREACH v_code SLICE 1 IN ARRAY ARRAY[
    ['ALERT-ACT', 'Alert'], ['ALERT-INACT', 'Alert, inactive'], ['ALLERGY-MILD', 'Allergy, mild'],
    ['ALLERGY-MOD', 'Allergy, moderate'], ['ALLERGY-SEVERE', 'Allergy, severe'], ['APPT-ACT', 'Appointment'],
    ['APPT-INACT', 'Appointment, inactive'], ['APPT-HIGH', 'Appointment, high priority'],
    ['APPTS-ARRIVED', 'Appointment, Arrived'], ['APPTS-CANCELLED', 'Appointment, Cancelled'],
    ['APPTS-CLOSED', 'Appointment, Closed'], ['APPTS-CLOSED/N.', 'Appointment, Closed/N.S.'],
    ['APPTS-COMPLETED', 'Appointment, Completed'], ['APPTS-CONFIRMED', 'Appointment, Confirmed'],
    ['APPTS-EXAMINING', 'Appointment, Examining'], ['APPTS-NO SHOW', 'Appointment, No Show'],
    ['APPTS-RESCHEDUL', 'Appointment, Reschedule'], ['APPTS-TO CONFIR', 'Appointment, To Confirm'],
    ['ATT-LOW-ACT', 'Attachment, low'], ['ATT-LOW-INACT', 'Attachment, low, inactive'],
    ['ATT-NORM-ACT', 'Attachment, normal'], ['ATT-NORM-INACT', 'Attachment, normal, inactive'],
    ['ATT-HIGH-ACT', 'Attachment, high'], ['ATT-HIGH-INACT', 'Attachment, high, inactive'],
    ['ATT-ABNOR-ACT', 'Attachment, abnormal'], ['ATT-ABNOR-INACT', 'Attachment, abnormal, inactive'],
    ['BILL-HCP', 'Bill, HCP'], ['BILL-WSIB', 'Bill, WSIB'], ['BILL-PRIVATE', 'Bill, Private'],
    ['BILL-INSURER', 'Bill, Insurer'], ['Encounter_ACT_', 'Encounter'], ['Encounter_INACT_', 'Encounter, inactive'],
    ['LAB-ABNOR-ACT', 'Lab, abnormal'], ['LAB-ABNOR-INACT', 'Lab, abnormal, inactive'],
    ['LAB-NORM-ACT', 'Lab, normal'], ['LAB-NORM-INACT', 'Lab, normal, inactive'], ['PROB-ACT', 'Problem'],
    ['PROB-INACT', 'Problem, inactive'], ['PROB-MOH-ACT', 'Problem, fee code'],
    ['PROB-MOH-INACT', 'Problem, fee code, inactive'], ['PROB-ICD9-ACT', 'Problem, ICD-9'],
    ['PROB-ICD9-INACT', 'Problem, ICD-9, inactive'], ['PROB-UDF-ACT', 'Problem, user defined'],
    ['PROB-UDF-INACT', 'Problem, user defined, inactive'], ['PROGRESS-ACT', 'Progress'],
    ['PROGRESS-INACT', 'Progress, inactive'], ['RECALL-ACT', 'Recall'], ['RECALL-INACT', 'Recall, inactive'],
    ['RECALL-OVER', 'Recall, overdue'], ['REFERRAL-ACT', 'Referral'], ['REFERRAL-INACT', 'Referral, inactive'],
    ['REQ-ACT', 'Requisition'], ['REQ-INACT', 'Requisition, inactive'], ['RISK-ACT', 'Risk'],
    ['RISK-INACT', 'Risk, inactive'], ['RX-ACT', 'Rx'], ['RX-INACT', 'Rx, inactive'], ['TASK-LOW-ACT', 'Task, low'],
    ['TASK-LOW-INACT', 'Task, low, inactive'], ['TASK-NORM-ACT', 'Task, normal'],
    ['TASK-NORM-INACT', 'Task, normal, inactive'], ['TASK-HIGH-ACT', 'Task, high'],
    ['TASK-HIGH-INACT', 'Task, high, inactive']] LOOP
    IF NOT EXISTS (SELECT 1 FROM code WHERE codetable = 'COLOR' AND code = v_code[1]) THEN
      WITH c AS (INSERT INTO codecomplex (data1, data2, deleted) VALUES (0, -1, FALSE) RETURNING codecomplexid)
      INSERT INTO code (code, codetable, description, deleted, codecomplexid) SELECT v_code[1], 'COLOR', v_code[2], FALSE, codecomplexid FROM c;
    END IF;
  END LOOP;
END $$;
CREATE TABLE IF NOT EXISTS "supercode" (
  supercodeid serial PRIMARY KEY,
  "deleted" boolean
);
CREATE TABLE IF NOT EXISTS "supercodeitem" (
  supercodeitemid serial PRIMARY KEY,
  "supercodeid" integer,
  "deleted" boolean,
  "quantity" integer,
  "sequenceno" integer,
  "tocds" boolean
);
ALTER TABLE "itemfee" ADD IF NOT EXISTS "supercodeitemid" integer;
ALTER TABLE "itemfee" ADD IF NOT EXISTS "codetable" text;
ALTER TABLE "itemsuffix" ADD IF NOT EXISTS "supercodeitemid" integer;
CREATE TABLE IF NOT EXISTS "itemdiagnosis" (
  itemdiagnosisid serial PRIMARY KEY,
  "supercodeitemid" integer,
  "code" text,
  "codetable" text,
  "description" text
);
ALTER TABLE "code" ADD IF NOT EXISTS "supercodeid" integer;

-- a code is one row of its code table: a second one is refused (RecordExist, "Record with same identifier already exists")
CREATE UNIQUE INDEX IF NOT EXISTS codeunique ON "code" (codetable, lower(code)) WHERE NOT COALESCE(deleted, FALSE);

-- The setup windows read "none" as "", #12/30/1899#, 0 and False, never as NULL (a provider's ApprovedDisk, which only
-- the MRI approval sets; a drug generic's BrandName, which the Drug window leaves unset): a provider's or master drug's
-- row gets these for what it left out
CREATE OR REPLACE FUNCTION setupnotnull() RETURNS trigger AS $$
BEGIN
  RETURN jsonb_populate_record(NEW, (SELECT jsonb_object_agg(c.column_name, CASE WHEN c.data_type = 'text' THEN to_jsonb(''::text)
      WHEN c.data_type LIKE 'timestamp%' THEN to_jsonb('1899-12-30T00:00:00'::text) WHEN c.data_type = 'boolean' THEN to_jsonb(FALSE)
      ELSE to_jsonb(0) END)
    FROM information_schema.columns c JOIN jsonb_each(to_jsonb(NEW)) v ON v.key = c.column_name
    WHERE c.table_schema = 'public' AND c.table_name = TG_TABLE_NAME AND v.value = 'null' AND c.column_name NOT LIKE '%id'));
END
$$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER setupnotnull BEFORE INSERT OR UPDATE ON "provider" FOR EACH ROW EXECUTE FUNCTION setupnotnull();
CREATE OR REPLACE TRIGGER setupnotnull BEFORE INSERT OR UPDATE ON "druggeneric" FOR EACH ROW WHEN (NEW.rxitemid IS NULL)
  EXECUTE FUNCTION setupnotnull();

-- a record deleted takes its rows with it (once)
DO $$ BEGIN IF NOT EXISTS (SELECT 1 FROM pg_constraint WHERE conrelid = '"insurerid"'::regclass AND contype = 'f') THEN
ALTER TABLE "insurerid" ADD FOREIGN KEY (insurerid) REFERENCES "insurer" ON DELETE CASCADE;
ALTER TABLE "insurerassignor" ADD FOREIGN KEY (insureridid) REFERENCES "insurerid" ON DELETE CASCADE;
ALTER TABLE "insureridtype" ADD FOREIGN KEY (insureridid) REFERENCES "insurerid" ON DELETE CASCADE;
ALTER TABLE "insurersite" ADD FOREIGN KEY (insureridid) REFERENCES "insurerid" ON DELETE CASCADE;
ALTER TABLE "manufacturer" ADD FOREIGN KEY (drugdinid) REFERENCES "drugdin" ON DELETE CASCADE;
ALTER TABLE "form" ADD FOREIGN KEY (druggenericid) REFERENCES "druggeneric" ON DELETE CASCADE;
ALTER TABLE "route" ADD FOREIGN KEY (druggenericid) REFERENCES "druggeneric" ON DELETE CASCADE;
ALTER TABLE "supercodeitem" ADD FOREIGN KEY (supercodeid) REFERENCES "supercode" ON DELETE CASCADE;
ALTER TABLE "itemdiagnosis" ADD FOREIGN KEY (supercodeitemid) REFERENCES "supercodeitem" ON DELETE CASCADE;
ALTER TABLE "name" ADD FOREIGN KEY (insurerid) REFERENCES "insurer" ON DELETE CASCADE;
ALTER TABLE "address" ADD FOREIGN KEY (insurerid) REFERENCES "insurer" ON DELETE CASCADE;
ALTER TABLE "phoneno" ADD FOREIGN KEY (insurerid) REFERENCES "insurer" ON DELETE CASCADE;
ALTER TABLE "drugdin" ADD FOREIGN KEY (druggenericid) REFERENCES "druggeneric" ON DELETE CASCADE;
ALTER TABLE "drugingredientlist" ADD FOREIGN KEY (druggenericid) REFERENCES "druggeneric" ON DELETE CASCADE;
ALTER TABLE "role" ADD FOREIGN KEY (druggenericid) REFERENCES "druggeneric" ON DELETE CASCADE;
ALTER TABLE "code" ADD FOREIGN KEY (feeid) REFERENCES "fee" ON DELETE CASCADE;
ALTER TABLE "code" ADD FOREIGN KEY (codecomplexid) REFERENCES "codecomplex" ON DELETE CASCADE;
ALTER TABLE "itemfee" ADD FOREIGN KEY (supercodeitemid) REFERENCES "supercodeitem" ON DELETE CASCADE;
ALTER TABLE "itemsuffix" ADD FOREIGN KEY (supercodeitemid) REFERENCES "supercodeitem" ON DELETE CASCADE;
ALTER TABLE "code" ADD FOREIGN KEY (supercodeid) REFERENCES "supercode" ON DELETE CASCADE;
END IF; END $$;

-- a bill's diagnosis codes and the insurer of an Insurer bill or payment hang under them
ALTER TABLE itemdiagnosis ADD COLUMN IF NOT EXISTS invoiceitemid integer;
ALTER TABLE insurer ADD COLUMN IF NOT EXISTS invoiceid integer, ADD COLUMN IF NOT EXISTS paymentid integer;

-- the Provider window reads its Security and Schedule tabs apart and merges them (Provider.vb), so the read of the
-- window itself (ModifyRead "Provider") leaves those rows out
CREATE OR REPLACE FUNCTION providerprovidersecurityread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT NULL::integer WHERE FALSE
$$ LANGUAGE sql;
CREATE OR REPLACE FUNCTION providerproviderscheduleread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT NULL::integer WHERE FALSE
$$ LANGUAGE sql;

-- a new patient's chart number is the site's number for it, its key: Patient.Save takes it from the write's answer
-- (RetValue) and keeps it as the ChartNo identifier, which the site writes here at once (copies of a patient that hang
-- under another record get none)
CREATE OR REPLACE FUNCTION patientchartno() RETURNS trigger AS $$
BEGIN
  IF num_nonnulls(NEW.appointmentid, NEW.attachmentid, NEW.encounterid, NEW.invoiceid, NEW.labid, NEW.paymentid,
      NEW.referralid, NEW.requisitionid, NEW.rxid, NEW.taskid) = 0 THEN
    WITH i AS (INSERT INTO patientid (patientid, identifier, subidentifier, deleted)
      VALUES (NEW.patientid, CAST(NEW.patientid AS text), '', FALSE) RETURNING patientidid)
    INSERT INTO patientidtype (patientidid, code, codetable) SELECT patientidid, 'ChartNo', 'PATIENTIDTYPE' FROM i;
  END IF;
  RETURN NULL;
END $$ LANGUAGE plpgsql;
DROP TRIGGER IF EXISTS patientchartno ON patient;
CREATE TRIGGER patientchartno AFTER INSERT ON patient FOR EACH ROW EXECUTE FUNCTION patientchartno();

-- the Patients list (Patients.vb) by status: a patient's is its health number's (Open as the chart and the card reader
-- write it; Pending, 50, 51 and Non-MOHLTC as a health card validation would answer; Error any other), Incomplete when it
-- has none. Incomplete, Open and Error come 500 at a time (MaxPatientCount) by last name, after the one in Status.Code
-- (More); Pending (Status.Code itself) at once.
CREATE OR REPLACE FUNCTION patientsbystatus(p_status text) RETURNS TABLE (patientid integer, lastname text) AS $$
  SELECT p.patientid, COALESCE((SELECT n.lastname FROM name n WHERE n.patientid = p.patientid ORDER BY n.nameid DESC LIMIT 1), '')
  FROM patient p LEFT JOIN LATERAL (SELECT s.code FROM patientid i JOIN patientstatus s ON s.patientidid = i.patientidid
    WHERE i.patientid = p.patientid AND NOT COALESCE(i.deleted, FALSE) AND s.code <> '' ORDER BY s.patientstatusid DESC LIMIT 1) s ON TRUE
  WHERE num_nonnulls(p.appointmentid, p.attachmentid, p.encounterid, p.invoiceid, p.labid, p.paymentid, p.referralid,
      p.requisitionid, p.rxid, p.taskid) = 0 AND NOT COALESCE(p.deleted, FALSE)
    AND CASE p_status WHEN 'Incomplete' THEN COALESCE(s.code, 'Incomplete') = 'Incomplete'
      WHEN 'Error' THEN s.code NOT IN ('Incomplete', 'Open', 'Pending', '50', '51', 'Non-MOHLTC') ELSE s.code = p_status END
$$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION patientsmore(p_in xml, p_lastname text) RETURNS boolean AS $$
  SELECT COALESCE(p_lastname > CAST((xpath('//Status/Code/text()', p_in))[1] AS text), TRUE)
$$ LANGUAGE sql IMMUTABLE;
CREATE OR REPLACE FUNCTION patientsincompleteread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT patientid FROM patientsbystatus('Incomplete') WHERE patientsmore(p_in, lastname) ORDER BY lastname, patientid LIMIT 500
$$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION patientsopenread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT patientid FROM patientsbystatus('Open') WHERE patientsmore(p_in, lastname) ORDER BY lastname, patientid LIMIT 500
$$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION patientserrorread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT patientid FROM patientsbystatus('Error') WHERE patientsmore(p_in, lastname) ORDER BY lastname, patientid LIMIT 500
$$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION patientspendingread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT patientid FROM patientsbystatus('Pending') ORDER BY lastname, patientid
$$ LANGUAGE sql STABLE;
