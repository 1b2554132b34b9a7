-- A partner of company 1 for the publishing example and GuiDevice's DTA virtual printer (no part edits
-- GDta's partners): partner P1 (a customer), its contract K1 on the cash desk model WEB that GuiData makes
-- (Companies > Cash desk models, with company 1 and its price groups), English and chip type 1 published
-- (the web service login is ClientId cl01, UserName dta1, Password pw01), under the installation's access
-- control, HS2 (ACType 2, the server of ConfigHS2 as Ini/GSDControl.ini names it): the web service books
-- each ticket's permission on its key card there, and the sale integration (GdtaSaleExample) posts a
-- ticket booked on a card as a sale of the partner's cash desk W1. Without access control (ACType 0) it
-- would take every item into a CRM order, which refuses an item booked on a card. The partner's sales are
-- paid by company 1's bank card CB (B2CPaymentTypeCode), and so are its CRM orders (OrderPaymentTypeCode,
-- items booked without a card).
-- psql: PGPASSWORD=g7 psql -h 127.0.0.1 -U g7 -d GDta -f examples/GDTAPublish/Partner.sql
DELETE FROM Config WHERE CompanyCode='1';
DELETE FROM ConfigHS2 WHERE CompanyCode='1';
DELETE FROM SupportedLanguage WHERE CompanyCode='1';
DELETE FROM SupportedChipType WHERE CompanyCode='1';
DELETE FROM PartnerContract WHERE Partner_CompanyCode='1' AND Partner_Code='P1';
DELETE FROM Partner WHERE CompanyCode='1' AND Code='P1';
DELETE FROM Contract WHERE CompanyCode='1' AND Code='K1';
INSERT INTO Config (CompanyCode, ACType, PublishWarning, B2CPaymentTypeCode, B2CPaymentTypeCompanyCode, OrderPaymentTypeCode, OrderPaymentTypeCompanyCode) VALUES ('1', 2, 0, 'CB', '1', 'CB', '1');
INSERT INTO ConfigHS2 (CompanyCode, HostName, PortNumber, IssuerId, ReceiverId, DayChange) VALUES ('1', '127.0.0.1', 5200, 1, 1, '2000-01-01 05:00');
INSERT INTO SupportedLanguage (CompanyCode, LanguageCode) VALUES ('1', 2);
INSERT INTO SupportedChipType (CompanyCode, ChipTypeCode) VALUES ('1', 1);
INSERT INTO Partner (CompanyCode, Code, Label, Type, CashDeskCode, CashDeskCompanyCode) VALUES ('1', 'P1', 'Partner 1', 0, 'W1', '1');
INSERT INTO Contract (CompanyCode, Code, Label, CashDeskModelCompanyCode, CashDeskModelCode) VALUES ('1', 'K1', 'Contract 1', '1', 'WEB');
INSERT INTO PartnerContract (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ClientId, UserName, Password, PublishType) VALUES ('1', 'P1', '1', 'K1', 'cl01', 'dta1', 'pw01', 1);
