-- GACDTA: the DTA access-control driver's own data: the sales channel configuration (Config) and
-- the notification configuration (one row each), the catalogues imported per company with their
-- versions, and the attributes that the import read for the tickets of a catalogue.
-- dsn: GACDTA
CREATE TABLE Config (
  ShortName varchar(100) NOT NULL DEFAULT '',
  UserName varchar(100) NOT NULL DEFAULT '',
  Password varchar(100) NOT NULL DEFAULT '',
  InventoryServiceURL varchar(255) NOT NULL DEFAULT '',
  PermissionServiceURL varchar(255) NOT NULL DEFAULT '',
  SalesServiceURL varchar(255) NOT NULL DEFAULT '',
  ContactServiceURL varchar(255) NOT NULL DEFAULT '',
  EncodingMode integer NOT NULL DEFAULT 0,
  PointOfSaleName varchar(100) NOT NULL DEFAULT '',
  WorkingClient varchar(100) NOT NULL DEFAULT ''
);
CREATE TABLE NotificationConfig (
  ShortName varchar(100) NOT NULL DEFAULT '',
  UserName varchar(100) NOT NULL DEFAULT '',
  Password varchar(100) NOT NULL DEFAULT '',
  ConfigurationServiceURL varchar(255) NOT NULL DEFAULT '',
  LastCall timestamp NULL
);
CREATE TABLE ContractorCatalogue (
  CompanyCode varchar(10) NOT NULL,
  ContractorId varchar(100) NOT NULL DEFAULT '',
  CatalogId varchar(100) NOT NULL,
  Name varchar(255) NOT NULL DEFAULT '',
  SaleEnabled smallint NOT NULL DEFAULT 0,
  CatalogVersion varchar(50) NOT NULL DEFAULT '',
  PRIMARY KEY (CompanyCode, CatalogId)
);
CREATE TABLE TicketAttributes (
  CatalogId varchar(100) NOT NULL,
  ProductId varchar(100) NOT NULL,
  AttrKey varchar(100) NOT NULL,
  ConsumerCategoryId varchar(100) NOT NULL DEFAULT '',
  PriceCategoryId varchar(100) NOT NULL DEFAULT '',
  AttributeTypeId varchar(100) NOT NULL DEFAULT '',
  StrValue varchar(4000) NOT NULL DEFAULT '',
  MIType smallint NOT NULL DEFAULT 0
);
-- The sales channel and notification configuration of this installation: the DTA services are
-- the stand-in of stubs/TorvozoDTAServices on 127.0.0.1:8090.
INSERT INTO Config (ShortName, UserName, Password, InventoryServiceURL, PermissionServiceURL, SalesServiceURL, ContactServiceURL, EncodingMode, PointOfSaleName, WorkingClient)
VALUES ('G7', 'g7', 'g7', 'http://127.0.0.1:8090/InventoryService.asmx', '', 'http://127.0.0.1:8090/SalesService.asmx', 'http://127.0.0.1:8090/ContactService.asmx', 0, 'G7', '');
INSERT INTO NotificationConfig (ShortName, UserName, Password, ConfigurationServiceURL)
VALUES ('G7', 'g7', 'g7', 'http://127.0.0.1:8090/ConfigurationService.asmx');
