-- What a reopened bill, payment and prescription read back, re-runnable: the rows the windows write hold
-- codes and keys only (a bill item's fee and diagnosis code, a payment line's bill no., date and fee code, an Rx line's
-- drug Seq and SIG code); what the window showed beside them when the record was made is kept with them as it is
-- written, so the reads of InvoiceDataSet, PaymentDataSet and RxDataSet return it.

-- a bill item's procedure and diagnosis (a payment line's procedure, an Rx line's SIG): the description of its code, and
-- a SIG's period (Data1, hundredths of an hour) too
CREATE OR REPLACE FUNCTION shownitemcode() RETURNS trigger AS $$
DECLARE
  v_code code%ROWTYPE;
BEGIN
  SELECT * INTO v_code FROM code WHERE code.codetable = COALESCE(NEW.codetable, 'ONMOHMRI') AND lower(code.code) = lower(NEW.code)
    AND NOT COALESCE(code.deleted, FALSE) LIMIT 1;
  IF FOUND THEN
    NEW.description := v_code.description;
    IF TG_TABLE_NAME = 'sig' THEN NEW.data1 := (SELECT data1 FROM codecomplex WHERE codecomplexid = v_code.codecomplexid); END IF;
  END IF;
  RETURN NEW;
END
$$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER shownitemcode BEFORE INSERT OR UPDATE ON "itemfee" FOR EACH ROW
  WHEN (NEW.invoiceitemid IS NOT NULL OR NEW.invoiceitemresultid IS NOT NULL) EXECUTE FUNCTION shownitemcode();
CREATE OR REPLACE TRIGGER shownitemcode BEFORE INSERT OR UPDATE ON "itemdiagnosis" FOR EACH ROW WHEN (NEW.invoiceitemid IS NOT NULL)
  EXECUTE FUNCTION shownitemcode();
CREATE OR REPLACE TRIGGER shownitemcode BEFORE INSERT OR UPDATE ON "sig" FOR EACH ROW EXECUTE FUNCTION shownitemcode();

-- a payment line's amounts and name: billing.sql's invoiceitemresultlink, once the line is joined to the bill item it pays
DROP TRIGGER IF EXISTS shownpaymentline ON "itemfee";
DROP FUNCTION IF EXISTS shownpaymentline();

-- an Rx line's drug: the generic (its ingredients), strength, form and route of the drug of its Seq
CREATE OR REPLACE FUNCTION shownrxdrug() RETURNS trigger AS $$
DECLARE
  v_drug record;
BEGIN
  SELECT (SELECT description FROM drugingredientlist i WHERE i.druggenericid = g.druggenericid ORDER BY i.drugingredientlistid DESC LIMIT 1) AS generic,
      g.strength, (SELECT description FROM form f WHERE f.druggenericid = g.druggenericid LIMIT 1) AS form,
      (SELECT description FROM route r WHERE r.druggenericid = g.druggenericid LIMIT 1) AS route
    INTO v_drug FROM druggeneric g WHERE g.seq = NEW.seq AND g.rxitemid IS NULL AND NOT COALESCE(g.deleted, FALSE) LIMIT 1;
  IF FOUND THEN
    SELECT v_drug.generic, v_drug.strength, v_drug.form, v_drug.route INTO NEW.description, NEW.strength, NEW.form, NEW.route;
  END IF;
  RETURN NEW;
END
$$ LANGUAGE plpgsql;
CREATE OR REPLACE TRIGGER shownrxdrug BEFORE INSERT OR UPDATE ON "druggeneric" FOR EACH ROW WHEN (NEW.rxitemid IS NOT NULL)
  EXECUTE FUNCTION shownrxdrug();

