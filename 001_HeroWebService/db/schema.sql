-- The HEROCMS database in PostgreSQL, in its plainest working form (README: load into the database herocms).
-- One table per table of the typed DataSets that the server writes (Cds, Provider, Config, Synchronize, Licence, Audit,
-- UpDate, Code), named like them and unquoted in use (so lower case); each has the key <table>id and a <parent>id for
-- each table it hangs under in a DataSet. HeroClass.DataProcess (DataProcessServer.vb) matches DataSet tables and
-- columns to these by name; the tables only searches send (PatientsDataSet's PatientIDSite, StatusNSite ...) have none.

-- what the client's SQL (Query.vb) calls and SQL Server has built in
CREATE FUNCTION isnull(anyelement, anyelement) RETURNS anyelement AS 'SELECT COALESCE($1, $2)' LANGUAGE sql IMMUTABLE;
CREATE SCHEMA dbo;
-- the value of "Key: value" in a Notes text (the template form's lines)
CREATE FUNCTION dbo.keyvalueextract(p_notes text, p_key text) RETURNS text AS $$
  SELECT trim(substr(ltrim(line), length(p_key) + 2)) FROM regexp_split_to_table(p_notes, E'\r?\n') AS line
  WHERE position(lower(p_key) || ':' IN lower(ltrim(line))) = 1 LIMIT 1
$$ LANGUAGE sql IMMUTABLE;

CREATE TABLE "patient" (
  patientid serial PRIMARY KEY,
  "birthdate" timestamp,
  "deathdate" timestamp,
  "email" text,
  "fhn" boolean,
  "inactive" boolean,
  "notes" text,
  "rereplicate" boolean,
  "rosterdate" timestamp,
  "sex" text,
  "deleted" boolean
);
CREATE TABLE "patientid" (
  patientidid serial PRIMARY KEY,
  patientid integer,
  "deleted" boolean,
  "enddate" timestamp,
  "identifier" text,
  "subidentifier" text,
  "version" text
);
CREATE TABLE "patientassignor" (
  patientassignorid serial PRIMARY KEY,
  patientidid integer,
  "namespace" text,
  "universe" text
);
CREATE TABLE "patientidtype" (
  patientidtypeid serial PRIMARY KEY,
  patientidid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "patientsite" (
  patientsiteid serial PRIMARY KEY,
  patientidid integer,
  "namespace" text,
  "universe" text
);
CREATE TABLE "patientstatus" (
  patientstatusid serial PRIMARY KEY,
  patientidid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "address" (
  addressid serial PRIMARY KEY,
  patientid integer,
  providerid integer,
  "address1" text,
  "address2" text,
  "city" text,
  "deleted" boolean,
  "postal" text
);
CREATE TABLE "province" (
  provinceid serial PRIMARY KEY,
  addressid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "country" (
  countryid serial PRIMARY KEY,
  addressid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "addresstype" (
  addresstypeid serial PRIMARY KEY,
  addressid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "alert" (
  alertid serial PRIMARY KEY,
  patientid integer,
  "begdate" timestamp,
  "confidential" boolean,
  "deleted" boolean,
  "editdate" timestamp,
  "enddate" timestamp,
  "notes" text
);
CREATE TABLE "alerttype" (
  alerttypeid serial PRIMARY KEY,
  alertid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "alertuser" (
  alertuserid serial PRIMARY KEY,
  alertid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "alertdomain" (
  alertdomainid serial PRIMARY KEY,
  alertid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "allergy" (
  allergyid serial PRIMARY KEY,
  patientid integer,
  "date" timestamp,
  "confidential" boolean,
  "deleted" boolean,
  "editdate" timestamp,
  "notes" text
);
CREATE TABLE "severity" (
  severityid serial PRIMARY KEY,
  allergyid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "reaction" (
  reactionid serial PRIMARY KEY,
  allergyid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "allergydrugdin" (
  allergydrugdinid serial PRIMARY KEY,
  allergyid integer,
  "brandname" text,
  "din" text
);
CREATE TABLE "drugingredientlist" (
  drugingredientlistid serial PRIMARY KEY,
  allergyid integer,
  "description" text,
  "seq" text
);
CREATE TABLE "drugingredient" (
  drugingredientid serial PRIMARY KEY,
  allergyid integer,
  "description" text,
  "seq" integer
);
CREATE TABLE "ingredientbase" (
  ingredientbaseid serial PRIMARY KEY,
  allergyid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "specificallergy" (
  specificallergyid serial PRIMARY KEY,
  allergyid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "allergycode" (
  allergycodeid serial PRIMARY KEY,
  allergyid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "allergyuser" (
  allergyuserid serial PRIMARY KEY,
  allergyid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "allergydomain" (
  allergydomainid serial PRIMARY KEY,
  allergyid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "contact" (
  contactid serial PRIMARY KEY,
  patientid integer,
  "date" timestamp,
  "deleted" boolean,
  "editdate" timestamp,
  "notes" text
);
CREATE TABLE "contacttype" (
  contacttypeid serial PRIMARY KEY,
  contactid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "contactname" (
  contactnameid serial PRIMARY KEY,
  contactid integer,
  "deleted" boolean,
  "firstname" text,
  "lastname" text,
  "middlename" text,
  "title" text
);
CREATE TABLE "contactnametype" (
  contactnametypeid serial PRIMARY KEY,
  contactnameid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "contactaddress" (
  contactaddressid serial PRIMARY KEY,
  contactid integer,
  "address1" text,
  "address2" text,
  "city" text,
  "deleted" boolean,
  "postal" text
);
CREATE TABLE "contactprovince" (
  contactprovinceid serial PRIMARY KEY,
  contactaddressid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "contactcountry" (
  contactcountryid serial PRIMARY KEY,
  contactaddressid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "contactaddresstype" (
  contactaddresstypeid serial PRIMARY KEY,
  contactaddressid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "contactphoneno" (
  contactphonenoid serial PRIMARY KEY,
  contactid integer,
  "areacode" integer,
  "deleted" boolean,
  "extension" integer,
  "memo" text,
  "phoneno" integer
);
CREATE TABLE "contactphonenotype" (
  contactphonenotypeid serial PRIMARY KEY,
  contactphonenoid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "contactuser" (
  contactuserid serial PRIMARY KEY,
  contactid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "contactdomain" (
  contactdomainid serial PRIMARY KEY,
  contactid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "family" (
  familyid serial PRIMARY KEY,
  patientid integer,
  "date" timestamp,
  "age" integer,
  "confidential" boolean,
  "deleted" boolean,
  "editdate" timestamp,
  "notes" text
);
CREATE TABLE "relationship" (
  relationshipid serial PRIMARY KEY,
  familyid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "treatment" (
  treatmentid serial PRIMARY KEY,
  familyid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "familytype" (
  familytypeid serial PRIMARY KEY,
  familyid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "familyuser" (
  familyuserid serial PRIMARY KEY,
  familyid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "familydomain" (
  familydomainid serial PRIMARY KEY,
  familyid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "immunization" (
  immunizationid serial PRIMARY KEY,
  patientid integer,
  "date" timestamp,
  "confidential" boolean,
  "deleted" boolean,
  "editdate" timestamp,
  "notes" text,
  "refused" boolean
);
CREATE TABLE "immunizationtype" (
  immunizationtypeid serial PRIMARY KEY,
  immunizationid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "immunizationuser" (
  immunizationuserid serial PRIMARY KEY,
  immunizationid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "immunizationdomain" (
  immunizationdomainid serial PRIMARY KEY,
  immunizationid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "insurance" (
  insuranceid serial PRIMARY KEY,
  patientid integer,
  "date" timestamp,
  "claimno" text,
  "deleted" boolean,
  "editdate" timestamp,
  "identifier" text,
  "name" text,
  "notes" text,
  "policyno" text
);
CREATE TABLE "insurancename" (
  insurancenameid serial PRIMARY KEY,
  insuranceid integer,
  "deleted" boolean,
  "firstname" text,
  "lastname" text,
  "title" text
);
CREATE TABLE "insurancenametype" (
  insurancenametypeid serial PRIMARY KEY,
  insurancenameid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "insurancephoneno" (
  insurancephonenoid serial PRIMARY KEY,
  insuranceid integer,
  "areacode" integer,
  "deleted" boolean,
  "extension" integer,
  "memo" text,
  "phoneno" integer
);
CREATE TABLE "insurancephonenotype" (
  insurancephonenotypeid serial PRIMARY KEY,
  insurancephonenoid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "insuranceuser" (
  insuranceuserid serial PRIMARY KEY,
  insuranceid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "insurancedomain" (
  insurancedomainid serial PRIMARY KEY,
  insuranceid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "list" (
  listid serial PRIMARY KEY,
  patientid integer,
  "deleted" boolean
);
CREATE TABLE "listcode" (
  listcodeid serial PRIMARY KEY,
  listid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "name" (
  nameid serial PRIMARY KEY,
  patientid integer,
  providerid integer,
  "deleted" boolean,
  "firstname" text,
  "lastname" text,
  "middlename" text,
  "title" text
);
CREATE TABLE "nametype" (
  nametypeid serial PRIMARY KEY,
  nameid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "omdcds" (
  omdcdsid serial PRIMARY KEY,
  patientid integer,
  "xmltext" text
);
CREATE TABLE "phoneno" (
  phonenoid serial PRIMARY KEY,
  patientid integer,
  providerid integer,
  "areacode" integer,
  "deleted" boolean,
  "extension" integer,
  "memo" text,
  "phoneno" integer,
  "sequenceno" integer
);
CREATE TABLE "phonenotype" (
  phonenotypeid serial PRIMARY KEY,
  phonenoid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "problem" (
  problemid serial PRIMARY KEY,
  patientid integer,
  "begdate" timestamp,
  "confidential" boolean,
  "deleted" boolean,
  "editdate" timestamp,
  "enddate" timestamp,
  "invoiceno" text,
  "notes" text
);
CREATE TABLE "problemtype" (
  problemtypeid serial PRIMARY KEY,
  problemid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "problemstatus" (
  problemstatusid serial PRIMARY KEY,
  problemid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "problemuser" (
  problemuserid serial PRIMARY KEY,
  problemid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "problemdomain" (
  problemdomainid serial PRIMARY KEY,
  problemid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "recall" (
  recallid serial PRIMARY KEY,
  patientid integer,
  "completeddate" timestamp,
  "count" integer,
  "deleted" boolean,
  "duedate" timestamp,
  "editdate" timestamp,
  "ineligible" boolean,
  "lastdate" timestamp,
  "letter1date" timestamp,
  "letter2date" timestamp,
  "notes" text,
  "phonedate" timestamp,
  "target" boolean
);
CREATE TABLE "recalltype" (
  recalltypeid serial PRIMARY KEY,
  recallid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "recallletter1code" (
  recallletter1codeid serial PRIMARY KEY,
  recallid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "recallletter2code" (
  recallletter2codeid serial PRIMARY KEY,
  recallid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "recallphonecode" (
  recallphonecodeid serial PRIMARY KEY,
  recallid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "recalluser" (
  recalluserid serial PRIMARY KEY,
  recallid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "recalldomain" (
  recalldomainid serial PRIMARY KEY,
  recallid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "risk" (
  riskid serial PRIMARY KEY,
  patientid integer,
  "begdate" timestamp,
  "begdatepart" integer,
  "confidential" boolean,
  "deleted" boolean,
  "editdate" timestamp,
  "enddate" timestamp,
  "enddatepart" integer,
  "notes" text,
  "quantity" text,
  "sequenceno" integer
);
CREATE TABLE "risktype" (
  risktypeid serial PRIMARY KEY,
  riskid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "riskuser" (
  riskuserid serial PRIMARY KEY,
  riskid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "riskdomain" (
  riskdomainid serial PRIMARY KEY,
  riskid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "role" (
  roleid serial PRIMARY KEY,
  patientid integer,
  providerid integer,
  "deleted" boolean,
  "locationcode" text
);
CREATE TABLE "roleid" (
  roleidid serial PRIMARY KEY,
  roleid integer,
  "identifier" text,
  "subidentifier" text,
  "deleted" boolean
);
CREATE TABLE "roletype" (
  roletypeid serial PRIMARY KEY,
  roleid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "rolename" (
  rolenameid serial PRIMARY KEY,
  roleid integer,
  "firstname" text,
  "lastname" text
);
CREATE TABLE "rolesite" (
  rolesiteid serial PRIMARY KEY,
  roleid integer,
  "namespace" text,
  "universe" text
);
CREATE TABLE "appointment" (
  appointmentid serial PRIMARY KEY,
  "active" boolean,
  "begdate" timestamp,
  "description" text,
  "editdate" timestamp,
  "enddate" timestamp,
  "notes" text
);
CREATE TABLE "appointmentno" (
  appointmentnoid serial PRIMARY KEY,
  appointmentid integer,
  "identifier" text
);
CREATE TABLE "appointmentrole" (
  appointmentroleid serial PRIMARY KEY,
  appointmentid integer
);
CREATE TABLE "appointmentroletype" (
  appointmentroletypeid serial PRIMARY KEY,
  appointmentroleid integer,
  "code" text
);
CREATE TABLE "appointmentrolename" (
  appointmentrolenameid serial PRIMARY KEY,
  appointmentroleid integer,
  "firstname" text,
  "lastname" text
);
CREATE TABLE "appointmenttype" (
  appointmenttypeid serial PRIMARY KEY,
  appointmentid integer,
  "code" text,
  "description" text
);
CREATE TABLE "appointmentstatus" (
  appointmentstatusid serial PRIMARY KEY,
  appointmentid integer,
  "code" text
);
CREATE TABLE "appointmentpriority" (
  appointmentpriorityid serial PRIMARY KEY,
  appointmentid integer,
  "code" text
);
CREATE TABLE "appointmentuser" (
  appointmentuserid serial PRIMARY KEY,
  appointmentid integer,
  "code" text
);
CREATE TABLE "appointmentdomain" (
  appointmentdomainid serial PRIMARY KEY,
  appointmentid integer,
  "code" text
);
CREATE TABLE "attachment" (
  attachmentid serial PRIMARY KEY,
  "active" boolean,
  "base64data" text,
  "createdate" timestamp,
  "description" text,
  "editdate" timestamp,
  "filename" text,
  "notes" text,
  "receivedate" timestamp,
  "source" text
);
CREATE TABLE "attachmentno" (
  attachmentnoid serial PRIMARY KEY,
  attachmentid integer,
  "identifier" text
);
CREATE TABLE "attachmentrolename" (
  attachmentrolenameid serial PRIMARY KEY,
  attachmentid integer,
  "firstname" text,
  "lastname" text
);
CREATE TABLE "attachmenttype" (
  attachmenttypeid serial PRIMARY KEY,
  attachmentid integer,
  "code" text,
  "description" text
);
CREATE TABLE "attachmentstatus" (
  attachmentstatusid serial PRIMARY KEY,
  attachmentid integer,
  "code" text
);
CREATE TABLE "attachmentpriority" (
  attachmentpriorityid serial PRIMARY KEY,
  attachmentid integer,
  "code" text
);
CREATE TABLE "attachmentuser" (
  attachmentuserid serial PRIMARY KEY,
  attachmentid integer,
  "code" text
);
CREATE TABLE "attachmentdomain" (
  attachmentdomainid serial PRIMARY KEY,
  attachmentid integer,
  "code" text
);
CREATE TABLE "cdsinfo" (
  cdsinfoid serial PRIMARY KEY,
  "alert" integer,
  "allergy" integer,
  "appointment" integer,
  "attachment" integer,
  "contact" integer,
  "encounter" integer,
  "family" integer,
  "immunize" integer,
  "insurance" integer,
  "invoice" integer,
  "lab" integer,
  "omdcds" integer,
  "problem" integer,
  "recall" integer,
  "referral" integer,
  "requisition" integer,
  "risk" integer,
  "rx" integer,
  "task" integer
);
CREATE TABLE "encounter" (
  encounterid serial PRIMARY KEY,
  "active" boolean,
  "description" text,
  "editdate" timestamp,
  "encounterdate" timestamp,
  "notes" text,
  "template" text,
  "type" text
);
CREATE TABLE "encounterno" (
  encounternoid serial PRIMARY KEY,
  encounterid integer,
  "identifier" text
);
CREATE TABLE "encountertype" (
  encountertypeid serial PRIMARY KEY,
  encounterid integer
);
CREATE TABLE "encounterrolename" (
  encounterrolenameid serial PRIMARY KEY,
  encounterid integer,
  "firstname" text,
  "lastname" text
);
CREATE TABLE "encounterstatus" (
  encounterstatusid serial PRIMARY KEY,
  encounterid integer,
  "code" text
);
CREATE TABLE "encounteruser" (
  encounteruserid serial PRIMARY KEY,
  encounterid integer,
  "code" text
);
CREATE TABLE "encounterdomain" (
  encounterdomainid serial PRIMARY KEY,
  encounterid integer,
  "code" text
);
CREATE TABLE "lab" (
  labid serial PRIMARY KEY,
  "edited" boolean,
  "final" boolean,
  "labdate" timestamp,
  "notes" text,
  "requistionno" text
);
CREATE TABLE "labno" (
  labnoid serial PRIMARY KEY,
  labid integer
);
CREATE TABLE "labrolename" (
  labrolenameid serial PRIMARY KEY,
  labid integer,
  "firstname" text,
  "lastname" text
);
CREATE TABLE "lablocation" (
  lablocationid serial PRIMARY KEY,
  labid integer,
  "code" text
);
CREATE TABLE "labitem" (
  labitemid serial PRIMARY KEY,
  labid integer,
  "active" boolean,
  "notes" text,
  "referencerange" text,
  "resultdate" timestamp,
  "resultvalue" text,
  "testdate" timestamp,
  "units" text
);
CREATE TABLE "group" (
  groupid serial PRIMARY KEY,
  labitemid integer,
  "description" text
);
CREATE TABLE "testtype" (
  testtypeid serial PRIMARY KEY,
  labitemid integer,
  "code" text,
  "description" text
);
CREATE TABLE "resulttype" (
  resulttypeid serial PRIMARY KEY,
  labitemid integer,
  "code" text,
  "description" text
);
CREATE TABLE "abnormalflag" (
  abnormalflagid serial PRIMARY KEY,
  labitemid integer,
  "code" text,
  "description" text
);
CREATE TABLE "labstatus" (
  labstatusid serial PRIMARY KEY,
  labitemid integer,
  "code" text,
  "description" text
);
CREATE TABLE "progress" (
  progressid serial PRIMARY KEY,
  "active" boolean,
  "editdate" timestamp,
  "progressdate" timestamp,
  "progressno" text,
  "type" text
);
CREATE TABLE "progressrolename" (
  progressrolenameid serial PRIMARY KEY,
  progressid integer,
  "firstname" text,
  "lastname" text
);
CREATE TABLE "progressuser" (
  progressuserid serial PRIMARY KEY,
  progressid integer,
  "code" text
);
CREATE TABLE "progressdomain" (
  progressdomainid serial PRIMARY KEY,
  progressid integer,
  "code" text
);
CREATE TABLE "referral" (
  referralid serial PRIMARY KEY,
  "active" boolean,
  "description" text,
  "editdate" timestamp,
  "notes" text,
  "referraldate" timestamp
);
CREATE TABLE "referralno" (
  referralnoid serial PRIMARY KEY,
  referralid integer,
  "identifier" text
);
CREATE TABLE "referralrole" (
  referralroleid serial PRIMARY KEY,
  referralid integer
);
CREATE TABLE "referralroletype" (
  referralroletypeid serial PRIMARY KEY,
  referralroleid integer,
  "code" text
);
CREATE TABLE "referralrolename" (
  referralrolenameid serial PRIMARY KEY,
  referralroleid integer,
  "firstname" text,
  "lastname" text
);
CREATE TABLE "referralstatus" (
  referralstatusid serial PRIMARY KEY,
  referralid integer,
  "code" text
);
CREATE TABLE "referraluser" (
  referraluserid serial PRIMARY KEY,
  referralid integer,
  "code" text
);
CREATE TABLE "referraldomain" (
  referraldomainid serial PRIMARY KEY,
  referralid integer,
  "code" text
);
CREATE TABLE "requisition" (
  requisitionid serial PRIMARY KEY,
  "active" boolean,
  "editdate" timestamp,
  "notes" text,
  "requisitiondate" timestamp
);
CREATE TABLE "requisitionno" (
  requisitionnoid serial PRIMARY KEY,
  requisitionid integer,
  "identifier" text
);
CREATE TABLE "requisitionrolename" (
  requisitionrolenameid serial PRIMARY KEY,
  requisitionid integer,
  "firstname" text,
  "lastname" text
);
CREATE TABLE "requisitionstatus" (
  requisitionstatusid serial PRIMARY KEY,
  requisitionid integer,
  "code" text
);
CREATE TABLE "requisitionuser" (
  requisitionuserid serial PRIMARY KEY,
  requisitionid integer,
  "code" text
);
CREATE TABLE "requisitiondomain" (
  requisitiondomainid serial PRIMARY KEY,
  requisitionid integer,
  "code" text
);
CREATE TABLE "rx" (
  rxid serial PRIMARY KEY,
  "editdate" timestamp,
  "notes" text,
  "rxdate" timestamp
);
CREATE TABLE "rxno" (
  rxnoid serial PRIMARY KEY,
  rxid integer,
  "identifier" text
);
CREATE TABLE "rxrolename" (
  rxrolenameid serial PRIMARY KEY,
  rxid integer,
  "firstname" text,
  "lastname" text
);
CREATE TABLE "rxitem" (
  rxitemid serial PRIMARY KEY,
  rxid integer,
  "active" boolean,
  "begdate" timestamp,
  "complianceok" boolean,
  "dose" integer,
  "duration" integer,
  "enddate" timestamp,
  "longterm" boolean,
  "quantity" integer,
  "repeat" integer,
  "sequencenocds" integer
);
CREATE TABLE "druggeneric" (
  druggenericid serial PRIMARY KEY,
  rxitemid integer,
  "description" text,
  "form" text,
  "route" text,
  "strength" text
);
CREATE TABLE "drugdin" (
  drugdinid serial PRIMARY KEY,
  rxitemid integer,
  "brandname" text
);
CREATE TABLE "sig" (
  sigid serial PRIMARY KEY,
  rxitemid integer,
  "code" text
);
CREATE TABLE "rxuser" (
  rxuserid serial PRIMARY KEY,
  rxid integer,
  "code" text
);
CREATE TABLE "rxdomain" (
  rxdomainid serial PRIMARY KEY,
  rxid integer,
  "code" text
);
CREATE TABLE "statementitem" (
  statementitemid serial PRIMARY KEY,
  "ispayment" boolean,
  "itemdate" timestamp
);
CREATE TABLE "invoice" (
  invoiceid serial PRIMARY KEY,
  statementitemid integer,
  "editdate" timestamp,
  "notes" text
);
CREATE TABLE "invoiceno" (
  invoicenoid serial PRIMARY KEY,
  invoiceid integer,
  "siteinvoiceno" text
);
CREATE TABLE "invoicepatientname" (
  invoicepatientnameid serial PRIMARY KEY,
  invoiceid integer,
  "firstname" text,
  "lastname" text
);
CREATE TABLE "invoicerole" (
  invoiceroleid serial PRIMARY KEY,
  invoiceid integer
);
CREATE TABLE "invoiceroletype" (
  invoiceroletypeid serial PRIMARY KEY,
  invoiceroleid integer,
  "code" text
);
CREATE TABLE "invoicerolename" (
  invoicerolenameid serial PRIMARY KEY,
  invoiceroleid integer,
  "firstname" text,
  "lastname" text
);
CREATE TABLE "invoicetype" (
  invoicetypeid serial PRIMARY KEY,
  invoiceid integer,
  "code" text
);
CREATE TABLE "invoiceitem" (
  invoiceitemid serial PRIMARY KEY,
  invoiceid integer,
  "adjustamt" numeric,
  "billamt" numeric,
  "gstamt" numeric,
  "itemdate" timestamp,
  "pstamt" numeric,
  "quantity" integer,
  "reconcile" boolean,
  "tocds" boolean
);
CREATE TABLE "itemfee" (
  itemfeeid serial PRIMARY KEY,
  invoiceitemid integer,
  "code" text,
  "description" text
);
CREATE TABLE "itemsuffix" (
  itemsuffixid serial PRIMARY KEY,
  invoiceitemid integer,
  "code" text,
  "description" text
);
CREATE TABLE "itemproblem" (
  itemproblemid serial PRIMARY KEY,
  invoiceitemid integer,
  "code" text,
  "description" text
);
CREATE TABLE "invoiceitemresult" (
  invoiceitemresultid serial PRIMARY KEY,
  invoiceitemid integer,
  "paidamt" numeric
);
CREATE TABLE "invoiceuser" (
  invoiceuserid serial PRIMARY KEY,
  invoiceid integer,
  "code" text
);
CREATE TABLE "invoicedomain" (
  invoicedomainid serial PRIMARY KEY,
  invoiceid integer,
  "code" text
);
CREATE TABLE "payment" (
  paymentid serial PRIMARY KEY,
  statementitemid integer,
  "editdate" timestamp,
  "notes" text,
  "openamt" numeric,
  "paidamt" numeric,
  "reference" text
);
CREATE TABLE "paymentno" (
  paymentnoid serial PRIMARY KEY,
  paymentid integer,
  "identifier" text
);
CREATE TABLE "paymentuser" (
  paymentuserid serial PRIMARY KEY,
  paymentid integer,
  "code" text
);
CREATE TABLE "paymentdomain" (
  paymentdomainid serial PRIMARY KEY,
  paymentid integer,
  "code" text
);
CREATE TABLE "task" (
  taskid serial PRIMARY KEY,
  "active" boolean,
  "description" text,
  "duedate" timestamp,
  "editdate" timestamp,
  "notes" text
);
CREATE TABLE "taskno" (
  tasknoid serial PRIMARY KEY,
  taskid integer,
  "identifier" text
);
CREATE TABLE "assigneeuser" (
  assigneeuserid serial PRIMARY KEY,
  taskid integer,
  "code" text
);
CREATE TABLE "assignoruser" (
  assignoruserid serial PRIMARY KEY,
  taskid integer,
  "code" text
);
CREATE TABLE "taskpriority" (
  taskpriorityid serial PRIMARY KEY,
  taskid integer,
  "code" text
);
CREATE TABLE "taskstatus" (
  taskstatusid serial PRIMARY KEY,
  taskid integer,
  "code" text
);
CREATE TABLE "taskuser" (
  taskuserid serial PRIMARY KEY,
  taskid integer,
  "code" text
);
CREATE TABLE "taskdomain" (
  taskdomainid serial PRIMARY KEY,
  taskid integer,
  "code" text
);
CREATE TABLE "provider" (
  providerid serial PRIMARY KEY,
  "approveddisk" boolean,
  "begdate" timestamp,
  "deleted" boolean,
  "email" text,
  "enddate" timestamp,
  "officecode" text,
  "operatorcode" text,
  "preparemri" boolean,
  "submitdate" timestamp
);
CREATE TABLE "roleassignor" (
  roleassignorid serial PRIMARY KEY,
  roleidid integer,
  "namespace" text,
  "universe" text
);
CREATE TABLE "roleidtype" (
  roleidtypeid serial PRIMARY KEY,
  roleidid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "speciality" (
  specialityid serial PRIMARY KEY,
  roleid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "suffix" (
  suffixid serial PRIMARY KEY,
  roleid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "daterange" (
  daterangeid serial PRIMARY KEY,
  roleid integer,
  "begdate" timestamp,
  "enddate" timestamp
);
CREATE TABLE "namesite" (
  namesiteid serial PRIMARY KEY,
  nameid integer,
  "namespace" text
);
CREATE TABLE "schedule" (
  scheduleid serial PRIMARY KEY,
  providerid integer,
  "access" boolean,
  "begdate" timestamp,
  "blocked" boolean,
  "cancelperiod" integer,
  "defaultduration" integer,
  "deleted" boolean,
  "description" text,
  "duration" integer,
  "enddate" timestamp,
  "overbook" integer
);
CREATE TABLE "scheduletype" (
  scheduletypeid serial PRIMARY KEY,
  scheduleid integer,
  "code" text,
  "codetable" text,
  "data2" integer,
  "description" text
);
CREATE TABLE "security" (
  securityid serial PRIMARY KEY,
  providerid integer,
  "adddate" timestamp,
  "deleted" boolean
);
CREATE TABLE "securityroletype" (
  securityroletypeid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "securityuser" (
  securityuserid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text
);
CREATE TABLE "accessprovider" (
  accessproviderid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "accesssecurity" (
  accesssecurityid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "accessdemographic" (
  accessdemographicid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "accessroster" (
  accessrosterid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "accesscds" (
  accesscdsid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "accessbilling" (
  accessbillingid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "accessappointment" (
  accessappointmentid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "accessrx" (
  accessrxid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "accesslab" (
  accesslabid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "accesstask" (
  accesstaskid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "accessencounter" (
  accessencounterid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "accessreferral" (
  accessreferralid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "accessrecall" (
  accessrecallid serial PRIMARY KEY,
  securityid integer,
  "code" text,
  "codetable" text,
  "description" text
);
CREATE TABLE "config" (
  configid serial PRIMARY KEY,
  "ignorebillablewait" integer,
  "letter1wait" integer,
  "letter2wait" integer,
  "noauditappointment" boolean,
  "noauditattachment" boolean,
  "noauditdomain" boolean,
  "noauditencounter" boolean,
  "noauditinvoice" boolean,
  "noauditlab" boolean,
  "noauditpatient" boolean,
  "noauditprovider" boolean,
  "noauditread" boolean,
  "noauditreferral" boolean,
  "noauditrx" boolean,
  "noaudittask" boolean,
  "noautoincchartno" boolean,
  "norasdisconnect" boolean,
  "obecwindow" integer,
  "deleted" boolean
);
CREATE TABLE "synchronize" (
  synchronizeid serial PRIMARY KEY,
  "fmsdatabasename" text,
  "fmsisssl" integer,
  "fmsurl" text,
  "fmsversionclient" numeric,
  "fmsversionclienttosite" numeric,
  "fmsversiondatabase" numeric,
  "fmsversionserver" numeric,
  "fmsversionsitetofms" numeric,
  "fmswebservice" text,
  "iscms" integer,
  "isdur" integer,
  "isearlydate" integer,
  "isfhn" integer,
  "islabcode" integer,
  "isquery" integer,
  "isreport" integer,
  "isreserve0" integer,
  "isreserve1" integer,
  "isreserve2" integer,
  "isreserve3" integer,
  "isreserve4" integer,
  "isreserve5" integer,
  "isreserve6" integer,
  "isreserve7" integer,
  "issitemri" integer,
  "issiteobec" integer,
  "licenceerroroff" boolean,
  "maxmachine" integer,
  "maxoperator" integer,
  "sitemriprefix" text,
  "siteversionclienttosite" numeric,
  "siteversiondatabase" numeric,
  "siteversiondatabasevalid" boolean,
  "siteversionserver" numeric,
  "siteversionsitetofms" numeric,
  "synchronizedate" timestamp,
  "utcoffset" integer,
  "deleted" boolean
);
CREATE TABLE "site" (
  siteid serial PRIMARY KEY,
  synchronizeid integer,
  "namespace" text
);
CREATE TABLE "licence" (
  licenceid serial PRIMARY KEY,
  "machine" text,
  "user" text,
  "deleted" boolean
);
CREATE TABLE "audit" (
  auditid serial PRIMARY KEY,
  "datetime" timestamp,
  "deleted" boolean
);
CREATE TABLE "criteria" (
  criteriaid serial PRIMARY KEY,
  auditid integer,
  "identifier" text,
  "tag" text
);
CREATE TABLE "update" (
  updateid serial PRIMARY KEY,
  "notes" text,
  "versionno" integer,
  "deleted" boolean
);
CREATE TABLE "code" (
  codeid serial PRIMARY KEY,
  "code" text,
  "codetable" text,
  "description" text,
  "deleted" boolean
);
CREATE TABLE "report" (
  reportid serial PRIMARY KEY,
  "alldata" boolean,
  "code" text,
  "context" text,
  "datasettype" integer,
  "daterange" boolean,
  "description" text,
  "override" text,
  "query" boolean,
  "xmltext" text,
  "deleted" boolean
);
CREATE TABLE "template" (
  templateid serial PRIMARY KEY,
  "code" text,
  "context" text,
  "description" text,
  "notes" text,
  "deleted" boolean
);
ALTER TABLE "patientid" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "patientassignor" ADD FOREIGN KEY (patientidid) REFERENCES "patientid" ON DELETE CASCADE;
ALTER TABLE "patientidtype" ADD FOREIGN KEY (patientidid) REFERENCES "patientid" ON DELETE CASCADE;
ALTER TABLE "patientsite" ADD FOREIGN KEY (patientidid) REFERENCES "patientid" ON DELETE CASCADE;
ALTER TABLE "patientstatus" ADD FOREIGN KEY (patientidid) REFERENCES "patientid" ON DELETE CASCADE;
ALTER TABLE "address" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "address" ADD FOREIGN KEY (providerid) REFERENCES "provider" ON DELETE CASCADE;
ALTER TABLE "province" ADD FOREIGN KEY (addressid) REFERENCES "address" ON DELETE CASCADE;
ALTER TABLE "country" ADD FOREIGN KEY (addressid) REFERENCES "address" ON DELETE CASCADE;
ALTER TABLE "addresstype" ADD FOREIGN KEY (addressid) REFERENCES "address" ON DELETE CASCADE;
ALTER TABLE "alert" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "alerttype" ADD FOREIGN KEY (alertid) REFERENCES "alert" ON DELETE CASCADE;
ALTER TABLE "alertuser" ADD FOREIGN KEY (alertid) REFERENCES "alert" ON DELETE CASCADE;
ALTER TABLE "alertdomain" ADD FOREIGN KEY (alertid) REFERENCES "alert" ON DELETE CASCADE;
ALTER TABLE "allergy" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "severity" ADD FOREIGN KEY (allergyid) REFERENCES "allergy" ON DELETE CASCADE;
ALTER TABLE "reaction" ADD FOREIGN KEY (allergyid) REFERENCES "allergy" ON DELETE CASCADE;
ALTER TABLE "allergydrugdin" ADD FOREIGN KEY (allergyid) REFERENCES "allergy" ON DELETE CASCADE;
ALTER TABLE "drugingredientlist" ADD FOREIGN KEY (allergyid) REFERENCES "allergy" ON DELETE CASCADE;
ALTER TABLE "drugingredient" ADD FOREIGN KEY (allergyid) REFERENCES "allergy" ON DELETE CASCADE;
ALTER TABLE "ingredientbase" ADD FOREIGN KEY (allergyid) REFERENCES "allergy" ON DELETE CASCADE;
ALTER TABLE "specificallergy" ADD FOREIGN KEY (allergyid) REFERENCES "allergy" ON DELETE CASCADE;
ALTER TABLE "allergycode" ADD FOREIGN KEY (allergyid) REFERENCES "allergy" ON DELETE CASCADE;
ALTER TABLE "allergyuser" ADD FOREIGN KEY (allergyid) REFERENCES "allergy" ON DELETE CASCADE;
ALTER TABLE "allergydomain" ADD FOREIGN KEY (allergyid) REFERENCES "allergy" ON DELETE CASCADE;
ALTER TABLE "contact" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "contacttype" ADD FOREIGN KEY (contactid) REFERENCES "contact" ON DELETE CASCADE;
ALTER TABLE "contactname" ADD FOREIGN KEY (contactid) REFERENCES "contact" ON DELETE CASCADE;
ALTER TABLE "contactnametype" ADD FOREIGN KEY (contactnameid) REFERENCES "contactname" ON DELETE CASCADE;
ALTER TABLE "contactaddress" ADD FOREIGN KEY (contactid) REFERENCES "contact" ON DELETE CASCADE;
ALTER TABLE "contactprovince" ADD FOREIGN KEY (contactaddressid) REFERENCES "contactaddress" ON DELETE CASCADE;
ALTER TABLE "contactcountry" ADD FOREIGN KEY (contactaddressid) REFERENCES "contactaddress" ON DELETE CASCADE;
ALTER TABLE "contactaddresstype" ADD FOREIGN KEY (contactaddressid) REFERENCES "contactaddress" ON DELETE CASCADE;
ALTER TABLE "contactphoneno" ADD FOREIGN KEY (contactid) REFERENCES "contact" ON DELETE CASCADE;
ALTER TABLE "contactphonenotype" ADD FOREIGN KEY (contactphonenoid) REFERENCES "contactphoneno" ON DELETE CASCADE;
ALTER TABLE "contactuser" ADD FOREIGN KEY (contactid) REFERENCES "contact" ON DELETE CASCADE;
ALTER TABLE "contactdomain" ADD FOREIGN KEY (contactid) REFERENCES "contact" ON DELETE CASCADE;
ALTER TABLE "family" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "relationship" ADD FOREIGN KEY (familyid) REFERENCES "family" ON DELETE CASCADE;
ALTER TABLE "treatment" ADD FOREIGN KEY (familyid) REFERENCES "family" ON DELETE CASCADE;
ALTER TABLE "familytype" ADD FOREIGN KEY (familyid) REFERENCES "family" ON DELETE CASCADE;
ALTER TABLE "familyuser" ADD FOREIGN KEY (familyid) REFERENCES "family" ON DELETE CASCADE;
ALTER TABLE "familydomain" ADD FOREIGN KEY (familyid) REFERENCES "family" ON DELETE CASCADE;
ALTER TABLE "immunization" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "immunizationtype" ADD FOREIGN KEY (immunizationid) REFERENCES "immunization" ON DELETE CASCADE;
ALTER TABLE "immunizationuser" ADD FOREIGN KEY (immunizationid) REFERENCES "immunization" ON DELETE CASCADE;
ALTER TABLE "immunizationdomain" ADD FOREIGN KEY (immunizationid) REFERENCES "immunization" ON DELETE CASCADE;
ALTER TABLE "insurance" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "insurancename" ADD FOREIGN KEY (insuranceid) REFERENCES "insurance" ON DELETE CASCADE;
ALTER TABLE "insurancenametype" ADD FOREIGN KEY (insurancenameid) REFERENCES "insurancename" ON DELETE CASCADE;
ALTER TABLE "insurancephoneno" ADD FOREIGN KEY (insuranceid) REFERENCES "insurance" ON DELETE CASCADE;
ALTER TABLE "insurancephonenotype" ADD FOREIGN KEY (insurancephonenoid) REFERENCES "insurancephoneno" ON DELETE CASCADE;
ALTER TABLE "insuranceuser" ADD FOREIGN KEY (insuranceid) REFERENCES "insurance" ON DELETE CASCADE;
ALTER TABLE "insurancedomain" ADD FOREIGN KEY (insuranceid) REFERENCES "insurance" ON DELETE CASCADE;
ALTER TABLE "list" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "listcode" ADD FOREIGN KEY (listid) REFERENCES "list" ON DELETE CASCADE;
ALTER TABLE "name" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "name" ADD FOREIGN KEY (providerid) REFERENCES "provider" ON DELETE CASCADE;
ALTER TABLE "nametype" ADD FOREIGN KEY (nameid) REFERENCES "name" ON DELETE CASCADE;
ALTER TABLE "omdcds" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "phoneno" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "phoneno" ADD FOREIGN KEY (providerid) REFERENCES "provider" ON DELETE CASCADE;
ALTER TABLE "phonenotype" ADD FOREIGN KEY (phonenoid) REFERENCES "phoneno" ON DELETE CASCADE;
ALTER TABLE "problem" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "problemtype" ADD FOREIGN KEY (problemid) REFERENCES "problem" ON DELETE CASCADE;
ALTER TABLE "problemstatus" ADD FOREIGN KEY (problemid) REFERENCES "problem" ON DELETE CASCADE;
ALTER TABLE "problemuser" ADD FOREIGN KEY (problemid) REFERENCES "problem" ON DELETE CASCADE;
ALTER TABLE "problemdomain" ADD FOREIGN KEY (problemid) REFERENCES "problem" ON DELETE CASCADE;
ALTER TABLE "recall" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "recalltype" ADD FOREIGN KEY (recallid) REFERENCES "recall" ON DELETE CASCADE;
ALTER TABLE "recallletter1code" ADD FOREIGN KEY (recallid) REFERENCES "recall" ON DELETE CASCADE;
ALTER TABLE "recallletter2code" ADD FOREIGN KEY (recallid) REFERENCES "recall" ON DELETE CASCADE;
ALTER TABLE "recallphonecode" ADD FOREIGN KEY (recallid) REFERENCES "recall" ON DELETE CASCADE;
ALTER TABLE "recalluser" ADD FOREIGN KEY (recallid) REFERENCES "recall" ON DELETE CASCADE;
ALTER TABLE "recalldomain" ADD FOREIGN KEY (recallid) REFERENCES "recall" ON DELETE CASCADE;
ALTER TABLE "risk" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "risktype" ADD FOREIGN KEY (riskid) REFERENCES "risk" ON DELETE CASCADE;
ALTER TABLE "riskuser" ADD FOREIGN KEY (riskid) REFERENCES "risk" ON DELETE CASCADE;
ALTER TABLE "riskdomain" ADD FOREIGN KEY (riskid) REFERENCES "risk" ON DELETE CASCADE;
ALTER TABLE "role" ADD FOREIGN KEY (patientid) REFERENCES "patient" ON DELETE CASCADE;
ALTER TABLE "role" ADD FOREIGN KEY (providerid) REFERENCES "provider" ON DELETE CASCADE;
ALTER TABLE "roleid" ADD FOREIGN KEY (roleid) REFERENCES "role" ON DELETE CASCADE;
ALTER TABLE "roletype" ADD FOREIGN KEY (roleid) REFERENCES "role" ON DELETE CASCADE;
ALTER TABLE "rolename" ADD FOREIGN KEY (roleid) REFERENCES "role" ON DELETE CASCADE;
ALTER TABLE "rolesite" ADD FOREIGN KEY (roleid) REFERENCES "role" ON DELETE CASCADE;
ALTER TABLE "appointmentno" ADD FOREIGN KEY (appointmentid) REFERENCES "appointment" ON DELETE CASCADE;
ALTER TABLE "appointmentrole" ADD FOREIGN KEY (appointmentid) REFERENCES "appointment" ON DELETE CASCADE;
ALTER TABLE "appointmentroletype" ADD FOREIGN KEY (appointmentroleid) REFERENCES "appointmentrole" ON DELETE CASCADE;
ALTER TABLE "appointmentrolename" ADD FOREIGN KEY (appointmentroleid) REFERENCES "appointmentrole" ON DELETE CASCADE;
ALTER TABLE "appointmenttype" ADD FOREIGN KEY (appointmentid) REFERENCES "appointment" ON DELETE CASCADE;
ALTER TABLE "appointmentstatus" ADD FOREIGN KEY (appointmentid) REFERENCES "appointment" ON DELETE CASCADE;
ALTER TABLE "appointmentpriority" ADD FOREIGN KEY (appointmentid) REFERENCES "appointment" ON DELETE CASCADE;
ALTER TABLE "appointmentuser" ADD FOREIGN KEY (appointmentid) REFERENCES "appointment" ON DELETE CASCADE;
ALTER TABLE "appointmentdomain" ADD FOREIGN KEY (appointmentid) REFERENCES "appointment" ON DELETE CASCADE;
ALTER TABLE "attachmentno" ADD FOREIGN KEY (attachmentid) REFERENCES "attachment" ON DELETE CASCADE;
ALTER TABLE "attachmentrolename" ADD FOREIGN KEY (attachmentid) REFERENCES "attachment" ON DELETE CASCADE;
ALTER TABLE "attachmenttype" ADD FOREIGN KEY (attachmentid) REFERENCES "attachment" ON DELETE CASCADE;
ALTER TABLE "attachmentstatus" ADD FOREIGN KEY (attachmentid) REFERENCES "attachment" ON DELETE CASCADE;
ALTER TABLE "attachmentpriority" ADD FOREIGN KEY (attachmentid) REFERENCES "attachment" ON DELETE CASCADE;
ALTER TABLE "attachmentuser" ADD FOREIGN KEY (attachmentid) REFERENCES "attachment" ON DELETE CASCADE;
ALTER TABLE "attachmentdomain" ADD FOREIGN KEY (attachmentid) REFERENCES "attachment" ON DELETE CASCADE;
ALTER TABLE "encounterno" ADD FOREIGN KEY (encounterid) REFERENCES "encounter" ON DELETE CASCADE;
ALTER TABLE "encountertype" ADD FOREIGN KEY (encounterid) REFERENCES "encounter" ON DELETE CASCADE;
ALTER TABLE "encounterrolename" ADD FOREIGN KEY (encounterid) REFERENCES "encounter" ON DELETE CASCADE;
ALTER TABLE "encounterstatus" ADD FOREIGN KEY (encounterid) REFERENCES "encounter" ON DELETE CASCADE;
ALTER TABLE "encounteruser" ADD FOREIGN KEY (encounterid) REFERENCES "encounter" ON DELETE CASCADE;
ALTER TABLE "encounterdomain" ADD FOREIGN KEY (encounterid) REFERENCES "encounter" ON DELETE CASCADE;
ALTER TABLE "labno" ADD FOREIGN KEY (labid) REFERENCES "lab" ON DELETE CASCADE;
ALTER TABLE "labrolename" ADD FOREIGN KEY (labid) REFERENCES "lab" ON DELETE CASCADE;
ALTER TABLE "lablocation" ADD FOREIGN KEY (labid) REFERENCES "lab" ON DELETE CASCADE;
ALTER TABLE "labitem" ADD FOREIGN KEY (labid) REFERENCES "lab" ON DELETE CASCADE;
ALTER TABLE "group" ADD FOREIGN KEY (labitemid) REFERENCES "labitem" ON DELETE CASCADE;
ALTER TABLE "testtype" ADD FOREIGN KEY (labitemid) REFERENCES "labitem" ON DELETE CASCADE;
ALTER TABLE "resulttype" ADD FOREIGN KEY (labitemid) REFERENCES "labitem" ON DELETE CASCADE;
ALTER TABLE "abnormalflag" ADD FOREIGN KEY (labitemid) REFERENCES "labitem" ON DELETE CASCADE;
ALTER TABLE "labstatus" ADD FOREIGN KEY (labitemid) REFERENCES "labitem" ON DELETE CASCADE;
ALTER TABLE "progressrolename" ADD FOREIGN KEY (progressid) REFERENCES "progress" ON DELETE CASCADE;
ALTER TABLE "progressuser" ADD FOREIGN KEY (progressid) REFERENCES "progress" ON DELETE CASCADE;
ALTER TABLE "progressdomain" ADD FOREIGN KEY (progressid) REFERENCES "progress" ON DELETE CASCADE;
ALTER TABLE "referralno" ADD FOREIGN KEY (referralid) REFERENCES "referral" ON DELETE CASCADE;
ALTER TABLE "referralrole" ADD FOREIGN KEY (referralid) REFERENCES "referral" ON DELETE CASCADE;
ALTER TABLE "referralroletype" ADD FOREIGN KEY (referralroleid) REFERENCES "referralrole" ON DELETE CASCADE;
ALTER TABLE "referralrolename" ADD FOREIGN KEY (referralroleid) REFERENCES "referralrole" ON DELETE CASCADE;
ALTER TABLE "referralstatus" ADD FOREIGN KEY (referralid) REFERENCES "referral" ON DELETE CASCADE;
ALTER TABLE "referraluser" ADD FOREIGN KEY (referralid) REFERENCES "referral" ON DELETE CASCADE;
ALTER TABLE "referraldomain" ADD FOREIGN KEY (referralid) REFERENCES "referral" ON DELETE CASCADE;
ALTER TABLE "requisitionno" ADD FOREIGN KEY (requisitionid) REFERENCES "requisition" ON DELETE CASCADE;
ALTER TABLE "requisitionrolename" ADD FOREIGN KEY (requisitionid) REFERENCES "requisition" ON DELETE CASCADE;
ALTER TABLE "requisitionstatus" ADD FOREIGN KEY (requisitionid) REFERENCES "requisition" ON DELETE CASCADE;
ALTER TABLE "requisitionuser" ADD FOREIGN KEY (requisitionid) REFERENCES "requisition" ON DELETE CASCADE;
ALTER TABLE "requisitiondomain" ADD FOREIGN KEY (requisitionid) REFERENCES "requisition" ON DELETE CASCADE;
ALTER TABLE "rxno" ADD FOREIGN KEY (rxid) REFERENCES "rx" ON DELETE CASCADE;
ALTER TABLE "rxrolename" ADD FOREIGN KEY (rxid) REFERENCES "rx" ON DELETE CASCADE;
ALTER TABLE "rxitem" ADD FOREIGN KEY (rxid) REFERENCES "rx" ON DELETE CASCADE;
ALTER TABLE "druggeneric" ADD FOREIGN KEY (rxitemid) REFERENCES "rxitem" ON DELETE CASCADE;
ALTER TABLE "drugdin" ADD FOREIGN KEY (rxitemid) REFERENCES "rxitem" ON DELETE CASCADE;
ALTER TABLE "sig" ADD FOREIGN KEY (rxitemid) REFERENCES "rxitem" ON DELETE CASCADE;
ALTER TABLE "rxuser" ADD FOREIGN KEY (rxid) REFERENCES "rx" ON DELETE CASCADE;
ALTER TABLE "rxdomain" ADD FOREIGN KEY (rxid) REFERENCES "rx" ON DELETE CASCADE;
ALTER TABLE "invoice" ADD FOREIGN KEY (statementitemid) REFERENCES "statementitem" ON DELETE CASCADE;
ALTER TABLE "invoiceno" ADD FOREIGN KEY (invoiceid) REFERENCES "invoice" ON DELETE CASCADE;
ALTER TABLE "invoicepatientname" ADD FOREIGN KEY (invoiceid) REFERENCES "invoice" ON DELETE CASCADE;
ALTER TABLE "invoicerole" ADD FOREIGN KEY (invoiceid) REFERENCES "invoice" ON DELETE CASCADE;
ALTER TABLE "invoiceroletype" ADD FOREIGN KEY (invoiceroleid) REFERENCES "invoicerole" ON DELETE CASCADE;
ALTER TABLE "invoicerolename" ADD FOREIGN KEY (invoiceroleid) REFERENCES "invoicerole" ON DELETE CASCADE;
ALTER TABLE "invoicetype" ADD FOREIGN KEY (invoiceid) REFERENCES "invoice" ON DELETE CASCADE;
ALTER TABLE "invoiceitem" ADD FOREIGN KEY (invoiceid) REFERENCES "invoice" ON DELETE CASCADE;
ALTER TABLE "itemfee" ADD FOREIGN KEY (invoiceitemid) REFERENCES "invoiceitem" ON DELETE CASCADE;
ALTER TABLE "itemsuffix" ADD FOREIGN KEY (invoiceitemid) REFERENCES "invoiceitem" ON DELETE CASCADE;
ALTER TABLE "itemproblem" ADD FOREIGN KEY (invoiceitemid) REFERENCES "invoiceitem" ON DELETE CASCADE;
ALTER TABLE "invoiceitemresult" ADD FOREIGN KEY (invoiceitemid) REFERENCES "invoiceitem" ON DELETE CASCADE;
ALTER TABLE "invoiceuser" ADD FOREIGN KEY (invoiceid) REFERENCES "invoice" ON DELETE CASCADE;
ALTER TABLE "invoicedomain" ADD FOREIGN KEY (invoiceid) REFERENCES "invoice" ON DELETE CASCADE;
ALTER TABLE "payment" ADD FOREIGN KEY (statementitemid) REFERENCES "statementitem" ON DELETE CASCADE;
ALTER TABLE "paymentno" ADD FOREIGN KEY (paymentid) REFERENCES "payment" ON DELETE CASCADE;
ALTER TABLE "paymentuser" ADD FOREIGN KEY (paymentid) REFERENCES "payment" ON DELETE CASCADE;
ALTER TABLE "paymentdomain" ADD FOREIGN KEY (paymentid) REFERENCES "payment" ON DELETE CASCADE;
ALTER TABLE "taskno" ADD FOREIGN KEY (taskid) REFERENCES "task" ON DELETE CASCADE;
ALTER TABLE "assigneeuser" ADD FOREIGN KEY (taskid) REFERENCES "task" ON DELETE CASCADE;
ALTER TABLE "assignoruser" ADD FOREIGN KEY (taskid) REFERENCES "task" ON DELETE CASCADE;
ALTER TABLE "taskpriority" ADD FOREIGN KEY (taskid) REFERENCES "task" ON DELETE CASCADE;
ALTER TABLE "taskstatus" ADD FOREIGN KEY (taskid) REFERENCES "task" ON DELETE CASCADE;
ALTER TABLE "taskuser" ADD FOREIGN KEY (taskid) REFERENCES "task" ON DELETE CASCADE;
ALTER TABLE "taskdomain" ADD FOREIGN KEY (taskid) REFERENCES "task" ON DELETE CASCADE;
ALTER TABLE "roleassignor" ADD FOREIGN KEY (roleidid) REFERENCES "roleid" ON DELETE CASCADE;
ALTER TABLE "roleidtype" ADD FOREIGN KEY (roleidid) REFERENCES "roleid" ON DELETE CASCADE;
ALTER TABLE "speciality" ADD FOREIGN KEY (roleid) REFERENCES "role" ON DELETE CASCADE;
ALTER TABLE "suffix" ADD FOREIGN KEY (roleid) REFERENCES "role" ON DELETE CASCADE;
ALTER TABLE "daterange" ADD FOREIGN KEY (roleid) REFERENCES "role" ON DELETE CASCADE;
ALTER TABLE "namesite" ADD FOREIGN KEY (nameid) REFERENCES "name" ON DELETE CASCADE;
ALTER TABLE "schedule" ADD FOREIGN KEY (providerid) REFERENCES "provider" ON DELETE CASCADE;
ALTER TABLE "scheduletype" ADD FOREIGN KEY (scheduleid) REFERENCES "schedule" ON DELETE CASCADE;
ALTER TABLE "security" ADD FOREIGN KEY (providerid) REFERENCES "provider" ON DELETE CASCADE;
ALTER TABLE "securityroletype" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "securityuser" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "accessprovider" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "accesssecurity" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "accessdemographic" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "accessroster" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "accesscds" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "accessbilling" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "accessappointment" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "accessrx" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "accesslab" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "accesstask" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "accessencounter" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "accessreferral" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "accessrecall" ADD FOREIGN KEY (securityid) REFERENCES "security" ON DELETE CASCADE;
ALTER TABLE "site" ADD FOREIGN KEY (synchronizeid) REFERENCES "synchronize" ON DELETE CASCADE;
ALTER TABLE "criteria" ADD FOREIGN KEY (auditid) REFERENCES "audit" ON DELETE CASCADE;

-- database updates (Process.UpDate): a script not yet run, the newest one run gives the database version
ALTER TABLE "update" ADD processeddate timestamp;
CREATE FUNCTION updateread(p_siteno text, p_date timestamp) RETURNS SETOF integer AS $$
  SELECT updateid FROM "update" WHERE processeddate IS NULL AND versionno <= CAST(p_siteno AS integer) ORDER BY versionno
$$ LANGUAGE sql STABLE;
CREATE FUNCTION updatemaxprocessedread(p_siteno text, p_date timestamp) RETURNS SETOF integer AS $$
  SELECT updateid FROM "update" WHERE processeddate IS NOT NULL ORDER BY versionno DESC LIMIT 1
$$ LANGUAGE sql STABLE;
-- an update written back after its script ran is done
CREATE FUNCTION updateprocessed() RETURNS trigger AS $$
BEGIN
  NEW.processeddate := now();
  RETURN NEW;
END
$$ LANGUAGE plpgsql;
CREATE TRIGGER updateprocessed BEFORE UPDATE ON "update" FOR EACH ROW EXECUTE FUNCTION updateprocessed();

-- the providers with a role at the site, for the billing-file plug-ins (ProcessBillingFile.vb)
CREATE FUNCTION providerfilebysiteread(p_siteno text, p_date timestamp) RETURNS SETOF integer AS $$
  SELECT DISTINCT provider.providerid FROM provider JOIN role ON role.providerid = provider.providerid
    JOIN rolesite ON rolesite.roleid = role.roleid
  WHERE rolesite.namespace = p_siteno AND NOT COALESCE(provider.deleted, FALSE) AND NOT COALESCE(role.deleted, FALSE)
$$ LANGUAGE sql STABLE;
CREATE FUNCTION providerobecinbysiteread(p_siteno text, p_date timestamp) RETURNS SETOF integer AS $$
  SELECT * FROM providerfilebysiteread(p_siteno, p_date)
$$ LANGUAGE sql STABLE;
CREATE FUNCTION providermribysiteread(p_siteno text, p_date timestamp) RETURNS SETOF integer AS $$
  SELECT providerid FROM provider WHERE COALESCE(preparemri, FALSE) AND providerid IN (SELECT * FROM providerfilebysiteread(p_siteno, p_date))
$$ LANGUAGE sql STABLE;

-- the billing files (FileDataSet) and the bills' parts that the billing-file modules (004 HEROOnProc.vb) read and write
CREATE TABLE "file" (fileid serial PRIMARY KEY, "description" text, "filedate" timestamp, "filename" text, "notes" text, "deleted" boolean);
CREATE TABLE "fileno" (filenoid serial PRIMARY KEY, fileid integer REFERENCES "file" ON DELETE CASCADE, "identifier" text);
CREATE TABLE "type" (typeid serial PRIMARY KEY, fileid integer, invoiceid integer, "code" text, "codetable" text);
CREATE TABLE "status" (statusid serial PRIMARY KEY, invoiceid integer, "code" text);
ALTER TABLE "site" ADD filenoid integer, ADD "universe" text;
ALTER TABLE "role" ADD fileid integer, ADD invoiceid integer;
ALTER TABLE "patient" ADD invoiceid integer;
ALTER TABLE "invoiceno" ADD "fmsinvoiceno" text, ADD "submitdate" timestamp, ADD "responsedate" timestamp;
-- a provider's files at the site (ProcessFileProcess: ModifyRead FileProcess with the provider's RoleID identifier), but
-- no remittance advice that its payment (OnMro, Reference the file's name) shows read already
CREATE FUNCTION filesfileprocessread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT DISTINCT file.fileid FROM file JOIN role ON role.fileid = file.fileid JOIN roleid ON roleid.roleid = role.roleid
    JOIN fileno ON fileno.fileid = file.fileid JOIN site ON site.filenoid = fileno.filenoid
  WHERE roleid.identifier = CAST((xpath('//RoleID/Identifier/text()', p_in))[1] AS text) AND site.namespace = p_siteno
    AND NOT COALESCE(file.deleted, FALSE) AND NOT EXISTS (SELECT 1 FROM payment WHERE payment.reference = file.filename)
$$ LANGUAGE sql STABLE;

-- a read whose ModifyRead is M on the DataSet D takes its rows from the function <D><M>Read(input XML, filter, site no.)
-- FindPatient by phone: Status.Code the area code, Site.Universe the start of the number
CREATE FUNCTION patientsphonenoread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT DISTINCT phoneno.patientid FROM phoneno,
    (SELECT CAST((xpath('//Status/Code/text()', p_in))[1] AS text) AS areacode,
      CAST((xpath('//Site/Universe/text()', p_in))[1] AS text) AS universe) AS criteria
  WHERE phoneno.patientid IS NOT NULL AND NOT COALESCE(phoneno.deleted, FALSE)
    AND (criteria.areacode IS NULL OR CAST(phoneno.areacode AS text) = criteria.areacode)
    AND (criteria.universe IS NULL OR CAST(phoneno.phoneno AS text) LIKE criteria.universe || '%')
$$ LANGUAGE sql STABLE;

-- the patient lists (Patients.vb): ModifyRead is the status, or List with the list's code in Status.Code
CREATE FUNCTION patientsstatusread(p_status text) RETURNS SETOF integer AS $$
  SELECT DISTINCT patientid.patientid FROM patientid JOIN patientstatus ON patientstatus.patientidid = patientid.patientidid
  WHERE patientstatus.code = p_status AND NOT COALESCE(patientid.deleted, FALSE)
$$ LANGUAGE sql STABLE;
CREATE FUNCTION patientsopenread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM patientsstatusread('Open')
$$ LANGUAGE sql STABLE;
CREATE FUNCTION patientsincompleteread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM patientsstatusread('Incomplete')
$$ LANGUAGE sql STABLE;
CREATE FUNCTION patientserrorread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM patientsstatusread('Error')
$$ LANGUAGE sql STABLE;
CREATE FUNCTION patientslistread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT DISTINCT list.patientid FROM list JOIN listcode ON listcode.listid = list.listid
  WHERE listcode.code = CAST((xpath('//Status/Code/text()', p_in))[1] AS text) AND NOT COALESCE(list.deleted, FALSE)
$$ LANGUAGE sql STABLE;

-- seed rows: this schema's version (Constant.VersionDataBase), which Process checks on a Site message; the site's
-- Synchronize row, which the server and the client read at start (no FMS yet, no transmission, nothing licensed)
INSERT INTO "update" (notes, versionno, processeddate) VALUES ('', 1016, now());
INSERT INTO synchronize (fmsdatabasename, fmsisssl, fmsurl, fmswebservice, fmsversionclient, fmsversionclienttosite,
  fmsversiondatabase, fmsversionserver, fmsversionsitetofms, iscms, isdur, isearlydate, isfhn, islabcode, isquery,
  isreport, isreserve0, isreserve1, isreserve2, isreserve3, isreserve4, isreserve5, isreserve6, isreserve7, issitemri,
  issiteobec, licenceerroroff, maxmachine, maxoperator, sitemriprefix, siteversionclienttosite, siteversiondatabase,
  siteversiondatabasevalid, siteversionserver, siteversionsitetofms, synchronizedate, utcoffset, deleted)
VALUES ('', 0, '', '', 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, FALSE, 0, 0, '', 0, 0,
  FALSE, 0, 0, '1899-12-30', 0, FALSE);
