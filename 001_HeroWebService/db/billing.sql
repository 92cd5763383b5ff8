-- Billing, re-runnable: what the bills (InvoiceDataSet 15), payments (PaymentDataSet 17) and billing files (FileDataSet 28)
-- write beyond schema.sql, and the reads of the bill, payment and file lists (<DataSet><ModifyRead>Read, see schema.sql).
-- the insurer tables come with setup.sql, which loads after this file: the functions are checked when they run
SET check_function_bodies = false;
ALTER TABLE "invoice" ADD IF NOT EXISTS "admitdate" timestamp, ADD IF NOT EXISTS "docloseappointment" boolean, ADD IF NOT EXISTS "hold" boolean, ADD IF NOT EXISTS "invoicedate" timestamp,
  ADD IF NOT EXISTS "manualreview" boolean, ADD IF NOT EXISTS "rereplicate" boolean, ADD IF NOT EXISTS "version" text, ADD IF NOT EXISTS "deleted" boolean;
ALTER TABLE "invoiceitem" ADD IF NOT EXISTS "deleted" boolean, ADD IF NOT EXISTS "sequenceno" integer,
  ADD IF NOT EXISTS invoiceitemresultid integer, ADD IF NOT EXISTS "itemadjustamt" numeric, ADD IF NOT EXISTS "itembillamt" numeric, ADD IF NOT EXISTS "itemgstamt" numeric, ADD IF NOT EXISTS "itempstamt" numeric;
ALTER TABLE "itemfee" ADD IF NOT EXISTS invoiceitemresultid integer;
ALTER TABLE "itemsuffix" ADD IF NOT EXISTS "codetable" text;
CREATE TABLE IF NOT EXISTS "itemprocess" (itemprocessid serial PRIMARY KEY, invoiceitemid integer REFERENCES "invoiceitem" ON DELETE CASCADE,
  "code" text, "description" text);
ALTER TABLE "invoiceitemresult" ADD IF NOT EXISTS paymentid integer, ADD IF NOT EXISTS "deleted" boolean, ADD IF NOT EXISTS "payorno" text, ADD IF NOT EXISTS "resultdate" timestamp;
ALTER TABLE "invoiceno" ADD IF NOT EXISTS invoiceitemresultid integer;
ALTER TABLE "name" ADD IF NOT EXISTS invoiceitemresultid integer;
ALTER TABLE "site" ADD IF NOT EXISTS invoicenoid integer, ADD IF NOT EXISTS paymentnoid integer;
ALTER TABLE "patient" ADD IF NOT EXISTS paymentid integer;
ALTER TABLE "role" ADD IF NOT EXISTS paymentid integer;
ALTER TABLE "type" ADD IF NOT EXISTS paymentid integer;
ALTER TABLE "payment" ADD IF NOT EXISTS "manual" boolean, ADD IF NOT EXISTS "paymentdate" timestamp, ADD IF NOT EXISTS "deleted" boolean;
-- a bill's patient and payor are links to the patient by its LocalGuid id, with the name shown on the bill
CREATE TABLE IF NOT EXISTS "patientname" (patientnameid serial PRIMARY KEY, patientid integer, invoiceid integer, "firstname" text, "lastname" text);
CREATE TABLE IF NOT EXISTS "patientpayor" (patientpayorid serial PRIMARY KEY, invoiceid integer REFERENCES "invoice" ON DELETE CASCADE,
  "birthdate" timestamp, "deleted" boolean);
CREATE TABLE IF NOT EXISTS "patientpayorid" (patientpayoridid serial PRIMARY KEY, patientpayorid integer REFERENCES "patientpayor" ON DELETE CASCADE,
  "identifier" text);
