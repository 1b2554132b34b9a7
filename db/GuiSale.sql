-- GuiSale: the kiosk's local sale database (once LocalDB\<season>\GuiSale.mdb, opened by 029's
-- GInit.ConnectGuiSale): the ticket and invoice counters of the cash desk (the cash desk's tickets
-- take their control numbers there too) and the control copy of its cash states.
CREATE TABLE SCashDesk (
  CompanyCode varchar(10) NOT NULL,
  CashDeskCode varchar(10) NOT NULL,
  NumTicket integer NOT NULL DEFAULT 0,
  NumInvoice integer,
  PRIMARY KEY (CompanyCode, CashDeskCode)
);
CREATE TABLE SCashStateControl (
  CompanyCode varchar(10) NOT NULL,
  InternalRef varchar(20) NOT NULL,
  UserCode varchar(10),
  CashDeskCode varchar(10),
  CashDeskModelCode varchar(10),
  CreationDate timestamp,
  PositionNumber integer NOT NULL DEFAULT 0,
  AccountingDate timestamp,
  NumFirstTicket integer NOT NULL DEFAULT 0,
  NumLastTicket integer NOT NULL DEFAULT 0,
  Status smallint NOT NULL DEFAULT 0,
  TurnOver double precision,
  PRIMARY KEY (CompanyCode, InternalRef)
);
