-- Scheduling: the tables and columns that AppointmentDataSet (16) writes besides those of schema.sql, and
-- the read functions (<DataSet><ModifyRead>Read) of the scheduling windows.

-- an appointment: its location, and its patient, roles (provider, referring) and site as rows of the shared tables
ALTER TABLE "appointment" ADD IF NOT EXISTS "location" text;
ALTER TABLE "patient" ADD IF NOT EXISTS "appointmentid" integer REFERENCES "appointment" ON DELETE CASCADE;
ALTER TABLE "role" ADD IF NOT EXISTS "appointmentid" integer REFERENCES "appointment" ON DELETE CASCADE;
ALTER TABLE "site" ADD IF NOT EXISTS "appointmentnoid" integer REFERENCES "appointmentno" ON DELETE CASCADE, ADD IF NOT EXISTS "universe" text;
CREATE TABLE IF NOT EXISTS "patientname" (patientnameid serial PRIMARY KEY);
ALTER TABLE "patientname" ADD IF NOT EXISTS "patientid" integer, ADD IF NOT EXISTS "firstname" text, ADD IF NOT EXISTS "lastname" text;
CREATE TABLE IF NOT EXISTS "status" (statusid serial PRIMARY KEY);
CREATE TABLE IF NOT EXISTS "priority" (priorityid serial PRIMARY KEY);
CREATE TABLE IF NOT EXISTS "type" (typeid serial PRIMARY KEY);
CREATE TABLE IF NOT EXISTS "user" (userid serial PRIMARY KEY);
CREATE TABLE IF NOT EXISTS "domain" (domainid serial PRIMARY KEY);
ALTER TABLE "status" ADD IF NOT EXISTS "appointmentid" integer REFERENCES "appointment" ON DELETE CASCADE, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text;
ALTER TABLE "priority" ADD IF NOT EXISTS "appointmentid" integer REFERENCES "appointment" ON DELETE CASCADE, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text;
ALTER TABLE "type" ADD IF NOT EXISTS "appointmentid" integer REFERENCES "appointment" ON DELETE CASCADE, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text, ADD IF NOT EXISTS "description" text;
ALTER TABLE "user" ADD IF NOT EXISTS "appointmentid" integer REFERENCES "appointment" ON DELETE CASCADE, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text;
ALTER TABLE "domain" ADD IF NOT EXISTS "appointmentid" integer REFERENCES "appointment" ON DELETE CASCADE, ADD IF NOT EXISTS "code" text, ADD IF NOT EXISTS "codetable" text;

-- The appointment lists (AppointmentsDataSet 1003) show an appointment's patient IDs and name and its roles' ID, type and
-- name as children of the appointment itself: a row written under the appointment's Patient or Role carries its key too.
ALTER TABLE "patientid" ADD IF NOT EXISTS "appointmentid" integer;
ALTER TABLE "patientname" ADD IF NOT EXISTS "appointmentid" integer;
ALTER TABLE "roleid" ADD IF NOT EXISTS "appointmentid" integer;
ALTER TABLE "roletype" ADD IF NOT EXISTS "appointmentid" integer;
ALTER TABLE "rolename" ADD IF NOT EXISTS "appointmentid" integer;
CREATE OR REPLACE FUNCTION appointmentpatient() RETURNS trigger AS $$
BEGIN
  NEW.appointmentid := COALESCE(NEW.appointmentid, (SELECT appointmentid FROM patient WHERE patientid = NEW.patientid));
  RETURN NEW;
END $$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER appointmentpatient BEFORE INSERT ON patientid FOR EACH ROW EXECUTE FUNCTION appointmentpatient();
CREATE OR REPLACE TRIGGER appointmentpatient BEFORE INSERT ON patientname FOR EACH ROW EXECUTE FUNCTION appointmentpatient();
CREATE OR REPLACE FUNCTION appointmentrole() RETURNS trigger AS $$
BEGIN
  NEW.appointmentid := COALESCE(NEW.appointmentid, (SELECT appointmentid FROM role WHERE roleid = NEW.roleid));
  RETURN NEW;