CREATE TABLE IF NOT EXISTS "patientpayoridtype" (patientpayoridtypeid serial PRIMARY KEY, patientpayoridid integer, "code" text, "codetable" text);
CREATE TABLE IF NOT EXISTS "patientpayorassignor" (patientpayorassignorid serial PRIMARY KEY, patientpayoridid integer, "universe" text);
CREATE TABLE IF NOT EXISTS "patientpayorsite" (patientpayorsiteid serial PRIMARY KEY, patientpayoridid integer, "namespace" text, "universe" text);
CREATE TABLE IF NOT EXISTS "patientpayorname" (patientpayornameid serial PRIMARY KEY, patientpayorid integer, "firstname" text, "lastname" text);
CREATE TABLE IF NOT EXISTS "rolesuffix" (rolesuffixid serial PRIMARY KEY, roleid integer, "code" text, "description" text);
CREATE TABLE IF NOT EXISTS "facility" (facilityid serial PRIMARY KEY, invoiceid integer REFERENCES "invoice" ON DELETE CASCADE,
  "code" text, "codetable" text, "description" text);
CREATE TABLE IF NOT EXISTS "sitestatus" (sitestatusid serial PRIMARY KEY, invoiceid integer REFERENCES "invoice" ON DELETE CASCADE,
  "code" text, "codetable" text);
ALTER TABLE "type" DROP CONSTRAINT IF EXISTS type_invoiceid_fkey, ADD CONSTRAINT type_invoiceid_fkey FOREIGN KEY (invoiceid) REFERENCES "invoice" ON DELETE CASCADE;
ALTER TABLE "status" DROP CONSTRAINT IF EXISTS status_invoiceid_fkey, ADD CONSTRAINT status_invoiceid_fkey FOREIGN KEY (invoiceid) REFERENCES "invoice" ON DELETE CASCADE;
ALTER TABLE "patient" DROP CONSTRAINT IF EXISTS patient_invoiceid_fkey, ADD CONSTRAINT patient_invoiceid_fkey FOREIGN KEY (invoiceid) REFERENCES "invoice" ON DELETE CASCADE;
ALTER TABLE "role" DROP CONSTRAINT IF EXISTS role_invoiceid_fkey, ADD CONSTRAINT role_invoiceid_fkey FOREIGN KEY (invoiceid) REFERENCES "invoice" ON DELETE CASCADE;

-- a new bill's number (the client sends "_______________", an auto-bill "_1", "_2" ...) is its key, which Write also
-- returns in RetValue
CREATE OR REPLACE FUNCTION invoicenonumber() RETURNS trigger AS $$
BEGIN
  IF NEW.invoiceid IS NOT NULL AND (NEW.siteinvoiceno IS NULL OR NEW.siteinvoiceno LIKE '\_%') THEN
    NEW.siteinvoiceno := CAST(NEW.invoiceid AS text);
  END IF;
  RETURN NEW;
END
$$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER invoicenonumber BEFORE INSERT OR UPDATE ON "invoiceno" FOR EACH ROW EXECUTE FUNCTION invoicenonumber();
-- the bill and payment lists show the patient's name by bill and by payment
ALTER TABLE "patientname" ADD IF NOT EXISTS paymentid integer;
CREATE OR REPLACE FUNCTION patientnameinvoice() RETURNS trigger AS $$
BEGIN
  NEW.invoiceid := (SELECT invoiceid FROM patient WHERE patientid = NEW.patientid);
  NEW.paymentid := (SELECT paymentid FROM patient WHERE patientid = NEW.patientid);
  RETURN NEW;
END
$$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER patientnameinvoice BEFORE INSERT ON "patientname" FOR EACH ROW EXECUTE FUNCTION patientnameinvoice();

-- A payment's result row names the bill item it pays (bill no., item date and fee code): it is joined to that item, so
-- the bill shows it as paid. The rows are the payment's: a bill's save, which writes them anew, leaves them as they are.
-- The payment line then shows that item's amounts and its payor's name, as the payment showed them when it was made.
CREATE OR REPLACE FUNCTION invoiceitemresultlink() RETURNS trigger AS $$
DECLARE
  v_itemid integer;
