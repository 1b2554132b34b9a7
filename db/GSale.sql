-- GSale: cash-desk sales (shifts, operations).
CREATE TABLE SCashState (
  UserCode varchar(10) NOT NULL,
  CashDeskCode varchar(10) NOT NULL,
  CashDeskModelCode varchar(10) NOT NULL,
  PositionNumber integer NOT NULL,
  CreationDate timestamp,
  AccountingDate timestamp,
  Status smallint NOT NULL DEFAULT 0,
  PRIMARY KEY (UserCode, CashDeskCode, CashDeskModelCode, PositionNumber)
);