END $$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER appointmentrole BEFORE INSERT ON roleid FOR EACH ROW EXECUTE FUNCTION appointmentrole();
CREATE OR REPLACE TRIGGER appointmentrole BEFORE INSERT ON roletype FOR EACH ROW EXECUTE FUNCTION appointmentrole();
CREATE OR REPLACE TRIGGER appointmentrole BEFORE INSERT ON rolename FOR EACH ROW EXECUTE FUNCTION appointmentrole();

-- The appointments a list asks for (Appointments.Datas, FindAppointment): of the patient (LocalGuid) and/or the provider
-- (role id, not as referring), from DateRange BegDate up to EndDate (12/30/1899: open); Billable only the completed ones.
CREATE OR REPLACE FUNCTION appointmentslist(p_in xml, p_billable boolean) RETURNS SETOF integer AS $$
  SELECT appointment.appointmentid FROM appointment,
    (SELECT billingcriteria(p_in, '//PatientID/Identifier') AS patient, billingcriteria(p_in, '//RoleID/Identifier') AS role,
      billingdate(p_in, '//DateRange/BegDate') AS begdate, billingdate(p_in, '//DateRange/EndDate') AS enddate) AS c
  WHERE (c.patient IS NULL OR EXISTS (SELECT 1 FROM patientid WHERE patientid.appointmentid = appointment.appointmentid
      AND patientid.identifier = c.patient))
    AND (c.role IS NULL OR EXISTS (SELECT 1 FROM role JOIN roleid ON roleid.roleid = role.roleid
      WHERE role.appointmentid = appointment.appointmentid AND roleid.identifier = c.role
        AND NOT EXISTS (SELECT 1 FROM roletype WHERE roletype.roleid = role.roleid AND roletype.code = 'REF')))
    AND (c.begdate IS NULL OR c.begdate <= '1900-01-01' OR appointment.begdate >= c.begdate)
    AND (c.enddate IS NULL OR c.enddate <= '1900-01-01' OR appointment.begdate < c.enddate)
    AND (NOT p_billable OR EXISTS (SELECT 1 FROM status WHERE status.appointmentid = appointment.appointmentid AND status.code = 'Completed'))
  ORDER BY appointment.begdate, appointment.appointmentid
$$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION appointmentsbyproviderread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM appointmentslist(p_in, FALSE) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION appointmentsbillablebyproviderread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM appointmentslist(p_in, TRUE) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION appointmentsbyproviderproviderread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM appointmentslist(p_in, FALSE) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION appointmentsbypatientread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM appointmentslist(p_in, FALSE) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION appointmentsbypatientandproviderread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM appointmentslist(p_in, FALSE) $$ LANGUAGE sql STABLE;

-- A provider's schedules (ProviderDataSet, ModifyRead Schedule: the day and month views, the Schedule tab): the provider
-- of the role id asked for, with its schedules that begin in the DateRange.
CREATE OR REPLACE FUNCTION providerscheduleread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT DISTINCT role.providerid FROM role JOIN roleid ON roleid.roleid = role.roleid
  WHERE role.providerid IS NOT NULL AND roleid.identifier = billingcriteria(p_in, '//RoleID/Identifier')
$$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION providerschedulescheduleread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT scheduleid FROM schedule, (SELECT billingdate(p_in, '//DateRange/BegDate') AS begdate, billingdate(p_in, '//DateRange/EndDate') AS enddate) AS c
  WHERE (c.begdate IS NULL OR c.begdate <= '1900-01-01' OR schedule.begdate >= c.begdate)
    AND (c.enddate IS NULL OR c.enddate <= '1900-01-01' OR schedule.begdate < c.enddate)
$$ LANGUAGE sql STABLE;

