-- company: GAccount<Code> for each row of GData's Company (the accounting database of that company).
-- One CashState row per cash state handed over by GSale (StopCashDesk), its sales in SaleOperation, its
-- payments in PaymentOperation.
CREATE TABLE CashState (
  AccountingDate timestamp NOT NULL,
  CashDeskCode varchar(10),
  Status smallint NOT NULL DEFAULT 0,
  CompanyCode varchar(10) NOT NULL DEFAULT '',
  InternalRef varchar(20) NOT NULL DEFAULT '',
  UserCode varchar(10),
  CashDeskModelCode varchar(10),
  PositionNumber integer NOT NULL DEFAULT 0
);
CREATE TABLE SaleOperation (
  CompanyCode varchar(10) NOT NULL,
  CashState_InternalRef varchar(20) NOT NULL,
  InternalRef double precision NOT NULL,
  OperationType smallint NOT NULL,
  OperationDate timestamp,
  TicketCompanyCode varchar(10),
  TicketCode varchar(20),
  TicketMinUnit smallint NOT NULL DEFAULT 0,
  TicketUsage smallint NOT NULL DEFAULT 0,
  TicketPrice double precision NOT NULL DEFAULT 0,
  RateTax double precision NOT NULL DEFAULT 0,
  TicketQuantity integer NOT NULL DEFAULT 0,
  Amount double precision NOT NULL DEFAULT 0,
  Difference double precision NOT NULL DEFAULT 0,
  Voucher varchar(50),
  PriceGroupCode varchar(10),
  PriceGroupCompanyCode varchar(10),
  ContractCustomerCode varchar(20),
  BInvoice smallint NOT NULL DEFAULT 0,
  InvoiceCode varchar(20),
  BMoreInfo smallint NOT NULL DEFAULT 0,
  DiscountInvoiceCode varchar(20),
  CommissionInvoiceCode varchar(20),
  PRIMARY KEY (CashState_InternalRef, InternalRef)
);
-- The orders of order-entry contract customers, as SaleOperation (GInvoicing invoices both).
CREATE TABLE OrderOperation (LIKE SaleOperation INCLUDING DEFAULTS INCLUDING CONSTRAINTS);
ALTER TABLE OrderOperation ADD PRIMARY KEY (CashState_InternalRef, InternalRef);
-- The payments of a cash state; those of a contract customer are its sale and term payments.
CREATE TABLE PaymentOperation (
  CompanyCode varchar(10) NOT NULL,
  CashState_InternalRef varchar(20) NOT NULL,
  InternalRef double precision NOT NULL,
  PaymentTypeCode varchar(10),
  ContractCustomerCompanyCode varchar(10),
  ContractCustomerCode varchar(20),
  Amount double precision NOT NULL DEFAULT 0,
  Difference double precision NOT NULL DEFAULT 0,
  Voucher varchar(50),
  OperationDate timestamp
);
-- The sales and orders an invoice took (GAccount's Invoicing/UnInvoicing members).
CREATE TABLE SaleOperationInvoice (
  SaleOperation_CompanyCode varchar(10) NOT NULL,
  SaleOperation_CashStateRef varchar(20) NOT NULL,
  SaleOperation_InternalRef double precision NOT NULL,
  Invoice_CompanyCode varchar(10) NOT NULL,
  Invoice_Code varchar(20) NOT NULL
);
CREATE TABLE OrderOperationInvoice (
  OrderOperation_CompanyCode varchar(10) NOT NULL,
  OrderOperation_CashStateRef varchar(20) NOT NULL,
  OrderOperation_InternalRef double precision NOT NULL,
  Invoice_CompanyCode varchar(10) NOT NULL,
  Invoice_Code varchar(20) NOT NULL
);
-- The permissions a sale put on data carriers (card serial number), read as invoicing filters
-- of ride contracts.
CREATE TABLE SalePermission (
  CompanyCode varchar(10) NOT NULL,
  CashState_InternalRef varchar(20) NOT NULL,
  SaleOperation_InternalRef double precision NOT NULL,
  SerialNumber varchar(50) NOT NULL,
  PermissionId varchar(50) NOT NULL
);
-- The first day that a sale is valid for (GICBedDay spreads its bed-days from it).
ALTER TABLE SaleOperation ADD COLUMN IF NOT EXISTS StartValidityDate timestamp;
