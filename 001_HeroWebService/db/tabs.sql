-- The patient chart's record tabs (CdsDataSet 14, ModifyRead Appointment, Encounter, Rx, Requisition, Lab ... and
-- Progress) read the patient's records under the patient, with their names, statuses, users and domains as
-- <Record><Table>: a record carries the patient whose copy its window writes under it (the record with the copy's
-- identifier), and the tab's tables are views over the window's.
DO $$ DECLARE v_table text;
BEGIN
  FOREACH v_table IN ARRAY ARRAY['encounter', 'rx', 'requisition', 'lab', 'task', 'referral', 'attachment'] LOOP
    EXECUTE format('ALTER TABLE %I ADD IF NOT EXISTS patientid integer', v_table);
  END LOOP;
  EXECUTE COALESCE((SELECT 'DROP TABLE ' || string_agg(quote_ident(tablename), ', ') || ' CASCADE' FROM pg_tables WHERE schemaname = 'public'
    AND tablename IN ('encounterrolename', 'encounterstatus', 'encounteruser', 'encounterdomain', 'rxrolename', 'rxuser', 'rxdomain',
      'requisitionrolename', 'requisitionstatus', 'requisitionuser', 'requisitiondomain', 'labstatus', 'progressrolename', 'progressuser',
      'progressdomain', 'progress')), 'SELECT 1');
END $$;
-- the patient record (not a copy under another record) with an identifier
CREATE OR REPLACE FUNCTION patientrecord(p_identifier text) RETURNS integer AS $$
  SELECT min(p.patientid) FROM patient p JOIN patientid i ON i.patientid = p.patientid WHERE i.identifier = p_identifier
    AND num_nonnulls(p.appointmentid, p.attachmentid, p.encounterid, p.invoiceid, p.labid, p.paymentid, p.referralid,
      p.requisitionid, p.rxid, p.taskid) = 0
$$ LANGUAGE sql STABLE;
-- a prescription's item is active while it runs: long term, or to its end date (12/30/1899: none).
CREATE OR REPLACE FUNCTION rxitemactive(p_longterm boolean, p_enddate timestamp) RETURNS boolean AS
  'SELECT COALESCE(p_longterm, FALSE) OR p_enddate IS NULL OR p_enddate < ''1900-01-01'' OR p_enddate >= current_date' LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION recordpatientid() RETURNS trigger AS $$
DECLARE
  v_copy jsonb := (SELECT to_jsonb(patient) FROM patient WHERE patientid = NEW.patientid);
  v_patientid integer := patientrecord(NEW.identifier);
  v_table text;
BEGIN
  FOREACH v_table IN ARRAY ARRAY['appointment', 'encounter', 'rx', 'requisition', 'lab', 'task', 'referral', 'attachment'] LOOP
    IF v_patientid IS NOT NULL AND v_copy ->> (v_table || 'id') IS NOT NULL THEN
      EXECUTE format('UPDATE %I SET patientid = $1 WHERE %I = $2', v_table, v_table || 'id')
        USING v_patientid, CAST(v_copy ->> (v_table || 'id') AS integer);
    END IF;
  END LOOP;
  -- an appointment's or a bill's copy, written without a birth date (an appointment's with its LocalGuid id and name
  -- alone), reads back with the patient's; an appointment's also with the patient's HealthNo id and its version
  UPDATE patient SET birthdate = (SELECT birthdate FROM patient WHERE patientid = v_patientid) WHERE patientid = NEW.patientid
    AND num_nonnulls(appointmentid, invoiceid) > 0 AND (birthdate IS NULL OR birthdate < '1900-01-01');
  WITH h AS (INSERT INTO patientid (patientid, identifier, version) SELECT NEW.patientid, i.identifier, i.version FROM patientid i
    JOIN patientidtype t ON t.patientidid = i.patientidid WHERE i.patientid = v_patientid AND t.code = 'HealthNo'
      AND v_copy ->> 'appointmentid' IS NOT NULL AND NOT COALESCE(i.deleted, FALSE)
      AND NOT EXISTS (SELECT 1 FROM patientid c WHERE c.patientid = NEW.patientid AND c.identifier = i.identifier)
    ORDER BY i.patientidid DESC LIMIT 1 RETURNING patientidid)
  INSERT INTO patientidtype (patientidid, code, codetable) SELECT patientidid, 'HealthNo', 'PATIENTIDTYPE' FROM h;
  RETURN NULL;
