-- GInvoicing: the invoicing database of a company and season (GInvoicing<company>_<season>, e.g.
-- GInvoicing1_S1), with the tables and columns that GInvoicing's SQL reads and writes (CGInvoicing.JPA
-- is absent). Booleans are smallint (GBasic writes them as 1/0); dates are timestamp; numbers default
-- to 0, as the Access number fields did. The programs reach it by the DSN GInvoicing<company> that
-- GGInvoicing.InitDB writes itself (Ini\GInvoicing.ini: DriverType SQL).
-- company: GInvoicing<Code>_<Season> for each row of GData's Company and the season of g7/Ini/GSeason.ini
-- season:
CREATE TABLE Invoice (
  CompanyCode varchar(50),
  Code varchar(50),
  IType smallint NOT NULL DEFAULT 0,
  Comment varchar(255),
  ExternalRef varchar(50),
  CreationDate timestamp,
  StartDate timestamp,
  EndDate timestamp,
  InvoiceDate timestamp,
  ValidationDate timestamp,
  PaymentDate timestamp,
  IrrecoverableDate timestamp,
  Status smallint NOT NULL DEFAULT 0,
  Edit smallint NOT NULL DEFAULT 0,
  Irrecoverable smallint NOT NULL DEFAULT 0,
  CurrencyCode varchar(50),
  SaveSaleAmount double precision NOT NULL DEFAULT 0,
  DetailAmount double precision NOT NULL DEFAULT 0,
  SalePayDetailAmount double precision NOT NULL DEFAULT 0,
  TermPayDetailAmount double precision NOT NULL DEFAULT 0,
  InvoiceAmount double precision NOT NULL DEFAULT 0,
  TaxAmount double precision NOT NULL DEFAULT 0,
  SaleAmount double precision NOT NULL DEFAULT 0,
  AdjustmentAmount double precision NOT NULL DEFAULT 0,
  InvoiceAmountTotal double precision NOT NULL DEFAULT 0,
  PaymentAmountTotal double precision NOT NULL DEFAULT 0,
  CreditAmount double precision NOT NULL DEFAULT 0,
  CreditAmountRest double precision NOT NULL DEFAULT 0,
  PaymentAmountRest double precision NOT NULL DEFAULT 0,
  ContractDiscount double precision NOT NULL DEFAULT 0,
  MoreInfo smallint NOT NULL DEFAULT 0,
  InformationAmount double precision NOT NULL DEFAULT 0,
  TaxInformationAmount double precision NOT NULL DEFAULT 0,
  ExtraDiscount double precision NOT NULL DEFAULT 0,
  EDComment varchar(255),
  PartialPayment double precision NOT NULL DEFAULT 0,
  PPComment varchar(255),
  DetailPresentation integer NOT NULL DEFAULT 0,
  TotalsPresentation integer NOT NULL DEFAULT 0,
  Rollup smallint NOT NULL DEFAULT 0,
  Group_CompanyCode varchar(50),
  Group_Type varchar(50),
  Group_Code varchar(50),
  ContractCustomer_CompanyCode varchar(50),
  ContractCustomer_Code varchar(50),
  Report varchar(255),
  PriceGroup smallint NOT NULL DEFAULT 0,
  Adjustment smallint NOT NULL DEFAULT 0,
  LimitVoucher smallint NOT NULL DEFAULT 0,
  IDateMode smallint NOT NULL DEFAULT 0,
  BAlreadySent smallint NOT NULL DEFAULT 0
);
CREATE TABLE InvoiceDetail (
  CompanyCode varchar(50),
  Invoice_Code varchar(50),
  Num integer NOT NULL DEFAULT 0,
  AccountingDate timestamp,
  OperationDate timestamp,
  Reference varchar(50),
  Label varchar(255),
  Quantity double precision NOT NULL DEFAULT 0,
  UnitPrice double precision NOT NULL DEFAULT 0,
  TaxRate double precision NOT NULL DEFAULT 0,
  Amount double precision NOT NULL DEFAULT 0,
  Voucher varchar(50),
  PriceGroup_CompanyCode varchar(50),
  PriceGroup_Code varchar(50),
  IDType smallint NOT NULL DEFAULT 0
);
-- The report views of the invoice layouts (GInvoice.Edition reads Invoice1, Invoice2 or Invoice3 as
-- its detail presentation names them): one row per invoice line, QTE being its quantity.
CREATE VIEW Invoice1 AS SELECT CompanyCode, Invoice_Code, Num, IDType, AccountingDate, OperationDate, Reference, Label, Voucher, Quantity AS QTE, UnitPrice, TaxRate, Amount FROM InvoiceDetail;
CREATE VIEW Invoice2 AS SELECT * FROM Invoice1;
CREATE VIEW Invoice3 AS SELECT * FROM Invoice1;
CREATE TABLE InvoiceVoucher (
  CompanyCode varchar(50),
  Invoice_Code varchar(50),
  ContractCustomer_CompanyCode varchar(50),
  ContractCustomer_Code varchar(50),
  Group_CompanyCode varchar(50),
  Group_Code varchar(50),
  Voucher varchar(50)
);
CREATE TABLE InvoiceRide (
  CompanyCode varchar(50),
  Invoice_Code varchar(50),
  InvoiceDetail_Num integer NOT NULL DEFAULT 0,
  RideDate timestamp,
  SerialNumber varchar(50),
  PermissionId varchar(50)
);
CREATE TABLE SalePaymentDetail (
  CompanyCode varchar(50),
  Invoice_Code varchar(50),
  Num integer NOT NULL DEFAULT 0,
  AccountingDate timestamp,
  OperationDate timestamp,
  PaymentTypeCode varchar(50),
  Label varchar(255),
  Amount double precision NOT NULL DEFAULT 0,
  Voucher varchar(50)
);
CREATE TABLE InformationDetail (
  CompanyCode varchar(50),
  Invoice_Code varchar(50),
  IDType smallint NOT NULL DEFAULT 0,
  Num integer NOT NULL DEFAULT 0,
  InformationDate timestamp,
  Reference varchar(50),
  Label varchar(255),
  Quantity double precision NOT NULL DEFAULT 0,
  UnitPrice double precision NOT NULL DEFAULT 0,
  TaxRate double precision NOT NULL DEFAULT 0,
  Amount double precision NOT NULL DEFAULT 0,
  Voucher varchar(50),
  Adjustment smallint NOT NULL DEFAULT 0
);
CREATE TABLE Config (
  CompanyCode varchar(50),
  IInvoiceModel varchar(255),
  ICompanyPresentation integer NOT NULL DEFAULT 0,
  IContractCustomerPresentation integer NOT NULL DEFAULT 0,
  IDetailPresentation integer NOT NULL DEFAULT 0,
  ITotalsPresentation integer NOT NULL DEFAULT 0,
  ITotalsCarryOver smallint NOT NULL DEFAULT 0,
  IRollup smallint NOT NULL DEFAULT 0,
  IMoreInfo smallint NOT NULL DEFAULT 0,
  IInvoiceCode varchar(50),
  IPaymentCode varchar(50),
  ICreditCode varchar(50),
  IComment varchar(255),
  IAccount_CompanyCode varchar(50),
  IAccount_Code varchar(50),
  NullInvoice smallint NOT NULL DEFAULT 0,
  TaxCashing smallint NOT NULL DEFAULT 0,
  Duplicate varchar(50),
  ShowNegativeAmount smallint NOT NULL DEFAULT 0,
  BottomMargin smallint NOT NULL DEFAULT 0,
  MailFrom varchar(50),
  MailBody varchar(255),
  DunningPrinter varchar(50),
  Logo bytea
);
CREATE TABLE GroupConfig (
  Group_CompanyCode varchar(50),
  Group_Code varchar(50),
  InvoiceCode varchar(50)
);
CREATE TABLE PaymentDateCalculation (
  CompanyCode varchar(50),
  InfoListItem_List varchar(50),
  InfoListItem_Code varchar(50),
  NbOfDays integer NOT NULL DEFAULT 0
);
CREATE TABLE StartPaymentDateCalculation (
  CompanyCode varchar(50),
  InfoListItem_List varchar(50),
  InfoListItem_Code varchar(50),
  StartType smallint NOT NULL DEFAULT 0
);
CREATE TABLE AdjAccount (
  CompanyCode varchar(50),
  CType smallint NOT NULL DEFAULT 0,
  TaxCode varchar(50),
  TicketCode varchar(50),
  TicketMinUnit smallint NOT NULL DEFAULT 0
);
CREATE TABLE AdjustmentOperation (
  CompanyCode varchar(50),
  InternalRef double precision NOT NULL DEFAULT 0,
  ContractCustomerCode varchar(50),
  GroupCode varchar(50),
  AccountingDate timestamp,
  Reference varchar(50),
  Label varchar(255),
  TaxRate double precision NOT NULL DEFAULT 0,
  Amount double precision NOT NULL DEFAULT 0,
  Voucher varchar(50),
  Invoice_CompanyCode varchar(50),
  Invoice_Code varchar(50),
  CurrencyCode varchar(50),
  TaxCode varchar(50)
);
CREATE TABLE MoreCommission (
  CompanyCode varchar(50),
  InternalRef double precision NOT NULL DEFAULT 0,
  ContractCustomerCode varchar(50),
  InformationDate timestamp,
  Reference varchar(50),
  Label varchar(255),
  TaxRate double precision NOT NULL DEFAULT 0,
  Amount double precision NOT NULL DEFAULT 0,
  SaleAmount double precision NOT NULL DEFAULT 0,
  MonthAmount double precision NOT NULL DEFAULT 0,
  DiscountByPeriod double precision NOT NULL DEFAULT 0,
  Adjustment smallint NOT NULL DEFAULT 0
);
CREATE TABLE Payment (
  CompanyCode varchar(50),
  Code varchar(50),
  PType smallint NOT NULL DEFAULT 0,
  PaymentDate timestamp,
  Status smallint NOT NULL DEFAULT 0,
  PayCurrencyCode varchar(50),
  PayAmount double precision NOT NULL DEFAULT 0,
  CurrencyCode varchar(50),
  Difference double precision NOT NULL DEFAULT 0,
  Amount double precision NOT NULL DEFAULT 0,
  AmountRest double precision NOT NULL DEFAULT 0,
  ExternalRef varchar(50),
  Comment varchar(255),
  ContractCustomer_CompanyCode varchar(50),
  ContractCustomer_Code varchar(50),
  PaymentType_Code varchar(50),
  InsertDate timestamp
);
CREATE TABLE PaymentInvoice (
  CompanyCode varchar(50),
  Invoice_Code varchar(50),
  Payment_Code varchar(50),
  Amount double precision NOT NULL DEFAULT 0
);
CREATE TABLE ContractCustomerFollowUp (
  CompanyCode varchar(50),
  ContractCustomer_CompanyCode varchar(50),
  ContractCustomer_Code varchar(50),
  IType smallint NOT NULL DEFAULT 0,
  LastInvoiceDate timestamp
);
CREATE TABLE CCFollowUpGroup (
  CCFollowUp_CompanyCode varchar(50),
  CCFollowUp_CCCompanyCode varchar(50),
  CCFollowUp_CCCode varchar(50),
  CCFollowUp_IType smallint NOT NULL DEFAULT 0,
  Group_CompanyCode varchar(50),
  Group_Type varchar(50),
  Group_Code varchar(50),
  LastInvoiceDate timestamp
);
CREATE TABLE LetterDetail (
  LetterInternalRef double precision NOT NULL DEFAULT 0,
  ItemCode varchar(50),
  ItemDate timestamp,
  ItemAmount double precision NOT NULL DEFAULT 0,
  ItemType smallint NOT NULL DEFAULT 0
);
CREATE TABLE Ixnorel (
  VersionNumber varchar(50),
  VersionDate timestamp
);
INSERT INTO Ixnorel (VersionNumber, VersionDate) VALUES ('', NULL);
