-- The query builder (Query.vb, licensed by IsQuery) from FindReport: the layouts of a provider's patients that a query
-- selects (Query TRUE, so FindReport's Query button is offered), and the Generic read of the fields it adds; the chart
-- that the CMS-folder export (File›Data Port›Export, its patients by a query) writes as each patient's Cds.Pdf.
-- Re-runnable.

-- the fields a Generic query selects (its field list, "<field> AS [Generic!1!FieldNN!Element], ..."), one row a patient
-- found; each read replaces the rows of the one before
CREATE TABLE IF NOT EXISTS "generic" (genericid serial PRIMARY KEY, field00 text, field01 text, field02 text, field03 text,
  field04 text, field05 text, field06 text, field07 text, field08 text, field09 text, field10 text, field11 text, field12 text,
  field13 text, field14 text, field15 text, field16 text, field17 text, field18 text, field19 text);
CREATE OR REPLACE FUNCTION providergenericread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
DECLARE
  v_filter text := regexp_replace(replace(COALESCE(p_filter, ''), 'varchar(max)', 'text'), '\s*AND\s*$', '', 'i');
  v_end integer := length(v_filter) - strpos(reverse(v_filter), reverse('!Element]')) + 1;
  v_columns text;
BEGIN
  IF strpos(v_filter, '!Element]') = 0 THEN RETURN; END IF;
  v_columns := (SELECT string_agg('field' || m[1], ', ') FROM regexp_matches(left(v_filter, v_end), '\[Generic!1!Field(\d\d)!Element\]', 'g') m);
  DELETE FROM generic;
  RETURN QUERY EXECUTE format('INSERT INTO generic (%s) SELECT %s FROM Patient %s RETURNING genericid', v_columns,
    regexp_replace(left(v_filter, v_end), '\[Generic!1!(Field\d\d)!Element\]', '\1', 'g'), substr(v_filter, v_end + 1));
END
$$ LANGUAGE plpgsql;

INSERT INTO report (alldata, code, context, datasettype, daterange, description, override, query, xmltext, deleted)
SELECT FALSE, v.code, v.context, v.datasettype, FALSE, v.description, '', v.query, v.xmltext, FALSE
FROM (VALUES
  ('Patients', 'Provider', 14, TRUE, 'The provider''s patients that a query selects',
   '<Report><DataSource RecordsetPattern="/Root/CdsDataSet/Patient" /><Sections>'
   '<Section Type="ReportHeader" Name="ReportHeader"><Control Type="Label" Name="lblTitle" Text="Patients" /></Section>'
   '<Section Type="Detail" Name="Detail"><Control Type="TextBox" Name="txtLastName" DataField="Name/LastName" />'
   '<Control Type="TextBox" Name="txtFirstName" DataField="Name/FirstName" /><Control Type="TextBox" Name="txtBirthDate" DataField="BirthDate" />'
   '</Section></Sections></Report>'),
  ('Query', 'Provider', 20000, TRUE, 'The fields a query adds, of the provider''s patients it selects',
   '<Report><DataSource RecordsetPattern="/Root/GenericDataSet/Generic" /><Sections>'
   '<Section Type="ReportHeader" Name="ReportHeader"><Control Type="Label" Name="lblTitle" Text="Query" /></Section>'
   '<Section Type="Detail" Name="Detail"><Control Type="TextBox" Name="txtField00" DataField="Field00" />'
   '<Control Type="TextBox" Name="txtField01" DataField="Field01" /><Control Type="TextBox" Name="txtField02" DataField="Field02" />'
   '<Control Type="TextBox" Name="txtField03" DataField="Field03" /><Control Type="TextBox" Name="txtField04" DataField="Field04" />'
   '</Section></Sections></Report>'),
  ('CDS', 'Patient', 14, FALSE, 'Patient chart (CMS-folder export)',
   '<Report><DataSource RecordsetPattern="/Root/CdsDataSet/Patient" /><Sections>'
   '<Section Type="PageHeader" Name="PageHeader"><Control Type="Label" Name="lblTitle" Text="Patient chart" /></Section>'
   '<Section Type="Detail" Name="Detail"><Control Type="TextBox" Name="txtLastName" DataField="Name/LastName" />'
   '<Control Type="TextBox" Name="txtFirstName" DataField="Name/FirstName" /><Control Type="TextBox" Name="txtSex" DataField="Sex" />'
   '<Control Type="TextBox" Name="txtBirthDate" DataField="BirthDate" /><Control Type="TextBox" Name="txtID" DataField="PatientID/Identifier" />'
   '</Section></Sections></Report>')
) AS v (code, context, datasettype, query, description, xmltext)
WHERE NOT EXISTS (SELECT 1 FROM report WHERE report.code = v.code AND report.context = v.context);
