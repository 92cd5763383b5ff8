-- Scheduling (issue 11): the tables and columns that AppointmentDataSet (16) writes besides those of schema.sql, and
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
CREATE OR REPLACE FUNCTION appointmentsread(p_in xml, p_billable boolean) RETURNS SETOF integer AS $$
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
  SELECT * FROM appointmentsread(p_in, FALSE) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION appointmentsbillablebyproviderread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM appointmentsread(p_in, TRUE) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION appointmentsbyproviderproviderread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM appointmentsread(p_in, FALSE) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION appointmentsbypatientread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM appointmentsread(p_in, FALSE) $$ LANGUAGE sql STABLE;
CREATE OR REPLACE FUNCTION appointmentsbypatientandproviderread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM appointmentsread(p_in, FALSE) $$ LANGUAGE sql STABLE;

-- A provider's schedules (ProviderDataSet, ModifyRead Schedule: the day and month views, the Schedule tab): the provider
-- of the role id asked for.
CREATE OR REPLACE FUNCTION providerscheduleread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT DISTINCT role.providerid FROM role JOIN roleid ON roleid.roleid = role.roleid
  WHERE role.providerid IS NOT NULL AND roleid.identifier = billingcriteria(p_in, '//RoleID/Identifier')
$$ LANGUAGE sql STABLE;
