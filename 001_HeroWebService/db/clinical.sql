-- The clinical records in PostgreSQL: the tables and columns that the Encounter, Rx, Requisition, Lab,
-- Task, Referral and Attachment DataSets write beyond schema.sql (named like their tables, a <parent>id for each table
-- they hang under), and the read options (ModifyRead) of their lists as functions <DataSet><ModifyRead>Read that give
-- the root keys (HeroClass.DataProcess, DataProcessServer.vb).
SET client_min_messages = warning;
CREATE TABLE IF NOT EXISTS "audioitem" (audioitemid serial PRIMARY KEY);
ALTER TABLE "audioitem" ADD IF NOT EXISTS "encounterid" integer, ADD IF NOT EXISTS "audioitemno" integer, ADD IF NOT EXISTS "base64data" text, ADD IF NOT EXISTS "taskid" integer, ADD IF NOT EXISTS "referralid" integer;
CREATE TABLE IF NOT EXISTS "domain" (domainid serial PRIMARY KEY);
ALTER TABLE "domain" ADD IF NOT EXISTS "encounterid" integer, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text, ADD IF NOT EXISTS "rxid" integer, ADD IF NOT EXISTS "requisitionid" integer, ADD IF NOT EXISTS "taskid" integer, ADD IF NOT EXISTS "referralid" integer, ADD IF NOT EXISTS "attachmentid" integer;
ALTER TABLE "site" ADD IF NOT EXISTS "encounternoid" integer, ADD IF NOT EXISTS "universe" text, ADD IF NOT EXISTS "rxnoid" integer, ADD IF NOT EXISTS "requisitionnoid" integer, ADD IF NOT EXISTS "labnoid" integer, ADD IF NOT EXISTS "tasknoid" integer, ADD IF NOT EXISTS "referralnoid" integer, ADD IF NOT EXISTS "attachmentnoid" integer;
ALTER TABLE "patient" ADD IF NOT EXISTS "encounterid" integer, ADD IF NOT EXISTS "rxid" integer, ADD IF NOT EXISTS "requisitionid" integer, ADD IF NOT EXISTS "labid" integer, ADD IF NOT EXISTS "taskid" integer, ADD IF NOT EXISTS "referralid" integer, ADD IF NOT EXISTS "attachmentid" integer;
ALTER TABLE "patientid" ADD IF NOT EXISTS "labid" integer, ADD IF NOT EXISTS "attachmentid" integer;
CREATE TABLE IF NOT EXISTS "patientname" (patientnameid serial PRIMARY KEY);
ALTER TABLE "patientname" ADD IF NOT EXISTS "patientid" integer, ADD IF NOT EXISTS "firstname" text, ADD IF NOT EXISTS "lastname" text, ADD IF NOT EXISTS "encounterid" integer, ADD IF NOT EXISTS "rxid" integer, ADD IF NOT EXISTS "labid" integer, ADD IF NOT EXISTS "taskid" integer, ADD IF NOT EXISTS "referralid" integer, ADD IF NOT EXISTS "attachmentid" integer;
ALTER TABLE "role" ADD IF NOT EXISTS "encounterid" integer, ADD IF NOT EXISTS "rxid" integer, ADD IF NOT EXISTS "requisitionid" integer, ADD IF NOT EXISTS "labid" integer, ADD IF NOT EXISTS "referralid" integer, ADD IF NOT EXISTS "attachmentid" integer;
ALTER TABLE "roleid" ADD IF NOT EXISTS "encounterid" integer, ADD IF NOT EXISTS "rxid" integer, ADD IF NOT EXISTS "labid" integer, ADD IF NOT EXISTS "referralid" integer, ADD IF NOT EXISTS "attachmentid" integer;
CREATE TABLE IF NOT EXISTS "status" (statusid serial PRIMARY KEY);
ALTER TABLE "status" ADD IF NOT EXISTS "encounterid" integer, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text, ADD IF NOT EXISTS "requisitionid" integer, ADD IF NOT EXISTS "labitemid" integer, ADD IF NOT EXISTS "description" text, ADD IF NOT EXISTS "taskid" integer, ADD IF NOT EXISTS "referralid" integer, ADD IF NOT EXISTS "attachmentid" integer;
CREATE TABLE IF NOT EXISTS "user" (userid serial PRIMARY KEY);
ALTER TABLE "user" ADD IF NOT EXISTS "encounterid" integer, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text, ADD IF NOT EXISTS "rxid" integer, ADD IF NOT EXISTS "requisitionid" integer, ADD IF NOT EXISTS "taskid" integer, ADD IF NOT EXISTS "referralid" integer, ADD IF NOT EXISTS "attachmentid" integer;
ALTER TABLE "rx" ADD IF NOT EXISTS "dur" text;
ALTER TABLE "rxitem" ADD IF NOT EXISTS "sequenceno" integer, ADD IF NOT EXISTS "tocds" boolean;
ALTER TABLE "sig" ADD IF NOT EXISTS "codetable" text, ADD IF NOT EXISTS "data1" integer, ADD IF NOT EXISTS "description" text;
CREATE TABLE IF NOT EXISTS "dosetype" (dosetypeid serial PRIMARY KEY);
ALTER TABLE "dosetype" ADD IF NOT EXISTS "rxitemid" integer, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text, ADD IF NOT EXISTS "description" text;
ALTER TABLE "lab" ADD IF NOT EXISTS "requisitionid" integer, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text, ADD IF NOT EXISTS "consulting" text, ADD IF NOT EXISTS "referring" text, ADD IF NOT EXISTS "abnormal" boolean, ADD IF NOT EXISTS "patientid" integer;
CREATE TABLE IF NOT EXISTS "requisitionitem" (requisitionitemid serial PRIMARY KEY);
ALTER TABLE "requisitionitem" ADD IF NOT EXISTS "requisitionid" integer, ADD IF NOT EXISTS "sequenceno" integer;
CREATE TABLE IF NOT EXISTS "test" (testid serial PRIMARY KEY);
ALTER TABLE "test" ADD IF NOT EXISTS "requisitionitemid" integer, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text, ADD IF NOT EXISTS "data1" integer, ADD IF NOT EXISTS "description" text;
ALTER TABLE "labno" ADD IF NOT EXISTS "identifier" text;
CREATE TABLE IF NOT EXISTS "review" (reviewid serial PRIMARY KEY);
ALTER TABLE "review" ADD IF NOT EXISTS "labid" integer, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text;
CREATE TABLE IF NOT EXISTS "testlocation" (testlocationid serial PRIMARY KEY);
ALTER TABLE "testlocation" ADD IF NOT EXISTS "labitemid" integer, ADD IF NOT EXISTS "code" text;
ALTER TABLE "assigneeuser" ADD IF NOT EXISTS "codetable" text;
ALTER TABLE "assignoruser" ADD IF NOT EXISTS "codetable" text;
CREATE TABLE IF NOT EXISTS "priority" (priorityid serial PRIMARY KEY);
ALTER TABLE "priority" ADD IF NOT EXISTS "taskid" integer, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text, ADD IF NOT EXISTS "attachmentid" integer;
ALTER TABLE "referral" ADD IF NOT EXISTS "alertitem" boolean, ADD IF NOT EXISTS "allergyitem" boolean, ADD IF NOT EXISTS "allitems" boolean, ADD IF NOT EXISTS "apptbegdate" timestamp, ADD IF NOT EXISTS "apptenddate" timestamp, ADD IF NOT EXISTS "begdate" timestamp, ADD IF NOT EXISTS "encounteritem" boolean, ADD IF NOT EXISTS "enddate" timestamp, ADD IF NOT EXISTS "familyitem" boolean, ADD IF NOT EXISTS "immunizeitem" boolean, ADD IF NOT EXISTS "labitem" boolean, ADD IF NOT EXISTS "printed" boolean, ADD IF NOT EXISTS "problemitem" boolean, ADD IF NOT EXISTS "riskitem" boolean, ADD IF NOT EXISTS "rxitem" boolean;
ALTER TABLE "template" ADD IF NOT EXISTS "referralid" integer;
CREATE TABLE IF NOT EXISTS "attachmentitem" (attachmentitemid serial PRIMARY KEY);
ALTER TABLE "attachmentitem" ADD IF NOT EXISTS "attachmentid" integer, ADD IF NOT EXISTS "base64data" text, ADD IF NOT EXISTS "pageno" integer;
CREATE TABLE IF NOT EXISTS "type" (typeid serial PRIMARY KEY);
ALTER TABLE "type" ADD IF NOT EXISTS "attachmentid" integer, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text, ADD IF NOT EXISTS "description" text, ADD IF NOT EXISTS "encounterid" integer, ADD IF NOT EXISTS "labid" integer, ADD IF NOT EXISTS "referralid" integer;

