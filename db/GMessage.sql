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
-- The texts that the first company's default data and the system data take their codes and labels
-- from (GMGData: 48 GCompany's EDefaultDataLabel, 49 the system info lists by EInfoListType, 55
-- and 56 the payment types' codes and labels, 57 the currencies, 63 the cash-desk types), named
-- after their enum members; the exempt tax is EXO, the code the program looks its tax up by.
INSERT INTO Message VALUES ('GMGData', 48, 0, 'English', 'Standard'), ('GMGData', 48, 1, 'English', 'STAND'),
  ('GMGData', 48, 2, 'English', 'Standard'), ('GMGData', 48, 3, 'English', 'Standard'), ('GMGData', 48, 4, 'English', 'EXO'),
  ('GMGData', 48, 5, 'English', 'Exempt'), ('GMGData', 48, 6, 'English', 'TVA5'), ('GMGData', 48, 7, 'English', 'VAT 5.5%'),
  ('GMGData', 48, 8, 'English', 'TVA19'), ('GMGData', 48, 9, 'English', 'VAT 19.6%'),
  ('GMGData', 49, 1, 'English', 'Nationality'), ('GMGData', 49, 2, 'English', 'Sale discount'),
  ('GMGData', 49, 3, 'English', 'Contract customer type'), ('GMGData', 49, 4, 'English', 'Date of payment'),
  ('GMGData', 49, 5, 'English', 'Date of payment type'), ('GMGData', 49, 6, 'English', 'Billing period'),
  ('GMGData', 49, 7, 'English', 'Client type'), ('GMGData', 49, 8, 'English', 'Country code'),
  ('GMGData', 55, 2, 'English', 'CB'), ('GMGData', 55, 3, 'English', 'CCP'), ('GMGData', 55, 4, 'English', 'CHQ'),
  ('GMGData', 55, 5, 'English', 'DEV'), ('GMGData', 55, 6, 'English', 'ESP'), ('GMGData', 55, 7, 'English', 'TERM'),
  ('GMGData', 55, 8, 'English', 'TRAV'), ('GMGData', 56, 2, 'English', 'Bank card'), ('GMGData', 56, 3, 'English', 'Postal cheque'),
  ('GMGData', 56, 4, 'English', 'Cheque'), ('GMGData', 56, 5, 'English', 'Currency'), ('GMGData', 56, 6, 'English', 'Cash'),
  ('GMGData', 56, 7, 'English', 'Term'), ('GMGData', 56, 8, 'English', 'Traveller cheque'),
  ('GMGData', 57, 1, 'English', 'Euro'), ('GMGData', 57, 2, 'English', 'Swiss franc'), ('GMGData', 57, 5, 'English', 'Dollar'),
  ('GMGData', 57, 6, 'English', 'Pound'), ('GMGData', 63, 0, 'English', 'Central'), ('GMGData', 63, 1, 'English', 'Auxiliary central'),
  ('GMGData', 63, 2, 'English', 'Inter central'), ('GMGData', 63, 3, 'English', 'Auxiliary inter central'),
  ('GMGData', 63, 4, 'English', 'Cash desk'), ('GMGData', 63, 5, 'English', 'Slot machine');
-- The reports that the print dialog of the product list (domain 131 of GMGUIData), the contract customer list
-- (domain 194) and the cash desk model list (domain 209) offers, in the order of the choices the lists read.
INSERT INTO Message VALUES ('GMGUIData', 131, 0, 'English', 'Ticket list'), ('GMGUIData', 131, 1, 'English', 'Linked tickets'),
  ('GMGUIData', 131, 2, 'English', 'Linked extra information'), ('GMGUIData', 131, 3, 'English', 'Tickets per duplicate'),
  ('GMGUIData', 194, 0, 'English', 'Contract customer list'), ('GMGUIData', 194, 1, 'English', 'Contract customer sheet'),
  ('GMGUIData', 194, 2, 'English', 'Price group tickets'),
  ('GMGUIData', 209, 0, 'English', 'Cash desk model list'), ('GMGUIData', 209, 1, 'English', 'Cash desk model papers');
-- The customer display types that GuiDevice's display window offers (domain 19 of GMGDevice: GDevice's
-- EDisplayType), labelled by their names.
INSERT INTO Message VALUES ('GMGDevice', 19, 0, 'English', 'Epson'), ('GMGDevice', 19, 1, 'English', 'Citizen'), ('GMGDevice', 19, 2, 'English', 'KC350');
-- The configurator's topics (domain 2 of GMGInventoryService) and the lists they open: data presentations
-- (domain 15: data type column and the types, 16: the list's title), action pads (4: columns, yes/no; 6: title)
-- and preferences (20: owner columns and owner types).
INSERT INTO Message VALUES ('GMGInventoryService', 2, 0, 'English', 'Ticketing'), ('GMGInventoryService', 2, 1, 'English', 'Data presentation'),
  ('GMGInventoryService', 2, 2, 'English', 'Cash desk'), ('GMGInventoryService', 2, 3, 'English', 'Action pads'), ('GMGInventoryService', 2, 4, 'English', 'Preferences'),
  ('GMGInventoryService', 15, 0, 'English', 'Data type'), ('GMGInventoryService', 15, 1, 'English', 'Product categories'),
  ('GMGInventoryService', 15, 2, 'English', 'Consumer categories'), ('GMGInventoryService', 15, 3, 'English', 'Validity categories'),
  ('GMGInventoryService', 15, 4, 'English', 'Price categories'), ('GMGInventoryService', 15, 5, 'English', 'Products'),
  ('GMGInventoryService', 15, 6, 'English', 'Contract customers'), ('GMGInventoryService', 15, 7, 'English', 'Payment types'),
  ('GMGInventoryService', 15, 8, 'English', 'Sale profiles'), ('GMGInventoryService', 16, 1, 'English', 'Data presentations'),
  ('GMGInventoryService', 4, 0, 'English', 'Code'), ('GMGInventoryService', 4, 1, 'English', 'Label'), ('GMGInventoryService', 4, 2, 'English', 'System'),
  ('GMGInventoryService', 4, 5, 'English', 'Yes'), ('GMGInventoryService', 4, 6, 'English', 'No'), ('GMGInventoryService', 6, 4, 'English', 'Action pads'),
  ('GMGInventoryService', 20, 0, 'English', 'Owner'), ('GMGInventoryService', 20, 1, 'English', 'Owner type'),
  ('GMGInventoryService', 20, 2, 'English', 'Cash desk'), ('GMGInventoryService', 20, 3, 'English', 'Sale profile'), ('GMGInventoryService', 20, 4, 'English', 'User');
-- The global texts of the GUI library (GMGUI domain 14, GUI.GDeclaration.EGGUIDglobalMessages: the
-- buttons and captions every window shares) and GuiData's login labels (GMGUIData domain 2), named
-- after their enum members.
INSERT INTO Message VALUES ('GMGUI', 14, 1, 'English', 'Yes'),
  ('GMGUI', 14, 2, 'English', 'No'),
  ('GMGUI', 14, 3, 'English', 'Filtered'),
  ('GMGUI', 14, 4, 'English', 'Cancel'),
  ('GMGUI', 14, 5, 'English', 'OK'),
  ('GMGUI', 14, 6, 'English', 'Close'),
  ('GMGUI', 14, 7, 'English', 'Quit'),
  ('GMGUI', 14, 8, 'English', 'Print'),
  ('GMGUI', 14, 9, 'English', 'Code'),
  ('GMGUI', 14, 10, 'English', 'Label'),
  ('GMGUI', 14, 11, 'English', 'Delete'),
  ('GMGUI', 14, 12, 'English', 'New'),
  ('GMGUI', 14, 13, 'English', 'Create from'),
  ('GMGUI', 14, 14, 'English', 'Open'),
  ('GMGUI', 14, 15, 'English', 'Help'),
  ('GMGUI', 14, 16, 'English', 'Add'),
  ('GMGUI', 14, 17, 'English', 'Browse'),
  ('GMGUI', 14, 18, 'English', 'List'),
  ('GMGUI', 14, 19, 'English', 'Clear'),
  ('GMGUI', 14, 20, 'English', 'Start date'),
  ('GMGUI', 14, 21, 'English', 'End date'),
  ('GMGUI', 14, 22, 'English', 'Send'),
  ('GMGUI', 14, 23, 'English', 'Network'),
  ('GMGUI', 14, 24, 'English', 'Modem'),
  ('GMGUI', 14, 25, 'English', 'Network and modem'),
  ('GMGUI', 14, 26, 'English', 'Floppy disk'),
  ('GMGUI', 14, 27, 'English', 'Local'),
  ('GMGUI', 14, 28, 'English', 'Confirm'),
  ('GMGUI', 14, 29, 'English', 'Abandon'),
  ('GMGUI', 14, 30, 'English', 'Retry'),
  ('GMGUI', 14, 31, 'English', 'Apply'),
  ('GMGUI', 14, 32, 'English', 'Task in progress'),
  ('GMGUI', 14, 33, 'English', 'Save'),
  ('GMGUI', 14, 34, 'English', 'Save as'),
  ('GMGUI', 14, 35, 'English', 'Display'),
  ('GMGUI', 14, 36, 'English', 'Path'),
  ('GMGUI', 14, 37, 'English', 'Date'),
  ('GMGUI', 14, 38, 'English', 'Identification'),
  ('GMGUI', 14, 39, 'English', 'Object list'),
  ('GMGUI', 14, 40, 'English', 'Print date'),
  ('GMGUI', 14, 41, 'English', 'Apply filter'),
  ('GMGUI', 14, 42, 'English', 'Remove filter'),
  ('GMGUI', 14, 43, 'English', 'Selection criteria'),
  ('GMGUI', 14, 44, 'English', 'Features'),
  ('GMGUI', 14, 45, 'English', 'Start'),
  ('GMGUI', 14, 46, 'English', 'End'),
  ('GMGUI', 14, 47, 'English', 'Search'),
  ('GMGUI', 14, 48, 'English', 'Type'),
  ('GMGUI', 14, 49, 'English', 'Value'),
  ('GMGUI', 14, 52, 'English', 'Company'),
  ('GMGUI', 14, 53, 'English', 'Code'),
  ('GMGUI', 14, 54, 'English', 'Company'),
  ('GMGUI', 14, 55, 'English', 'Dates'),
  ('GMGUI', 14, 56, 'English', 'Refresh'),
  ('GMGUI', 14, 58, 'English', 'Modify'),
  ('GMGUI', 14, 59, 'English', 'Not owner'),
  ('GMGUI', 14, 60, 'English', 'Read only'),
  ('GMGUI', 14, 61, 'English', 'Label'),
  ('GMGUI', 14, 62, 'English', 'Succeeded'),
  ('GMGUI', 14, 63, 'English', 'Failed'),
  ('GMGUI', 14, 64, 'English', 'Print mode'),
  ('GMGUI', 14, 65, 'English', 'The object already exists'),
  ('GMGUI', 14, 66, 'English', 'Task stopped'),
  ('GMGUI', 14, 67, 'English', 'Task succeeded'),
  ('GMGUI', 14, 68, 'English', 'Task failed'),
  ('GMGUI', 14, 69, 'English', 'Task uncompleted'),
  ('GMGUI', 14, 70, 'English', 'Task canceled'),
  ('GMGUI', 14, 71, 'English', 'Task finished'),
  ('GMGUI', 14, 72, 'English', 'New value'),
  ('GMGUI', 14, 73, 'English', 'Old value'),
  ('GMGUI', 14, 74, 'English', 'Printing failed'),
  ('GMGUI', 14, 75, 'English', 'Deletion impossible'),
  ('GMGUIData', 2, 3, 'English', 'Password'), ('GMGUIData', 2, 5, 'English', 'Company'), ('GMGUIData', 2, 6, 'English', 'User');
-- The reference units (domain 66 of GMGData: GData's ERefUnit), which the ticket editor offers as its
-- validity's duration unit and the unit editor as its reference unit.
INSERT INTO Message VALUES ('GMGData', 66, 0, 'English', 'None'), ('GMGData', 66, 1, 'English', 'Second'),
  ('GMGData', 66, 2, 'English', 'Minute'), ('GMGData', 66, 3, 'English', 'Hour'), ('GMGData', 66, 4, 'English', 'Half day'),
  ('GMGData', 66, 5, 'English', 'Day'), ('GMGData', 66, 6, 'English', 'Week'), ('GMGData', 66, 7, 'English', 'Month'),
  ('GMGData', 66, 8, 'English', 'Year'), ('GMGData', 66, 11, 'English', 'Night'), ('GMGData', 66, 12, 'English', 'Ride'),
  ('GMGData', 66, 13, 'English', 'Relationship'), ('GMGData', 66, 14, 'English', 'Total duration'), ('GMGData', 66, 15, 'English', 'Meter');
-- The more-info types and processes that GuiData's more-info editor offers (domains 25 and 26 of GMGUIData:
-- GData's EMoreInfoType and EMoreInfoProcess).
INSERT INTO Message VALUES ('GMGUIData', 25, 1, 'English', 'Integer'), ('GMGUIData', 25, 2, 'English', 'Text'),
  ('GMGUIData', 25, 4, 'English', 'Code and label'), ('GMGUIData', 25, 5, 'English', 'List'), ('GMGUIData', 25, 9, 'English', 'Date and time'),
  ('GMGUIData', 25, 10, 'English', 'Yes or no'), ('GMGUIData', 25, 11, 'English', 'Address'), ('GMGUIData', 25, 12, 'English', 'City'),
  ('GMGUIData', 25, 13, 'English', 'State'), ('GMGUIData', 25, 14, 'English', 'Key card number'),
  ('GMGUIData', 26, 0, 'English', 'None'), ('GMGUIData', 26, 1, 'English', 'Once'), ('GMGUIData', 26, 2, 'English', 'Every day'),
  ('GMGUIData', 26, 3, 'English', 'Every period');
