-- The message catalogues (once Access files Message\GM*.mdb), read by GBasic.GMMessage: one row
-- per text; Catalogue is the file's base name (GMGData, GMGUIData, ...), Language as GB.Language
-- names it (English, French, German, ...). A text that is missing shows its key.
CREATE TABLE Message (
  Catalogue varchar(64) NOT NULL,
  Domain integer NOT NULL,
  Code integer NOT NULL,
  Language varchar(32) NOT NULL,
  Text varchar(1000) NOT NULL,
  PRIMARY KEY (Catalogue, Domain, Code, Language)
);
-- The export types that BririRix's export windows offer (domain 14 of GMBririRix: EExportType),
-- labelled by their names.
INSERT INTO Message VALUES ('GMBririRix', 14, 1, 'English', 'Sale'), ('GMBririRix', 14, 2, 'English', 'Payment'),
  ('GMBririRix', 14, 4, 'English', 'Invoice'), ('GMBririRix', 14, 8, 'English', 'ContractCustomer'),
  ('GMBririRix', 14, 16, 'English', 'InvoicePayment'), ('GMBririRix', 14, 32, 'English', 'FilePath'),
  ('GMBririRix', 14, 64, 'English', 'Voucher'), ('GMBririRix', 14, 128, 'English', 'Client'),
  ('GMBririRix', 14, 256, 'English', 'ClientSale'), ('GMBririRix', 14, 512, 'English', 'ClientPayment'),
  ('GMBririRix', 14, 1024, 'English', 'ClientBadgeHisto'), ('GMBririRix', 14, 2048, 'English', 'FreeTimeTickets'),
  ('GMBririRix', 14, 4096, 'English', 'PaymentOrder'), ('GMBririRix', 14, 8192, 'English', 'SaleCTNum'),
  ('GMBririRix', 14, 16384, 'English', 'MileHisto');
-- The criteria that BririRix's limit windows offer (domain 3 of GMBririRix: ERefCriteria) and the
-- comparisons (domain 4: EComparison, bit flags) and the boolean values of the value picker (domain 43:
-- EBooleanValue), labelled by their names.
INSERT INTO Message VALUES ('GMBririRix', 3, 0, 'English', 'PaymentType'), ('GMBririRix', 3, 1, 'English', 'CashDesk'), ('GMBririRix', 3, 2, 'English', 'CashDeskModel'), ('GMBririRix', 3, 3, 'English', 'User'), ('GMBririRix', 3, 4, 'English', 'ContractCustomerCode'), ('GMBririRix', 3, 5, 'English', 'ContractCustomerType'), ('GMBririRix', 3, 6, 'English', 'Ticket'), ('GMBririRix', 3, 7, 'English', 'TicketAcc'), ('GMBririRix', 3, 8, 'English', 'ContractType'), ('GMBririRix', 3, 9, 'English', 'SaleOperationType'), ('GMBririRix', 3, 10, 'English', 'CCOrderEntry'), ('GMBririRix', 3, 11, 'English', 'TicketType'), ('GMBririRix', 3, 12, 'English', 'InvoicingGroup'), ('GMBririRix', 3, 13, 'English', 'ClientType'), ('GMBririRix', 3, 14, 'English', 'PriceGroup'), ('GMBririRix', 3, 15, 'English', 'IPPType'), ('GMBririRix', 3, 16, 'English', 'TicketPrice'), ('GMBririRix', 3, 17, 'English', 'EndValidityDate'), ('GMBririRix', 3, 18, 'English', 'IPCode'), ('GMBririRix', 3, 19, 'English', 'MoreInfoCode'), ('GMBririRix', 3, 20, 'English', 'MoreInfoValue'), ('GMBririRix', 3, 21, 'English', 'ClientCardType'), ('GMBririRix', 3, 22, 'English', 'BadgeHistoValid'), ('GMBririRix', 3, 23, 'English', 'ILettering'), ('GMBririRix', 3, 24, 'English', 'SaleDeposit'), ('GMBririRix', 3, 25, 'English', 'ClientExternalRef'), ('GMBririRix', 3, 26, 'English', 'ClientCard'), ('GMBririRix', 3, 27, 'English', 'FamilyCode'), ('GMBririRix', 3, 28, 'English', 'StartValidityDate'), ('GMBririRix', 3, 29, 'English', 'LoyaltyContract'),
  ('GMBririRix', 4, 1, 'English', 'Diff'), ('GMBririRix', 4, 2, 'English', 'Egal'), ('GMBririRix', 4, 4, 'English', 'Greater'),
  ('GMBririRix', 4, 8, 'English', 'Lower'), ('GMBririRix', 4, 16, 'English', 'GreaterEgal'), ('GMBririRix', 4, 32, 'English', 'LowerEgal'),
  ('GMBririRix', 43, 0, 'English', 'No'), ('GMBririRix', 43, 1, 'English', 'Yes');