-- The lists show a record's patient name, patient ID and provider ID as children of the record itself: a row written
-- under the record's Patient or Role carries that record's key too.

-- The lists show a record's patient name and IDs and its provider's ID as children of the record itself: a row written
-- under the record's Patient or Role carries the record's key too.
CREATE OR REPLACE FUNCTION clinicalpatient() RETURNS trigger AS $$
BEGIN
  IF NEW.patientid IS NULL THEN RETURN NEW; END IF;
  IF TG_TABLE_NAME = 'patientname' THEN
    SELECT encounterid, rxid, labid, taskid, referralid, attachmentid INTO NEW.encounterid, NEW.rxid, NEW.labid, NEW.taskid,
      NEW.referralid, NEW.attachmentid FROM patient WHERE patientid = NEW.patientid;
  ELSE
    SELECT labid, attachmentid INTO NEW.labid, NEW.attachmentid FROM patient WHERE patientid = NEW.patientid;
  END IF;
  RETURN NEW;
END $$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER patientname BEFORE INSERT ON patientname FOR EACH ROW EXECUTE FUNCTION clinicalpatient();
CREATE OR REPLACE TRIGGER patientid BEFORE INSERT ON patientid FOR EACH ROW EXECUTE FUNCTION clinicalpatient();
CREATE OR REPLACE FUNCTION clinicalrole() RETURNS trigger AS $$
BEGIN
  SELECT encounterid, rxid, labid, referralid, attachmentid INTO NEW.encounterid, NEW.rxid, NEW.labid, NEW.referralid,
    NEW.attachmentid FROM role WHERE roleid = NEW.roleid;
  RETURN NEW;
