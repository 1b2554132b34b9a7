-- GData: the central master data (companies, tickets, prices, cash desks ...).
CREATE TABLE Company (
  Code varchar(10) PRIMARY KEY
);
-- The installation's company; its accounting database is GAccount01 (db/GAccount.sql).
INSERT INTO Company (Code) VALUES ('01');
