-- Saved queries, recalls and the data port (Query.vb, Recalls.vb, Utility.DataPort*): what their reads and writes need.

-- QueryDataSet (34): a query's parts; its name is a code of the table QUERY (LookUpCode finds it there)
CREATE TABLE IF NOT EXISTS "query" (
  queryid serial PRIMARY KEY,
  "criterias" text,
  "datasettype" integer,
  "deleted" boolean,
  "fields" text,
  "joins" text,
  "wheres" text
);
ALTER TABLE "code" ADD COLUMN IF NOT EXISTS queryid integer REFERENCES "query" ON DELETE CASCADE;

-- Query.vb joins a table to its parent as Parent.<Name>sId = Child.<Name>sId, Name the child's name less its parent's
-- (RoleType under Role: Role.TypesId = RoleType.TypesId; a patient's first), and tests ISNULL(Table.Deleted, 0) = 0: each parent and
-- child gets that column, the parent's key under the name, and ISNULL takes a boolean with a number
DO $$
DECLARE r record; v_name text;
BEGIN
  FOR r IN SELECT c.relname AS child, p.relname AS parent, a.attname AS parentkey FROM pg_constraint k
      JOIN pg_class c ON c.oid = k.conrelid JOIN pg_class p ON p.oid = k.confrelid
      JOIN pg_attribute a ON a.attrelid = k.conrelid AND a.attnum = k.conkey[1]
      WHERE k.contype = 'f' AND c.relnamespace = 'public'::regnamespace AND c.relname <> p.relname ORDER BY p.relname <> 'patient' LOOP
    v_name := replace(CASE WHEN r.child LIKE r.parent || '_%' THEN substr(r.child, length(r.parent) + 1)
      WHEN r.child LIKE 'patient_%' THEN substr(r.child, 8) ELSE r.child END || 'sid', 'sss', 'sses');
    EXECUTE format('ALTER TABLE %I ADD COLUMN IF NOT EXISTS %I integer GENERATED ALWAYS AS (%I) STORED', r.child, v_name, r.parentkey);
    EXECUTE format('ALTER TABLE %I ADD COLUMN IF NOT EXISTS %I integer GENERATED ALWAYS AS (%I) STORED', r.parent, v_name, r.parent || 'id');
  END LOOP;
END
$$;
CREATE OR REPLACE FUNCTION isnull(boolean, integer) RETURNS integer AS 'SELECT COALESCE(CAST($1 AS integer), $2)' LANGUAGE sql IMMUTABLE;

-- the patients that a Query's filter (its joins and WHERE clause, run as written; it ends in AND) selects
CREATE OR REPLACE FUNCTION queryfilterread(p_filter text) RETURNS SETOF integer AS $$
BEGIN
  RETURN QUERY EXECUTE 'SELECT DISTINCT Patient.PatientId FROM Patient ' || regexp_replace(COALESCE(p_filter, ''), '\s*AND\s*$', '', 'i');
END
$$ LANGUAGE plpgsql STABLE;

-- File›Data Port›Export (ProviderDataSet with ModifyRead Demographic, read as CdsDataSet): the query's patients
CREATE OR REPLACE FUNCTION providerdemographicread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM queryfilterread(p_filter)
$$ LANGUAGE sql STABLE;

-- File›Audit›Edit (AuditDataSet 2007, ModifyRead Patient<Edit|Access><module>, Criteria Identifier the LocalGuid, Tag
-- the tab) and File›Audit›Past EMR: the server (Process.AuditPatient) keeps each patient save as an edit audit of its
-- Demographic tab, the message's CdsDataSet XML, unless Setup's NoAuditPatient is set
ALTER TABLE "audit" ADD COLUMN IF NOT EXISTS "modifyread" text;
ALTER TABLE "audit" ADD COLUMN IF NOT EXISTS "message" text;
DROP TRIGGER IF EXISTS patientaudit ON patient;
DROP TRIGGER IF EXISTS patientaudit ON patientidtype;
DROP FUNCTION IF EXISTS patientaudit();
-- the audits of one kind (ModifyRead) of a record (Criteria Identifier) and tab (Tag) that File›Audit›Edit / Access ask for
CREATE OR REPLACE FUNCTION auditread(p_in xml) RETURNS SETOF integer AS $$
  SELECT a.auditid FROM audit a JOIN criteria c ON c.auditid = a.auditid
    WHERE a.modifyread = CAST((xpath('//Audit/ModifyRead/text()', p_in))[1] AS text)
      AND c.identifier = CAST((xpath('//Criteria/Identifier/text()', p_in))[1] AS text)
      AND c.tag IS NOT DISTINCT FROM CAST((xpath('//Criteria/Tag/text()', p_in))[1] AS text)
$$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION auditpatienteditread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT * FROM auditread(p_in)' LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION auditpatientaccessread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT * FROM auditread(p_in)' LANGUAGE sql STABLE;

-- The patient portal accounts (Membership, write 10010): ASP.NET's membership store as stubs/MembershipStore.vb keeps it,
-- the password a salted hash
CREATE TABLE IF NOT EXISTS "membership" (
  membershipid serial PRIMARY KEY,
  "username" text NOT NULL UNIQUE,
  "password" text NOT NULL,
  "email" text,
  "creationdate" timestamp NOT NULL DEFAULT now(),
  "passwordchangeddate" timestamp NOT NULL DEFAULT now()
);

-- File›Transmit: the site sends its files (health card checks, at an OBEC site) that are not yet Replicated, and marks
-- them so; a file it receives from its FMS is Replicated
ALTER TABLE "file" ADD COLUMN IF NOT EXISTS "replicated" boolean;
-- the FMS hands each site its database updates and files once (DataProcess.TransmitRead on TransmizeUpDateSiteDate
-- keeps here what it handed which site); the site sends back what it received, and an update that a database holds
-- already (same version and script) is not added again
CREATE TABLE IF NOT EXISTS "transmitted" (
  "siteno" text NOT NULL,
  "tablename" text NOT NULL,
  "id" integer NOT NULL,
  PRIMARY KEY (siteno, tablename, id)
);
CREATE OR REPLACE FUNCTION updatesame() RETURNS trigger AS $$
BEGIN
  IF EXISTS (SELECT 1 FROM "update" WHERE versionno IS NOT DISTINCT FROM NEW.versionno AND notes IS NOT DISTINCT FROM NEW.notes) THEN
    RETURN NULL;
  END IF;
  RETURN NEW;
END
$$ LANGUAGE plpgsql;
DROP TRIGGER IF EXISTS updatesame ON "update";
CREATE TRIGGER updatesame BEFORE INSERT ON "update" FOR EACH ROW EXECUTE FUNCTION updatesame();

-- File›Transmit, Yes to Bills: the site sends its bills that are not yet Replicated, and marks them so; a new bill is not,
-- nor one saved with Re-transmit/submit (ReReplicate), which is sent again
ALTER TABLE "invoice" ADD IF NOT EXISTS "replicated" boolean;
CREATE OR REPLACE FUNCTION invoicereplicated() RETURNS trigger AS $$
BEGIN
  IF TG_OP = 'INSERT' OR NEW.rereplicate THEN
    NEW.replicated := FALSE;
    NEW.rereplicate := FALSE;
  END IF;
  RETURN NEW;
END
$$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER invoicereplicated BEFORE INSERT OR UPDATE ON "invoice" FOR EACH ROW EXECUTE FUNCTION invoicereplicated();
-- the FMS's claim of a bill goes with the number row that its submit date is on: a bill that its site sends again has
-- its number row anew, loses its FMS status and is Open at its site, so the next claim file holds it again
CREATE OR REPLACE FUNCTION invoicenoresubmit() RETURNS trigger AS $$
BEGIN
  DELETE FROM status WHERE invoiceid = OLD.invoiceid;
  RETURN NULL;
END
$$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER invoicenoresubmit AFTER DELETE ON "invoiceno" FOR EACH ROW WHEN (OLD.submitdate > '1899-12-30')
  EXECUTE FUNCTION invoicenoresubmit();
-- the Open bills of a billing number that the FMS's billing-file modules prepare (OnMri.Invoices): Open at the FMS, or
-- Open at their site (SiteStatus) with no FMS status but Correct, as the bill list shows Open
SET check_function_bodies = false;
CREATE OR REPLACE FUNCTION invoiceopenread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT DISTINCT invoice.invoiceid FROM invoice JOIN role ON role.invoiceid = invoice.invoiceid JOIN roleid ON roleid.roleid = role.roleid
  WHERE roleid.identifier = CAST((xpath('//RoleID/Identifier/text()', p_in))[1] AS text)
    AND (EXISTS (SELECT 1 FROM status WHERE status.invoiceid = invoice.invoiceid AND status.code = 'Open')
      OR NOT EXISTS (SELECT 1 FROM status WHERE status.invoiceid = invoice.invoiceid AND status.code <> 'Correct')
        AND EXISTS (SELECT 1 FROM sitestatus WHERE sitestatus.invoiceid = invoice.invoiceid AND sitestatus.code = 'Open'))
$$ LANGUAGE sql STABLE;