-- The Provider window's Schedule and Security tabs merge their read into the record the window holds (and the month view
-- its Schedule read into the record read again, which it writes): those reads leave out the provider's other rows, as
-- the window's own read leaves these out (setup.sql), so that no row is merged in a second time beside its copy (the
-- rows without a key of their own: role and name types ...) and written again.
DO $$
DECLARE strName text;
BEGIN
  FOREACH strName IN ARRAY ARRAY['providerscheduleroleread', 'providerschedulenameread', 'providerscheduleaddressread', 'providerschedulephonenoread', 'providerschedulesecurityread', 'providersecurityroleread', 'providersecuritynameread', 'providersecurityaddressread', 'providersecurityphonenoread', 'providersecurityscheduleread'] LOOP
    EXECUTE format('CREATE OR REPLACE FUNCTION %I(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $f$ SELECT NULL::integer WHERE FALSE $f$ LANGUAGE sql', strName);
  END LOOP;
END
$$;

-- The free-slot search (FindSchedule, SchedulesDataSet 1005) and the month view's day fills: the schedules of the provider
-- (ID, "*" any) and type ("*" any) in the DateRange, on the DayRange's weekday and in the TimeRange's hours when given,
-- not blocked, with at least DurationRange's minutes (its EndDate past 12/30/1899) not taken by the provider's appointments.
CREATE OR REPLACE FUNCTION schedulesread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT s.scheduleid FROM schedule s,
    (SELECT billingcriteria(p_in, '//ID/Identifier') AS role, billingcriteria(p_in, '//ScheduleType/Code') AS type,
      billingdate(p_in, '//DateRange/BegDate') AS begdate, billingdate(p_in, '//DateRange/EndDate') AS enddate,
      billingdate(p_in, '//DayRange/BegDate') AS day, billingdate(p_in, '//TimeRange/BegDate') AS begtime,
      billingdate(p_in, '//TimeRange/EndDate') AS endtime,
      CAST(extract(epoch FROM billingdate(p_in, '//DurationRange/EndDate') - timestamp '1899-12-30') / 60 AS integer) AS minutes) AS c
  WHERE NOT COALESCE(s.deleted, FALSE) AND NOT COALESCE(s.blocked, FALSE)
    AND (c.role IS NULL OR s.providerid IN (SELECT role.providerid FROM role JOIN roleid ON roleid.roleid = role.roleid
      WHERE roleid.identifier = c.role))
    AND (c.type IS NULL OR EXISTS (SELECT 1 FROM scheduletype t WHERE t.scheduleid = s.scheduleid AND t.code = c.type))
    AND (c.begdate IS NULL OR c.begdate <= '1900-01-01' OR s.begdate >= c.begdate)
    AND (c.enddate IS NULL OR c.enddate <= '1900-01-01' OR s.begdate < c.enddate)
    AND (c.day IS NULL OR c.day <= '1900-01-01' OR extract(dow FROM s.begdate) = extract(dow FROM c.day))
    AND (c.begtime IS NULL OR c.begtime <= '1900-01-01' OR CAST(s.begdate AS time) >= CAST(c.begtime AS time))
    AND (c.endtime IS NULL OR c.endtime <= '1900-01-01' OR CAST(s.begdate AS time) <= CAST(c.endtime AS time))
    AND (COALESCE(c.minutes, 0) <= 0 OR extract(epoch FROM s.enddate - s.begdate) / 60 - COALESCE((SELECT
      sum(extract(epoch FROM LEAST(a.enddate, s.enddate) - GREATEST(a.begdate, s.begdate)) / 60) FROM appointment a
      WHERE a.begdate < s.enddate AND a.enddate > s.begdate AND EXISTS (SELECT 1 FROM role JOIN roleid ON roleid.roleid = role.roleid
        WHERE role.appointmentid = a.appointmentid AND role.providerid IS NULL AND roleid.identifier IN (SELECT roleid.identifier
          FROM role JOIN roleid ON roleid.roleid = role.roleid WHERE role.providerid = s.providerid))), 0) >= c.minutes)
  ORDER BY s.begdate, s.scheduleid
$$ LANGUAGE sql STABLE;

