-- Saved queries, recalls and the data port (Query.vb, Recalls.vb, Utility.DataPort*): what their reads and writes need.

-- QueryDataSet (34): a query's parts; its name is a code of the table QUERY (LookUpCode finds it there)
CREATE TABLE "query" (
  queryid serial PRIMARY KEY,
  "criterias" text,
  "datasettype" integer,
  "deleted" boolean,
  "fields" text,
  "joins" text,
  "wheres" text
);
ALTER TABLE "code" ADD COLUMN queryid integer REFERENCES "query" ON DELETE CASCADE;

-- Query.vb joins a table to its parent as Parent.<Name>sId = Child.<Name>sId, Name the child's name less its parent's
-- (RoleType under Role: Role.TypesId = RoleType.TypesId; a patient's first), and tests ISNULL(Table.Deleted, 0) = 0: each parent and
-- child gets that column, the parent's key under the name, and ISNULL takes a boolean with a number
DO $$
DECLARE r record; v_name text;
BEGIN
  FOR r IN SELECT c.relname AS child, p.relname AS parent, a.attname AS parentkey FROM pg_constraint k
      JOIN pg_class c ON c.oid = k.conrelid JOIN pg_class p ON p.oid = k.confrelid
      JOIN pg_attribute a ON a.attrelid = k.conrelid AND a.attnum = k.conkey[1]
      WHERE k.contype = 'f' AND c.relnamespace = 'public'::regnamespace AND c.relname <> p.relname ORDER BY p.relname <> 'patient' LOOP
    v_name := replace(CASE WHEN r.child LIKE r.parent || '_%' THEN substr(r.child, length(r.parent) + 1)
      WHEN r.child LIKE 'patient_%' THEN substr(r.child, 8) ELSE r.child END || 'sid', 'sss', 'sses');
    EXECUTE format('ALTER TABLE %I ADD COLUMN IF NOT EXISTS %I integer GENERATED ALWAYS AS (%I) STORED', r.child, v_name, r.parentkey);
    EXECUTE format('ALTER TABLE %I ADD COLUMN IF NOT EXISTS %I integer GENERATED ALWAYS AS (%I) STORED', r.parent, v_name, r.parent || 'id');
  END LOOP;
END
$$;
CREATE FUNCTION isnull(boolean, integer) RETURNS integer AS 'SELECT COALESCE(CAST($1 AS integer), $2)' LANGUAGE sql IMMUTABLE;

-- the patients that a Query's filter (its joins and WHERE clause, run as written; it ends in AND) selects
CREATE FUNCTION queryfilterread(p_filter text) RETURNS SETOF integer AS $$
BEGIN
  RETURN QUERY EXECUTE 'SELECT DISTINCT Patient.PatientId FROM Patient ' || regexp_replace(COALESCE(p_filter, ''), '\s*AND\s*$', '', 'i');
END
$$ LANGUAGE plpgsql STABLE;

-- File›Data Port›Export (ProviderDataSet with ModifyRead Demographic, read as CdsDataSet): the query's patients
CREATE FUNCTION providerdemographicread(p_in xml, p_filter text, p_siteno text) RETURNS SETOF integer AS $$
  SELECT * FROM queryfilterread(p_filter)
$$ LANGUAGE sql STABLE;