BEGIN
  UPDATE invoiceitemresult r SET invoiceitemid = (SELECT item.invoiceitemid FROM invoiceitem item
      JOIN invoiceno ON invoiceno.invoiceid = item.invoiceid JOIN itemfee ON itemfee.invoiceitemid = item.invoiceitemid
    WHERE invoiceno.siteinvoiceno = (SELECT siteinvoiceno FROM invoiceno WHERE invoiceitemresultid = r.invoiceitemresultid LIMIT 1)
      AND item.itemdate = (SELECT itemdate FROM invoiceitem WHERE invoiceitemresultid = r.invoiceitemresultid LIMIT 1)
      AND itemfee.code = NEW.code AND NOT COALESCE(item.deleted, FALSE) LIMIT 1)
  WHERE r.invoiceitemresultid = NEW.invoiceitemresultid RETURNING invoiceitemid INTO v_itemid;
  UPDATE invoiceitem c SET itembillamt = item.billamt, itempstamt = item.pstamt, itemgstamt = item.gstamt, itemadjustamt = item.adjustamt
    FROM invoiceitem item WHERE item.invoiceitemid = v_itemid AND c.invoiceitemresultid = NEW.invoiceitemresultid;
  DELETE FROM name WHERE invoiceitemresultid = NEW.invoiceitemresultid;
  INSERT INTO name (invoiceitemresultid, firstname, lastname)
    SELECT NEW.invoiceitemresultid, firstname, lastname FROM patientname WHERE invoiceitemid = v_itemid LIMIT 1;
  RETURN NEW;
END
$$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER invoiceitemresultlink AFTER INSERT OR UPDATE ON "itemfee" FOR EACH ROW WHEN (NEW.invoiceitemresultid IS NOT NULL)
  EXECUTE FUNCTION invoiceitemresultlink();
CREATE OR REPLACE FUNCTION invoiceitemresultkeep() RETURNS trigger AS $$
BEGIN
  IF TG_OP = 'INSERT' THEN
    IF NEW.paymentid IS NULL THEN RETURN NULL; END IF;
    RETURN NEW;
  END IF;
  IF OLD.paymentid IS NOT NULL AND current_query() NOT LIKE '%invoiceitemresultid =%' AND pg_trigger_depth() = 1 THEN RETURN NULL; END IF;
  RETURN OLD;
END
$$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER invoiceitemresultkeep BEFORE INSERT OR DELETE ON "invoiceitemresult" FOR EACH ROW EXECUTE FUNCTION invoiceitemresultkeep();

-- FindBillItem shows each open item with its bill's number, its payor's name and what was paid on it
ALTER TABLE "invoiceno" ADD IF NOT EXISTS invoiceitemid integer REFERENCES "invoiceitem" ON DELETE CASCADE;
ALTER TABLE "patientname" ADD IF NOT EXISTS invoiceitemid integer REFERENCES "invoiceitem" ON DELETE CASCADE;
ALTER TABLE "invoiceitem" ADD IF NOT EXISTS "paidamt" numeric;
CREATE OR REPLACE FUNCTION invoiceitembill() RETURNS trigger AS $$
BEGIN
  INSERT INTO invoiceno (invoiceitemid, siteinvoiceno) SELECT NEW.invoiceitemid, siteinvoiceno FROM invoiceno WHERE invoiceid = NEW.invoiceid LIMIT 1;
  INSERT INTO patientname (invoiceitemid, firstname, lastname)
    SELECT NEW.invoiceitemid, firstname, lastname FROM patientname WHERE invoiceid = NEW.invoiceid LIMIT 1;
  RETURN NEW;
END
$$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER invoiceitembill AFTER INSERT ON "invoiceitem" FOR EACH ROW WHEN (NEW.invoiceid IS NOT NULL) EXECUTE FUNCTION invoiceitembill();
CREATE OR REPLACE FUNCTION invoiceitempaid() RETURNS trigger AS $$
BEGIN
  UPDATE invoiceitem SET paidamt = (SELECT COALESCE(sum(paidamt), 0) FROM invoiceitemresult r
      WHERE r.invoiceitemid = invoiceitem.invoiceitemid AND NOT COALESCE(r.deleted, FALSE))
  WHERE invoiceitemid IN (NEW.invoiceitemid, OLD.invoiceitemid);
  RETURN NULL;
END
$$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER invoiceitempaid AFTER INSERT OR UPDATE OR DELETE ON "invoiceitemresult" FOR EACH ROW EXECUTE FUNCTION invoiceitempaid();