END $$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER recordpatientid AFTER INSERT OR UPDATE OF identifier ON patientid FOR EACH ROW
  WHEN (NEW.identifier <> '') EXECUTE FUNCTION recordpatientid();
UPDATE patientid SET identifier = identifier WHERE patientid IN (SELECT patientid FROM patient
  WHERE num_nonnulls(appointmentid, attachmentid, encounterid, labid, referralid, requisitionid, rxid, taskid) > 0);

-- an encounter is active until it is archived, a requisition while it is pending (their windows' Status)
CREATE OR REPLACE FUNCTION recordactive() RETURNS trigger AS $$
BEGIN
  UPDATE encounter SET active = NEW.code <> 'Archive' WHERE encounterid = NEW.encounterid;
  UPDATE requisition SET active = NEW.code = 'Pending' WHERE requisitionid = NEW.requisitionid;
  RETURN NULL;
END $$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER recordactive AFTER INSERT OR UPDATE OF code ON status FOR EACH ROW
  WHEN (NEW.encounterid IS NOT NULL OR NEW.requisitionid IS NOT NULL) EXECUTE FUNCTION recordactive();
UPDATE status SET code = code WHERE encounterid IS NOT NULL OR requisitionid IS NOT NULL;

CREATE OR REPLACE VIEW "encounterrolename" AS SELECT n.rolenameid AS encounterrolenameid, r.encounterid, n.firstname, n.lastname FROM rolename n JOIN role r ON r.roleid = n.roleid;
CREATE OR REPLACE VIEW "encounterstatus" AS SELECT statusid AS encounterstatusid, encounterid, code FROM status;
CREATE OR REPLACE VIEW "encounteruser" AS SELECT userid AS encounteruserid, encounterid, code FROM "user";
CREATE OR REPLACE VIEW "encounterdomain" AS SELECT domainid AS encounterdomainid, encounterid, code FROM domain;
CREATE OR REPLACE VIEW "rxrolename" AS SELECT n.rolenameid AS rxrolenameid, r.rxid, n.firstname, n.lastname FROM rolename n JOIN role r ON r.roleid = n.roleid;
CREATE OR REPLACE VIEW "rxuser" AS SELECT userid AS rxuserid, rxid, code FROM "user";
CREATE OR REPLACE VIEW "rxdomain" AS SELECT domainid AS rxdomainid, rxid, code FROM domain;
CREATE OR REPLACE VIEW "requisitionrolename" AS SELECT n.rolenameid AS requisitionrolenameid, r.requisitionid, n.firstname, n.lastname FROM rolename n JOIN role r ON r.roleid = n.roleid;
CREATE OR REPLACE VIEW "requisitionstatus" AS SELECT statusid AS requisitionstatusid, requisitionid, code FROM status;
CREATE OR REPLACE VIEW "requisitionuser" AS SELECT userid AS requisitionuserid, requisitionid, code FROM "user";
CREATE OR REPLACE VIEW "requisitiondomain" AS SELECT domainid AS requisitiondomainid, requisitionid, code FROM domain;
CREATE OR REPLACE VIEW "labstatus" AS SELECT statusid AS labstatusid, labitemid, code, description FROM status;

-- the Progress tab: one row per record of the patient, keyed by the record's key and its type (HeroApplication.Types),
-- with the record's number, which opens it
CREATE OR REPLACE VIEW "progress" AS
  SELECT appointmentid * 100 + 3 AS progressid, patientid, active, editdate, begdate AS progressdate, 3 AS type,
    (SELECT min(identifier) FROM appointmentno n WHERE n.appointmentid = r.appointmentid) AS progressno FROM appointment r
  UNION ALL SELECT encounterid * 100 + 5, patientid, active, editdate, encounterdate, 5,
    (SELECT min(identifier) FROM encounterno n WHERE n.encounterid = r.encounterid) FROM encounter r
  UNION ALL SELECT rxid * 100 + 7, patientid, EXISTS (SELECT 1 FROM rxitem i WHERE i.rxid = r.rxid AND rxitemactive(i.longterm, i.enddate)), editdate, rxdate, 7,
    (SELECT min(identifier) FROM rxno n WHERE n.rxid = r.rxid) FROM rx r
  UNION ALL SELECT requisitionid * 100 + 8, patientid, active, editdate, requisitiondate, 8,
    (SELECT min(identifier) FROM requisitionno n WHERE n.requisitionid = r.requisitionid) FROM requisition r
  UNION ALL SELECT labid * 100 + 9, patientid, EXISTS (SELECT 1 FROM labitem i WHERE i.labid = r.labid AND i.active), NULL, labdate, 9,
    (SELECT min(identifier) FROM labno n WHERE n.labid = r.labid) FROM lab r
  UNION ALL SELECT taskid * 100 + 16, patientid, active, editdate, duedate, 16,
    (SELECT min(identifier) FROM taskno n WHERE n.taskid = r.taskid) FROM task r
  UNION ALL SELECT referralid * 100 + 17, patientid, active, editdate, referraldate, 17,
    (SELECT min(identifier) FROM referralno n WHERE n.referralid = r.referralid) FROM referral r
  UNION ALL SELECT attachmentid * 100 + 18, patientid, active, editdate, receivedate, 18,
    (SELECT min(identifier) FROM attachmentno n WHERE n.attachmentid = r.attachmentid) FROM attachment r;
CREATE OR REPLACE VIEW "progressrolename" AS SELECT n.rolenameid AS progressrolenameid, COALESCE(r.appointmentid * 100 + 3,
    r.encounterid * 100 + 5, r.rxid * 100 + 7, r.requisitionid * 100 + 8, r.labid * 100 + 9, r.referralid * 100 + 17,
    r.attachmentid * 100 + 18) AS progressid, n.firstname, n.lastname FROM rolename n JOIN role r ON r.roleid = n.roleid;
CREATE OR REPLACE VIEW "progressuser" AS SELECT userid AS progressuserid, COALESCE(appointmentid * 100 + 3, encounterid * 100 + 5,
    rxid * 100 + 7, requisitionid * 100 + 8, taskid * 100 + 16, referralid * 100 + 17, attachmentid * 100 + 18) AS progressid, code FROM "user";
CREATE OR REPLACE VIEW "progressdomain" AS SELECT domainid AS progressdomainid, COALESCE(appointmentid * 100 + 3, encounterid * 100 + 5,
    rxid * 100 + 7, requisitionid * 100 + 8, taskid * 100 + 16, referralid * 100 + 17, attachmentid * 100 + 18) AS progressid, code FROM domain;

-- The Rx and CPP tabs (ModifyRead Rx, Profile) show a prescription's items active while they run (rxitemactive): the read
-- marks them as of today, for the patient of the ID asked for.
CREATE OR REPLACE FUNCTION patientsrxread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  UPDATE rxitem SET active = rxitemactive(longterm, enddate) FROM rx
  WHERE rx.rxid = rxitem.rxid AND rx.patientid = patientrecord(billingcriteria(p_in, '//PatientID/Identifier'));
  SELECT patientrecord(billingcriteria(p_in, '//PatientID/Identifier'));
$$ LANGUAGE sql;
CREATE OR REPLACE FUNCTION patientsprofileread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS
  'SELECT * FROM patientsrxread(p_in, p_filter, p_siteno)' LANGUAGE sql;

-- Lab results come to a site from its FMS at a transmission (LabDataSet 21, HeroApplication.ProxyReplicateCallBack),
-- each once: the FMS hands on what it has from the labs (not Replicated). A result's patient is the one whose identifier
-- its patient holds, or else the patient of the requisition whose number it quotes.
ALTER TABLE "lab" ADD IF NOT EXISTS "replicated" boolean;
CREATE OR REPLACE FUNCTION labrequisition() RETURNS trigger AS $$
BEGIN
  UPDATE lab SET patientid = (SELECT min(r.patientid) FROM requisition r JOIN requisitionno n ON n.requisitionid = r.requisitionid
    WHERE n.identifier = NEW.requistionno) WHERE labid = NEW.labid AND patientid IS NULL;
  RETURN NULL;
END $$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER labrequisition AFTER INSERT OR UPDATE OF requistionno ON lab FOR EACH ROW
  WHEN (NEW.requisitionid IS NULL AND NEW.requistionno <> '') EXECUTE FUNCTION labrequisition();
