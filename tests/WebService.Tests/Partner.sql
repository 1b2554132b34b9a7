-- A partner of company C1 for the web service, booking through the Handshake-2 server stand-in
-- (stubs/HS2Server, 127.0.0.1:5200): login ClientId cl1, UserName user1, Password pw1,
-- ContractorId C1. Its catalogue publishes product PR1 (adult, standard price), one day.
-- psql: PGPASSWORD=g7 psql -h 127.0.0.1 -U g7 -d GDta -f tests/WebService.Tests/Partner.sql
DELETE FROM Config WHERE CompanyCode='C1';
DELETE FROM ConfigHS2 WHERE CompanyCode='C1';
DELETE FROM Partner WHERE CompanyCode='C1';
DELETE FROM Contract WHERE CompanyCode='C1';
DELETE FROM PartnerContract WHERE Partner_CompanyCode='C1';
DELETE FROM TicketCatalogue WHERE Partner_CompanyCode='C1';
DELETE FROM Contractor WHERE Partner_CompanyCode='C1';
DELETE FROM PublishedProperty WHERE PublishedTicket_CompanyCode='C1';
DELETE FROM PublishedTicket WHERE CompanyCode='C1';
INSERT INTO Config (CompanyCode, ACType) VALUES ('C1', 2);
INSERT INTO ConfigHS2 (CompanyCode, HostName, PortNumber, IssuerId, ReceiverId, DayChange) VALUES ('C1', '127.0.0.1', 5200, 1, 1, '2000-01-01 05:00');
INSERT INTO Partner (CompanyCode, Code, Label, Type, CashDeskCode, CashDeskCompanyCode) VALUES ('C1', 'P1', 'Partner 1', 2, 'W1', 'C1');
INSERT INTO Contract (CompanyCode, Code) VALUES ('C1', 'K1');
INSERT INTO PartnerContract (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ClientId, UserName, Password) VALUES ('C1', 'P1', 'C1', 'K1', 'cl1', 'user1', 'pw1');
INSERT INTO TicketCatalogue (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, Catalogue) VALUES ('C1', 'P1', 'C1', 'K1', '<Catalog><SwissTaxCalculationMode xmlns="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor">false</SwissTaxCalculationMode></Catalog>');
INSERT INTO Contractor (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, Contractor) VALUES ('C1', 'P1', 'C1', 'K1', '<Contractor/>');
INSERT INTO PublishedTicket (CompanyCode, InternalRef, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ProductID, ConsumerCategoryID, PriceCategoryID, ValidityCategoryID, IsControlled) VALUES ('C1', 'T1', 'C1', 'P1', 'C1', 'K1', 'PR1', 'AD', 'STD', 'D1', true);
INSERT INTO PublishedProperty (PublishedTicket_CompanyCode, PublishedTicket_InternalRef, PKey, PValue) VALUES
  ('C1', 'T1', 'HS2-Product', '101'), ('C1', 'T1', 'HS2-Person_Category', '1'), ('C1', 'T1', 'HS2-DAYS', '1'),
  ('C1', 'T1', 'HS2-EndDate-Type', 'HS2-EndDate-Type-Composed'), ('C1', 'T1', 'HS2-EndDate-UnitNumber', '1'), ('C1', 'T1', 'HS2-EndDate-Unit', 'HS2-EndDate-Unit-d');