-- Bills' named lists (op 14): a bill is put on (or, Deleted, taken off) a list by its number alone; the bill that this
-- write makes, which holds nothing else, hands its list row to the bill of that number and goes
ALTER TABLE "list" ADD IF NOT EXISTS invoiceid integer;
CREATE OR REPLACE FUNCTION invoicelist() RETURNS trigger AS $$
DECLARE
  v_list list%ROWTYPE;
  v_invoiceid integer;
BEGIN
  SELECT * INTO v_list FROM list WHERE listid = NEW.listid;
  SELECT b.invoiceid INTO v_invoiceid FROM invoiceno a JOIN invoiceno b ON b.siteinvoiceno = a.siteinvoiceno AND b.invoiceid <> a.invoiceid
    WHERE a.invoiceid = v_list.invoiceid ORDER BY b.invoiceid LIMIT 1;
  IF v_invoiceid IS NULL OR EXISTS (SELECT 1 FROM invoiceitem WHERE invoiceid = v_list.invoiceid) THEN RETURN NULL; END IF;
  DELETE FROM list WHERE invoiceid = v_invoiceid AND listid IN (SELECT listid FROM listcode WHERE code = NEW.code AND listid <> NEW.listid);
  IF COALESCE(v_list.deleted, FALSE) THEN
    DELETE FROM list WHERE listid = NEW.listid;
  ELSE
    UPDATE list SET invoiceid = v_invoiceid WHERE listid = NEW.listid;
  END IF;
  DELETE FROM invoice WHERE invoiceid = v_list.invoiceid;
  RETURN NULL;
END
$$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER invoicelist AFTER INSERT ON "listcode" FOR EACH ROW EXECUTE FUNCTION invoicelist();

-- the criteria a list sends (InvoicesDataSet, InvoiceItemsDataSet, PaymentsDataSet, FilesDataSet) as text, NULL when not set
-- or "*" (any)
CREATE OR REPLACE FUNCTION billingcriteria(p_in xml, p_path text) RETURNS text AS $$
  SELECT NULLIF(NULLIF(CAST((xpath(p_path || '/text()', p_in))[1] AS text), ''), '*')
$$ LANGUAGE sql IMMUTABLE;
CREATE OR REPLACE FUNCTION billingdate(p_in xml, p_path text) RETURNS timestamp AS $$
  SELECT CAST(substr(billingcriteria(p_in, p_path), 1, 19) AS timestamp)
$$ LANGUAGE sql IMMUTABLE;

