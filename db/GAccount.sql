-- company: GAccount<Code> for each row of GData's Company (the accounting database of that company).
-- One CashState row per cash state handed over by GSale (StopCashDesk), its sales in SaleOperation.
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
  PRIMARY KEY (CashState_InternalRef, InternalRef)
);