END $$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER roleid BEFORE INSERT ON roleid FOR EACH ROW EXECUTE FUNCTION clinicalrole();
-- a lab result given its patient (its requisition's, or the one its patient's identifier names) is listed under that
-- patient's name when it brought none
CREATE OR REPLACE FUNCTION labpatientname() RETURNS trigger AS $$
BEGIN
  INSERT INTO patientname (labid, firstname, lastname) SELECT NEW.labid, n.firstname, n.lastname FROM name n
  WHERE n.patientid = NEW.patientid AND NOT EXISTS (SELECT 1 FROM patientname p WHERE p.labid = NEW.labid) ORDER BY n.nameid LIMIT 1;
  RETURN NULL;
END $$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER labpatientname AFTER INSERT OR UPDATE OF patientid ON lab FOR EACH ROW
  WHEN (NEW.patientid IS NOT NULL) EXECUTE FUNCTION labpatientname();
UPDATE lab SET patientid = patientid WHERE patientid IS NOT NULL;
-- a lab result is abnormal when one of its items has an abnormal flag (H, L, A ...; N is normal)
CREATE OR REPLACE FUNCTION lababnormal() RETURNS trigger AS $$
BEGIN
  UPDATE lab SET abnormal = EXISTS (SELECT 1 FROM labitem i JOIN abnormalflag f ON f.labitemid = i.labitemid
    WHERE i.labid = lab.labid AND upper(trim(f.code)) NOT IN ('', 'N')) WHERE labid = (SELECT labid FROM labitem WHERE labitemid = NEW.labitemid);
  RETURN NULL;
END $$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER lababnormal AFTER INSERT OR UPDATE OF code ON abnormalflag FOR EACH ROW EXECUTE FUNCTION lababnormal();
UPDATE abnormalflag SET code = code;

