-- Recalls (File›List›Recall, Recalls.vb, RecallsDataSet 1007; licensed by IsFhn): the recalls of the patients rostered
-- to a provider (the chart's FHN box and its primary provider, a Role with the provider's RoleID), by status, type and
-- due date, and what the window's buttons ask of the server (ModifyRead Process...): recalls made for the eligible or
-- the queried patients, letter dates set, and bills made. Re-runnable.

-- The list's one row (RecallList), under which the recalls hang; a recall's patient is read under it (DataProcess: the
-- recall holds the patient's key)
CREATE OR REPLACE VIEW "recalllist" AS SELECT 1 AS recalllistid;
ALTER TABLE "recall" ADD IF NOT EXISTS "recalllistid" integer GENERATED ALWAYS AS (1) STORED;
-- the day Auto-bill made the recall's bill
ALTER TABLE "recall" ADD IF NOT EXISTS "billdate" timestamp;
-- the list shows the patient's name (PatientName) as the chart (its FHN box) keeps it (Name)
CREATE OR REPLACE FUNCTION patientnamechart() RETURNS trigger AS $$
BEGIN
  IF NOT EXISTS (SELECT 1 FROM patient WHERE patientid = NEW.patientid AND fhn IS NOT NULL) THEN RETURN NULL; END IF;
  DELETE FROM patientname WHERE patientid = NEW.patientid;
  INSERT INTO patientname (patientid, firstname, lastname) SELECT patientid, firstname, lastname FROM name
    WHERE patientid = NEW.patientid AND NOT COALESCE(deleted, FALSE) ORDER BY nameid DESC LIMIT 1;
  RETURN NULL;
END
$$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER patientnamechart AFTER INSERT OR UPDATE ON "name" FOR EACH ROW WHEN (NEW.patientid IS NOT NULL)
  EXECUTE FUNCTION patientnamechart();
INSERT INTO patientname (patientid, firstname, lastname) SELECT DISTINCT ON (patientid) patientid, firstname, lastname FROM name n
  WHERE NOT COALESCE(deleted, FALSE) AND patientid IN (SELECT patientid FROM patient WHERE fhn IS NOT NULL)
    AND NOT EXISTS (SELECT 1 FROM patientname p WHERE p.patientid = n.patientid)
  ORDER BY patientid, nameid DESC;

-- the patients rostered to the provider of this billing number
CREATE OR REPLACE FUNCTION patientroster(p_identifier text) RETURNS SETOF integer AS $$
  SELECT p.patientid FROM patient p WHERE COALESCE(p.fhn, FALSE) AND NOT COALESCE(p.deleted, FALSE)
    AND EXISTS (SELECT 1 FROM role r JOIN roleid i ON i.roleid = r.roleid WHERE r.patientid = p.patientid
      AND NOT COALESCE(r.deleted, FALSE) AND NOT COALESCE(i.deleted, FALSE) AND i.identifier = p_identifier
      AND NOT EXISTS (SELECT 1 FROM roletype t WHERE t.roleid = r.roleid AND t.code = 'REF'))
$$ LANGUAGE sql STABLE;

-- the recall types that the window generates for the eligible patients itself: the sex and ages (at the To date) that
-- are eligible, and how long a completed recall lasts before the patient is due again
CREATE OR REPLACE FUNCTION recalleligible(p_type text, p_sex text, p_birthdate timestamp, p_date date, OUT eligible boolean,
    OUT lasts interval) AS $$
  SELECT COALESCE(p_sex = ANY(t.sexes) AND age(p_date, p_birthdate::date) >= t.minage
    AND age(p_date, p_birthdate::date) < t.maxage, FALSE), t.lasts
  FROM (VALUES ('PAP', ARRAY['F'], interval '35 years', interval '70 years', interval '3 years'),
    ('MAM', ARRAY['F'], interval '50 years', interval '70 years', interval '2 years'),
    ('COL', ARRAY['F', 'M'], interval '50 years', interval '75 years', interval '2 years'),
    ('FLU', ARRAY['F', 'M'], interval '65 years', interval '200 years', interval '1 year'),
    ('IMM', ARRAY['F', 'M'], interval '0 years', interval '2 years', interval '1 year')) AS t (code, sexes, minage, maxage, lasts)
  WHERE t.code = p_type
$$ LANGUAGE sql STABLE;

-- the recalls that the window shows: of the rostered patients of the provider (RoleID), due in the date range, of the
-- type, in the status; a status follows the letters, the phone call, their responses (A, N, R) and the completion
CREATE OR REPLACE FUNCTION recallslist(p_in xml) RETURNS SETOF integer AS $$
  SELECT r.recallid FROM recall r,
    (SELECT billingcriteria(p_in, '//RoleID/Identifier') AS role, billingcriteria(p_in, '//Status/Code') AS status,
      billingcriteria(p_in, '//RecallList/Type/Code') AS type, billingdate(p_in, '//DateRange/BegDate') AS begdate,
      billingdate(p_in, '//DateRange/EndDate') AS enddate) AS c,
    LATERAL (SELECT r.completeddate > '1900-01-01' AS completed, r.letter1date > '1900-01-01' AS letter1,
      r.letter2date > '1900-01-01' AS letter2, r.phonedate > '1900-01-01' AS phone, r.billdate IS NOT NULL AS billed,
      (SELECT code FROM recallletter1code WHERE recallid = r.recallid AND code <> '' LIMIT 1) AS response1,
      (SELECT code FROM recallletter2code WHERE recallid = r.recallid AND code <> '' LIMIT 1) AS response2,
      (SELECT code FROM recallphonecode WHERE recallid = r.recallid AND code <> '' LIMIT 1) AS response3) AS s
  WHERE NOT COALESCE(r.deleted, FALSE) AND r.patientid IN (SELECT * FROM patientroster(c.role))
    AND (c.type IS NULL OR EXISTS (SELECT 1 FROM recalltype t WHERE t.recallid = r.recallid AND t.code = c.type))
    AND (c.begdate IS NULL OR c.begdate <= '1900-01-01' OR r.duedate >= c.begdate)
    AND (c.enddate IS NULL OR c.enddate <= '1900-01-01' OR r.duedate < c.enddate + interval '1 day')
    AND CASE WHEN COALESCE(r.ineligible, FALSE) OR 'R' IN (s.response1, s.response2, s.response3) OR s.billed THEN c.status = 'Archive'
      WHEN s.completed THEN c.status = 'Billable'
      WHEN s.phone THEN c.status = 'Phone Done'
      WHEN s.response2 = 'N' THEN c.status = 'Phone ToDo'
      WHEN s.letter2 THEN c.status = 'Letter2 Sent'
      WHEN s.response1 = 'N' THEN c.status = 'Letter2 ToDo'
      WHEN s.letter1 THEN c.status = 'Letter1 Sent'
      ELSE c.status = 'Letter1 ToDo' END
  ORDER BY r.duedate, r.recallid
$$ LANGUAGE sql STABLE;

-- a new recall of the type, due on the date, for the patient, with the rows of a recall made in the chart's Recall tab
-- (Recall.vb): its responses to letter 1, letter 2 and the phone call, user and domain, that the tab fills in
CREATE OR REPLACE FUNCTION recallnew(p_patientid integer, p_type text, p_duedate date) RETURNS void AS $$
  WITH r AS (INSERT INTO recall (patientid, duedate, count, deleted, editdate) VALUES (p_patientid, p_duedate, 0, FALSE, localtimestamp)
    RETURNING recallid),
  l1 AS (INSERT INTO recallletter1code (recallid) SELECT recallid FROM r),
  l2 AS (INSERT INTO recallletter2code (recallid) SELECT recallid FROM r),
  p AS (INSERT INTO recallphonecode (recallid) SELECT recallid FROM r),
  u AS (INSERT INTO recalluser (recallid) SELECT recallid FROM r),
  d AS (INSERT INTO recalldomain (recallid) SELECT recallid FROM r)
  INSERT INTO recalltype (recallid, code, codetable, description) SELECT r.recallid, p_type, 'RECALL',
    (SELECT description FROM code WHERE codetable = 'RECALL' AND code = p_type AND NOT COALESCE(deleted, FALSE) LIMIT 1) FROM r
$$ LANGUAGE sql;
-- and so the recalls generated before
DO $$
DECLARE v_table text;
BEGIN
  FOREACH v_table IN ARRAY ARRAY['recallletter1code', 'recallletter2code', 'recallphonecode', 'recalluser', 'recalldomain'] LOOP
    EXECUTE format('INSERT INTO %I (recallid) SELECT recallid FROM recall r WHERE NOT EXISTS (SELECT 1 FROM %I c WHERE c.recallid = r.recallid)',
      v_table, v_table);
  END LOOP;
END $$;

-- the patient has a recall of the type that is not done yet
CREATE OR REPLACE FUNCTION recallopen(p_patientid integer, p_type text) RETURNS boolean AS $$
  SELECT EXISTS (SELECT 1 FROM recall r JOIN recalltype t ON t.recallid = r.recallid WHERE r.patientid = p_patientid
    AND t.code = p_type AND NOT COALESCE(r.deleted, FALSE) AND NOT COALESCE(r.completeddate > '1900-01-01', FALSE)
    AND NOT COALESCE(r.ineligible, FALSE))
$$ LANGUAGE sql STABLE;

-- Auto-generate of a type the window knows (the list's criteria): a recall due on the To date for each eligible
-- rostered patient without a recall of the type born between the From and To days of the year (any day without From),
-- and for each whose last completed recall of the type has run out
CREATE OR REPLACE FUNCTION recallsprocessautogenerateread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
DECLARE
  v_type text := billingcriteria(p_in, '//RecallList/Type/Code');
  v_beg timestamp := billingdate(p_in, '//DateRange/BegDate');
  v_end date := COALESCE(billingdate(p_in, '//DateRange/EndDate'), current_date);
  v_patient record;
BEGIN
  FOR v_patient IN SELECT p.patientid, p.birthdate, p.sex, (SELECT max(r.completeddate) FROM recall r JOIN recalltype t
        ON t.recallid = r.recallid WHERE r.patientid = p.patientid AND t.code = v_type AND NOT COALESCE(r.deleted, FALSE)) AS lastdate,
      EXISTS (SELECT 1 FROM recall r JOIN recalltype t ON t.recallid = r.recallid WHERE r.patientid = p.patientid
        AND t.code = v_type AND NOT COALESCE(r.deleted, FALSE)) AS recalled
    FROM patient p WHERE p.patientid IN (SELECT * FROM patientroster(billingcriteria(p_in, '//RoleID/Identifier')))
      AND NOT COALESCE(p.deathdate > '1900-01-01', FALSE) LOOP
    CONTINUE WHEN NOT (recalleligible(v_type, v_patient.sex, v_patient.birthdate, v_end)).eligible
      OR recallopen(v_patient.patientid, v_type);
    IF NOT v_patient.recalled AND (v_beg IS NULL OR v_beg <= '1900-01-01'
        OR to_char(v_patient.birthdate, 'MMDD') BETWEEN to_char(v_beg, 'MMDD') AND to_char(v_end, 'MMDD'))
      OR v_patient.lastdate > '1900-01-01' AND v_patient.lastdate + (recalleligible(v_type, v_patient.sex, v_patient.birthdate, v_end)).lasts <= v_end THEN
      PERFORM recallnew(v_patient.patientid, v_type, v_end);
    END IF;
  END LOOP;
  RETURN NEXT 1;
END
$$ LANGUAGE plpgsql;

-- Auto-generate of another type (ProviderDataSet, the type in each RoleID's SubIdentifier, the date in the DateRange's
-- EndDate): a recall due on that date for each patient the query's filter selects who has none of the type open
CREATE OR REPLACE FUNCTION providerprocessautogenerateread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
DECLARE
  v_type text := billingcriteria(p_in, '//RoleID/SubIdentifier');
  v_end date := COALESCE(billingdate(p_in, '//DateRange/EndDate'), current_date);
  v_patientid integer;
BEGIN
  FOR v_patientid IN SELECT * FROM queryfilterread(p_filter) LOOP
    IF NOT recallopen(v_patientid, v_type) THEN PERFORM recallnew(v_patientid, v_type, v_end); END IF;
  END LOOP;
END
$$ LANGUAGE plpgsql;

-- Letter 1 sent, Letter 2 sent: the shown recalls get today's letter date
CREATE OR REPLACE FUNCTION recallsprocessletter1sentread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  UPDATE recall SET letter1date = current_date, editdate = localtimestamp WHERE recallid IN (SELECT * FROM recallslist(p_in));
  SELECT 1
$$ LANGUAGE sql;
CREATE OR REPLACE FUNCTION recallsprocessletter2sentread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  UPDATE recall SET letter2date = current_date, editdate = localtimestamp WHERE recallid IN (SELECT * FROM recallslist(p_in));
  SELECT 1
$$ LANGUAGE sql;

-- Auto-bill: for each shown (billable) recall a bill of its patient by the provider, of the day the recall was completed,
-- as the day sheet's auto-bill makes one (HCP, Incomplete, its items for the user to fill in); the recall is billed
CREATE OR REPLACE FUNCTION recallsprocessautobillread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
DECLARE
  v_recall record;
  v_invoiceid integer;
  v_patientid integer;
  v_roleid integer;
  -- the site's number, which the Recalls window sends
  v_siteno text := billingcriteria(p_in, '//SiteNo/NameSpace');
BEGIN
  FOR v_recall IN SELECT * FROM recall WHERE recallid IN (SELECT * FROM recallslist(p_in)) LOOP
    INSERT INTO invoice (invoicedate, deleted) VALUES (v_recall.completeddate, FALSE) RETURNING invoiceid INTO v_invoiceid;
    INSERT INTO invoiceno (invoiceid) VALUES (v_invoiceid);
    INSERT INTO site (invoicenoid, namespace, universe) SELECT invoicenoid, v_siteno, 'SITENO' FROM invoiceno WHERE invoiceid = v_invoiceid;
    INSERT INTO patient (invoiceid, birthdate, sex) SELECT v_invoiceid, birthdate, sex FROM patient
      WHERE patientid = v_recall.patientid RETURNING patientid INTO v_patientid;
    INSERT INTO patientid (patientid, identifier) SELECT v_patientid, i.identifier FROM patientid i
      JOIN patientidtype t ON t.patientidid = i.patientidid WHERE i.patientid = v_recall.patientid AND t.code = 'LocalGuid';
    -- typed and of the site, as the Bill window writes it, with the HealthNo id whose version is the bill's
    INSERT INTO patientidtype (patientidid, code, codetable) SELECT patientidid, 'LocalGuid', 'PATIENTIDTYPE' FROM patientid WHERE patientid = v_patientid;
    INSERT INTO patientsite (patientidid, namespace, universe) SELECT patientidid, v_siteno, 'SITENO' FROM patientid WHERE patientid = v_patientid;
    WITH h AS (INSERT INTO patientid (patientid, identifier, version) SELECT v_patientid, i.identifier, i.version FROM patientid i
      JOIN patientidtype t ON t.patientidid = i.patientidid WHERE i.patientid = v_recall.patientid AND t.code = 'HealthNo'
        AND NOT COALESCE(i.deleted, FALSE) ORDER BY i.patientidid DESC LIMIT 1 RETURNING patientidid)
    INSERT INTO patientidtype (patientidid, code, codetable) SELECT patientidid, 'HealthNo', 'PATIENTIDTYPE' FROM h;
    UPDATE invoice SET version = (SELECT version FROM patientid WHERE patientid = v_patientid AND version IS NOT NULL LIMIT 1)
      WHERE invoiceid = v_invoiceid;
    INSERT INTO patientname (patientid, firstname, lastname) SELECT v_patientid, firstname, lastname FROM name
      WHERE patientid = v_recall.patientid AND NOT COALESCE(deleted, FALSE) ORDER BY nameid DESC LIMIT 1;
    INSERT INTO role (invoiceid, deleted) VALUES (v_invoiceid, FALSE) RETURNING roleid INTO v_roleid;
    -- with the provider's group (SubIdentifier), as the other bills name their provider
    INSERT INTO roleid (roleid, identifier, subidentifier, deleted) VALUES (v_roleid, billingcriteria(p_in, '//RoleID/Identifier'),
      (SELECT d.subidentifier FROM roleid d JOIN role r ON r.roleid = d.roleid WHERE r.providerid IS NOT NULL
        AND d.identifier = billingcriteria(p_in, '//RoleID/Identifier') ORDER BY d.roleidid DESC LIMIT 1), FALSE);
    INSERT INTO roletype (roleid, code, codetable) VALUES (v_roleid, billingcriteria(p_in, '//RecallList/RoleType/Code'), 'ROLETYPE');
    INSERT INTO rolename (roleid, firstname, lastname) SELECT v_roleid, n.firstname, n.lastname FROM name n
      JOIN role r ON r.providerid = n.providerid JOIN roleid d ON d.roleid = r.roleid
      WHERE d.identifier = billingcriteria(p_in, '//RoleID/Identifier') ORDER BY n.nameid DESC LIMIT 1;
    INSERT INTO rolesite (roleid, namespace) VALUES (v_roleid, v_siteno);
    INSERT INTO type (invoiceid, code, codetable) VALUES (v_invoiceid, 'HCP', 'INVOICETYPE');
    INSERT INTO sitestatus (invoiceid, code, codetable) VALUES (v_invoiceid, 'Incomplete', 'SITESTATUS');
    UPDATE recall SET billdate = current_date, editdate = localtimestamp WHERE recallid = v_recall.recallid;
  END LOOP;
  RETURN NEXT 1;
END
$$ LANGUAGE plpgsql;

-- the list itself, and the recalls each read above hands back: the list's
CREATE OR REPLACE FUNCTION recallsbyrolestatusandtyperead(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT 1' LANGUAGE sql;
CREATE OR REPLACE FUNCTION recallsbyrolestatusandtyperecallread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT * FROM recallslist(p_in)' LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION recallsprocessautogeneraterecallread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT * FROM recallslist(p_in)' LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION recallsprocessletter1sentrecallread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT * FROM recallslist(p_in)' LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION recallsprocessletter2sentrecallread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT * FROM recallslist(p_in)' LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION recallsprocessautobillrecallread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT * FROM recallslist(p_in)' LANGUAGE sql STABLE;
