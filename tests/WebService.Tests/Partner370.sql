-- Two partners for the PELVEVO and '370' back ends of the web service (psql as Partner.sql):
-- * company 7 (ACType 0, PELVEVO): login ClientId cl7, UserName user7, Password pw7,
--   ContractorId 7, it publishes product V1 (consumer A1, no price category).
-- * company C3 (ACType 3, '370'): login cl3, user3, pw3, ContractorId C3, its product PR3 (AD,
--   STD) is controlled in domain 7 as V1/A1, booked by forwarding to the ContractorService of
--   Config370.Url as the web cash desk 05 of domain 7, i.e. as partner cl7 of a second instance
--   of this service (port 8085). Permission serial numbers take the form X-domain-desk-Y.
DELETE FROM Config WHERE CompanyCode IN ('7', 'C3');
DELETE FROM Config370 WHERE CompanyCode='C3';
DELETE FROM WebCashDesk370 WHERE CompanyCode='C3';
DELETE FROM Partner WHERE CompanyCode IN ('7', 'C3');
DELETE FROM Contract WHERE CompanyCode IN ('7', 'C3');
DELETE FROM PartnerContract WHERE Partner_CompanyCode IN ('7', 'C3');
DELETE FROM PublishedProperty WHERE PublishedTicket_CompanyCode IN ('7', 'C3');
DELETE FROM PublishedTicket WHERE CompanyCode IN ('7', 'C3');
INSERT INTO Config (CompanyCode, ACType) VALUES ('7', 0), ('C3', 3);
INSERT INTO Config370 (CompanyCode, Url) VALUES ('C3', 'http://127.0.0.1:8085/GWSDTA.asmx');
INSERT INTO WebCashDesk370 (CompanyCode, ContractorId, TicketSellerId, TicketSellerName, PointOfSaleName, ClientID, UserName, Password) VALUES ('C3', 7, '05', 'Web 5', 'Web shop', 'cl7', 'user7', 'pw7');
INSERT INTO Partner (CompanyCode, Code, Label, Type, CashDeskCode, CashDeskCompanyCode) VALUES ('7', 'R7', 'Partner 7', 2, 'W7', '7'), ('C3', 'P3', 'Partner 3', 2, '05', 'C3');
INSERT INTO Contract (CompanyCode, Code) VALUES ('7', 'K7'), ('C3', 'K3');
INSERT INTO PartnerContract (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ClientId, UserName, Password) VALUES
  ('7', 'R7', '7', 'K7', 'cl7', 'user7', 'pw7'), ('C3', 'P3', 'C3', 'K3', 'cl3', 'user3', 'pw3');
INSERT INTO PublishedTicket (CompanyCode, InternalRef, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ProductID, ConsumerCategoryID, PriceCategoryID, ValidityCategoryID, IsControlled) VALUES
  ('7', 'T7', '7', 'R7', '7', 'K7', 'V1', 'A1', '', 'D1', true), ('C3', 'T3', 'C3', 'P3', 'C3', 'K3', 'PR3', 'AD', 'STD', 'D1', true);
INSERT INTO PublishedProperty (PublishedTicket_CompanyCode, PublishedTicket_InternalRef, PKey, PValue) VALUES
  ('C3', 'T3', '370-Domain', '7'), ('C3', 'T3', '370-Consumer', 'A1'), ('C3', 'T3', '370-Validity', 'V1');
