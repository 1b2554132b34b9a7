-- GDta: partner booking (DTA) data: company configs, partners and their contracts, the published
-- contractor data, catalogue and tickets (written by GDTAPublish, read by the web service), and
-- the orders booked through the web service.
CREATE TABLE Config (
  CompanyCode varchar(10) PRIMARY KEY,
  ACType smallint NOT NULL DEFAULT 0,
  PublishWarning integer NOT NULL DEFAULT 0
);
CREATE TABLE SupportedLanguage (
  CompanyCode varchar(10) NOT NULL,
  LanguageCode smallint NOT NULL,
  PRIMARY KEY (CompanyCode, LanguageCode)
);
CREATE TABLE SupportedChipType (
  CompanyCode varchar(10) NOT NULL,
  ChipTypeCode integer NOT NULL,
  PRIMARY KEY (CompanyCode, ChipTypeCode)
);
CREATE TABLE SupportedManufacturer (
  CompanyCode varchar(10) NOT NULL,
  ManufacturerCode varchar(20) NOT NULL,
  PRIMARY KEY (CompanyCode, ManufacturerCode)
);
CREATE TABLE Partner (
  CompanyCode varchar(10) NOT NULL,
  Code varchar(20) NOT NULL,
  Label varchar(100),
  Type smallint NOT NULL DEFAULT 0,
  CashDeskCode varchar(10),
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE Contract (
  CompanyCode varchar(10) NOT NULL,
  Code varchar(20) NOT NULL,
  CashDeskModelCompanyCode varchar(10),
  CashDeskModelCode varchar(10),
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE PartnerContract (
  Partner_CompanyCode varchar(10) NOT NULL,
  Partner_Code varchar(20) NOT NULL,
  Contract_CompanyCode varchar(10) NOT NULL,
  Contract_Code varchar(20) NOT NULL,
  ClientId varchar(50),
  UserName varchar(50),
  Password varchar(50),
  PublishType smallint NOT NULL DEFAULT 0,
  DepotAllowed boolean NOT NULL DEFAULT false,
  LastPublishState smallint NOT NULL DEFAULT 0,
  LastPublishDate timestamp,
  PRIMARY KEY (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code)
);
CREATE TABLE Contractor (
  Partner_CompanyCode varchar(10) NOT NULL,
  Partner_Code varchar(20) NOT NULL,
  Contract_CompanyCode varchar(10) NOT NULL,
  Contract_Code varchar(20) NOT NULL,
  Contractor text,
  PRIMARY KEY (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code)
);
CREATE TABLE TicketCatalogue (
  Partner_CompanyCode varchar(10) NOT NULL,
  Partner_Code varchar(20) NOT NULL,
  Contract_CompanyCode varchar(10) NOT NULL,
  Contract_Code varchar(20) NOT NULL,
  Catalogue text,
  PRIMARY KEY (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code)
);
CREATE TABLE PublishedTicket (
  CompanyCode varchar(10) NOT NULL,
  InternalRef varchar(40) NOT NULL,
  Partner_CompanyCode varchar(10) NOT NULL,
  Partner_Code varchar(20) NOT NULL,
  Contract_CompanyCode varchar(10) NOT NULL,
  Contract_Code varchar(20) NOT NULL,
  ProductID varchar(100),
  ConsumerCategoryID varchar(100),
  PriceCategoryID varchar(100),
  ProductCategoryID varchar(100),
  ValidityCategoryID varchar(100),
  TicketCompanyCode varchar(10),
  TicketCode varchar(20),
  TicketMinUnit smallint NOT NULL DEFAULT 0,
  TicketUsage smallint NOT NULL DEFAULT 0,
  PriceGroupCompanyCode varchar(10),
  PriceGroupCode varchar(20),
  IsControlled boolean NOT NULL DEFAULT false,
  PRIMARY KEY (CompanyCode, InternalRef)
);
CREATE TABLE PublishedProperty (
  PublishedTicket_CompanyCode varchar(10) NOT NULL,
  PublishedTicket_InternalRef varchar(40) NOT NULL,
  PKey varchar(50) NOT NULL,
  PValue varchar(255),
  PRIMARY KEY (PublishedTicket_CompanyCode, PublishedTicket_InternalRef, PKey)
);
CREATE TABLE "order" (
  Id varchar(50) PRIMARY KEY,
  Partner_CompanyCode varchar(10) NOT NULL,
  Partner_Code varchar(20) NOT NULL,
  Contract_CompanyCode varchar(10) NOT NULL,
  Contract_Code varchar(20) NOT NULL,
  PaymentTransactionCode varchar(50),
  VoucherNumber varchar(50),
  ConfirmationNumber varchar(50),
  DeliveryMode smallint NOT NULL DEFAULT 0,
  OrderDate timestamp,
  ContactId integer NOT NULL DEFAULT 0,
  CanceledId varchar(50) NOT NULL DEFAULT '',
  TicketSellerId varchar(50),
  TicketSellerName varchar(100)
);
CREATE TABLE OrderItem (
  Id varchar(50) PRIMARY KEY,
  Order_Id varchar(50) NOT NULL,
  Parent_Id varchar(50) NOT NULL DEFAULT '',
  IsTicket boolean NOT NULL DEFAULT false,
  ProductId varchar(100),
  ContactId integer NOT NULL DEFAULT 0,
  ConsumerCategoryId varchar(100),
  PriceCategoryId varchar(100),
  Quantity integer NOT NULL DEFAULT 0,
  TicketPrice numeric(18,4) NOT NULL DEFAULT 0,
  CurrencyCode varchar(3),
  OrderType smallint NOT NULL DEFAULT 0,
  OperationType smallint NOT NULL DEFAULT 0,
  ValidFrom timestamp,
  IsDepotTicket boolean NOT NULL DEFAULT false
);
CREATE TABLE TicketItem (
  Id varchar(50) PRIMARY KEY,
  OrderItem_Id varchar(50) NOT NULL,
  PermissionSerialNumber varchar(50),
  ContactId integer NOT NULL DEFAULT 0
);
CREATE TABLE OrderAttribute (
  Owner_Id varchar(50) NOT NULL,
  AKey varchar(100) NOT NULL,
  AValue text
);
