-- Test database of tests/GBasic.Tests (GMDB against PostgreSQL through ODBC).
CREATE TABLE "order" (Code varchar(10) PRIMARY KEY, Label varchar(40) NOT NULL, Qty integer NOT NULL);
INSERT INTO "order" VALUES ('A1', 'First', 1), ('B2', 'Second', 3), ('C3', 'Third', 2);
CREATE TABLE Note (Txt varchar(100) NOT NULL, Created timestamp NOT NULL);