-- The default running dates (domain 52: EDefaultRunningDate), head line types (55: EHeadLineType) and trace
-- levels (57: ETraceLevel) that the batch and table export windows offer, labelled by their names.
INSERT INTO Message VALUES ('GMBririRix', 52, 1, 'English', 'LastEndDatePlusOne'), ('GMBririRix', 52, 2, 
'English', 'Today'), ('GMBririRix', 52, 5, 'English', 'StartMonth'), ('GMBririRix', 52, 6, 'English', 
'EndMonth'), ('GMBririRix', 52, 7, 'English', 'StartLastMonth'), ('GMBririRix', 52, 8, 'English', 
'EndLastMonth'), ('GMBririRix', 52, 9, 'English', 'StartSeason'), ('GMBririRix', 52, 10, 'English', 
'EndSeason'), ('GMBririRix', 52, 11, 'English', 'PreviousMonday'), ('GMBririRix', 52, 12, 'English', 
'PreviousTuesday'), ('GMBririRix', 52, 13, 'English', 'PreviousWednesday'), ('GMBririRix', 52, 14, 'English', 
'PreviousThursday'), ('GMBririRix', 52, 15, 'English', 'PreviousFriday'), ('GMBririRix', 52, 16, 'English', 
'PreviousSaturday'), ('GMBririRix', 52, 17, 'English', 'PreviousSunday'), ('GMBririRix', 52, 18, 'English', 
'NextMonday'), ('GMBririRix', 52, 19, 'English', 'NextTuesday'), ('GMBririRix', 52, 20, 'English', 
'NextWednesday'), ('GMBririRix', 52, 21, 'English', 'NextThursday'), ('GMBririRix', 52, 22, 'English', 
'NextFriday'), ('GMBririRix', 52, 23, 'English', 'NextSaturday'), ('GMBririRix', 52, 24, 'English', 
'NextSunday'), ('GMBririRix', 52, 25, 'English', 'EndDateMinusOffset'), ('GMBririRix', 52, 26, 'English', 
'TodayPlusOffset'), ('GMBririRix', 52, 27, 'English', 'TodayMinusOffset'), ('GMBririRix', 55, 0, 'English', 
'None'), ('GMBririRix', 55, 1, 'English', 'RefInfoLabel'), ('GMBririRix', 55, 2, 'English', 'ColExpComment'), 
('GMBririRix', 57, 0, 'English', 'None'), ('GMBririRix', 57, 1, 'English', 'Batch'), ('GMBririRix', 57, 2, 
'English', 'Export'), ('GMBririRix', 57, 3, 'English', 'TableExp'), ('GMBririRix', 57, 4, 'English', 'Line');
-- The statuses and types of DallaBex's orders (domain 19 of GMDallaBex: 0 pending, 1 closed, 2 cancelled, 3 an
-- order, 4 a payment) that the CRM's order lists and a customer's order history show.
INSERT INTO Message VALUES ('GMDallaBex', 19, 0, 'English', 'Pending'), ('GMDallaBex', 19, 1, 'English', 'Closed'), ('GMDallaBex', 19, 2, 'English', 'Cancelled'), ('GMDallaBex', 19, 3, 'English', 'Order'), ('GMDallaBex', 19, 4, 'English', 'Payment');
-- The round rules that the currency editor's two combos offer (domain 57 of GMGUIData: GBasic's
-- ERoundDoubleMode), labelled by their names.
INSERT INTO Message VALUES ('GMGUIData', 57, 0, 'English', 'Ignore'), ('GMGUIData', 57, 1, 'English', 'Nearest'),
  ('GMGUIData', 57, 2, 'English', 'Lowest'), ('GMGUIData', 57, 3, 'English', 'Highest');
-- The contract types that the contract customer editor's combo offers (domain 60 of GMGData: GData's
-- EContractCUType), labelled by their names.
INSERT INTO Message VALUES ('GMGData', 60, 0, 'English', 'None'), ('GMGData', 60, 1, 'English', 'Contract'), ('GMGData', 60, 2, 'English', 'BlockContract'), ('GMGData', 60, 4, 'English', 'BedContract'), ('GMGData', 60, 5, 'English', 'BedDayContract'), ('GMGData', 60, 6, 'English', 'ReservationContract'), ('GMGData', 60, 7, 'English', 'CommContract'), ('GMGData', 60, 8, 'English', 'RideContract'), ('GMGData', 60, 9, 'English', 'GreenCardContract'), ('GMGData', 60, 10, 'English', 'Campaign'), ('GMGData', 60, 11, 'English', 'GroupInvoice'), ('GMGData', 60, 12, 'English', 'LeaseContract');
-- The delivery note formats (domain 246 of GMGUIData: 0 the big note, 1 the small one) and modes (domain 253:
-- the contract customer editor's EDeliveryNoteMode) that the contract customer editor offers, labelled by their names.
INSERT INTO Message VALUES ('GMGUIData', 246, 0, 'English', 'Big'), ('GMGUIData', 246, 1, 'English', 'Small'), ('GMGUIData', 253, 0, 'English', 'None'), ('GMGUIData', 253, 1, 'English', 'Paper'), ('GMGUIData', 253, 2, 'English', 'EMail');
