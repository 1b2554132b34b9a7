-- Rows for trying ./run BririRix (README), in database GData: the two services the export tool asks
-- of company 1 (SEUpdate: define batches; SCustomerRelationshipManagement: export contract
-- customers), given to the company as its editor gives them, and three contract customers to export.
DELETE FROM CompanyService WHERE Company_Code = '1' AND Service_Code IN ('SEUpdate', 'SCustomerRelationshipManagement');
INSERT INTO CompanyService (Company_Code, Service_Code) VALUES ('1', 'SEUpdate'), ('1', 'SCustomerRelationshipManagement');
DELETE FROM ContractCustomer WHERE CompanyCode = '1' AND Code IN ('CC1', 'CC2', 'CC3');
INSERT INTO ContractCustomer (CompanyCode, Code, Name, Town, OrderEntry) VALUES
  ('1', 'CC1', 'Alpine Tours', 'Paris', 1),
  ('1', 'CC2', 'Snow Club', 'Lyon', 0),
  ('1', 'CC3', 'Peak Travel', 'Nice', 1);