-- The free-slot search's reply carries each schedule's provider (ProviderSchedule with its Role/RoleType/RoleID and
-- Name; FindSchedule hands the picked slot's provider to the appointment): a ProviderSchedule a schedule, under which
-- the provider's roles and names are copied when the schedule is written (or given to a provider; and once for the
-- schedules written before).
CREATE OR REPLACE VIEW "providerschedule" AS SELECT scheduleid AS providerscheduleid, scheduleid FROM schedule;
ALTER TABLE "role" ADD IF NOT EXISTS "providerscheduleid" integer REFERENCES "schedule" ON DELETE CASCADE;
ALTER TABLE "name" ADD IF NOT EXISTS "providerscheduleid" integer REFERENCES "schedule" ON DELETE CASCADE;
CREATE OR REPLACE FUNCTION scheduleprovider() RETURNS trigger AS $$
DECLARE r record; v_role integer;
BEGIN
  DELETE FROM role WHERE providerscheduleid = NEW.scheduleid;
  DELETE FROM name WHERE providerscheduleid = NEW.scheduleid;
  FOR r IN SELECT roleid FROM role WHERE providerid = NEW.providerid LOOP
    INSERT INTO role (providerscheduleid) VALUES (NEW.scheduleid) RETURNING roleid INTO v_role;
    INSERT INTO roleid (roleid, identifier) SELECT v_role, identifier FROM roleid WHERE roleid = r.roleid;
    INSERT INTO roletype (roleid, code) SELECT v_role, code FROM roletype WHERE roleid = r.roleid;
  END LOOP;
  INSERT INTO name (providerscheduleid, firstname, lastname) SELECT NEW.scheduleid, firstname, lastname FROM name WHERE providerid = NEW.providerid;
  RETURN NULL;
END $$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER scheduleprovider AFTER INSERT OR UPDATE OF providerid ON schedule FOR EACH ROW EXECUTE FUNCTION scheduleprovider();
UPDATE schedule s SET providerid = providerid WHERE NOT EXISTS (SELECT 1 FROM name WHERE name.providerscheduleid = s.scheduleid);

-- The day view's print (Appointments, File›Print): the provider's day sheet, each slot's appointments (ScheduleDay).
INSERT INTO report (alldata, code, context, datasettype, daterange, description, override, query, xmltext, deleted)
SELECT FALSE, 'Appointments', 'Appointments', 33, TRUE, 'Day sheet', '', FALSE,
  '<Report><DataSource RecordsetPattern="/Root/*/ScheduleDay/ScheduleSlot/Appointment" /><Sections>'
  '<Section Type="PageHeader" Name="PageHeader"><Control Type="Label" Name="lblTitle" Text="Appointments" /></Section>'
  '<Section Type="Detail" Name="Detail"><Control Type="TextBox" Name="txtBegDate" DataField="BegDate" />'
  '<Control Type="TextBox" Name="txtLastName" DataField="PatientName/LastName" /><Control Type="TextBox" Name="txtFirstName" DataField="PatientName/FirstName" />'
  '<Control Type="TextBox" Name="txtStatus" DataField="Status/Code" /><Control Type="TextBox" Name="txtProvider" DataField="../../RoleName/LastName" />'
  '</Section></Sections></Report>', FALSE
WHERE NOT EXISTS (SELECT 1 FROM report WHERE code = 'Appointments' AND context = 'Appointments');

