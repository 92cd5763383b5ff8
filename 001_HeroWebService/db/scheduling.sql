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
