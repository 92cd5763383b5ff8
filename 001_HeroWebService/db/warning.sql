-- Allergens and the drug utilization review (DUR) of a prescription.

-- The allergens FindAllergy lists (AllergyDataSet 36, its search in DrugDin.BrandName): the site's, as it adds them: each
-- brand (DIN) and generic of the drug master (File›New›Setup›Code›Drug) and each code of the table ALLERGY (FindAllergy's
-- New), each an allergy of no patient with that row as its child. The read makes those that are missing.
ALTER TABLE "drugdin" ADD IF NOT EXISTS "allergyid" integer;
CREATE OR REPLACE FUNCTION allergyread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
DECLARE
  v_search text := lower(COALESCE(replace(billingcriteria(p_in, '//DrugDin/BrandName'), '*', ''), '')) || '%';
  v_row record;
BEGIN
  FOR v_row IN SELECT 'drugdin' AS source, drugdinid AS id FROM drugdin WHERE druggenericid IS NOT NULL AND allergyid IS NULL AND brandname <> ''
      UNION ALL SELECT 'drugingredientlist', drugingredientlistid FROM drugingredientlist WHERE druggenericid IS NOT NULL AND allergyid IS NULL AND description <> '' LOOP
    EXECUTE format('WITH a AS (INSERT INTO allergy DEFAULT VALUES RETURNING allergyid) UPDATE %I SET allergyid = a.allergyid FROM a WHERE %I = $1',
      v_row.source, v_row.source || 'id') USING v_row.id;
  END LOOP;
  FOR v_row IN SELECT code FROM code WHERE codetable = 'ALLERGY' AND NOT COALESCE(deleted, FALSE) AND NOT EXISTS (SELECT 1 FROM allergycode c
      JOIN allergy a ON a.allergyid = c.allergyid WHERE a.patientid IS NULL AND c.code = code.code) LOOP
    WITH a AS (INSERT INTO allergy DEFAULT VALUES RETURNING allergyid)
    INSERT INTO allergycode (allergyid, code, codetable) SELECT allergyid, v_row.code, 'ALLERGY' FROM a;
  END LOOP;
  RETURN QUERY SELECT a.allergyid FROM allergy a WHERE a.patientid IS NULL AND (
    EXISTS (SELECT 1 FROM drugdin d WHERE d.allergyid = a.allergyid AND lower(d.brandname) LIKE v_search)
    OR EXISTS (SELECT 1 FROM drugingredientlist l WHERE l.allergyid = a.allergyid AND lower(l.description) LIKE v_search)
    OR EXISTS (SELECT 1 FROM allergycode c JOIN code k ON k.code = c.code AND k.codetable = 'ALLERGY' AND NOT COALESCE(k.deleted, FALSE)
      WHERE c.allergyid = a.allergyid AND lower(c.code) LIKE v_search))
  ORDER BY 1;
END $$ LANGUAGE plpgsql;

-- The DUR of a prescription that the Rx window writes (RxDataSet 20): for each of its drugs (DrugGeneric.Seq, the drug
-- master's), an allergy of the patient to it (its generic or brand, or an ALLERGY code its name holds) and an active
-- item of another prescription of the patient with the same drug or generic. DataProcess.Write returns the lines as
-- its warning (Dur shows them) and writes the prescription once it comes back with them accepted (Rx.Dur).
CREATE OR REPLACE FUNCTION rxwarning(p_in xml, p_filter text, p_siteno text) RETURNS text AS $$
DECLARE
  v_patientid integer := (SELECT min(patientrecord(CAST(i AS text))) FROM unnest(xpath('//Rx/Patient/PatientID/Identifier/text()', p_in)) i);
  v_rxnos text[] := CAST(xpath('//Rx/RxNo/Identifier/text()', p_in) AS text[]);
BEGIN
  RETURN (SELECT string_agg(w.line, E'\r\n' ORDER BY w.line) FROM (
    SELECT DISTINCT 'ALLERGY: ' || d.name || ' - the patient is allergic to ' || COALESCE(NULLIF(b.brandname, ''), NULLIF(l.description, ''), c.code) AS line
    FROM rxwarningdrug(p_in) d JOIN allergy a ON a.patientid = v_patientid AND NOT COALESCE(a.deleted, FALSE)
      LEFT JOIN allergydrugdin b ON b.allergyid = a.allergyid LEFT JOIN drugingredientlist l ON l.allergyid = a.allergyid
      LEFT JOIN allergycode c ON c.allergyid = a.allergyid
    WHERE b.din = ANY(d.dins) OR l.seq = ANY(d.generics) OR lower(l.description) = ANY(d.names)
      OR (c.code <> '' AND EXISTS (SELECT 1 FROM unnest(d.names) n WHERE n LIKE '%' || lower(c.code) || '%'))
    UNION SELECT DISTINCT 'DUPLICATE: ' || d.name || ' - the patient has it on the Rx of ' || to_char(r.rxdate, 'YYYY-MM-DD')
    FROM rxwarningdrug(p_in) d JOIN rx r ON r.patientid = v_patientid JOIN rxitem i ON i.rxid = r.rxid AND rxitemactive(i.longterm, i.enddate)
      JOIN rxwarningdrug(NULL, i.rxitemid) o ON o.seq = d.seq OR o.names && d.names
    WHERE NOT EXISTS (SELECT 1 FROM rxno n WHERE n.rxid = r.rxid AND n.identifier = ANY(v_rxnos))) w);
END $$ LANGUAGE plpgsql STABLE;
-- the drugs of a prescription's items (p_in) or of a written item: the drug master's Seq, DINs, generics and names
CREATE OR REPLACE FUNCTION rxwarningdrug(p_in xml, p_rxitemid integer = NULL)
    RETURNS TABLE (seq text, name text, dins text[], generics text[], names text[]) AS $$
  SELECT i.seq, COALESCE(NULLIF(i.brandname, ''), min(l.description), i.seq), array_agg(DISTINCT d.din) FILTER (WHERE d.din <> ''),
    array_agg(DISTINCT l.seq) FILTER (WHERE l.seq <> ''),
    array_remove(array_agg(DISTINCT lower(NULLIF(l.description, ''))) || array_agg(DISTINCT lower(NULLIF(d.brandname, ''))) || lower(NULLIF(i.brandname, '')), NULL)
  FROM (SELECT CAST((xpath('/RxItem/DrugGeneric/Seq/text()', x))[1] AS text) AS seq, CAST((xpath('/RxItem/DrugDin/BrandName/text()', x))[1] AS text) AS brandname
      FROM unnest(xpath('//Rx/RxItem', p_in)) x
    UNION ALL SELECT g.seq, d.brandname FROM druggeneric g LEFT JOIN drugdin d ON d.rxitemid = g.rxitemid WHERE g.rxitemid = p_rxitemid) i
    LEFT JOIN druggeneric g ON g.seq = i.seq AND g.rxitemid IS NULL LEFT JOIN drugdin d ON d.druggenericid = g.druggenericid
    LEFT JOIN drugingredientlist l ON l.druggenericid = g.druggenericid
  WHERE i.seq <> '' GROUP BY i.seq, i.brandname
$$ LANGUAGE sql STABLE;