-- The codes the Problem look-up finds (FindProblem, ProblemDataSet 2002, its search in Problem.Code and Description):
-- the site's ICD-9, diagnostic, fee and PROBLEM codes (its New adds the last), each a problem of no patient with the
-- code's code, table and description. The read makes those that are missing.
ALTER TABLE "problem" ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text, ADD IF NOT EXISTS "description" text;
CREATE OR REPLACE FUNCTION problemread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
BEGIN
  INSERT INTO problem (code, codetable, description) SELECT c.code, c.codetable, c.description FROM code c
  WHERE c.codetable IN ('ICD09', 'ONMOHICD09', 'ONMOHMRI', 'PROBLEM') AND NOT EXISTS (SELECT 1 FROM problem p
    WHERE p.patientid IS NULL AND p.code = c.code AND p.codetable = c.codetable);
  UPDATE problem p SET description = c.description FROM code c
  WHERE p.patientid IS NULL AND p.code = c.code AND p.codetable = c.codetable AND p.description IS DISTINCT FROM c.description;
  RETURN QUERY SELECT p.problemid FROM problem p JOIN code c ON c.code = p.code AND c.codetable = p.codetable
  WHERE p.patientid IS NULL AND NOT COALESCE(c.deleted, FALSE)
    AND lower(c.code) LIKE lower(replace(COALESCE(clinicalvalue(p_in, 'Problem', 'Code'), '%'), '*', '%'))
    AND lower(c.description) LIKE lower(replace(COALESCE(clinicalvalue(p_in, 'Problem', 'Description'), '%'), '*', '%'))
  ORDER BY c.code, c.codetable;
END $$ LANGUAGE plpgsql;

-- A value the list's request holds: the first <p_column> of a <p_table> row (NULL when absent, blank or "*"/"All").
CREATE OR REPLACE FUNCTION clinicalvalue(p_in xml, p_table text, p_column text) RETURNS text AS $$
  SELECT NULLIF(NULLIF(NULLIF(trim((xpath(format('//*[local-name()="%s"]/*[local-name()="%s"]/text()', p_table, p_column), p_in))[1]::text), ''), '*'), 'All')
$$ LANGUAGE sql IMMUTABLE;