-- The patient chart's Appointment tab (CdsDataSet 14, ModifyRead Appointment) reads the patient's appointments under the
-- patient, with their status, type, roles ... as Appointment<Table>: an appointment carries the patient whose copy the
-- Appointment window writes under it (the record with the copy's identifier, tabs.sql), and the tab's tables are the
-- window's.
ALTER TABLE "appointment" ADD IF NOT EXISTS "patientid" integer;
DO $$ DECLARE v_table text;
BEGIN
  FOREACH v_table IN ARRAY ARRAY['appointmentrolename', 'appointmentroletype', 'appointmentrole', 'appointmenttype', 'appointmentstatus',
      'appointmentpriority', 'appointmentuser', 'appointmentdomain'] LOOP
    IF EXISTS (SELECT 1 FROM pg_tables WHERE schemaname = 'public' AND tablename = v_table) THEN
      EXECUTE format('DROP TABLE %I CASCADE', v_table);
    END IF;
  END LOOP;
END $$;
CREATE OR REPLACE VIEW "appointmentrole" AS SELECT roleid AS appointmentroleid, appointmentid FROM role;
CREATE OR REPLACE VIEW "appointmentroletype" AS SELECT roletypeid AS appointmentroletypeid, roleid AS appointmentroleid, code FROM roletype;
CREATE OR REPLACE VIEW "appointmentrolename" AS SELECT rolenameid AS appointmentrolenameid, roleid AS appointmentroleid, firstname, lastname FROM rolename;
CREATE OR REPLACE VIEW "appointmenttype" AS SELECT typeid AS appointmenttypeid, appointmentid, code, description FROM "type";
CREATE OR REPLACE VIEW "appointmentstatus" AS SELECT statusid AS appointmentstatusid, appointmentid, code FROM status;
CREATE OR REPLACE VIEW "appointmentpriority" AS SELECT priorityid AS appointmentpriorityid, appointmentid, code FROM priority;
CREATE OR REPLACE VIEW "appointmentuser" AS SELECT userid AS appointmentuserid, appointmentid, code FROM "user";
CREATE OR REPLACE VIEW "appointmentdomain" AS SELECT domainid AS appointmentdomainid, appointmentid, code FROM domain;

-- A bill written with DoCloseAppointment (the Bill window's Close Appointment, the day view's Auto-bill) closes the
-- appointment it was made for: its patient's, of the bill's provider (not as referring), on the bill's date; Closed, or
-- Closed/N.S. after a No Show, as DayView.CloseAppointment writes it (which the client runs when the bill's provider is
-- another's). At the end of the save, when the bill's patient and role rows are written.
CREATE OR REPLACE FUNCTION invoicecloseappointment() RETURNS trigger AS $$
DECLARE v record;
BEGIN
  FOR v IN SELECT a.appointmentid, (SELECT code FROM status WHERE status.appointmentid = a.appointmentid ORDER BY statusid DESC LIMIT 1) AS code
    FROM appointment a WHERE CAST(a.begdate AS date) = CAST(NEW.invoicedate AS date)
      AND EXISTS (SELECT 1 FROM patient JOIN patientid b ON b.patientid = patient.patientid JOIN patientid p ON p.identifier = b.identifier
        WHERE patient.invoiceid = NEW.invoiceid AND p.appointmentid = a.appointmentid)
      AND EXISTS (SELECT 1 FROM role JOIN roleid b ON b.roleid = role.roleid, role r JOIN roleid d ON d.roleid = r.roleid
        WHERE role.invoiceid = NEW.invoiceid AND r.appointmentid = a.appointmentid AND d.identifier = b.identifier
          AND NOT EXISTS (SELECT 1 FROM roletype WHERE roletype.roleid IN (role.roleid, r.roleid) AND roletype.code = 'REF')) LOOP
    IF COALESCE(v.code, '') NOT LIKE 'Closed%' THEN
      DELETE FROM status WHERE appointmentid = v.appointmentid;
      INSERT INTO status (appointmentid, code, codetable)
        VALUES (v.appointmentid, CASE WHEN v.code = 'No Show' THEN 'Closed/N.S.' ELSE 'Closed' END, 'APPTSTATUS');
    END IF;
  END LOOP;
  RETURN NULL;
END $$ LANGUAGE plpgsql;
DROP TRIGGER IF EXISTS invoicecloseappointment ON "invoice";
CREATE CONSTRAINT TRIGGER invoicecloseappointment AFTER INSERT ON "invoice" DEFERRABLE INITIALLY DEFERRED FOR EACH ROW
  WHEN (NEW.docloseappointment) EXECUTE FUNCTION invoicecloseappointment();
