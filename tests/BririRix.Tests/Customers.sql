-- Rows for trying ./run BririRix (README), in database GData: three contract customers of company 1
-- to export.
DELETE FROM ContractCustomer WHERE CompanyCode = '1' AND Code IN ('CC1', 'CC2', 'CC3');
INSERT INTO ContractCustomer (CompanyCode, Code, Name, Town, OrderEntry) VALUES
  ('1', 'CC1', 'Alpine Tours', 'Paris', 1),
  ('1', 'CC2', 'Snow Club', 'Lyon', 0),
  ('1', 'CC3', 'Peak Travel', 'Nice', 1);
