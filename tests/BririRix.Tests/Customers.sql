-- Rows for trying ./run BririRix (README), in database GData: the two services the export tool asks
-- of company 01 (SEUpdate: define batches; SCustomerRelationshipManagement: export contract
-- customers), as GUIInfo's repair and the company's rights give them, and three contract customers
-- to export.
DELETE FROM Service WHERE Code IN ('SEUpdate', 'SCustomerRelationshipManagement');
INSERT INTO Service (Code, Flag, Label) VALUES
  ('SEUpdate', '00010000000000000000000000000100', ''),
  ('SCustomerRelationshipManagement', '00100000000000000000000000000000', '');
DELETE FROM CompanyService WHERE Company_Code = '01' AND Service_Code IN ('SEUpdate', 'SCustomerRelationshipManagement');
INSERT INTO CompanyService (Company_Code, Service_Code) VALUES ('01', 'SEUpdate'), ('01', 'SCustomerRelationshipManagement');
DELETE FROM ContractCustomer WHERE CompanyCode = '01' AND Code IN ('CC1', 'CC2', 'CC3');
INSERT INTO ContractCustomer (CompanyCode, Code, Name, Town, OrderEntry) VALUES
  ('01', 'CC1', 'Alpine Tours', 'Paris', 1),
  ('01', 'CC2', 'Snow Club', 'Lyon', 0),
  ('01', 'CC3', 'Peak Travel', 'Nice', 1);
