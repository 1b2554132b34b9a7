-- company: GAccount<Code> for each row of GData's Company (the accounting database of that company).
CREATE TABLE CashState (
  AccountingDate timestamp NOT NULL,
  CashDeskCode varchar(10),
  Status smallint NOT NULL DEFAULT 0
);
