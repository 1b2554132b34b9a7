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
-- The partner web service (048 GWSDTAService and its plug-ins): the access control details of a
-- config, the anonymous contact of a partner, the contacts of the orders, the state of booked
-- items and tickets (reservation, error, cancelation, identification), audit log and counters.
CREATE TABLE Config370 (
  CompanyCode varchar(10) PRIMARY KEY,
  Url varchar(255)
);
CREATE TABLE WebCashDesk370 (
  CompanyCode varchar(10) NOT NULL,
  ContractorId integer NOT NULL,
  TicketSellerId varchar(10) NOT NULL,
  TicketSellerName varchar(100),
  PointOfSaleName varchar(100),
  ClientID varchar(50),
  UserName varchar(50),
  Password varchar(50),
  PRIMARY KEY (CompanyCode, ContractorId, TicketSellerId)
);
CREATE TABLE ConfigHS2 (
  CompanyCode varchar(10) PRIMARY KEY,
  HostName varchar(100),
  PortNumber integer NOT NULL DEFAULT 0,
  IssuerId integer NOT NULL DEFAULT 0,
  ReceiverId integer NOT NULL DEFAULT 0,
  DayChange timestamp
);
ALTER TABLE Partner ADD COLUMN CashDeskCompanyCode varchar(10);
ALTER TABLE Partner ADD COLUMN Anonymous_CompanyCode varchar(10);
ALTER TABLE Partner ADD COLUMN Anonymous_ContactID varchar(20);
CREATE TABLE PartnerB2B (
  Partner_CompanyCode varchar(10) NOT NULL,
  Partner_Code varchar(20) NOT NULL,
  B2BCode varchar(50) NOT NULL,
  ContractCustomer_CompanyCode varchar(10),
  ContractCustomer_Code varchar(20),
  PRIMARY KEY (Partner_CompanyCode, Partner_Code, B2BCode)
);
CREATE TABLE PartnerContractLock (
  Partner_CompanyCode varchar(10) NOT NULL,
  Partner_Code varchar(20) NOT NULL,
  Contract_CompanyCode varchar(10) NOT NULL,
  Contract_Code varchar(20) NOT NULL,
  PRIMARY KEY (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code)
);
CREATE TABLE Contact (
  CompanyCode varchar(10) NOT NULL,
  ContactID varchar(20) NOT NULL,
  ContactType smallint NOT NULL DEFAULT 0,
  DTAContactID varchar(50),
  Abbreviation varchar(50),
  Salutation varchar(50),
  Phone varchar(50),
  MobilePhone varchar(50),
  Fax varchar(50),
  EMail varchar(100),
  Website varchar(100),
  UpdateNeeded boolean NOT NULL DEFAULT false,
  Title varchar(50),
  FirstName varchar(100),
  MiddleName varchar(100),
  LastName varchar(100),
  AdditionalFirstName varchar(100),
  AdditionalLastName varchar(100),
  Gender smallint NOT NULL DEFAULT 0,
  Nationality varchar(10),
  AcceptsMailing boolean NOT NULL DEFAULT false,
  BirthDate timestamp,
  Photo bytea,
  ClientCode varchar(20),
  Name varchar(100),
  Description varchar(255),
  AdditionalName varchar(100),
  Iban varchar(50),
  Unique_Id varchar(50),
  ContractCustomer_CompanyCode varchar(10),
  ContractCustomer_Code varchar(20),
  PRIMARY KEY (CompanyCode, ContactID)
);
CREATE TABLE ContactAddress (
  Contact_CompanyCode varchar(10) NOT NULL,
  Contact_ContactID varchar(20) NOT NULL,
  Position integer NOT NULL DEFAULT 0,
  FirstAddress varchar(100),
  SecondAddress varchar(100),
  ThirdAddress varchar(100),
  FourthAddress varchar(100),
  City varchar(100),
  PostalCode varchar(20),
  Region varchar(100),
  Country varchar(10)
);
CREATE TABLE ContactAttribute (
  Contact_CompanyCode varchar(10) NOT NULL,
  Contact_ContactID varchar(20) NOT NULL,
  AKey varchar(100) NOT NULL,
  StringValue text
);
-- A cancelation order repeats the ids of the tickets it cancels; its items take the canceled item's id followed by "-C".
ALTER TABLE OrderItem DROP CONSTRAINT orderitem_pkey;
ALTER TABLE OrderItem ADD PRIMARY KEY (Order_Id, Id);
ALTER TABLE OrderItem ADD COLUMN ReservationNumber varchar(50);
ALTER TABLE OrderItem ADD COLUMN ErrorCode integer NOT NULL DEFAULT 0;
ALTER TABLE OrderItem ADD COLUMN ErrorMessage varchar(500);
ALTER TABLE OrderItem ADD COLUMN CanceledQuantity integer NOT NULL DEFAULT 0;
ALTER TABLE OrderItem ADD COLUMN CanceledDate timestamp;
ALTER TABLE TicketItem DROP CONSTRAINT ticketitem_pkey;
ALTER TABLE TicketItem ADD COLUMN Order_Id varchar(50) NOT NULL DEFAULT '';
ALTER TABLE TicketItem ADD PRIMARY KEY (Order_Id, Id);
ALTER TABLE TicketItem ADD COLUMN ReservationNumber varchar(50);
ALTER TABLE TicketItem ADD COLUMN ACReservationNumber varchar(50);
ALTER TABLE TicketItem ADD COLUMN ACPermissionSerialNumber varchar(50);
ALTER TABLE TicketItem ADD COLUMN ErrorCode integer NOT NULL DEFAULT 0;
ALTER TABLE TicketItem ADD COLUMN ErrorMessage varchar(500);
ALTER TABLE TicketItem ADD COLUMN IntegrationStatus smallint NOT NULL DEFAULT 0;
ALTER TABLE TicketItem ADD COLUMN IsCanceled boolean NOT NULL DEFAULT false;
ALTER TABLE TicketItem ADD COLUMN CanceledDate timestamp;
ALTER TABLE TicketItem ADD COLUMN IdentificationType smallint NOT NULL DEFAULT 0;
ALTER TABLE TicketItem ADD COLUMN ChipId varchar(50);
ALTER TABLE TicketItem ADD COLUMN SerialNumber varchar(50);
ALTER TABLE TicketItem ADD COLUMN LuhnNumber integer NOT NULL DEFAULT 0;
ALTER TABLE TicketItem ADD COLUMN Identificator varchar(100);
ALTER TABLE TicketItem ADD COLUMN Symbology smallint NOT NULL DEFAULT 0;
ALTER TABLE TicketItem ADD COLUMN Photo bytea;
CREATE TABLE AuditLog (
  Id serial PRIMARY KEY,
  LogDate timestamp NOT NULL DEFAULT now(),
  Partner_CompanyCode varchar(10),
  Partner_Code varchar(20),
  Contract_CompanyCode varchar(10),
  Contract_Code varchar(20),
  Service smallint NOT NULL DEFAULT 0,
  LogType smallint NOT NULL DEFAULT 0,
  State text
);
CREATE TABLE Counter (
  CKey varchar(100) PRIMARY KEY,
  CValue bigint NOT NULL DEFAULT 0
);
CREATE TABLE DBVersion (
  Version varchar(20) NOT NULL
);
INSERT INTO DBVersion (Version) VALUES ('9.0.0');
-- GuiKDReader (047) reads the web-shop orders of a keycard under the ticket shop's names: the
-- item, its main item ('0' for a main item), its start, and the card as "chip-serial-luhn".
ALTER TABLE OrderItem ADD COLUMN OrderItemID varchar(50) GENERATED ALWAYS AS (Id) STORED;
ALTER TABLE OrderItem ADD COLUMN MainOrderItemID varchar(50) GENERATED ALWAYS AS (CASE WHEN Parent_Id = '' THEN '0' ELSE Parent_Id END) STORED;
ALTER TABLE OrderItem ADD COLUMN ValidityStartDate timestamp GENERATED ALWAYS AS (ValidFrom) STORED;
ALTER TABLE TicketItem ADD COLUMN OrderItemID varchar(50) GENERATED ALWAYS AS (OrderItem_Id) STORED;
ALTER TABLE TicketItem ADD COLUMN Identification varchar(100) GENERATED ALWAYS AS (CASE WHEN IdentificationType = 1 THEN ChipId::text || '-' || SerialNumber || '-' || LuhnNumber::text ELSE Identificator END) STORED;
-- Contact ids are the cash desk code followed by a number (Contact.ContactID).
ALTER TABLE "order" ALTER COLUMN ContactId DROP DEFAULT;
ALTER TABLE "order" ALTER COLUMN ContactId TYPE varchar(20);
ALTER TABLE "order" ALTER COLUMN ContactId SET DEFAULT '';
ALTER TABLE OrderItem ALTER COLUMN ContactId DROP DEFAULT;
ALTER TABLE OrderItem ALTER COLUMN ContactId TYPE varchar(20);
ALTER TABLE OrderItem ALTER COLUMN ContactId SET DEFAULT '';
ALTER TABLE TicketItem ALTER COLUMN ContactId DROP DEFAULT;
ALTER TABLE TicketItem ALTER COLUMN ContactId TYPE varchar(20);
ALTER TABLE TicketItem ALTER COLUMN ContactId SET DEFAULT '';
ALTER TABLE "order" ADD COLUMN InsertDate timestamp NOT NULL DEFAULT now();
-- The sale integration (008 GdtaSale) posts the orders into cash-desk shifts: an order is posted
-- once its AccountingDate is set; InternalRef is the order's id; the contacts of an order are
-- those of its contract's company. Per company, the payment types and more-infos it posts with
-- and the time of day a sales day ends; per partner, the cash desk user of its sales.
ALTER TABLE "order" ADD COLUMN InternalRef varchar(50) GENERATED ALWAYS AS (Id) STORED;
ALTER TABLE "order" ADD COLUMN AccountingDate timestamp;
ALTER TABLE "order" ADD COLUMN Contact_CompanyCode varchar(10) GENERATED ALWAYS AS (Contract_CompanyCode) STORED;
ALTER TABLE OrderItem ADD COLUMN IntegrationStatus smallint NOT NULL DEFAULT 0;
ALTER TABLE TicketItem ADD COLUMN TicketNumber integer NOT NULL DEFAULT 0;
ALTER TABLE OrderAttribute ADD COLUMN Order_InternalRef varchar(50) GENERATED ALWAYS AS (Owner_Id) STORED;
ALTER TABLE OrderAttribute ADD COLUMN AType smallint NOT NULL DEFAULT 0;
ALTER TABLE OrderAttribute ADD COLUMN ImageValue bytea;
ALTER TABLE Partner ADD COLUMN UserCode varchar(20);
ALTER TABLE Contract ADD COLUMN Label varchar(100);
ALTER TABLE Config ADD COLUMN B2CPaymentTypeCode varchar(20);
ALTER TABLE Config ADD COLUMN B2CPaymentTypeCompanyCode varchar(10);
ALTER TABLE Config ADD COLUMN B2CPaymentMoreInfoCode varchar(20);
ALTER TABLE Config ADD COLUMN OrderPaymentTypeCode varchar(20);
ALTER TABLE Config ADD COLUMN OrderPaymentTypeCompanyCode varchar(10);
ALTER TABLE Config ADD COLUMN PITCash varchar(20);
ALTER TABLE Config ADD COLUMN PITCreditCard varchar(20);
ALTER TABLE Config ADD COLUMN AddPayment1 varchar(20);
ALTER TABLE Config ADD COLUMN AddPayment2 varchar(20);
ALTER TABLE Config ADD COLUMN AddPay1Attribute varchar(20);
ALTER TABLE Config ADD COLUMN AddPay2Attribute varchar(20);
ALTER TABLE Config ADD COLUMN SaleTimeLimit timestamp;
-- The unposted orders are selected with "AccountingDate=NULL", which SQL Server reads as IS NULL.
DO $$ BEGIN EXECUTE format('ALTER DATABASE %I SET transform_null_equals = on', current_database()); END $$;
