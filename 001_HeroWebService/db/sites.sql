-- A provider's or insurer's name is known at the sites of the provider's roles (RoleSite) and of the insurer's IDs
-- (InsurerSite), which the Provider and Insurer windows write with the site's number: FindProvider and FindInsurer ask
-- for a name with its NameSite under that number. The rows are added as the names and site rows are written (and here
-- for those written before).
CREATE OR REPLACE FUNCTION namesitefill() RETURNS void AS $$
  INSERT INTO namesite (nameid, namespace)
  SELECT name.nameid, rolesite.namespace FROM name JOIN role ON role.providerid = name.providerid
    JOIN rolesite ON rolesite.roleid = role.roleid
  UNION SELECT name.nameid, insurersite.namespace FROM name JOIN insurerid ON insurerid.insurerid = name.insurerid
    JOIN insurersite ON insurersite.insureridid = insurerid.insureridid
  EXCEPT SELECT nameid, namespace FROM namesite
$$ LANGUAGE sql;
CREATE OR REPLACE FUNCTION namesiteadd() RETURNS trigger AS $$
BEGIN
  PERFORM namesitefill();
  RETURN NULL;
END $$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER namesiteadd AFTER INSERT ON name FOR EACH STATEMENT EXECUTE FUNCTION namesiteadd();
CREATE OR REPLACE TRIGGER namesiteadd AFTER INSERT ON rolesite FOR EACH STATEMENT EXECUTE FUNCTION namesiteadd();
CREATE OR REPLACE TRIGGER namesiteadd AFTER INSERT ON insurersite FOR EACH STATEMENT EXECUTE FUNCTION namesiteadd();
DO $$ BEGIN PERFORM namesitefill(); END $$;