-- bills by bill no. (FindBill's ends in "*"), patient (LocalGuid), provider (role id), status, type, dates and insurer;
-- p_status names where the status is kept (Bills.Datas: SiteStatus, FmsStatus, or either for ComboStatus)
CREATE OR REPLACE FUNCTION invoicesbillingread(p_in xml, p_status text) RETURNS SETOF integer AS $$
  SELECT invoice.invoiceid FROM invoice,
    (SELECT billingcriteria(p_in, '//InvoiceNo/SiteInvoiceNo') AS invoiceno, billingcriteria(p_in, '//PatientID/Identifier') AS patient,
      billingcriteria(p_in, '//RoleID/Identifier') AS role, billingcriteria(p_in, '//Status/Code') AS status,
      NULLIF(billingcriteria(p_in, '//Type/Code'), 'All') AS type, billingcriteria(p_in, '//Insurer/Identifier') AS insurer,
      billingdate(p_in, '//DateRange/BegDate') AS begdate, billingdate(p_in, '//DateRange/EndDate') AS enddate) AS c
  WHERE NOT COALESCE(invoice.deleted, FALSE)
    AND (c.invoiceno IS NULL OR EXISTS (SELECT 1 FROM invoiceno WHERE invoiceno.invoiceid = invoice.invoiceid
      AND invoiceno.siteinvoiceno LIKE replace(c.invoiceno, '*', '%')))
    AND (c.patient IS NULL OR EXISTS (SELECT 1 FROM patient JOIN patientid ON patientid.patientid = patient.patientid
      WHERE patient.invoiceid = invoice.invoiceid AND NOT COALESCE(patient.deleted, FALSE) AND patientid.identifier = c.patient))
    AND (c.role IS NULL OR EXISTS (SELECT 1 FROM role JOIN roleid ON roleid.roleid = role.roleid
      WHERE role.invoiceid = invoice.invoiceid AND NOT COALESCE(role.deleted, FALSE) AND roleid.identifier = c.role))
    AND (c.type IS NULL OR EXISTS (SELECT 1 FROM type WHERE type.invoiceid = invoice.invoiceid AND type.code = c.type))
    AND (c.insurer IS NULL OR EXISTS (SELECT 1 FROM insurer JOIN insurerid ON insurerid.insurerid = insurer.insurerid
      WHERE insurer.invoiceid = invoice.invoiceid AND NOT COALESCE(insurer.deleted, FALSE) AND insurerid.identifier = c.insurer))
    AND (c.begdate IS NULL OR c.begdate <= '1900-01-01' OR invoice.invoicedate >= c.begdate)
    AND (c.enddate IS NULL OR c.enddate <= '1900-01-01' OR invoice.invoicedate < c.enddate + interval '1 day')
    AND (p_status IS NULL OR c.status IS NULL
      OR (p_status <> 'FmsStatus' AND EXISTS (SELECT 1 FROM sitestatus WHERE sitestatus.invoiceid = invoice.invoiceid AND sitestatus.code = c.status))
      OR (p_status <> 'SiteStatus' AND EXISTS (SELECT 1 FROM status WHERE status.invoiceid = invoice.invoiceid AND status.code = c.status)))
  ORDER BY invoice.invoicedate, invoice.invoiceid
$$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION invoicesbyrolestatusandtypesitestatusread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM invoicesbillingread(p_in, 'SiteStatus') $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION invoicesbyrolestatusandtypefmsstatusread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM invoicesbillingread(p_in, 'FmsStatus') $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION invoicesbyrolestatusandtypecombostatusread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM invoicesbillingread(p_in, 'ComboStatus') $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION invoicesbyrolestatusandtyperead(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM invoicesbillingread(p_in, 'ComboStatus') $$ LANGUAGE sql STABLE;
-- the bills on the named list (its code in Status.Code)
CREATE OR REPLACE FUNCTION invoiceslistbyroleandtyperead(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM invoicesbillingread(p_in, NULL) WHERE invoicesbillingread IN (SELECT list.invoiceid FROM list
    JOIN listcode ON listcode.listid = list.listid WHERE listcode.code = billingcriteria(p_in, '//Status/Code'))
$$ LANGUAGE sql STABLE;
-- FindBill: by bill no., patient and/or provider, any status; the bill it hands on (no ModifyRead) by its number
CREATE OR REPLACE FUNCTION invoicesread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM invoicesbillingread(p_in, NULL) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION invoicesbyinvoicenoread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM invoicesbillingread(p_in, NULL) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION invoicesbypatientandroleread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM invoicesbillingread(p_in, NULL) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION invoicesbypatientread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM invoicesbillingread(p_in, NULL) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION invoicesbyroleread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM invoicesbillingread(p_in, NULL) $$ LANGUAGE sql STABLE;
-- the Bill window's status tab reads the bill itself
CREATE OR REPLACE FUNCTION invoicesinvoicestatusread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM invoicesbillingread(p_in, NULL) $$ LANGUAGE sql STABLE;

-- FindBillItem: the live items of the patient's bills with the provider, Private or Insurer, that are not paid in full
CREATE OR REPLACE FUNCTION invoiceitemsbillingread(p_in xml, p_type text) RETURNS SETOF integer AS $$
  SELECT item.invoiceitemid FROM invoiceitem item JOIN invoice ON invoice.invoiceid = item.invoiceid
  WHERE NOT COALESCE(item.deleted, FALSE) AND NOT COALESCE(invoice.deleted, FALSE)
    AND item.invoiceid IN (SELECT * FROM invoicesbillingread(p_in, NULL))
    AND EXISTS (SELECT 1 FROM type WHERE type.invoiceid = invoice.invoiceid AND type.code = p_type)
    AND COALESCE(item.billamt, 0) + COALESCE(item.pstamt, 0) + COALESCE(item.gstamt, 0) - COALESCE(item.adjustamt, 0)
      > (SELECT COALESCE(sum(paidamt), 0) FROM invoiceitemresult WHERE invoiceitemresult.invoiceitemid = item.invoiceitemid
        AND NOT COALESCE(invoiceitemresult.deleted, FALSE))
  ORDER BY item.itemdate, item.invoiceitemid
$$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION invoiceitemsprivateread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM invoiceitemsbillingread(p_in, 'Private') $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION invoiceitemsinsurerread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM invoiceitemsbillingread(p_in, 'Insurer') $$ LANGUAGE sql STABLE;

-- the payment list, FindPayment and the payment it hands on (no ModifyRead, by its number): by provider, patient,
-- Open (not all applied) or Applied, Private or Insurer, and dates
CREATE OR REPLACE FUNCTION paymentsbillingread(p_in xml) RETURNS SETOF integer AS $$
  SELECT payment.paymentid FROM payment,
    (SELECT billingcriteria(p_in, '//PatientID/Identifier') AS patient, billingcriteria(p_in, '//RoleID/Identifier') AS role,
      billingcriteria(p_in, '//Status/Code') AS status, NULLIF(billingcriteria(p_in, '//Type/Code'), 'All') AS type,
      billingdate(p_in, '//DateRange/BegDate') AS begdate, billingdate(p_in, '//DateRange/EndDate') AS enddate,
      billingcriteria(p_in, '//PaymentNo/Identifier') AS paymentno) AS c
  WHERE NOT COALESCE(payment.deleted, FALSE)
    AND (c.paymentno IS NULL OR EXISTS (SELECT 1 FROM paymentno WHERE paymentno.paymentid = payment.paymentid
      AND paymentno.identifier = c.paymentno))
    AND (c.patient IS NULL OR EXISTS (SELECT 1 FROM patient JOIN patientid ON patientid.patientid = patient.patientid
      WHERE patient.paymentid = payment.paymentid AND patientid.identifier = c.patient))
    AND (c.role IS NULL OR EXISTS (SELECT 1 FROM role JOIN roleid ON roleid.roleid = role.roleid
      WHERE role.paymentid = payment.paymentid AND roleid.identifier = c.role))
    AND (c.type IS NULL OR EXISTS (SELECT 1 FROM type WHERE type.paymentid = payment.paymentid AND type.code = c.type))
    AND (c.status IS NULL OR (c.status = 'Open') = (COALESCE(payment.openamt, 0) <> 0))
    AND (c.begdate IS NULL OR c.begdate <= '1900-01-01' OR payment.paymentdate >= c.begdate)
    AND (c.enddate IS NULL OR c.enddate <= '1900-01-01' OR payment.paymentdate < c.enddate + interval '1 day')
  ORDER BY payment.paymentdate, payment.paymentid
$$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION paymentsread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM paymentsbillingread(p_in) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION paymentsbypatientandproviderread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM paymentsbillingread(p_in) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION paymentsbypatientread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM paymentsbillingread(p_in) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION paymentsbyproviderread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM paymentsbillingread(p_in) $$ LANGUAGE sql STABLE;

-- Files: a provider's MRI/MRO files by type and date
CREATE OR REPLACE FUNCTION filesbyroleandtyperead(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT file.fileid FROM file,
    (SELECT billingcriteria(p_in, '//RoleID/Identifier') AS role, billingcriteria(p_in, '//Type/Code') AS type,
      billingdate(p_in, '//DateRange/BegDate') AS begdate, billingdate(p_in, '//DateRange/EndDate') AS enddate) AS c
  WHERE NOT COALESCE(file.deleted, FALSE)
    AND (c.role IS NULL OR EXISTS (SELECT 1 FROM role JOIN roleid ON roleid.roleid = role.roleid
      WHERE role.fileid = file.fileid AND roleid.identifier = c.role))
    AND (c.type IS NULL OR EXISTS (SELECT 1 FROM type WHERE type.fileid = file.fileid AND type.code = c.type))
    AND (c.begdate IS NULL OR c.begdate <= '1900-01-01' OR file.filedate >= c.begdate)
    AND (c.enddate IS NULL OR c.enddate <= '1900-01-01' OR file.filedate < c.enddate + interval '1 day')
  ORDER BY file.filedate, file.fileid
$$ LANGUAGE sql STABLE;

-- A payment not applied by hand (Manual off; the window sends no items) is applied here when it is written: what an
-- earlier save applied is taken back, then the amount pays the open items of the payor's bills of its type with the
-- provider, the oldest first, each with the rows the Payment window shows; what is left stays open
CREATE OR REPLACE FUNCTION paymentapply() RETURNS trigger AS $$
DECLARE
  v_payment payment%ROWTYPE;
  v_in xml;
  v_item record;
  v_amt numeric;
  v_resultid integer;
BEGIN
  SELECT * INTO v_payment FROM payment WHERE paymentid = NEW.paymentid;
  IF COALESCE(v_payment.manual, FALSE) OR NOT EXISTS (SELECT 1 FROM patient WHERE patient.paymentid = NEW.paymentid) THEN
    RETURN NULL;
  END IF;
  v_payment.openamt := COALESCE(v_payment.paidamt, 0);
  DELETE FROM invoiceitemresult WHERE paymentid = NEW.paymentid;
  v_in := xmlelement(name "Payment",
    xmlelement(name "PatientID", xmlelement(name "Identifier", (SELECT patientid.identifier FROM patient
      JOIN patientid ON patientid.patientid = patient.patientid WHERE patient.paymentid = NEW.paymentid LIMIT 1))),
    xmlelement(name "RoleID", xmlelement(name "Identifier", (SELECT roleid.identifier FROM role
      JOIN roleid ON roleid.roleid = role.roleid WHERE role.paymentid = NEW.paymentid LIMIT 1))));
  FOR v_item IN SELECT item.invoiceitemid, item.itemdate, item.billamt, COALESCE(item.billamt, 0) + COALESCE(item.pstamt, 0)
      + COALESCE(item.gstamt, 0) - COALESCE(item.adjustamt, 0) - COALESCE(item.paidamt, 0) AS openamt,
      (SELECT siteinvoiceno FROM invoiceno WHERE invoiceno.invoiceid = item.invoiceid LIMIT 1) AS siteinvoiceno,
      (SELECT code FROM itemfee WHERE itemfee.invoiceitemid = item.invoiceitemid LIMIT 1) AS code
    FROM invoiceitem item WHERE item.invoiceitemid IN (SELECT * FROM invoiceitemsbillingread(v_in,
      (SELECT code FROM type WHERE type.paymentid = NEW.paymentid LIMIT 1)))
    ORDER BY item.itemdate, item.invoiceitemid
  LOOP
    EXIT WHEN v_payment.openamt <= 0;
    v_amt := LEAST(v_item.openamt, v_payment.openamt);
    v_payment.openamt := v_payment.openamt - v_amt;
    INSERT INTO invoiceitemresult (paymentid, invoiceitemid, paidamt, resultdate) VALUES (NEW.paymentid, v_item.invoiceitemid, v_amt, now())
      RETURNING invoiceitemresultid INTO v_resultid;
    INSERT INTO invoiceno (invoiceitemresultid, siteinvoiceno) VALUES (v_resultid, v_item.siteinvoiceno);
    INSERT INTO invoiceitem (invoiceitemresultid, itemdate, itembillamt) VALUES (v_resultid, v_item.itemdate, v_item.billamt);
    INSERT INTO itemfee (invoiceitemresultid, code) VALUES (v_resultid, v_item.code);
  END LOOP;
  UPDATE payment SET openamt = v_payment.openamt WHERE paymentid = NEW.paymentid;
  RETURN NULL;
END
$$ LANGUAGE plpgsql;
DROP TRIGGER IF EXISTS paymentapply ON "payment";
CREATE CONSTRAINT TRIGGER paymentapply AFTER INSERT OR UPDATE OF paidamt ON "payment" DEFERRABLE INITIALLY DEFERRED
  FOR EACH ROW WHEN (NOT COALESCE(NEW.manual, FALSE)) EXECUTE FUNCTION paymentapply();

-- the bill's Status tab merges its read (ModifyRead InvoiceStatus) into the bill, whose read holds the paid results already
CREATE OR REPLACE FUNCTION invoicesinvoicestatusinvoiceitemresultread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT NULL::integer WHERE FALSE
$$ LANGUAGE sql;

-- the patient chart's Bill tab (PatientBill) reads InvoicesDataSet with ModifyRead Statement into a CdsDataSet: a statement
-- item per bill and per payment of the patient (LocalGuid) with the provider and type asked for, hung under the patient as
-- that bill or payment holds it, with its date; the read makes the items that are missing and returns those patients. The
-- statement's bill reads its type, patient name and providers as Invoice<Table>: the Bill window's tables
ALTER TABLE "statementitem" ADD IF NOT EXISTS patientid integer;
DO $$ DECLARE v_table text;
BEGIN
  FOREACH v_table IN ARRAY ARRAY['invoicerolename', 'invoiceroletype', 'invoicerole', 'invoicetype', 'invoicepatientname'] LOOP
    IF EXISTS (SELECT 1 FROM pg_tables WHERE schemaname = 'public' AND tablename = v_table) THEN
      EXECUTE format('DROP TABLE %I CASCADE', v_table);
    END IF;
  END LOOP;
END $$;
CREATE OR REPLACE VIEW "invoicetype" AS SELECT typeid AS invoicetypeid, invoiceid, code FROM "type";
CREATE OR REPLACE VIEW "invoicepatientname" AS SELECT patientnameid AS invoicepatientnameid, invoiceid, firstname, lastname FROM patientname;
CREATE OR REPLACE VIEW "invoicerole" AS SELECT roleid AS invoiceroleid, invoiceid FROM role WHERE NOT COALESCE(deleted, FALSE);
CREATE OR REPLACE VIEW "invoiceroletype" AS SELECT roletypeid AS invoiceroletypeid, roleid AS invoiceroleid, code FROM roletype;
CREATE OR REPLACE VIEW "invoicerolename" AS SELECT rolenameid AS invoicerolenameid, roleid AS invoiceroleid, firstname, lastname FROM rolename;
CREATE OR REPLACE FUNCTION invoicesstatementread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
DECLARE
  v_row record;
  v_statementitemid integer;
BEGIN
  FOR v_row IN SELECT patient.patientid, patient.invoiceid, patient.paymentid, COALESCE(invoice.statementitemid, payment.statementitemid) AS statementitemid,
      COALESCE(invoice.invoicedate, payment.paymentdate) AS itemdate
    FROM patient LEFT JOIN invoice ON invoice.invoiceid = patient.invoiceid LEFT JOIN payment ON payment.paymentid = patient.paymentid
    WHERE EXISTS (SELECT 1 FROM patientid WHERE patientid.patientid = patient.patientid AND patientid.identifier = billingcriteria(p_in, '//PatientID/Identifier'))
      AND (invoice.invoiceid IN (SELECT * FROM invoicesbillingread(p_in, NULL)) OR payment.paymentid IN (SELECT * FROM paymentsbillingread(p_in)))
    ORDER BY 5, 1
  LOOP
    v_statementitemid := v_row.statementitemid;
    IF v_statementitemid IS NULL THEN
      INSERT INTO statementitem DEFAULT VALUES RETURNING statementitemid INTO v_statementitemid;
      UPDATE invoice SET statementitemid = v_statementitemid WHERE invoiceid = v_row.invoiceid;
      UPDATE payment SET statementitemid = v_statementitemid WHERE paymentid = v_row.paymentid;
    END IF;
    UPDATE statementitem SET patientid = v_row.patientid, ispayment = v_row.paymentid IS NOT NULL, itemdate = v_row.itemdate
      WHERE statementitemid = v_statementitemid;
    RETURN NEXT v_row.patientid;
  END LOOP;
END
$$ LANGUAGE plpgsql;
