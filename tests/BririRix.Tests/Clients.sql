-- Rows for trying ./run BririRix's client and badge-history exports (README), in database DallaBex:
-- two clients of company 1 and the key cards (badges) delivered to them.
DELETE FROM BadgeHisto WHERE CompanyCode = '1' AND Client_Code IN ('100000001', '100000002');
DELETE FROM Client WHERE CompanyCode = '1' AND Code IN ('100000001', '100000002');
INSERT INTO Client (CompanyCode, Code, Name, SurName, Town, Mailing) VALUES
  ('1', '100000001', 'Martin', 'Anne', 'Paris', 1),
  ('1', '100000002', 'Durand', 'Paul', 'Lyon', 0);
INSERT INTO BadgeHisto (CompanyCode, InternalRef, Client_Code, NumBadge, CreationDate, DeliveryDate, EndValidityDate, Valid) VALUES
  ('1', 1, '100000001', '01-1614-4425', '2026-12-01', '2026-12-01', '2027-04-30', 1),
  ('1', 2, '100000002', '01-1614-4426', '2026-12-02', '2026-12-02', '2027-04-30', 1);