-- The records of a list: those of the provider (RoleID; a lab's referring or consulting provider), user (AssigneeUser/AssignorUser), status, review, priority,
-- a lab's type (Abnormal, Normal) and date range that the request names; p_date is the root's date column. "Unread" also takes records never read.
CREATE OR REPLACE FUNCTION clinicallist(p_root text, p_date text, p_in xml) RETURNS SETOF integer AS $$
DECLARE
  v_key text := p_root || 'id';
  v_sql text := format('SELECT r.%I FROM %I r WHERE r.%I >= COALESCE($1, ''-infinity'') AND r.%I < COALESCE($2 + 1, ''infinity'')',
    v_key, p_root, p_date, p_date);
  v_tables text[] := ARRAY['AssigneeUser', 'AssignorUser', 'Status', 'Review', 'Priority'];
  v_no integer;
BEGIN
  IF p_root = 'lab' THEN
    v_sql := v_sql || ' AND r.requisitionid IS NULL' || CASE lower(clinicalvalue(p_in, 'Type', 'Code'))
      WHEN 'abnormal' THEN ' AND COALESCE(r.abnormal, FALSE)' WHEN 'normal' THEN ' AND NOT COALESCE(r.abnormal, FALSE)' ELSE '' END;
  END IF;
  IF clinicalvalue(p_in, 'RoleID', 'Identifier') IS NOT NULL THEN
    v_sql := v_sql || format(' AND (EXISTS (SELECT 1 FROM roleid i WHERE i.%I = r.%I AND i.identifier = $3)%s)', v_key, v_key,
      CASE p_root WHEN 'lab' THEN ' OR $3 IN (r.referring, r.consulting)' ELSE '' END);
  END IF;
  FOR v_no IN 1 .. 5 LOOP
    IF clinicalvalue(p_in, v_tables[v_no], 'Code') IS NOT NULL THEN
      v_sql := v_sql || format(' AND (EXISTS (SELECT 1 FROM %I s WHERE s.%I = r.%I AND lower(s.code) = lower($4[%s]))' ||
        ' OR $4[%s] = ''Unread'' AND NOT EXISTS (SELECT 1 FROM %I s WHERE s.%I = r.%I))', lower(v_tables[v_no]), v_key, v_key, v_no,
        v_no, lower(v_tables[v_no]), v_key, v_key);
    END IF;
  END LOOP;
  RETURN QUERY EXECUTE v_sql USING clinicalvalue(p_in, 'DateRange', 'BegDate')::timestamp::date,
    NULLIF(clinicalvalue(p_in, 'DateRange', 'EndDate')::timestamp::date, '1899-12-30'), clinicalvalue(p_in, 'RoleID', 'Identifier'),
    ARRAY[clinicalvalue(p_in, 'AssigneeUser', 'Code'), clinicalvalue(p_in, 'AssignorUser', 'Code'), clinicalvalue(p_in, 'Status', 'Code'),
      clinicalvalue(p_in, 'Review', 'Code'), clinicalvalue(p_in, 'Priority', 'Code')];
END $$ LANGUAGE plpgsql;

CREATE OR REPLACE FUNCTION encountersbyroleread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT clinicallist(''encounter'', ''encounterdate'', p_in)' LANGUAGE sql;
CREATE OR REPLACE FUNCTION rxsbyroleread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT clinicallist(''rx'', ''rxdate'', p_in)' LANGUAGE sql;
CREATE OR REPLACE FUNCTION referralsbyroleread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT clinicallist(''referral'', ''referraldate'', p_in)' LANGUAGE sql;
CREATE OR REPLACE FUNCTION labsbyrolestatusandtyperead(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT clinicallist(''lab'', ''labdate'', p_in)' LANGUAGE sql;
CREATE OR REPLACE FUNCTION attachmentsbyrolestatusandpriorityread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT clinicallist(''attachment'', ''receivedate'', p_in)' LANGUAGE sql;

-- The task lists of the message's user, whom the server (Users.Assign) names in the request: its AssignorUser the user,
-- its AssigneeUser rows the user and then the user's roles. Of the tasks in the date range, status and priority sent
-- (clinicallist), those with an assignee (or with p_assignor an assignor) among p_codes.
CREATE OR REPLACE FUNCTION taskslist(p_in xml, p_assignor boolean, p_codes text[]) RETURNS SETOF integer AS $$
  SELECT t FROM clinicallist('task', 'duedate', (SELECT xmlelement(name "Task", xmlagg(x)) FROM unnest(xpath(
    '//*[local-name()="DateRange" or local-name()="Status" or local-name()="Priority"]', p_in)) x)) t
  WHERE EXISTS (SELECT 1 FROM assigneeuser a WHERE NOT p_assignor AND a.taskid = t AND lower(a.code) = ANY(p_codes))
    OR EXISTS (SELECT 1 FROM assignoruser a WHERE p_assignor AND a.taskid = t AND lower(a.code) = ANY(p_codes))
$$ LANGUAGE sql;
CREATE OR REPLACE FUNCTION taskscodes(p_in xml, p_table text) RETURNS text[] AS $$
  SELECT ARRAY(SELECT lower(c::text) FROM unnest(xpath(format('//*[local-name()="%s"]/*[local-name()="Code"]/text()', p_table), p_in))
    WITH ORDINALITY u (c, n) ORDER BY n)
$$ LANGUAGE sql IMMUTABLE;
-- assigned to the user, to the user's roles, by the user
CREATE OR REPLACE FUNCTION tasksbystatusandpriorityread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT taskslist(p_in, FALSE, (taskscodes(p_in, ''AssigneeUser''))[1:1])' LANGUAGE sql;
CREATE OR REPLACE FUNCTION tasksbyrolebystatusandpriorityread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT taskslist(p_in, FALSE, (taskscodes(p_in, ''AssigneeUser''))[2:])' LANGUAGE sql;
CREATE OR REPLACE FUNCTION tasksbyassignorbystatusandpriorityread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT taskslist(p_in, TRUE, taskscodes(p_in, ''AssignorUser''))' LANGUAGE sql;
