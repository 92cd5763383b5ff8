-- Report layouts: the plainest working layout of each kind of record or list that File›Print, Print
-- Preview, E-mail, Fax and Export run through FindReport and HeroControl.Report. Their context is the name the
-- window hands PrintExecute; the Designer (Setup›Report, licensed by IsReport) makes and edits others.
INSERT INTO report (alldata, code, context, datasettype, daterange, description, override, query, xmltext, deleted)
SELECT FALSE, v.code, v.context, v.datasettype, v.daterange, v.description, '', FALSE, v.xmltext, FALSE
FROM (VALUES
  ('Patient', 'Patient', 14, FALSE, 'Patient record',
   '<Report><DataSource RecordsetPattern="/Root/CdsDataSet/Patient" /><Sections>'
   '<Section Type="PageHeader" Name="PageHeader"><Control Type="Label" Name="lblTitle" Text="Patient" /></Section>'
   '<Section Type="Detail" Name="Detail"><Control Type="TextBox" Name="txtLastName" DataField="Name/LastName" />'
   '<Control Type="TextBox" Name="txtFirstName" DataField="Name/FirstName" /><Control Type="TextBox" Name="txtSex" DataField="Sex" />'
   '<Control Type="TextBox" Name="txtBirthDate" DataField="BirthDate" /><Control Type="TextBox" Name="txtID" DataField="PatientID/Identifier" />'
   '</Section></Sections></Report>'),
  ('Patients', 'Patients', 1001, FALSE, 'Patient list',
   '<Report><DataSource RecordsetPattern="/Root/PatientsDataSet/Patient" /><Sections>'
   '<Section Type="ReportHeader" Name="ReportHeader"><Control Type="Label" Name="lblTitle" Text="Patients" />'
   '<Control Type="TextBox" Name="txtCriteria0" /></Section>'
   '<Section Type="Detail" Name="Detail"><Control Type="TextBox" Name="txtLastName" DataField="Name/LastName" />'
   '<Control Type="TextBox" Name="txtFirstName" DataField="Name/FirstName" /><Control Type="TextBox" Name="txtBirthDate" DataField="BirthDate" />'
   '</Section></Sections></Report>'),
  ('Bills', 'Bills', 15, TRUE, 'Bill list',
   '<Report><DataSource RecordsetPattern="/Root/InvoiceDataSet/Invoice" /><Sections>'
   '<Section Type="ReportHeader" Name="ReportHeader"><Control Type="Label" Name="lblTitle" Text="Bills" />'
   '<Control Type="TextBox" Name="txtCriteria0" /><Control Type="TextBox" Name="txtCriteria1" /></Section>'
   '<Section Type="Detail" Name="Detail"><Control Type="TextBox" Name="txtInvoiceNo" DataField="InvoiceNo/SiteInvoiceNo" />'
   '<Control Type="TextBox" Name="txtInvoiceDate" DataField="InvoiceDate" /><Control Type="TextBox" Name="txtLastName" DataField="Patient/PatientName/LastName" />'
   '<Control Type="TextBox" Name="txtFirstName" DataField="Patient/PatientName/FirstName" />'
   '</Section></Sections></Report>'),
  ('Bill', 'Bill', 15, FALSE, 'Bill',
   '<Report><DataSource RecordsetPattern="/Root/*/Invoice" /><Sections>'
   '<Section Type="PageHeader" Name="PageHeader"><Control Type="Label" Name="lblTitle" Text="Bill" /></Section>'
   '<Section Type="Detail" Name="Detail"><Control Type="TextBox" Name="txtInvoiceNo" DataField="InvoiceNo/SiteInvoiceNo" />'
   '<Control Type="TextBox" Name="txtInvoiceDate" DataField="InvoiceDate" /><Control Type="TextBox" Name="txtLastName" DataField="descendant::LastName" />'
   '<Control Type="TextBox" Name="txtFirstName" DataField="descendant::FirstName" />'
   '</Section></Sections></Report>'),
  ('Payment', 'Payment', 17, FALSE, 'Payment',
   '<Report><DataSource RecordsetPattern="/Root/*/Payment" /><Sections>'
   '<Section Type="PageHeader" Name="PageHeader"><Control Type="Label" Name="lblTitle" Text="Payment" /></Section>'
   '<Section Type="Detail" Name="Detail"><Control Type="TextBox" Name="txtPaymentDate" DataField="PaymentDate" />'
   '<Control Type="TextBox" Name="txtPaidAmt" DataField="PaidAmt" /><Control Type="TextBox" Name="txtReference" DataField="Reference" />'
   '<Control Type="TextBox" Name="txtLastName" DataField="descendant::LastName" />'
   '</Section></Sections></Report>'),
  ('Provider', 'Provider', 13, FALSE, 'Provider',
   '<Report><DataSource RecordsetPattern="/Root/*/Provider" /><Sections>'
   '<Section Type="PageHeader" Name="PageHeader"><Control Type="Label" Name="lblTitle" Text="Provider" /></Section>'
   '<Section Type="Detail" Name="Detail"><Control Type="TextBox" Name="txtLastName" DataField="descendant::LastName" />'
   '<Control Type="TextBox" Name="txtFirstName" DataField="descendant::FirstName" /><Control Type="TextBox" Name="txtID" DataField="descendant::Identifier" />'
   '<Control Type="TextBox" Name="txtEmail" DataField="Email" />'
   '</Section></Sections></Report>'),
  ('Insurer', 'Insurer', 24, FALSE, 'Insurer',
   '<Report><DataSource RecordsetPattern="/Root/*/Insurer" /><Sections>'
   '<Section Type="PageHeader" Name="PageHeader"><Control Type="Label" Name="lblTitle" Text="Insurer" /></Section>'
   '<Section Type="Detail" Name="Detail"><Control Type="TextBox" Name="txtName" DataField="Name/LastName" />'
   '<Control Type="TextBox" Name="txtID" DataField="InsurerID/Identifier" /><Control Type="TextBox" Name="txtCity" DataField="Address/City" />'
   '</Section></Sections></Report>')
) AS v (code, context, datasettype, daterange, description, xmltext)
WHERE NOT EXISTS (SELECT 1 FROM report WHERE report.code = v.code AND report.context = v.context);

-- a layout saved under the code and context of one that exists (Setup›Report, a new Designer) is that layout again: it
-- takes the place and key of the one there, so the report runner finds one layout of a code and context
CREATE OR REPLACE FUNCTION reportsame() RETURNS trigger AS $$
DECLARE v_reportid integer;
BEGIN
  SELECT min(reportid) INTO v_reportid FROM report WHERE lower(code) = lower(NEW.code) AND lower(context) = lower(NEW.context);
  IF v_reportid IS NOT NULL THEN
    DELETE FROM report WHERE lower(code) = lower(NEW.code) AND lower(context) = lower(NEW.context);
    NEW.reportid := v_reportid;
  END IF;
  RETURN NEW;
END
$$ LANGUAGE plpgsql;
DROP TRIGGER IF EXISTS reportsame ON report;
CREATE TRIGGER reportsame BEFORE INSERT ON report FOR EACH ROW EXECUTE FUNCTION reportsame();
