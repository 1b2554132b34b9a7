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
-- The cash desk's shift report (GCashDeskService's GReportService, domain 13 of GMGCashDeskService), as
-- the reports window names it.
INSERT INTO Message VALUES ('GMGCashDeskService', 13, 0, 'English', 'Shift report');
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
-- The refusals of an order saved without its customer (0) and of an order payment saved without its customer (1) or
-- its payment type (2), and the titles of a new order's (3) and order payment's (4) sheets (GCRMService's
-- GOrderService, domain 4 of GMGCRMService); the title of a new company's sheet (GB2CCustomerService, domain 1).
INSERT INTO Message VALUES ('GMGCRMService', 4, 0, 'English', 'The order has no customer: choose its customer.'),
  ('GMGCRMService', 4, 1, 'English', 'The payment has no customer: choose its customer.'),
  ('GMGCRMService', 4, 2, 'English', 'The payment has no payment type: choose its payment type.'),
  ('GMGCRMService', 4, 3, 'English', 'New order'), ('GMGCRMService', 4, 4, 'English', 'New order payment'),
  ('GMGCRMService', 1, 0, 'English', 'New company');
-- What the sale integration (GMGdtaSale 1: GSaleGenerator's ErrGsaleGenerator) shows of a run: the orders
-- found, posted and written (8-11, 19), and its refusals, each followed by what it names: a company without
-- partner booking settings (14), a contract whose settings name no payment type of its sales (13) or of its
-- CRM orders (18).
INSERT INTO Message VALUES ('GMGdtaSale', 1, 8, 'English', 'No order to post'), ('GMGdtaSale', 1, 9, 'English', 'Orders to post:'),
  ('GMGdtaSale', 1, 10, 'English', 'Orders posted:'), ('GMGdtaSale', 1, 11, 'English', 'Sales written:'),
  ('GMGdtaSale', 1, 19, 'English', 'CRM orders written:'),
  ('GMGdtaSale', 1, 13, 'English', 'No known payment type of partner sales (GDta Config.B2CPaymentTypeCode, B2CPaymentTypeCompanyCode) for contract'),
  ('GMGdtaSale', 1, 14, 'English', 'No partner booking settings (GDta Config) for the company'),
  ('GMGdtaSale', 1, 18, 'English', 'No payment type of CRM orders (GDta Config.OrderPaymentTypeCode, OrderPaymentTypeCompanyCode) for contract and partner');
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
-- The texts of the key-card reader kiosk (GMGUIKDReader, 047 GGlobal's EUIDomain: 0 its screen by EMsgMain,
-- 1 a permission's validity by EMsgValid, followed by its end date, 2 its start errors by EMsgInit), named
-- after their enum members; 0.2 is its welcome text.
INSERT INTO Message VALUES ('GMGUIKDReader', 0, 1, 'English', 'No ski pass on this card'),
  ('GMGUIKDReader', 0, 2, 'English', 'Please show your key card'), ('GMGUIKDReader', 0, 4, 'English', 'Remaining days'),
  ('GMGUIKDReader', 0, 9, 'English', 'Last usage'), ('GMGUIKDReader', 0, 11, 'English', 'days'),
  ('GMGUIKDReader', 0, 12, 'English', 'passages'), ('GMGUIKDReader', 0, 13, 'English', 'Valid today'),
  ('GMGUIKDReader', 0, 14, 'English', 'Valid today from'), ('GMGUIKDReader', 0, 15, 'English', 'to'),
  ('GMGUIKDReader', 0, 16, 'English', 'Used today'), ('GMGUIKDReader', 0, 17, 'English', 'Used today, valid from'),
  ('GMGUIKDReader', 0, 18, 'English', 'to'), ('GMGUIKDReader', 0, 19, 'English', 'Economy chip used'),
  ('GMGUIKDReader', 0, 20, 'English', 'Receiving data...'), ('GMGUIKDReader', 0, 21, 'English', 'Please remove the USB key'),
  ('GMGUIKDReader', 0, 22, 'English', 'Permission'), ('GMGUIKDReader', 0, 23, 'English', 'Reservation pending'),
  ('GMGUIKDReader', 0, 24, 'English', 'Reservation valid from'),
  ('GMGUIKDReader', 1, 0, 'English', 'Valid until'), ('GMGUIKDReader', 1, 1, 'English', 'Expired on'),
  ('GMGUIKDReader', 1, 2, 'English', 'Not valid yet, until'),
  ('GMGUIKDReader', 2, 0, 'English', 'No key detector or ticket reader is configured'),
  ('GMGUIKDReader', 2, 1, 'English', 'Cannot open the port'), ('GMGUIKDReader', 2, 2, 'English', 'The reader does not answer');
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
-- The password dialog of the GUI library (GMGUI domain 4, 014 frmPassword's ELabel), as the programs' logins show it.
INSERT INTO Message VALUES ('GMGUI', 4, 0, 'English', 'Login'), ('GMGUI', 4, 1, 'English', 'Cancel'), ('GMGUI', 4, 2, 'English', 'OK'),
  ('GMGUI', 4, 3, 'English', 'Password'), ('GMGUI', 4, 4, 'English', 'Change'), ('GMGUI', 4, 5, 'English', 'New password'),
  ('GMGUI', 4, 6, 'English', 'New password again'), ('GMGUI', 4, 7, 'English', 'Invalid password'),
  ('GMGUI', 4, 8, 'English', 'The password is invalid.'), ('GMGUI', 4, 9, 'English', 'Login');
-- What a refused login shows: the error box of the GUI library (GMGUI domain 1, GErrorMessage's ELabel)
-- and the errors of the cashier (GMGData 4: GMCashier's Error_Renamed; 28: GCashier's) and of the login's
-- company (GMGData 1: GMCompany's).
INSERT INTO Message VALUES ('GMGUI', 1, 0, 'English', 'Error'), ('GMGUI', 1, 1, 'English', 'Info:'),
  ('GMGUI', 1, 2, 'English', 'Technical details'), ('GMGUI', 1, 3, 'English', 'Warning'), ('GMGUI', 1, 4, 'English', 'Continue?'),
  ('GMGData', 1, 0, 'English', 'Unknown company'), ('GMGData', 4, 0, 'English', 'Unknown user'), ('GMGData', 28, 7, 'English', 'Wrong password'),
  ('GMGData', 28, 8, 'English', 'This user is not valid');
-- The buttons of BririRix's windows (GMBririRix, the window's domain of EGGEXPDomain and its form's Ecmd
-- member), named after their members, so that a user can tell them apart.
INSERT INTO Message VALUES ('GMBririRix', 5, 1, 'English', 'Print'), ('GMBririRix', 5, 9, 'English', 'OK'), ('GMBririRix', 5, 10, 'English', 'Cancel'), ('GMBririRix', 10, 12, 'English', 'OK'),
  ('GMBririRix', 10, 13, 'English', 'Add'), ('GMBririRix', 10, 14, 'English', 'Delete'), ('GMBririRix', 10, 15, 'English', 'Cancel'), ('GMBririRix', 10, 16, 'English', 'Add separator'),
  ('GMBririRix', 10, 17, 'English', 'Edit'), ('GMBririRix', 10, 22, 'English', 'Add a separator'), ('GMBririRix', 10, 27, 'English', 'Print'), ('GMBririRix', 12, 1, 'English', 'Open'),
  ('GMBririRix', 12, 2, 'English', 'New'), ('GMBririRix', 12, 3, 'English', 'Run'), ('GMBririRix', 12, 4, 'English', 'Delete'), ('GMBririRix', 12, 5, 'English', 'Close'),
  ('GMBririRix', 15, 7, 'English', 'Add'), ('GMBririRix', 15, 8, 'English', 'Delete'), ('GMBririRix', 15, 14, 'English', 'OK'), ('GMBririRix', 15, 15, 'English', 'Cancel'),
  ('GMBririRix', 15, 16, 'English', 'Run'), ('GMBririRix', 15, 31, 'English', 'View'), ('GMBririRix', 15, 34, 'English', 'Clear'), ('GMBririRix', 16, 2, 'English', 'New'),
  ('GMBririRix', 16, 3, 'English', 'Delete'), ('GMBririRix', 16, 4, 'English', 'Close'), ('GMBririRix', 17, 2, 'English', 'New'), ('GMBririRix', 17, 3, 'English', 'Delete'),
  ('GMBririRix', 17, 4, 'English', 'Close'), ('GMBririRix', 18, 2, 'English', 'New'), ('GMBririRix', 18, 3, 'English', 'Delete'), ('GMBririRix', 18, 4, 'English', 'Close'),
  ('GMBririRix', 18, 9, 'English', 'Create from'), ('GMBririRix', 19, 2, 'English', 'New'), ('GMBririRix', 19, 3, 'English', 'Delete'), ('GMBririRix', 19, 4, 'English', 'Close'),
  ('GMBririRix', 19, 8, 'English', 'Print'), ('GMBririRix', 20, 2, 'English', 'New'), ('GMBririRix', 20, 3, 'English', 'Delete'), ('GMBririRix', 20, 4, 'English', 'Close'),
  ('GMBririRix', 22, 4, 'English', 'OK'), ('GMBririRix', 22, 5, 'English', 'Cancel'), ('GMBririRix', 23, 1, 'English', 'OK'), ('GMBririRix', 23, 2, 'English', 'Cancel'),
  ('GMBririRix', 24, 5, 'English', 'Add'), ('GMBririRix', 24, 6, 'English', 'Delete'), ('GMBririRix', 24, 9, 'English', 'OK'), ('GMBririRix', 24, 10, 'English', 'Cancel'),
  ('GMBririRix', 24, 11, 'English', 'Open'), ('GMBririRix', 26, 1, 'English', 'OK'), ('GMBririRix', 26, 2, 'English', 'Display'), ('GMBririRix', 28, 1, 'English', 'OK'),
  ('GMBririRix', 28, 2, 'English', 'Cancel'), ('GMBririRix', 29, 1, 'English', 'OK'), ('GMBririRix', 29, 2, 'English', 'Print'), ('GMBririRix', 29, 4, 'English', 'Save as'),
  ('GMBririRix', 39, 1, 'English', 'OK'), ('GMBririRix', 39, 2, 'English', 'Cancel'), ('GMBririRix', 39, 5, 'English', 'Search'), ('GMBririRix', 46, 2, 'English', 'New'),
  ('GMBririRix', 46, 3, 'English', 'Delete'), ('GMBririRix', 46, 4, 'English', 'Close'), ('GMBririRix', 47, 4, 'English', 'OK'), ('GMBririRix', 47, 5, 'English', 'Cancel');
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
-- The texts that the first company's default data and the system data still took as keys (GMGData:
-- 50 and 51 the labels and codes of the system info lists' items, GCompany's EInfoListItemLabel and
-- EInfoListItemCode; 52 the company's extra fields, code and label by EMoreInfo; 54 the group types by
-- EGroupTypeCode; 58 the reference infos by EInfoCode; 59 the services' labels by EServiceLabel; 79 the
-- countries by CountryCodeEnum), named after their enum members (the countries as their comments name them).
INSERT INTO Message VALUES ('GMGData', 50, 0, 'English', 'French'), ('GMGData', 50, 1, 'English', 'British'),
  ('GMGData', 50, 2, 'English', 'German'), ('GMGData', 50, 3, 'English', 'Spanish'),
  ('GMGData', 50, 4, 'English', 'Italian'), ('GMGData', 50, 5, 'English', 'Swiss'),
  ('GMGData', 50, 6, 'English', 'Hotel'), ('GMGData', 50, 7, 'English', 'Coach'),
  ('GMGData', 50, 8, 'English', 'Tour operator'), ('GMGData', 50, 9, 'English', 'Intermediary'),
  ('GMGData', 50, 10, 'English', 'Association'), ('GMGData', 50, 11, 'English', 'Eski'),
  ('GMGData', 50, 12, 'English', 'Works council'), ('GMGData', 50, 13, 'English', 'Club'),
  ('GMGData', 50, 14, 'English', 'Agency'), ('GMGData', 50, 15, 'English', 'Herbe'),
  ('GMGData', 50, 16, 'English', '30 days'), ('GMGData', 50, 17, 'English', '60 days'),
  ('GMGData', 50, 18, 'English', '90 days'), ('GMGData', 50, 19, 'English', 'End of month'),
  ('GMGData', 50, 20, 'English', 'On invoice'), ('GMGData', 50, 21, 'English', 'Before the 15th'),
  ('GMGData', 50, 22, 'English', 'After the 15th'), ('GMGData', 50, 23, 'English', 'No entry');
INSERT INTO Message VALUES ('GMGData', 51, 0, 'English', 'HOTEL'), ('GMGData', 51, 1, 'English', 'CAR'),
  ('GMGData', 51, 2, 'English', 'TO'), ('GMGData', 51, 3, 'English', 'INTER'), ('GMGData', 51, 4, 'English', 'ASSOC'),
  ('GMGData', 51, 5, 'English', 'ESKI'), ('GMGData', 51, 6, 'English', 'CE'), ('GMGData', 51, 7, 'English', 'CLUB'),
  ('GMGData', 51, 8, 'English', 'AGENC'), ('GMGData', 51, 9, 'English', 'HERBE'),
  ('GMGData', 51, 10, 'English', 'NOENT'), ('GMGData', 51, 11, 'English', '30J'),
  ('GMGData', 51, 12, 'English', '60J'), ('GMGData', 51, 13, 'English', '90J'),
  ('GMGData', 51, 14, 'English', 'FMOIS'), ('GMGData', 51, 15, 'English', 'FACTU'),
  ('GMGData', 51, 16, 'English', 'AV15'), ('GMGData', 51, 17, 'English', 'AP15');
INSERT INTO Message VALUES ('GMGData', 52, 0, 'English', 'GRAT'), ('GMGData', 52, 1, 'English', 'Gratuity'),
  ('GMGData', 52, 2, 'English', 'NOM'), ('GMGData', 52, 3, 'English', 'Name'), ('GMGData', 52, 4, 'English', 'PRENO'),
  ('GMGData', 52, 5, 'English', 'First name'), ('GMGData', 52, 6, 'English', 'MCOWN'),
  ('GMGData', 52, 7, 'English', 'Card owner marketing id'), ('GMGData', 52, 8, 'English', 'MCTYP'),
  ('GMGData', 52, 9, 'English', 'Marketing card type'), ('GMGData', 52, 10, 'English', 'MCNUM'),
  ('GMGData', 52, 11, 'English', 'Physical card number'), ('GMGData', 52, 12, 'English', 'CTNUM'),
  ('GMGData', 52, 13, 'English', 'Card holder number'), ('GMGData', 52, 14, 'English', 'SBRE'),
  ('GMGData', 52, 15, 'English', 'Subscribe request '), ('GMGData', 52, 16, 'English', 'LCARD'),
  ('GMGData', 52, 17, 'English', 'Loyalty card'), ('GMGData', 52, 18, 'English', 'UPID'),
  ('GMGData', 52, 19, 'English', 'Unique personal identifier'), ('GMGData', 52, 20, 'English', 'OITID'),
  ('GMGData', 52, 21, 'English', 'Order in customer request'), ('GMGData', 52, 22, 'English', 'ORDID'),
  ('GMGData', 52, 23, 'English', 'Order identifier'), ('GMGData', 52, 24, 'English', 'CNFNR'),
  ('GMGData', 52, 25, 'English', 'Confirmation number'), ('GMGData', 52, 26, 'English', 'PRULE'),
  ('GMGData', 52, 27, 'English', 'Payment rule'), ('GMGData', 52, 28, 'English', 'PSRNM'),
  ('GMGData', 52, 29, 'English', 'Newsletter subscription'), ('GMGData', 52, 30, 'English', 'LMAOT'),
  ('GMGData', 52, 31, 'English', 'Reservation with the contract'), ('GMGData', 52, 32, 'English', 'LMCRD'),
  ('GMGData', 52, 33, 'English', 'Loyalty card creation');
INSERT INTO Message VALUES ('GMGData', 54, 0, 'English', 'Isolated customer type'),
  ('GMGData', 54, 1, 'English', 'Geographic'), ('GMGData', 54, 2, 'English', 'Statistic'),
  ('GMGData', 54, 3, 'English', 'Customer type'), ('GMGData', 54, 4, 'English', 'Price'),
  ('GMGData', 54, 5, 'English', 'Bed'), ('GMGData', 54, 6, 'English', 'Invoice'),
  ('GMGData', 54, 7, 'English', 'Sector'), ('GMGData', 54, 8, 'English', 'Block'),
  ('GMGData', 54, 9, 'English', 'Reservation'), ('GMGData', 54, 10, 'English', 'Commission'),
  ('GMGData', 54, 12, 'English', 'Reloading'), ('GMGData', 54, 13, 'English', 'Pay later'),
  ('GMGData', 54, 14, 'English', 'Loyal mile debit'), ('GMGData', 54, 15, 'English', 'Contingent');
INSERT INTO Message VALUES ('GMGData', 58, 1, 'English', 'Company code'),
  ('GMGData', 58, 2, 'English', 'Company name'), ('GMGData', 58, 3, 'English', 'User code'),
  ('GMGData', 58, 4, 'English', 'User name'), ('GMGData', 58, 5, 'English', 'Cash desk code'),
  ('GMGData', 58, 6, 'English', 'Cash desk label'), ('GMGData', 58, 7, 'English', 'Cash desk model code'),
  ('GMGData', 58, 8, 'English', 'Cash desk model label'), ('GMGData', 58, 9, 'English', 'Ticket code'),
  ('GMGData', 58, 10, 'English', 'Ticket label'), ('GMGData', 58, 11, 'English', 'Customer type'),
  ('GMGData', 58, 12, 'English', 'Customer type label'), ('GMGData', 58, 13, 'English', 'Ticket type'),
  ('GMGData', 58, 14, 'English', 'Unit'), ('GMGData', 58, 15, 'English', 'Used tickets'),
  ('GMGData', 58, 16, 'English', 'Quantity sold'), ('GMGData', 58, 17, 'English', 'Ticket number'),
  ('GMGData', 58, 18, 'English', 'Amount'), ('GMGData', 58, 22, 'English', 'Start of validity'),
  ('GMGData', 58, 23, 'English', 'End of validity'), ('GMGData', 58, 24, 'English', 'Accounting date'),
  ('GMGData', 58, 25, 'English', 'Current date'), ('GMGData', 58, 26, 'English', 'Current time'),
  ('GMGData', 58, 27, 'English', 'Day code'), ('GMGData', 58, 28, 'English', 'Transaction amount'),
  ('GMGData', 58, 29, 'English', 'Payment type'), ('GMGData', 58, 30, 'English', 'Transaction amount in euro'),
  ('GMGData', 58, 31, 'English', 'Amount paid'), ('GMGData', 58, 32, 'English', 'Tax'),
  ('GMGData', 58, 33, 'English', 'Ticket price in euro'), ('GMGData', 58, 34, 'English', 'Contract customer code'),
  ('GMGData', 58, 35, 'English', 'Start of season'), ('GMGData', 58, 36, 'English', 'End of season'),
  ('GMGData', 58, 37, 'English', 'Contract customer name'), ('GMGData', 58, 38, 'English', 'Unit label'),
  ('GMGData', 58, 39, 'English', 'Product type label'), ('GMGData', 58, 40, 'English', 'Printing date'),
  ('GMGData', 58, 41, 'English', 'Current payment amount'), ('GMGData', 58, 42, 'English', 'Price group code'),
  ('GMGData', 58, 43, 'English', 'Price group label'), ('GMGData', 58, 44, 'English', 'Control ticket number'),
  ('GMGData', 58, 45, 'English', 'Voucher'), ('GMGData', 58, 46, 'English', 'Temposki bar code'),
  ('GMGData', 58, 49, 'English', 'Tickets with VAT'), ('GMGData', 58, 50, 'English', 'Quantity with VAT'),
  ('GMGData', 58, 51, 'English', 'Amount with VAT'), ('GMGData', 58, 52, 'English', 'Amount in euro with VAT'),
  ('GMGData', 58, 53, 'English', 'Tickets without VAT'), ('GMGData', 58, 54, 'English', 'Quantity without VAT'),
  ('GMGData', 58, 55, 'English', 'Amount without VAT'), ('GMGData', 58, 56, 'English', 'Amount in euro without VAT'),
  ('GMGData', 58, 57, 'English', 'Tax rate'), ('GMGData', 58, 58, 'English', 'Subtotal tax amount'),
  ('GMGData', 58, 59, 'English', 'Subtotal tax amount in euro'), ('GMGData', 58, 60, 'English', 'Siret code'),
  ('GMGData', 58, 61, 'English', 'Client photo'), ('GMGData', 58, 62, 'English', 'Client code'),
  ('GMGData', 58, 63, 'English', 'Client name'), ('GMGData', 58, 64, 'English', 'Client surname'),
  ('GMGData', 58, 65, 'English', 'Main ticket'), ('GMGData', 58, 66, 'English', 'Card number'),
  ('GMGData', 58, 67, 'English', 'Card group label'), ('GMGData', 58, 68, 'English', 'Loyalty contract code'),
  ('GMGData', 58, 69, 'English', 'Loyalty contract label'), ('GMGData', 58, 70, 'English', 'Loyalty card creation'),
  ('GMGData', 58, 71, 'English', 'Loyalty card delivery'), ('GMGData', 58, 72, 'English', 'Loyalty card expiration'),
  ('GMGData', 58, 73, 'English', 'Client guarantee type'), ('GMGData', 58, 74, 'English', 'Client guarantee'),
  ('GMGData', 58, 75, 'English', 'Client type'), ('GMGData', 58, 76, 'English', 'Main control ticket number'),
  ('GMGData', 58, 77, 'English', 'Ticket tax rate'), ('GMGData', 58, 78, 'English', 'Product unit price tax included'),
  ('GMGData', 58, 79, 'English', 'Product unit price tax amount'),
  ('GMGData', 58, 80, 'English', 'Product unit price tax free'), ('GMGData', 58, 81, 'English', 'Validity'),
  ('GMGData', 58, 82, 'English', 'Validity label'), ('GMGData', 58, 83, 'English', 'Company address 1'),
  ('GMGData', 58, 84, 'English', 'Company address 2'), ('GMGData', 58, 85, 'English', 'Company address 3'),
  ('GMGData', 58, 86, 'English', 'Company city'), ('GMGData', 58, 87, 'English', 'Company zip code'),
  ('GMGData', 58, 88, 'English', 'Company country'), ('GMGData', 58, 89, 'English', 'Client address 1'),
  ('GMGData', 58, 90, 'English', 'Client address 2'), ('GMGData', 58, 91, 'English', 'Client address 3'),
  ('GMGData', 58, 92, 'English', 'Client address 4'), ('GMGData', 58, 93, 'English', 'Client birth date'),
  ('GMGData', 58, 94, 'English', 'Client city'), ('GMGData', 58, 95, 'English', 'Client zip code'),
  ('GMGData', 58, 96, 'English', 'Client title'), ('GMGData', 58, 97, 'English', 'Client nationality'),
  ('GMGData', 58, 98, 'English', 'Client country'), ('GMGData', 58, 99, 'English', 'Upid'),
  ('GMGData', 58, 100, 'English', 'Tickets of the cashier and cash desk model'),
  ('GMGData', 58, 101, 'English', 'Order number'), ('GMGData', 58, 102, 'English', 'Discount rate'),
  ('GMGData', 58, 103, 'English', 'Operation date'), ('GMGData', 58, 104, 'English', 'Amount without symbol'),
  ('GMGData', 58, 105, 'English', 'Product unit price without symbol'),
  ('GMGData', 58, 106, 'English', 'Additional control bar code');
INSERT INTO Message VALUES ('GMGData', 59, 0, 'English', 'Update'), ('GMGData', 59, 1, 'English', 'General data'),
  ('GMGData', 59, 2, 'English', 'Company'), ('GMGData', 59, 3, 'English', 'User'),
  ('GMGData', 59, 4, 'English', 'Price calendar'), ('GMGData', 59, 5, 'English', 'Sale calendar'),
  ('GMGData', 59, 6, 'English', 'Activity calendar'), ('GMGData', 59, 7, 'English', 'Day code calendar'),
  ('GMGData', 59, 9, 'English', 'Tax'), ('GMGData', 59, 10, 'English', 'Currency'),
  ('GMGData', 59, 11, 'English', 'Rate'), ('GMGData', 59, 12, 'English', 'Payment type'),
  ('GMGData', 59, 13, 'English', 'Configuration'), ('GMGData', 59, 14, 'English', 'Cash desk'),
  ('GMGData', 59, 15, 'English', 'Cash desk model'), ('GMGData', 59, 16, 'English', 'Product type'),
  ('GMGData', 59, 17, 'English', 'Customer type'), ('GMGData', 59, 18, 'English', 'Unit'),
  ('GMGData', 59, 19, 'English', 'Info list'), ('GMGData', 59, 20, 'English', 'More info'),
  ('GMGData', 59, 21, 'English', 'Ticket'), ('GMGData', 59, 23, 'English', 'Ticket group'),
  ('GMGData', 59, 24, 'English', 'Price group'), ('GMGData', 59, 25, 'English', 'Ticket parameters'),
  ('GMGData', 59, 26, 'English', 'Support'), ('GMGData', 59, 27, 'English', 'Background'),
  ('GMGData', 59, 28, 'English', 'Printing format'), ('GMGData', 59, 29, 'English', 'Receipt'),
  ('GMGData', 59, 30, 'English', 'Duplicate'), ('GMGData', 59, 31, 'English', 'Contract customer'),
  ('GMGData', 59, 32, 'English', 'Standard contract'), ('GMGData', 59, 33, 'English', 'Block contract'),
  ('GMGData', 59, 34, 'English', 'Advert'), ('GMGData', 59, 35, 'English', 'Paper'),
  ('GMGData', 59, 36, 'English', 'Stock'), ('GMGData', 59, 38, 'English', 'Profile'),
  ('GMGData', 59, 39, 'English', 'Sale'), ('GMGData', 59, 40, 'English', 'Sale configuration'),
  ('GMGData', 59, 41, 'English', 'Cash desk model configuration update'),
  ('GMGData', 59, 42, 'English', 'User configuration update'),
  ('GMGData', 59, 43, 'English', 'Cash desk configuration update'), ('GMGData', 59, 44, 'English', 'Cancel'),
  ('GMGData', 59, 45, 'English', 'Validity date'), ('GMGData', 59, 46, 'English', 'Price group'),
  ('GMGData', 59, 47, 'English', 'Sale to contract customer'), ('GMGData', 59, 49, 'English', 'Adjust payment'),
  ('GMGData', 59, 50, 'English', 'Adjust contract customer'), ('GMGData', 59, 51, 'English', 'Device configuration'),
  ('GMGData', 59, 52, 'English', 'Distant printer'), ('GMGData', 59, 53, 'English', 'Account'),
  ('GMGData', 59, 54, 'English', 'Load and unload'), ('GMGData', 59, 55, 'English', 'Accounting report'),
  ('GMGData', 59, 56, 'English', 'Statistics report'), ('GMGData', 59, 57, 'English', 'Mon report'),
  ('GMGData', 59, 58, 'English', 'Transmission'), ('GMGData', 59, 59, 'English', 'Transmission configuration'),
  ('GMGData', 59, 60, 'English', 'Send general data'), ('GMGData', 59, 61, 'English', 'Send account data'),
  ('GMGData', 59, 62, 'English', 'Send sales'), ('GMGData', 59, 63, 'English', 'Send devices'),
  ('GMGData', 59, 64, 'English', 'Receive general data'), ('GMGData', 59, 65, 'English', 'Receive account data'),
  ('GMGData', 59, 66, 'English', 'Receive sales'), ('GMGData', 59, 67, 'English', 'Receive devices'),
  ('GMGData', 59, 68, 'English', 'Invoicing'), ('GMGData', 59, 69, 'English', 'Adjustment'),
  ('GMGData', 59, 70, 'English', 'Subtract sale'), ('GMGData', 59, 71, 'English', 'Subtract cancel'),
  ('GMGData', 59, 72, 'English', 'Cards management'), ('GMGData', 59, 73, 'English', 'Counter mark'),
  ('GMGData', 59, 75, 'English', 'Card system'), ('GMGData', 59, 76, 'English', 'Club card'),
  ('GMGData', 59, 77, 'English', 'Contract type'), ('GMGData', 59, 78, 'English', 'Action card'),
  ('GMGData', 59, 79, 'English', 'Hobbies card'), ('GMGData', 59, 80, 'English', 'Private card G7 magcard'),
  ('GMGData', 59, 81, 'English', 'Ski time'), ('GMGData', 59, 82, 'English', 'Wait time'),
  ('GMGData', 59, 83, 'English', 'Picture loaded'), ('GMGData', 59, 84, 'English', 'Bed day contract'),
  ('GMGData', 59, 87, 'English', 'Standard contract'), ('GMGData', 59, 88, 'English', 'Block contract'),
  ('GMGData', 59, 89, 'English', 'Sector contract'), ('GMGData', 59, 90, 'English', 'Bed day contract'),
  ('GMGData', 59, 91, 'English', 'Invoice update'), ('GMGData', 59, 92, 'English', 'Invoice'),
  ('GMGData', 59, 93, 'English', 'Payment'), ('GMGData', 59, 94, 'English', 'Payment update'),
  ('GMGData', 59, 95, 'English', 'Credit'), ('GMGData', 59, 96, 'English', 'Credit update'),
  ('GMGData', 59, 97, 'English', 'Follow-up'), ('GMGData', 59, 98, 'English', 'Configuration'),
  ('GMGData', 59, 99, 'English', 'Configuration update'), ('GMGData', 59, 100, 'English', 'Adjustment'),
  ('GMGData', 59, 101, 'English', 'Adjustment update'), ('GMGData', 59, 102, 'English', 'Report'),
  ('GMGData', 59, 103, 'English', 'Cash state'), ('GMGData', 59, 104, 'English', 'Sale book'),
  ('GMGData', 59, 105, 'English', 'Term book'), ('GMGData', 59, 106, 'English', 'Cancel book'),
  ('GMGData', 59, 107, 'English', 'Free book'), ('GMGData', 59, 108, 'English', 'Payment list'),
  ('GMGData', 59, 109, 'English', 'Term list'), ('GMGData', 59, 110, 'English', 'Balance'),
  ('GMGData', 59, 111, 'English', 'Update date'), ('GMGData', 59, 112, 'English', 'Update more info'),
  ('GMGData', 59, 114, 'English', 'Scrub cash desk'), ('GMGData', 59, 115, 'English', 'Control data'),
  ('GMGData', 59, 116, 'English', 'Company'), ('GMGData', 59, 117, 'English', 'Company update'),
  ('GMGData', 59, 118, 'English', 'ACSki customer type'),
  ('GMGData', 59, 119, 'English', 'ACSki customer type update'), ('GMGData', 59, 120, 'English', 'ACSki validity'),
  ('GMGData', 59, 121, 'English', 'ACSki validity update'),
  ('GMGData', 59, 122, 'English', 'ACSki customer type link'),
  ('GMGData', 59, 123, 'English', 'ACSki customer type link update'),
  ('GMGData', 59, 124, 'English', 'ACSki validity link'),
  ('GMGData', 59, 125, 'English', 'ACSki validity link update'), ('GMGData', 59, 126, 'English', 'ACSki ticket'),
  ('GMGData', 59, 127, 'English', 'ACSki actualization'), ('GMGData', 59, 128, 'English', 'Negative tariff'),
  ('GMGData', 59, 129, 'English', 'Period'), ('GMGData', 59, 131, 'English', 'Commission contract'),
  ('GMGData', 59, 132, 'English', 'Client management'), ('GMGData', 59, 133, 'English', 'Update'),
  ('GMGData', 59, 134, 'English', 'Update code'), ('GMGData', 59, 135, 'English', 'Send articles'),
  ('GMGData', 59, 136, 'English', 'Receive articles'), ('GMGData', 59, 137, 'English', 'Article'),
  ('GMGData', 59, 138, 'English', 'Article update'), ('GMGData', 59, 139, 'English', 'Rental'),
  ('GMGData', 59, 140, 'English', 'Update configuration'), ('GMGData', 59, 141, 'English', 'Update price'),
  ('GMGData', 59, 142, 'English', 'Follow-up'), ('GMGData', 59, 143, 'English', 'Link ticket quantity'),
  ('GMGData', 59, 144, 'English', 'Link ticket manual price'), ('GMGData', 59, 145, 'English', 'ACSki ticket update'),
  ('GMGData', 59, 146, 'English', 'Adjust account'), ('GMGData', 59, 147, 'English', 'History book'),
  ('GMGData', 59, 171, 'English', 'Export'), ('GMGData', 59, 172, 'English', 'Update'),
  ('GMGData', 59, 173, 'English', 'Transmission planning'),
  ('GMGData', 59, 174, 'English', 'Transmission with user models'), ('GMGData', 59, 175, 'English', 'Send photos'),
  ('GMGData', 59, 176, 'English', 'Receive photos'), ('GMGData', 59, 177, 'English', 'Send clients'),
  ('GMGData', 59, 178, 'English', 'Receive clients'), ('GMGData', 59, 179, 'English', 'Send clients and photos'),
  ('GMGData', 59, 180, 'English', 'Receive clients and photos'), ('GMGData', 59, 181, 'English', 'Erase recycle'),
  ('GMGData', 59, 182, 'English', 'Deposit'), ('GMGData', 59, 183, 'English', 'Sector contract adjustment'),
  ('GMGData', 59, 184, 'English', 'Send supervision files'), ('GMGData', 59, 185, 'English', 'Order'),
  ('GMGData', 59, 186, 'English', 'Create or update ticket'), ('GMGData', 59, 187, 'English', 'Edit ticket'),
  ('GMGData', 59, 188, 'English', 'Create or update payment'), ('GMGData', 59, 189, 'English', 'Encash payment'),
  ('GMGData', 59, 190, 'English', 'Archive'), ('GMGData', 59, 192, 'English', 'Auto print'),
  ('GMGData', 59, 193, 'English', 'Show calendar'), ('GMGData', 59, 194, 'English', 'HS2 control'),
  ('GMGData', 59, 195, 'English', 'HS2 configuration'), ('GMGData', 59, 196, 'English', 'HS2 data'),
  ('GMGData', 59, 197, 'English', 'HS2 data refresh'), ('GMGData', 59, 198, 'English', 'HS2 configuration update'),
  ('GMGData', 59, 199, 'English', 'Accounting part export'), ('GMGData', 59, 200, 'English', 'Invoicing part export'),
  ('GMGData', 59, 201, 'English', 'Accounting part import'), ('GMGData', 59, 202, 'English', 'Invoicing part import'),
  ('GMGData', 59, 203, 'English', 'IBAN'), ('GMGData', 59, 204, 'English', 'Customer relationship management'),
  ('GMGData', 59, 205, 'English', 'Family'), ('GMGData', 59, 206, 'English', 'Private card G7 keycard'),
  ('GMGData', 59, 207, 'English', 'Loyalty card G7 barcode'),
  ('GMGData', 59, 208, 'English', 'Loyalty card G7 keycard'), ('GMGData', 59, 209, 'English', 'STGM loyalty card'),
  ('GMGData', 59, 210, 'English', 'CRM configuration'), ('GMGData', 59, 211, 'English', 'Update loyalty'),
  ('GMGData', 59, 212, 'English', 'Validity date out of season'), ('GMGData', 59, 213, 'English', 'Create card'),
  ('GMGData', 59, 214, 'English', 'Reload card'), ('GMGData', 59, 215, 'English', 'Delete order'),
  ('GMGData', 59, 216, 'English', 'Delete payment'), ('GMGData', 59, 217, 'English', 'Import'),
  ('GMGData', 59, 218, 'English', 'Update'), ('GMGData', 59, 219, 'English', 'Free time card'),
  ('GMGData', 59, 220, 'English', 'Free time special operation'), ('GMGData', 59, 221, 'English', 'Free time add-on'),
  ('GMGData', 59, 222, 'English', 'Free time repayment'), ('GMGData', 59, 223, 'English', 'Block card'),
  ('GMGData', 59, 224, 'English', 'Clone card'), ('GMGData', 59, 225, 'English', 'Monetic card'),
  ('GMGData', 59, 226, 'English', 'Change account date'), ('GMGData', 59, 227, 'English', 'Validate day'),
  ('GMGData', 59, 228, 'English', 'Refund'), ('GMGData', 59, 229, 'English', 'Ride'),
  ('GMGData', 59, 230, 'English', 'Ride update'), ('GMGData', 59, 231, 'English', 'Ride contract'),
  ('GMGData', 59, 232, 'English', 'Rental'), ('GMGData', 59, 233, 'English', 'Rental update'),
  ('GMGData', 59, 234, 'English', 'Rental delete'), ('GMGData', 59, 235, 'English', 'Private card G7 barcode'),
  ('GMGData', 59, 236, 'English', 'IEI'), ('GMGData', 59, 237, 'English', 'IEI update'),
  ('GMGData', 59, 238, 'English', 'IEI publishing'), ('GMGData', 59, 239, 'English', 'IEI sale generation'),
  ('GMGData', 59, 240, 'English', 'Cancel by card'), ('GMGData', 59, 241, 'English', 'Stock'),
  ('GMGData', 59, 242, 'English', 'Stock update'), ('GMGData', 59, 243, 'English', 'Stock adjustment'),
  ('GMGData', 59, 244, 'English', 'Stock consolidation'), ('GMGData', 59, 245, 'English', 'Partial refund'),
  ('GMGData', 59, 246, 'English', 'Duplicate on demand'), ('GMGData', 59, 247, 'English', 'New cash desk'),
  ('GMGData', 59, 248, 'English', 'Recycled data carriers'), ('GMGData', 59, 249, 'English', 'Defects'),
  ('GMGData', 59, 250, 'English', 'Mass orders'), ('GMGData', 59, 251, 'English', 'Virtual DTA printer'),
  ('GMGData', 59, 253, 'English', 'DTA control'), ('GMGData', 59, 254, 'English', 'Support type'),
  ('GMGData', 59, 255, 'English', 'Pay later linear'), ('GMGData', 59, 256, 'English', 'Pay later non-linear'),
  ('GMGData', 59, 257, 'English', 'Pay later'), ('GMGData', 59, 258, 'English', 'Recycle permission'),
  ('GMGData', 59, 259, 'English', 'Delete card'), ('GMGData', 59, 260, 'English', 'Cash desk inventory'),
  ('GMGData', 59, 261, 'English', 'Data presentation'), ('GMGData', 59, 262, 'English', 'Action pad'),
  ('GMGData', 59, 263, 'English', 'Preference'), ('GMGData', 59, 264, 'English', 'Manual cash drawer'),
  ('GMGData', 59, 265, 'English', 'Block and unblock'), ('GMGData', 59, 266, 'English', 'Miles card'),
  ('GMGData', 59, 267, 'English', 'Site profile'), ('GMGData', 59, 268, 'English', 'Manual miles management'),
  ('GMGData', 59, 269, 'English', 'Miles reset'), ('GMGData', 59, 270, 'English', 'Quota'),
  ('GMGData', 59, 271, 'English', 'Quota update'), ('GMGData', 59, 272, 'English', 'Miles credit and debit'),
  ('GMGData', 59, 273, 'English', 'Cash desk customize'), ('GMGData', 59, 274, 'English', 'Change miles contract'),
  ('GMGData', 59, 275, 'English', 'Occ'), ('GMGData', 59, 276, 'English', 'Dunning letter'),
  ('GMGData', 59, 277, 'English', 'Unblock'), ('GMGData', 59, 278, 'English', 'Attribute'),
  ('GMGData', 59, 279, 'English', 'Device configuration update'), ('GMGData', 59, 280, 'English', 'Delete'),
  ('GMGData', 59, 281, 'English', 'CRM web server'), ('GMGData', 59, 282, 'English', 'D3V Excel sheets');
INSERT INTO Message VALUES ('GMGData', 79, 0, 'English', 'Other'), ('GMGData', 79, 1, 'English', 'Andorra'),
  ('GMGData', 79, 2, 'English', 'United Arab Emirates'), ('GMGData', 79, 3, 'English', 'Afghanistan'),
  ('GMGData', 79, 4, 'English', 'Antigua & Barbuda'), ('GMGData', 79, 5, 'English', 'Anguilla'),
  ('GMGData', 79, 6, 'English', 'Albania'), ('GMGData', 79, 7, 'English', 'Armenia'),
  ('GMGData', 79, 8, 'English', 'Netherlands Antilles'), ('GMGData', 79, 9, 'English', 'Angola'),
  ('GMGData', 79, 10, 'English', 'Antarctica'), ('GMGData', 79, 11, 'English', 'Argentina'),
  ('GMGData', 79, 12, 'English', 'American Samoa'), ('GMGData', 79, 13, 'English', 'Austria'),
  ('GMGData', 79, 14, 'English', 'Australia'), ('GMGData', 79, 15, 'English', 'Aruba'),
  ('GMGData', 79, 16, 'English', 'Åland Islands'), ('GMGData', 79, 17, 'English', 'Azerbaijan'),
  ('GMGData', 79, 18, 'English', 'Bosnia & Herzegovina'), ('GMGData', 79, 19, 'English', 'Barbados'),
  ('GMGData', 79, 20, 'English', 'Bangladesh'), ('GMGData', 79, 21, 'English', 'Belgium'),
  ('GMGData', 79, 22, 'English', 'Burkina Faso'), ('GMGData', 79, 23, 'English', 'Bulgaria'),
  ('GMGData', 79, 24, 'English', 'Bahrain'), ('GMGData', 79, 25, 'English', 'Burundi'),
  ('GMGData', 79, 26, 'English', 'Benin'), ('GMGData', 79, 27, 'English', 'Bermuda'),
  ('GMGData', 79, 28, 'English', 'Brunei Darussalam'),
  ('GMGData', 79, 29, 'English', 'Bolivia, Plurinational State of'), ('GMGData', 79, 30, 'English', 'Brazil'),
  ('GMGData', 79, 31, 'English', 'Bahamas'), ('GMGData', 79, 32, 'English', 'Bhutan'),
  ('GMGData', 79, 33, 'English', 'Bouvet Island'), ('GMGData', 79, 34, 'English', 'Botswana'),
  ('GMGData', 79, 35, 'English', 'Belarus'), ('GMGData', 79, 36, 'English', 'Belize'),
  ('GMGData', 79, 37, 'English', 'Canada'), ('GMGData', 79, 38, 'English', 'Cocos (Keeling) Islands'),
  ('GMGData', 79, 39, 'English', 'Congo, The Democratic Republic of the'),
  ('GMGData', 79, 40, 'English', 'Central African Republic'), ('GMGData', 79, 41, 'English', 'Congo'),
  ('GMGData', 79, 42, 'English', 'Switzerland'), ('GMGData', 79, 43, 'English', 'Cote D''Ivoire'),
  ('GMGData', 79, 44, 'English', 'Cook Islands'), ('GMGData', 79, 45, 'English', 'Chile'),
  ('GMGData', 79, 46, 'English', 'Cameroon'), ('GMGData', 79, 47, 'English', 'China'),
  ('GMGData', 79, 48, 'English', 'Colombia'), ('GMGData', 79, 49, 'English', 'Costa Rica'),
  ('GMGData', 79, 50, 'English', 'Cuba'), ('GMGData', 79, 51, 'English', 'Cape Verde'),
  ('GMGData', 79, 52, 'English', 'Christmas Island'), ('GMGData', 79, 53, 'English', 'Cyprus'),
  ('GMGData', 79, 54, 'English', 'Czech Republic'), ('GMGData', 79, 55, 'English', 'Germany'),
  ('GMGData', 79, 56, 'English', 'Djibouti'), ('GMGData', 79, 57, 'English', 'Denmark'),
  ('GMGData', 79, 58, 'English', 'Dominica'), ('GMGData', 79, 59, 'English', 'Dominican Republic'),
  ('GMGData', 79, 60, 'English', 'Algeria'), ('GMGData', 79, 61, 'English', 'Ecuador'),
  ('GMGData', 79, 62, 'English', 'Estonia'), ('GMGData', 79, 63, 'English', 'Egypt'),
  ('GMGData', 79, 64, 'English', 'Western Sahara'), ('GMGData', 79, 65, 'English', 'Eritrea'),
  ('GMGData', 79, 66, 'English', 'Spain'), ('GMGData', 79, 67, 'English', 'Ethiopia'),
  ('GMGData', 79, 68, 'English', 'Finland'), ('GMGData', 79, 69, 'English', 'Fiji'),
  ('GMGData', 79, 70, 'English', 'Falkland Islands (Malvinas)'),
  ('GMGData', 79, 71, 'English', 'Micronesia, Federated States of'), ('GMGData', 79, 72, 'English', 'Faroe Islands'),
  ('GMGData', 79, 73, 'English', 'France'), ('GMGData', 79, 74, 'English', 'Gabon'),
  ('GMGData', 79, 75, 'English', 'United Kingdom'), ('GMGData', 79, 76, 'English', 'Grenada'),
  ('GMGData', 79, 77, 'English', 'Georgia'), ('GMGData', 79, 78, 'English', 'French Guiana'),
  ('GMGData', 79, 79, 'English', 'Ghana'), ('GMGData', 79, 80, 'English', 'Gibraltar'),
  ('GMGData', 79, 81, 'English', 'Greenland'), ('GMGData', 79, 82, 'English', 'Gambia'),
  ('GMGData', 79, 83, 'English', 'Guinea'), ('GMGData', 79, 84, 'English', 'Guadeloupe'),
  ('GMGData', 79, 85, 'English', 'Equatorial Guinea'), ('GMGData', 79, 86, 'English', 'Greece'),
  ('GMGData', 79, 87, 'English', 'South Georgia and the South Sandwich Islands'),
  ('GMGData', 79, 88, 'English', 'Guatemala'), ('GMGData', 79, 89, 'English', 'Guam'),
  ('GMGData', 79, 90, 'English', 'Guinea-Bissau'), ('GMGData', 79, 91, 'English', 'Guyana'),
  ('GMGData', 79, 92, 'English', 'Hong Kong'), ('GMGData', 79, 93, 'English', 'Heard Island and McDonald Islands'),
  ('GMGData', 79, 94, 'English', 'Honduras'), ('GMGData', 79, 95, 'English', 'Croatia'),
  ('GMGData', 79, 96, 'English', 'Haiti'), ('GMGData', 79, 97, 'English', 'Hungary'),
  ('GMGData', 79, 98, 'English', 'Indonesia'), ('GMGData', 79, 99, 'English', 'Ireland'),
  ('GMGData', 79, 100, 'English', 'Israel'), ('GMGData', 79, 101, 'English', 'India'),
  ('GMGData', 79, 102, 'English', 'British Indian Ocean Territory'), ('GMGData', 79, 103, 'English', 'Iraq'),
  ('GMGData', 79, 104, 'English', 'Iran, Islamic Republic of'), ('GMGData', 79, 105, 'English', 'Iceland'),
  ('GMGData', 79, 106, 'English', 'Italy'), ('GMGData', 79, 107, 'English', 'Jamaica'),
  ('GMGData', 79, 108, 'English', 'Jordan'), ('GMGData', 79, 109, 'English', 'Japan'),
  ('GMGData', 79, 110, 'English', 'Kenya'), ('GMGData', 79, 111, 'English', 'Kyrgyzstan'),
  ('GMGData', 79, 112, 'English', 'Cambodia'), ('GMGData', 79, 113, 'English', 'Kiribati'),
  ('GMGData', 79, 114, 'English', 'Comoros'), ('GMGData', 79, 115, 'English', 'Saint Kitts and Nevis'),
  ('GMGData', 79, 116, 'English', 'Korea, Democratic People''s Republic of'),
  ('GMGData', 79, 117, 'English', 'South Korea'), ('GMGData', 79, 118, 'English', 'Kuwait'),
  ('GMGData', 79, 119, 'English', 'Cayman Islands'), ('GMGData', 79, 120, 'English', 'Kazakhstan'),
  ('GMGData', 79, 121, 'English', 'Lao People''s Democratic Republic'), ('GMGData', 79, 122, 'English', 'Lebanon'),
  ('GMGData', 79, 123, 'English', 'Saint Lucia'), ('GMGData', 79, 124, 'English', 'Liechtenstein'),
  ('GMGData', 79, 125, 'English', 'Sri Lanka'), ('GMGData', 79, 126, 'English', 'Liberia'),
  ('GMGData', 79, 127, 'English', 'Lesotho'), ('GMGData', 79, 128, 'English', 'Lithuania'),
  ('GMGData', 79, 129, 'English', 'Luxembourg'), ('GMGData', 79, 130, 'English', 'Latvia'),
  ('GMGData', 79, 131, 'English', 'Libyan Arab Jamahiriya'), ('GMGData', 79, 132, 'English', 'Morocco'),
  ('GMGData', 79, 133, 'English', 'Monaco'), ('GMGData', 79, 134, 'English', 'Moldova, Republic of'),
  ('GMGData', 79, 135, 'English', 'Montenegro'), ('GMGData', 79, 136, 'English', 'Madagascar'),
  ('GMGData', 79, 137, 'English', 'Marshall Islands'), ('GMGData', 79, 138, 'English', 'Macedonia'),
  ('GMGData', 79, 139, 'English', 'Mali'), ('GMGData', 79, 140, 'English', 'Myanmar'),
  ('GMGData', 79, 141, 'English', 'Mongolian'), ('GMGData', 79, 142, 'English', 'Macao'),
  ('GMGData', 79, 143, 'English', 'Northern Mariana Islands'), ('GMGData', 79, 144, 'English', 'Martinique'),
  ('GMGData', 79, 145, 'English', 'Mauritania'), ('GMGData', 79, 146, 'English', 'Montserrat'),
  ('GMGData', 79, 147, 'English', 'Malta'), ('GMGData', 79, 148, 'English', 'Mauritius'),
  ('GMGData', 79, 149, 'English', 'Maldives'), ('GMGData', 79, 150, 'English', 'Malawi'),
  ('GMGData', 79, 151, 'English', 'Mexico'), ('GMGData', 79, 152, 'English', 'Malaysia'),
  ('GMGData', 79, 153, 'English', 'Mozambique'), ('GMGData', 79, 154, 'English', 'Namibia'),
  ('GMGData', 79, 155, 'English', 'New Caledonia'), ('GMGData', 79, 156, 'English', 'Niger'),
  ('GMGData', 79, 157, 'English', 'Norfolk Island'), ('GMGData', 79, 158, 'English', 'Nigeria'),
  ('GMGData', 79, 159, 'English', 'Nicaragua'), ('GMGData', 79, 160, 'English', 'Netherlands'),
  ('GMGData', 79, 161, 'English', 'Norway'), ('GMGData', 79, 162, 'English', 'Nepal'),
  ('GMGData', 79, 163, 'English', 'Nauru'), ('GMGData', 79, 164, 'English', 'Niue'),
  ('GMGData', 79, 165, 'English', 'New Zealand'), ('GMGData', 79, 166, 'English', 'Oman'),
  ('GMGData', 79, 167, 'English', 'Panama'), ('GMGData', 79, 168, 'English', 'Peru'),
  ('GMGData', 79, 169, 'English', 'French Polynesia'), ('GMGData', 79, 170, 'English', 'Papua New Guinea'),
  ('GMGData', 79, 171, 'English', 'Philippines'), ('GMGData', 79, 172, 'English', 'Pakistan'),
  ('GMGData', 79, 173, 'English', 'Poland'), ('GMGData', 79, 174, 'English', 'Saint Pierre and Miquelon'),
  ('GMGData', 79, 175, 'English', 'Pitcairn'), ('GMGData', 79, 176, 'English', 'Puerto Rico'),
  ('GMGData', 79, 177, 'English', 'Palestinian Territory, Occupied'), ('GMGData', 79, 178, 'English', 'Portugal'),
  ('GMGData', 79, 179, 'English', 'Palau'), ('GMGData', 79, 180, 'English', 'Paraguay'),
  ('GMGData', 79, 181, 'English', 'Qatar'), ('GMGData', 79, 182, 'English', 'Reunion'),
  ('GMGData', 79, 183, 'English', 'Romania'), ('GMGData', 79, 184, 'English', 'Serbia'),
  ('GMGData', 79, 185, 'English', 'Russian Federation'), ('GMGData', 79, 186, 'English', 'Rwanda'),
  ('GMGData', 79, 187, 'English', 'Saudi Arabia'), ('GMGData', 79, 188, 'English', 'Solomon Islands'),
  ('GMGData', 79, 189, 'English', 'Seychelles'), ('GMGData', 79, 190, 'English', 'Sudan'),
  ('GMGData', 79, 191, 'English', 'Sweden'), ('GMGData', 79, 192, 'English', 'Singapore'),
  ('GMGData', 79, 193, 'English', 'Saint Helena'), ('GMGData', 79, 194, 'English', 'Slovenia'),
  ('GMGData', 79, 195, 'English', 'Svalbard and Jan Mayen'), ('GMGData', 79, 196, 'English', 'Slovakia'),
  ('GMGData', 79, 197, 'English', 'Sierra Leone'), ('GMGData', 79, 198, 'English', 'San Marino'),
  ('GMGData', 79, 199, 'English', 'Senegal'), ('GMGData', 79, 200, 'English', 'Somalia'),
  ('GMGData', 79, 201, 'English', 'Suriname'), ('GMGData', 79, 202, 'English', 'Sao Tome and Principe'),
  ('GMGData', 79, 203, 'English', 'El Salvador'), ('GMGData', 79, 204, 'English', 'Syrian Arab Republic'),
  ('GMGData', 79, 205, 'English', 'Swaziland'), ('GMGData', 79, 206, 'English', 'Turks and Caicos Islands'),
  ('GMGData', 79, 207, 'English', 'Chad'), ('GMGData', 79, 208, 'English', 'French Southern Territories'),
  ('GMGData', 79, 209, 'English', 'Togo'), ('GMGData', 79, 210, 'English', 'Thailand'),
  ('GMGData', 79, 211, 'English', 'Tajikistan'), ('GMGData', 79, 212, 'English', 'Tokelau'),
  ('GMGData', 79, 213, 'English', 'Timor-Leste'), ('GMGData', 79, 214, 'English', 'Turkmenistan'),
  ('GMGData', 79, 215, 'English', 'Tunisia'), ('GMGData', 79, 216, 'English', 'Tonga'),
  ('GMGData', 79, 217, 'English', 'Turkey'), ('GMGData', 79, 218, 'English', 'Trinidad and Tobago'),
  ('GMGData', 79, 219, 'English', 'Tuvalu'), ('GMGData', 79, 220, 'English', 'Taiwan, Province of China'),
  ('GMGData', 79, 221, 'English', 'Tanzania, United Republic of'), ('GMGData', 79, 222, 'English', 'Ukraine'),
  ('GMGData', 79, 223, 'English', 'Uganda'), ('GMGData', 79, 224, 'English', 'United States Minor Outlying Islands'),
  ('GMGData', 79, 225, 'English', 'United States'), ('GMGData', 79, 226, 'English', 'Uruguay'),
  ('GMGData', 79, 227, 'English', 'Uzbekistan'), ('GMGData', 79, 228, 'English', 'Holy See (Vatican City State)'),
  ('GMGData', 79, 229, 'English', 'Saint Vincent and the Grenadines'),
  ('GMGData', 79, 230, 'English', 'Venezuela, Bolivarian Republic of'),
  ('GMGData', 79, 231, 'English', 'Virgin Islands, British'), ('GMGData', 79, 232, 'English', 'Virgin Islands, U.S.'),
  ('GMGData', 79, 233, 'English', 'Vietnam'), ('GMGData', 79, 234, 'English', 'Vanuatu'),
  ('GMGData', 79, 235, 'English', 'Wallis and Futuna'), ('GMGData', 79, 236, 'English', 'Samoa'),
  ('GMGData', 79, 237, 'English', 'Yemen'), ('GMGData', 79, 238, 'English', 'Mayotte'),
  ('GMGData', 79, 239, 'English', 'South Africa'), ('GMGData', 79, 240, 'English', 'Zambia'),
  ('GMGData', 79, 241, 'English', 'Zimbabwe');
-- The configurator's data presentation (GMGInventoryService: 16 the object, its definition and the name of
-- each presentation by data type; 17 its property sheet: labels, representations and sort orders).
INSERT INTO Message VALUES ('GMGInventoryService', 16, 0, 'English', 'Data presentation'),
  ('GMGInventoryService', 16, 2, 'English', 'How the cash desk shows the items of a kind of data, and in which order'),
  ('GMGInventoryService', 16, 3, 'English', 'Product categories'), ('GMGInventoryService', 16, 4, 'English', 'Consumer categories'),
  ('GMGInventoryService', 16, 5, 'English', 'Validity categories'), ('GMGInventoryService', 16, 6, 'English', 'Price categories'),
  ('GMGInventoryService', 16, 7, 'English', 'Products'), ('GMGInventoryService', 16, 8, 'English', 'Contract customers'),
  ('GMGInventoryService', 16, 9, 'English', 'Payment types'), ('GMGInventoryService', 16, 10, 'English', 'Sale profiles'),
  ('GMGInventoryService', 17, 0, 'English', 'Representation'), ('GMGInventoryService', 17, 1, 'English', 'Sort order'),
  ('GMGInventoryService', 17, 2, 'English', 'The data type is not valid'), ('GMGInventoryService', 17, 3, 'English', 'A data type is not valid'),
  ('GMGInventoryService', 17, 4, 'English', 'Name'), ('GMGInventoryService', 17, 5, 'English', 'Name - Code'),
  ('GMGInventoryService', 17, 6, 'English', 'Code - Name'), ('GMGInventoryService', 17, 7, 'English', 'By representation'),
  ('GMGInventoryService', 17, 8, 'English', 'Custom');
-- The action-pad sheet and its designer's button sheet: the button's actions and translations (domain 1), the pad's
-- fields (3), the pad as a type (6), the action list's columns (13), the translation lists' columns (10), a new pad's code and label (4).
INSERT INTO Message VALUES ('GMGInventoryService', 1, 0, 'English', 'Actions'), ('GMGInventoryService', 1, 1, 'English', 'Translations'),
  ('GMGInventoryService', 1, 2, 'English', 'Texts'), ('GMGInventoryService', 1, 3, 'English', 'Tool tips'),
  ('GMGInventoryService', 3, 0, 'English', 'Code'), ('GMGInventoryService', 3, 1, 'English', 'Label'),
  ('GMGInventoryService', 3, 2, 'English', 'Action pad'), ('GMGInventoryService', 3, 3, 'English', 'Only action pads can be shown here.'),
  ('GMGInventoryService', 3, 4, 'English', 'One of the objects is not an action pad.'), ('GMGInventoryService', 3, 5, 'English', 'This code is already used.'),
  ('GMGInventoryService', 6, 0, 'English', 'A system action pad can''t be deleted.'), ('GMGInventoryService', 6, 1, 'English', 'A system action pad can''t be changed.'),
  ('GMGInventoryService', 6, 2, 'English', 'The file is read-only.'), ('GMGInventoryService', 6, 3, 'English', 'Action pad'),
  ('GMGInventoryService', 6, 5, 'English', 'A pad of buttons of the cash desk, each running its actions.'), ('GMGInventoryService', 13, 0, 'English', 'Action'),
  ('GMGInventoryService', 13, 1, 'English', 'Target'), ('GMGInventoryService', 4, 3, 'English', 'NEW'),
  ('GMGInventoryService', 4, 4, 'English', 'New action pad'), ('GMGInventoryService', 10, 0, 'English', 'Language'),
  ('GMGInventoryService', 10, 1, 'English', 'Value');
-- GuiDevice's printer and display windows. GMGDevice: 3 the printer types by their code (GPrinterType,
-- EPrinterType: the types its catalogue registers, which the new-printer dialog offers), 12 their paper
-- sources (EPaperSource), named after their enum members. GMGUIDevice (EUIDeviceDomain): 1 the main menu's
-- entries and the tool bar's tips (frmDevice's ELabel), 3 the printer list, 5 the
-- new-printer dialog, 6 the printer window (mdiPrinter's ELabel), 19 the display window (frmDisplay's ELabel).
INSERT INTO Message VALUES ('GMGDevice', 3, 1, 'English', 'IER512'), ('GMGDevice', 3, 2, 'English', 'UBI401'),
  ('GMGDevice', 3, 4, 'English', 'INTERMEC4100'), ('GMGDevice', 3, 5, 'English', 'SD360'), ('GMGDevice', 3, 6, 'English', 'IER411'),
  ('GMGDevice', 3, 7, 'English', 'INTERMEC3400'), ('GMGDevice', 3, 9, 'English', 'SD360_3'), ('GMGDevice', 3, 10, 'English', 'SD370_TX_3'),
  ('GMGDevice', 3, 12, 'English', 'INTERMECF4'), ('GMGDevice', 3, 13, 'English', 'EvolisSB'), ('GMGDevice', 3, 14, 'English', 'EvolisSBT'),
  ('GMGDevice', 3, 15, 'English', 'EpsonTM88'), ('GMGDevice', 3, 16, 'English', 'WinPrinter'), ('GMGDevice', 3, 17, 'English', 'KeyDuo'),
  ('GMGDevice', 3, 18, 'English', 'BCScanner'), ('GMGDevice', 3, 19, 'English', 'BGenericXML'), ('GMGDevice', 3, 20, 'English', 'INTERMECPF4_USB'),
  ('GMGDevice', 3, 21, 'English', 'CoUnlimited1S'), ('GMGDevice', 3, 22, 'English', 'CoUnlimited3S'), ('GMGDevice', 3, 23, 'English', 'VirtualDTA'),
  ('GMGDevice', 3, 24, 'English', 'CoUnlimitedLeporello'), ('GMGDevice', 3, 25, 'English', 'COUnlimitedBasicOPOS'),
  ('GMGDevice', 3, 26, 'English', 'VirtualPrinter'), ('GMGDevice', 3, 27, 'English', 'KeyDetectorGate'), ('GMGDevice', 3, 28, 'English', 'SD805'),
  ('GMGDevice', 3, 57, 'English', 'TICKETREADER'), ('GMGDevice', 3, 58, 'English', 'TICKETREADER_H_0_LC2'),
  ('GMGDevice', 3, 59, 'English', 'TICKETREADER_SI0'), ('GMGDevice', 3, 61, 'English', 'INTERMECPM43C'),
  ('GMGDevice', 3, 62, 'English', 'INTERMECPM45C'), ('GMGDevice', 3, 63, 'English', 'MobileReaderGate'),
  ('GMGDevice', 12, 1, 'English', 'Paper'), ('GMGDevice', 12, 2, 'English', 'KeyCardStack'), ('GMGDevice', 12, 3, 'English', 'FrontKeyCard'),
  ('GMGDevice', 12, 5, 'English', 'FrontPaper'), ('GMGDevice', 12, 6, 'English', 'PaperBack'), ('GMGDevice', 12, 8, 'English', 'OnitContactLess'),
  ('GMGDevice', 12, 9, 'English', 'KeyCardStack1'), ('GMGDevice', 12, 10, 'English', 'KeyCardStack2'), ('GMGDevice', 12, 11, 'English', 'KeycardStack3'),
  ('GMGDevice', 12, 12, 'English', 'PaperStack1'), ('GMGDevice', 12, 13, 'English', 'PaperStack2'), ('GMGDevice', 12, 14, 'English', 'KeyCardStack1_3'),
  ('GMGDevice', 12, 15, 'English', 'PaperStack1_2'), ('GMGDevice', 12, 16, 'English', 'KeyCardStack1_2_3'), ('GMGDevice', 12, 18, 'English', 'PaperStack1_3'),
  ('GMGDevice', 12, 19, 'English', 'PaperStack2_3'), ('GMGDevice', 12, 20, 'English', 'KeyCardStack1_2'), ('GMGDevice', 12, 21, 'English', 'Paper1'),
  ('GMGDevice', 12, 22, 'English', 'Paper2'), ('GMGDevice', 12, 23, 'English', 'KeyTicketFanfold1'), ('GMGDevice', 12, 24, 'English', 'Disk'),
  ('GMGDevice', 12, 75, 'English', 'PaperStack3'), ('GMGDevice', 12, 76, 'English', 'KeyCardStack2_3'), ('GMGDevice', 12, 77, 'English', 'PaperStack1_2_3'),
  ('GMGUIDevice', 1, 5, 'English', 'Printers'), ('GMGUIDevice', 1, 6, 'English', 'Readers'), ('GMGUIDevice', 1, 13, 'English', 'Other'),
  ('GMGUIDevice', 1, 16, 'English', 'Display'), ('GMGUIDevice', 1, 2, 'English', 'Options'), ('GMGUIDevice', 1, 4, 'English', 'Exit'),
  ('GMGUIDevice', 1, 9, 'English', 'Cascade'), ('GMGUIDevice', 1, 10, 'English', 'Close all windows'), ('GMGUIDevice', 1, 12, 'English', 'About'),
  ('GMGUIDevice', 1, 14, 'English', 'Camera'), ('GMGUIDevice', 1, 15, 'English', 'Payment terminal'), ('GMGUIDevice', 1, 17, 'English', 'Help contents'),
  ('GMGUIDevice', 1, 18, 'English', 'Windows printers'), ('GMGUIDevice', 1, 19, 'English', 'Touch screen'), ('GMGUIDevice', 1, 20, 'English', 'Cash drawer'),
  ('GMGUIDevice', 1, 21, 'English', 'Fiscal device'),
  ('GMGUIDevice', 3, 0, 'English', 'Printers'), ('GMGUIDevice', 3, 1, 'English', 'Number'), ('GMGUIDevice', 3, 2, 'English', 'Type'),
  ('GMGUIDevice', 3, 3, 'English', 'Label'), ('GMGUIDevice', 3, 4, 'English', 'Local'),
  ('GMGUIDevice', 5, 1, 'English', 'New printer'), ('GMGUIDevice', 5, 2, 'English', 'Type'),
  ('GMGUIDevice', 6, 0, 'English', 'Printer'), ('GMGUIDevice', 6, 1, 'English', 'Configure and test'), ('GMGUIDevice', 6, 2, 'English', 'Word length'),
  ('GMGUIDevice', 6, 3, 'English', 'Stop bits'), ('GMGUIDevice', 6, 4, 'English', 'Identification'), ('GMGUIDevice', 6, 6, 'English', 'Local'),
  ('GMGUIDevice', 6, 7, 'English', 'Type'), ('GMGUIDevice', 6, 8, 'English', 'Communication'), ('GMGUIDevice', 6, 9, 'English', 'Settings'),
  ('GMGUIDevice', 6, 10, 'English', 'Connection'), ('GMGUIDevice', 6, 11, 'English', 'Speed'), ('GMGUIDevice', 6, 12, 'English', 'Parity'),
  ('GMGUIDevice', 6, 13, 'English', 'None'), ('GMGUIDevice', 6, 14, 'English', 'Even'), ('GMGUIDevice', 6, 15, 'English', 'Odd'),
  ('GMGUIDevice', 6, 16, 'English', 'Offset X'), ('GMGUIDevice', 6, 17, 'English', 'Offset Y'), ('GMGUIDevice', 6, 18, 'English', 'Cut'),
  ('GMGUIDevice', 6, 20, 'English', 'Error initializing the printer: '), ('GMGUIDevice', 6, 21, 'English', 'Parallel port'),
  ('GMGUIDevice', 6, 22, 'English', 'Serial port'), ('GMGUIDevice', 6, 23, 'English', 'Without cut'), ('GMGUIDevice', 6, 24, 'English', 'Group cut'),
  ('GMGUIDevice', 6, 25, 'English', 'All cut'), ('GMGUIDevice', 6, 26, 'English', 'Serial'), ('GMGUIDevice', 6, 27, 'English', 'Parallel'),
  ('GMGUIDevice', 6, 28, 'English', 'Paper'), ('GMGUIDevice', 6, 29, 'English', 'Paper source'), ('GMGUIDevice', 6, 30, 'English', 'Paper'),
  ('GMGUIDevice', 6, 34, 'English', 'Printer type unknown: '), ('GMGUIDevice', 6, 35, 'English', 'Windows printer'),
  ('GMGUIDevice', 6, 36, 'English', 'Disk'), ('GMGUIDevice', 6, 37, 'English', 'Keyboard'), ('GMGUIDevice', 6, 38, 'English', 'USB'),
  ('GMGUIDevice', 6, 39, 'English', 'Auto-select the USB device'), ('GMGUIDevice', 6, 40, 'English', 'USB manual selection'),
  ('GMGUIDevice', 6, 41, 'English', 'URL'),
  ('GMGUIDevice', 19, 0, 'English', 'Customer display'), ('GMGUIDevice', 19, 1, 'English', 'Display'), ('GMGUIDevice', 19, 2, 'English', 'Type'),
  ('GMGUIDevice', 19, 3, 'English', 'Port'), ('GMGUIDevice', 19, 4, 'English', 'End of transaction message');
-- A login refused by the cash desk's and the configurator's login services (GMGCashDeskService and
-- GMGInventoryService domain 8, their GLoginService's LocalizationEnum), named after their members.
INSERT INTO Message VALUES ('GMGCashDeskService', 8, 0, 'English', 'The company is not valid.'),
  ('GMGCashDeskService', 8, 1, 'English', 'The user is not valid.'),
  ('GMGInventoryService', 8, 0, 'English', 'The company is not valid.'), ('GMGInventoryService', 8, 1, 'English', 'The user is not valid.');
-- The headings of a printed invoice (domain 8 of GMGInvoicing: GInvoice.Edition's formulas, 11 also
-- names the window and the mailed file) and the reservation invoice's line (domain 0 of GMGICReservation).
INSERT INTO Message VALUES ('GMGInvoicing', 8, 0, 'English', 'Voucher'), ('GMGInvoicing', 8, 1, 'English', 'Date'),
  ('GMGInvoicing', 8, 2, 'English', 'Reference'), ('GMGInvoicing', 8, 3, 'English', 'Description'),
  ('GMGInvoicing', 8, 4, 'English', 'Quantity'), ('GMGInvoicing', 8, 5, 'English', 'Unit price incl. tax'),
  ('GMGInvoicing', 8, 6, 'English', 'Tax %'), ('GMGInvoicing', 8, 7, 'English', 'Amount incl. tax'),
  ('GMGInvoicing', 8, 8, 'English', 'Date'), ('GMGInvoicing', 8, 9, 'English', 'Customer'),
  ('GMGInvoicing', 8, 10, 'English', 'Page'), ('GMGInvoicing', 8, 11, 'English', 'Invoice'),
  ('GMGInvoicing', 8, 12, 'English', 'Total excl. tax'), ('GMGInvoicing', 8, 13, 'English', 'Tax'),
  ('GMGInvoicing', 8, 14, 'English', 'Total incl. tax'), ('GMGInvoicing', 8, 17, 'English', 'Amount due'),
  ('GMGInvoicing', 8, 18, 'English', 'Period'), ('GMGInvoicing', 8, 19, 'English', 'up to'),
  ('GMGInvoicing', 8, 20, 'English', 'Tax'), ('GMGInvoicing', 8, 21, 'English', 'Tax amount'),
  ('GMGInvoicing', 8, 22, 'English', 'Amount excl. tax'), ('GMGInvoicing', 8, 28, 'English', 'Your reference'),
  ('GMGInvoicing', 8, 50, 'English', 'excl. tax'), ('GMGInvoicing', 8, 51, 'English', 'Unit price'),
  ('GMGInvoicing', 8, 52, 'English', 'Amount'), ('GMGInvoicing', 8, 53, 'English', 'Total'),
  ('GMGICReservation', 0, 0, 'English', 'Group'), ('GMGICReservation', 0, 1, 'English', 'group(s)');
-- The price editor (044 frmPrice, domain 29 of GMGUIData: its ELabel), named after its members.
INSERT INTO Message VALUES ('GMGUIData', 29, 0, 'English', 'Price'), ('GMGUIData', 29, 1, 'English', 'Price'),
  ('GMGUIData', 29, 5, 'English', 'Extra price'),
  ('GMGUIData', 29, 6, 'English', 'Price'), ('GMGUIData', 29, 8, 'English', 'Ticket'),
  ('GMGUIData', 29, 9, 'English', 'Period'), ('GMGUIData', 29, 10, 'English', 'Price group');
-- The layout editor (044 mdiPrintingFormat, domain 23 of GMGUIData): its window, tabs, labels, buttons, the
-- text, bar-code and picture grids' column headings, a new field's label and the text styles the grid shows.
INSERT INTO Message VALUES ('GMGUIData', 23, 0, 'English', 'Printing format'), ('GMGUIData', 23, 2, 'English', 'Identification'),
  ('GMGUIData', 23, 4, 'English', 'Layout codes :'), ('GMGUIData', 23, 7, 'English', '&Test'),
  ('GMGUIData', 23, 8, 'English', 'Preview'), ('GMGUIData', 23, 9, 'English', 'Characteristics'),
  ('GMGUIData', 23, 10, 'English', 'Backgrounds'), ('GMGUIData', 23, 11, 'English', 'Texts'),
  ('GMGUIData', 23, 12, 'English', 'Bar codes'), ('GMGUIData', 23, 13, 'English', 'Pictures'),
  ('GMGUIData', 23, 14, 'English', 'Label :'), ('GMGUIData', 23, 15, 'English', 'Width :'),
  ('GMGUIData', 23, 16, 'English', 'Height :'), ('GMGUIData', 23, 17, 'English', 'Printer type :'),
  ('GMGUIData', 23, 20, 'English', '&Select'), ('GMGUIData', 23, 21, 'English', 'Select &all'),
  ('GMGUIData', 23, 22, 'English', 'U&nselect all'), ('GMGUIData', 23, 23, 'English', '&Unselect'),
  ('GMGUIData', 23, 25, 'English', '&Duplicate'), ('GMGUIData', 23, 27, 'English', 'Label'),
  ('GMGUIData', 23, 28, 'English', 'X'), ('GMGUIData', 23, 29, 'English', 'Y'),
  ('GMGUIData', 23, 30, 'English', 'Information'), ('GMGUIData', 23, 31, 'English', 'Text'),
  ('GMGUIData', 23, 32, 'English', 'Format'), ('GMGUIData', 23, 33, 'English', 'Direction'),
  ('GMGUIData', 23, 34, 'English', 'Auto increment'), ('GMGUIData', 23, 35, 'English', 'Width'),
  ('GMGUIData', 23, 36, 'English', 'Height'), ('GMGUIData', 23, 37, 'English', 'Case'),
  ('GMGUIData', 23, 38, 'English', 'First character'), ('GMGUIData', 23, 39, 'English', 'Characters'),
  ('GMGUIData', 23, 40, 'English', 'Style'), ('GMGUIData', 23, 41, 'English', 'Font'),
  ('GMGUIData', 23, 42, 'English', 'Background'), ('GMGUIData', 23, 43, 'English', 'Text color'),
  ('GMGUIData', 23, 44, 'English', 'Text'), ('GMGUIData', 23, 45, 'English', 'underline'),
  ('GMGUIData', 23, 46, 'English', 'italic'), ('GMGUIData', 23, 47, 'English', 'double height'),
  ('GMGUIData', 23, 48, 'English', 'bold'), ('GMGUIData', 23, 49, 'English', 'double width'),
  ('GMGUIData', 23, 50, 'English', 'Editable'), ('GMGUIData', 23, 51, 'English', 'Page background :'),
  ('GMGUIData', 23, 52, 'English', 'Layout''s page background :'), ('GMGUIData', 23, 54, 'English', '&Insert'),
  ('GMGUIData', 23, 55, 'English', 'Ticket information'), ('GMGUIData', 23, 122, 'English', 'Zoom X'),
  ('GMGUIData', 23, 123, 'English', 'Zoom Y'), ('GMGUIData', 23, 124, 'English', 'File'),
  ('GMGUIData', 23, 125, 'English', 'Format'), ('GMGUIData', 23, 126, 'English', 'Rotation'),
  ('GMGUIData', 23, 127, 'English', 'Picture'), ('GMGUIData', 23, 129, 'English', '&Duplicate'),
  ('GMGUIData', 23, 132, 'English', 'Bar code'), ('GMGUIData', 23, 137, 'English', 'Undefined support'),
  ('GMGUIData', 23, 138, 'English', 'Support :'), ('GMGUIData', 23, 139, 'English', 'OPOS usage :');
-- The ticket editor (044 mdiTicket, domain 5 of GMGUIData: GDeclaration's EGTicket): its titles, tabs, labels,
-- the grids' column headings and the undefined support.
INSERT INTO Message VALUES ('GMGUIData', 5, 17, 'English', 'Characteristics'), ('GMGUIData', 5, 18, 'English', 'Sale printing'),
  ('GMGUIData', 5, 19, 'English', 'Linked tickets'), ('GMGUIData', 5, 20, 'English', 'More information'),
  ('GMGUIData', 5, 70, 'English', 'Undefined support'), ('GMGUIData', 5, 71, 'English', 'Cancellation printing'),
  ('GMGUIData', 5, 85, 'English', 'Access control'), ('GMGUIData', 5, 106, 'English', 'Ticket'),
  ('GMGUIData', 5, 107, 'English', 'Link type'), ('GMGUIData', 5, 108, 'English', 'Not printed'),
  ('GMGUIData', 5, 109, 'English', 'Free'), ('GMGUIData', 5, 110, 'English', 'Quantity deducted'),
  ('GMGUIData', 5, 111, 'English', 'Quantity'), ('GMGUIData', 5, 112, 'English', 'More information'),
  ('GMGUIData', 5, 113, 'English', 'Min. usage'), ('GMGUIData', 5, 114, 'English', 'Information'),
  ('GMGUIData', 5, 115, 'English', 'Link type'), ('GMGUIData', 5, 116, 'English', 'Once per ticket'),
  ('GMGUIData', 5, 117, 'English', 'Optional'), ('GMGUIData', 5, 118, 'English', 'Blocking'),
  ('GMGUIData', 5, 119, 'English', 'Extended code'), ('GMGUIData', 5, 120, 'English', 'Free deducted'),
  ('GMGUIData', 5, 121, 'English', 'Not printed'), ('GMGUIData', 5, 122, 'English', 'Printed on the ticket'),
  ('GMGUIData', 5, 123, 'English', 'Support'), ('GMGUIData', 5, 124, 'English', 'Printer type'),
  ('GMGUIData', 5, 125, 'English', 'Printing format'), ('GMGUIData', 5, 126, 'English', 'Label'),
  ('GMGUIData', 5, 127, 'English', 'Ticket'), ('GMGUIData', 5, 128, 'English', 'Min. usage :'),
  ('GMGUIData', 5, 129, 'English', 'Ticket in a price group'), ('GMGUIData', 5, 130, 'English', 'Price group :'),
  ('GMGUIData', 5, 131, 'English', '&Printable'), ('GMGUIData', 5, 132, 'English', 'Pricing'),
  ('GMGUIData', 5, 133, 'English', 'Subject to &discount'), ('GMGUIData', 5, 134, 'English', 'De&fault pricing'),
  ('GMGUIData', 5, 135, 'English', 'Used for stock'), ('GMGUIData', 5, 136, 'English', 'Price mode'),
  ('GMGUIData', 5, 137, 'English', 'Automatic price'), ('GMGUIData', 5, 138, 'English', 'Manual usage'),
  ('GMGUIData', 5, 139, 'English', 'Manual price'), ('GMGUIData', 5, 140, 'English', 'P&rorata pricing'),
  ('GMGUIData', 5, 141, 'English', 'Sale authorization'), ('GMGUIData', 5, 142, 'English', '&Valid'),
  ('GMGUIData', 5, 143, 'English', 'Sale for tomorrow allowed'), ('GMGUIData', 5, 144, 'English', 'D&uplicate'),
  ('GMGUIData', 5, 145, 'English', 'Re&cyclable'), ('GMGUIData', 5, 146, 'English', 'C&alendar :'),
  ('GMGUIData', 5, 147, 'English', 'End of validity'), ('GMGUIData', 5, 148, 'English', 'Usage &not counted'),
  ('GMGUIData', 5, 149, 'English', 'End of &season'), ('GMGUIData', 5, 150, 'English', 'Ticket''s more information :'),
  ('GMGUIData', 5, 151, 'English', 'More information :'), ('GMGUIData', 5, 152, 'English', 'Linked tickets :'),
  ('GMGUIData', 5, 153, 'English', 'Tickets :'), ('GMGUIData', 5, 154, 'English', 'Ticket''s printing f&ormats :'),
  ('GMGUIData', 5, 155, 'English', 'Printing for&mats :'),
  ('GMGUIData', 5, 156, 'English', 'Ticket''s printing f&ormats :'),
  ('GMGUIData', 5, 157, 'English', 'Printing for&mats :'), ('GMGUIData', 5, 158, 'English', 'Max. usage :'),
  ('GMGUIData', 5, 159, 'English', 'Identification'), ('GMGUIData', 5, 160, 'English', 'Ticket codes :'),
  ('GMGUIData', 5, 161, 'English', 'Code :'), ('GMGUIData', 5, 162, 'English', 'Applicable &tax :'),
  ('GMGUIData', 5, 163, 'English', 'Sale validity rule :'), ('GMGUIData', 5, 166, 'English', 'Supports :'),
  ('GMGUIData', 5, 167, 'English', 'Ticket''s supports :'), ('GMGUIData', 5, 168, 'English', 'Ticket :'),
  ('GMGUIData', 5, 169, 'English', 'Buy-back'), ('GMGUIData', 5, 170, 'English', 'Reloading'),
  ('GMGUIData', 5, 171, 'English', 'Ticket group :'),
  ('GMGUIData', 5, 172, 'English', 'Access control permission type'),
  ('GMGUIData', 5, 173, 'English', 'Deposit required'), ('GMGUIData', 5, 174, 'English', 'Deposit required'),
  ('GMGUIData', 5, 175, 'English', 'Permission type :'), ('GMGUIData', 5, 176, 'English', 'Number of units :'),
  ('GMGUIData', 5, 177, 'English', 'Pay-later contract over :'),
  ('GMGUIData', 5, 178, 'English', 'Pay-later contract refund :'),
  ('GMGUIData', 5, 179, 'English', 'Duplicate printing format :'), ('GMGUIData', 5, 180, 'English', 'Duration :'),
  ('GMGUIData', 5, 181, 'English', 'Calculation :'), ('GMGUIData', 5, 182, 'English', 'Deposit allowed'),
  ('GMGUIData', 5, 183, 'English', 'Customer required'),
  ('GMGUIData', 5, 184, 'English', 'Linked tickets cancelable alone');
-- The column headings of the cash desk's catalogue list (GMGData 5: GMTicket's ticket view).
INSERT INTO Message VALUES ('GMGData', 5, 21, 'English', 'Name'), ('GMGData', 5, 22, 'English', 'Code'),
  ('GMGData', 5, 23, 'English', 'Usage'), ('GMGData', 5, 24, 'English', 'Product category'),
  ('GMGData', 5, 25, 'English', 'Customer category'), ('GMGData', 5, 26, 'English', 'Validity category'),
  ('GMGData', 5, 27, 'English', 'Company');
-- The cash desk's issuing warnings (GMGCashDeskService 11: GIssuingService's LocalizationEnum).
INSERT INTO Message VALUES ('GMGCashDeskService', 11, 0, 'English', 'No printer is installed.'),
  ('GMGCashDeskService', 11, 1, 'English', 'No receipt printing format is linked to the printer''s type (GuiData''s receipt window).'),
  ('GMGCashDeskService', 11, 2, 'English', 'The ticket is not printed: no printing format is linked to it for this printer (GuiData''s ticket editor, print tab).');
-- The cash desk's refusals to close a sale (GMGCashDeskService 9: GTransactionService's LocalizationEnum).
INSERT INTO Message VALUES ('GMGCashDeskService', 9, 0, 'English', 'The sale has no line.'),
  ('GMGCashDeskService', 9, 1, 'English', 'The payments are short of the amount due.'), ('GMGCashDeskService', 9, 2, 'English', 'The shift is not open.');
-- The labels that a catalogue import (034 GImporter) gives the rows it makes, which GuiData then lists: GMGDTAImport 1
-- (EntitiesBase.MsgNr) the sale profile and the company's product groups, 4.14 the catalogue's print layout.
INSERT INTO Message VALUES ('GMGDTAImport', 1, 3, 'English', 'Default sale profile'), ('GMGDTAImport', 1, 6, 'English', 'Main products'),
  ('GMGDTAImport', 1, 8, 'English', 'Merchandise'), ('GMGDTAImport', 1, 9, 'English', 'Controlled products'),
  ('GMGDTAImport', 1, 10, 'English', 'Paper tickets'), ('GMGDTAImport', 1, 11, 'English', 'Packages'),
  ('GMGDTAImport', 4, 14, 'English', 'Default print layout');
-- The confirmations of GUI.GMessageBox, which every program shows (GMGUI 0, its ELabel: the question
-- to delete, the not-implemented notice, the question to quit, the question to close without saving,
-- and the boxes' titles); GuiDevice's menus Configuration, Supports and Window (GMGUIDevice 1,
-- frmDevice's ELabel) and its login's labels (GMGUIDevice 2, frmConnect's ELabel).
INSERT INTO Message VALUES ('GMGUI', 0, 0, 'English', 'Do you want to delete the selected item?'),
  ('GMGUI', 0, 2, 'English', 'This function is not implemented.'), ('GMGUI', 0, 3, 'English', 'Do you want to quit?'),
  ('GMGUI', 0, 4, 'English', 'Close without saving the changes?'), ('GMGUI', 0, 5, 'English', 'Confirmation'),
  ('GMGUI', 0, 6, 'English', 'Information'),
  ('GMGUIDevice', 1, 1, 'English', 'Configuration'), ('GMGUIDevice', 1, 7, 'English', 'Supports'),
  ('GMGUIDevice', 1, 8, 'English', 'Window'),
  ('GMGUIDevice', 2, 1, 'English', 'Password'), ('GMGUIDevice', 2, 2, 'English', 'User'), ('GMGUIDevice', 2, 3, 'English', 'Company');
-- The kinds of a support type that GuiData's support type window offers (GMGDevice 26: GDevice's
-- MediaKindEnum) and the permission types of its ticket editor for a company under HS2 control
-- (GMGUIData 103: GData's ETicketPermissionType, in its order), named after their members.
INSERT INTO Message VALUES ('GMGDevice', 26, 0, 'English', 'Paper'), ('GMGDevice', 26, 1, 'English', 'Key ticket'),
  ('GMGDevice', 26, 2, 'English', 'Key card'), ('GMGDevice', 26, 3, 'English', 'Swatch gloves'), ('GMGDevice', 26, 4, 'English', 'Badge'),
  ('GMGDevice', 26, 5, 'English', 'Barcode'), ('GMGDevice', 26, 6, 'English', 'Contactless'), ('GMGDevice', 26, 7, 'English', 'Free card'),
  ('GMGDevice', 26, 8, 'English', 'Magnetic'), ('GMGDevice', 26, 9, 'English', 'Thermo'), ('GMGDevice', 26, 10, 'English', 'RF'),
  ('GMGDevice', 26, 11, 'English', 'Smart card'),
  ('GMGUIData', 103, 0, 'English', 'None'), ('GMGUIData', 103, 1, 'English', 'Days'), ('GMGUIData', 103, 2, 'English', 'Days not in a row'),
  ('GMGUIData', 103, 3, 'English', 'Points'), ('GMGUIData', 103, 4, 'English', 'Hours'), ('GMGUIData', 103, 5, 'English', 'Stored value with handling fee');
-- The validity calculation modes of GuiData's ticket editor (GMGUIData 5, 186-189: EGTicketCalculMode, in
-- cmbCalculMode's order, which is GData's EValidityDateMode: none, by the ticket's unit, from the duration
-- typed, a fixed date).
INSERT INTO Message VALUES ('GMGUIData', 5, 186, 'English', 'No calculation'), ('GMGUIData', 5, 187, 'English', 'By the unit'),
  ('GMGUIData', 5, 188, 'English', 'From the duration'), ('GMGUIData', 5, 189, 'English', 'Fixed date');
-- The credit an HS2 permission shows when its card is read (GMGACHSH2 1: GPermissionHSH2's ELabel).
INSERT INTO Message VALUES ('GMGACHSH2', 1, 1, 'English', 'Remaining time credit'), ('GMGACHSH2', 1, 2, 'English', 'Remaining days'),
  ('GMGACHSH2', 1, 3, 'English', 'Remaining points');
-- The error window of the GUI library (014 frmError, GMGUI domain 5: its ELabels), which every program
-- shows for a refusal: its title, buttons, labels and details frame, named after its members.
INSERT INTO Message VALUES ('GMGUI', 5, 0, 'English', 'Error'), ('GMGUI', 5, 1, 'English', 'OK'),
  ('GMGUI', 5, 2, 'English', 'Details >>'), ('GMGUI', 5, 3, 'English', '<< Details'),
  ('GMGUI', 5, 4, 'English', 'Class:'), ('GMGUI', 5, 5, 'English', 'Method:'), ('GMGUI', 5, 6, 'English', 'Details'),
  ('GMGUI', 5, 7, 'English', 'Information:'), ('GMGUI', 5, 8, 'English', 'Error number:'), ('GMGUI', 5, 9, 'English', 'View log');
-- The status of a print request (GMGDevice 0: GDevice's ERequestStatus, read by GRequest.GetStatus), which the
-- cash desk shows when a ticket is not issued (a key-card coding that failed), named after their members.
INSERT INTO Message VALUES ('GMGDevice', 0, 0, 'English', 'No status'), ('GMGDevice', 0, 1, 'English', 'Waiting'),
  ('GMGDevice', 0, 2, 'English', 'Continuous'), ('GMGDevice', 0, 3, 'English', 'Used'),
  ('GMGDevice', 0, 4, 'English', 'The sale is cancelled.'), ('GMGDevice', 0, 5, 'English', 'The sale is to be tried again.'),
  ('GMGDevice', 0, 6, 'English', 'Done'), ('GMGDevice', 0, 7, 'English', 'Coded at the access control'),
  ('GMGDevice', 0, 8, 'English', 'The ticket already exists at the access control.'),
  ('GMGDevice', 0, 9, 'English', 'The coding at the access control failed.'),
  ('GMGDevice', 0, 10, 'English', 'The ticket was not found at the access control.'),
  ('GMGDevice', 0, 11, 'English', 'The cancellation at the access control failed.'),
  ('GMGDevice', 0, 12, 'English', 'The end of validity was not found at the access control.'),
  ('GMGDevice', 0, 13, 'English', 'Wrong key card.'), ('GMGDevice', 0, 14, 'English', 'The printer was not found.'),
  ('GMGDevice', 0, 15, 'English', 'The key card is bad or missing.'), ('GMGDevice', 0, 16, 'English', 'Cancelled by the user.'),
  ('GMGDevice', 0, 17, 'English', 'Processing'), ('GMGDevice', 0, 18, 'English', 'Printing'),
  ('GMGDevice', 0, 19, 'English', 'The ticket is cancelled.'), ('GMGDevice', 0, 20, 'English', 'Component error.'),
  ('GMGDevice', 0, 21, 'English', 'Data carrier error.'),
  ('GMGDevice', 0, 22, 'English', 'The code check failed: the key card is too far from the antenna.'),
  ('GMGDevice', 0, 23, 'English', 'The key card can''t be read.'),
  ('GMGDevice', 0, 24, 'English', 'A single-use card can''t be written again.'),
  ('GMGDevice', 0, 25, 'English', 'Not enough manager authorization.'),
  ('GMGDevice', 0, 26, 'English', 'A single-use money card can''t be printed.'),
  ('GMGDevice', 0, 27, 'English', 'The stored-value card is already created.'),
  ('GMGDevice', 0, 28, 'English', 'The data transfer to the device failed.'),
  ('GMGDevice', 0, 29, 'English', 'Tickets assigned'), ('GMGDevice', 0, 30, 'English', 'Serial number assigned'),
  ('GMGDevice', 0, 31, 'English', 'Serial number to read assigned'),
  ('GMGDevice', 0, 32, 'English', 'Bad card position.'), ('GMGDevice', 0, 33, 'English', 'Locked for printing'),
  ('GMGDevice', 0, 34, 'English', 'The stored-value card is nearly empty.'), ('GMGDevice', 0, 35, 'English', 'Serial number read'),
  ('GMGDevice', 0, 36, 'English', 'The single-use card is not compatible.'), ('GMGDevice', 0, 37, 'English', 'Unlocked for printing'),
  ('GMGDevice', 0, 38, 'English', 'The card is inserted the wrong way.'), ('GMGDevice', 0, 39, 'English', 'Bad spooler head.'),
  ('GMGDevice', 0, 40, 'English', 'Key detector fault.'), ('GMGDevice', 0, 41, 'English', 'Bad key detector port.'),
  ('GMGDevice', 0, 42, 'English', 'Bad port.'), ('GMGDevice', 0, 43, 'English', 'Contactless OK'),
  ('GMGDevice', 0, 44, 'English', 'The device is open.'), ('GMGDevice', 0, 45, 'English', 'The key card could not be coded.'),
  ('GMGDevice', 0, 46, 'English', 'A key-card printer is needed.'), ('GMGDevice', 0, 47, 'English', 'End of the ribbon.'),
  ('GMGDevice', 0, 48, 'English', 'The supply is empty.'), ('GMGDevice', 0, 49, 'English', 'Writing'),
  ('GMGDevice', 0, 50, 'English', 'Failed.'), ('GMGDevice', 0, 51, 'English', 'Failed, possibly printed.'),
  ('GMGDevice', 0, 52, 'English', 'Fatal device error.'), ('GMGDevice', 0, 53, 'English', 'Communication error with the device.'),
  ('GMGDevice', 0, 54, 'English', 'Device failure.'), ('GMGDevice', 0, 55, 'English', 'The device has no data.'),
  ('GMGDevice', 0, 56, 'English', 'The device does not answer in time.'), ('GMGDevice', 0, 57, 'English', 'Device error.'),
  ('GMGDevice', 0, 58, 'English', 'Communication driver error.'), ('GMGDevice', 0, 59, 'English', 'Invalid command.'),
  ('GMGDevice', 0, 60, 'English', 'Invalid support card.'), ('GMGDevice', 0, 61, 'English', 'Move the card to the card reader.'),
  ('GMGDevice', 0, 62, 'English', 'No connection to the device.'), ('GMGDevice', 0, 63, 'English', 'No device.'),
  ('GMGDevice', 0, 64, 'English', 'Printer failure.'), ('GMGDevice', 0, 65, 'English', 'Reader failure.'),
  ('GMGDevice', 0, 66, 'English', 'The device is shut down.'), ('GMGDevice', 0, 67, 'English', 'Waiting for the first status'),
  ('GMGDevice', 0, 68, 'English', 'Wrong parameter.'), ('GMGDevice', 0, 69, 'English', 'Unknown firmware version.'),
  ('GMGDevice', 0, 70, 'English', 'Access control device error.'),
  ('GMGDevice', 0, 71, 'English', 'The access control device could not read the bar code.'),
  ('GMGDevice', 0, 73, 'English', 'Invalid answer.'), ('GMGDevice', 0, 74, 'English', 'Not connected to the key detector.'),
  ('GMGDevice', 0, 75, 'English', 'The ticket can''t be sold.'), ('GMGDevice', 0, 76, 'English', 'Offline.'),
  ('GMGDevice', 0, 77, 'English', 'Corrupted parameters.'), ('GMGDevice', 0, 78, 'English', 'The printer does not answer.'),
  ('GMGDevice', 0, 79, 'English', 'The printer is overheated.'), ('GMGDevice', 0, 80, 'English', 'Request error.'),
  ('GMGDevice', 0, 81, 'English', 'Not connected (TCP).'), ('GMGDevice', 0, 82, 'English', 'Undefined'),
  ('GMGDevice', 0, 83, 'English', 'Unknown company code.');
-- GuiData's cash desk editor (044 mdiCashDesk, GMGUIData 79: its ELabel; 34 and 35 its refusal of a second
-- central cash desk), the languages of its automat tab (GMGData 67: GData's EListLanguage) and its display modes
-- (GMGUIData 231: EAutomatDisplayMode), the cash-desk list (78: frmCashDeskList's ELabel), the cash-desk model
-- list (80), new-model dialog (82) and editor (81: MDICashDeskModel's ELabel), the support editor (9: mdiSupport's ELabel) and support
-- list (7: frmSupportList's ELabel), Create from of the lists that frmDataList shows (its domain's 1: groups 24, layouts
-- 22, tickets 4, product types 8, price groups 12, lists of values 30, calendars 35, pictures 173, profiles 243) and the
-- printer types' first entry (GMGDevice 3.0: EPTNone), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 79, 1, 'English', 'Identification'), ('GMGUIData', 79, 2, 'English', 'Code'),
  ('GMGUIData', 79, 3, 'English', 'Lock key'), ('GMGUIData', 79, 4, 'English', 'Cash desk type'),
  ('GMGUIData', 79, 5, 'English', 'Geographic model'), ('GMGUIData', 79, 6, 'English', 'Sale'),
  ('GMGUIData', 79, 7, 'English', 'Orders'), ('GMGUIData', 79, 8, 'English', 'Transmission'),
  ('GMGUIData', 79, 9, 'English', 'General data from'), ('GMGUIData', 79, 10, 'English', 'Accounting data to'),
  ('GMGUIData', 79, 11, 'English', 'Partial accounting and invoicing to'), ('GMGUIData', 79, 12, 'English', 'Vending machine'),
  ('GMGUIData', 79, 13, 'English', 'General'), ('GMGUIData', 79, 14, 'English', 'Vending machine'),
  ('GMGUIData', 79, 15, 'English', 'Sale profiles'), ('GMGUIData', 79, 16, 'English', 'Site profile'),
  ('GMGUIData', 79, 17, 'English', 'Network path'), ('GMGUIData', 79, 18, 'English', 'Keep the permission data'),
  ('GMGUIData', 79, 19, 'English', 'Receive the inventory automatically'), ('GMGUIData', 79, 20, 'English', 'Send the shift automatically'),
  ('GMGUIData', 79, 21, 'English', 'Use FTP'), ('GMGUIData', 79, 22, 'English', 'Languages'),
  ('GMGUIData', 79, 34, 'English', 'The company already has a central cash desk.'), ('GMGUIData', 79, 35, 'English', 'Central cash desk'),
  ('GMGData', 67, 0, 'English', 'French'), ('GMGData', 67, 1, 'English', 'Spanish'), ('GMGData', 67, 2, 'English', 'English'),
  ('GMGData', 67, 3, 'English', 'German'), ('GMGData', 67, 4, 'English', 'Italian'), ('GMGData', 67, 5, 'English', 'Dutch'),
  ('GMGData', 67, 6, 'English', 'Portuguese'), ('GMGData', 67, 7, 'English', 'Danish'),
  ('GMGUIData', 231, 0, 'English', 'Single screen'), ('GMGUIData', 231, 1, 'English', 'Three screens'),
  ('GMGUIData', 231, 2, 'English', 'Four screens'),
  ('GMGUIData', 78, 0, 'English', 'Code'), ('GMGUIData', 78, 1, 'English', 'Label'), ('GMGUIData', 78, 3, 'English', 'cash desk(s)'),
  ('GMGUIData', 78, 4, 'English', 'Type'), ('GMGUIData', 78, 5, 'English', 'Type'), ('GMGUIData', 78, 9, 'English', 'Filter'),
  ('GMGUIData', 78, 10, 'English', 'Cash desk'),
  ('GMGUIData', 78, 11, 'English', 'The company has no central cash desk: make one (type 0-CEN, with the lock key) before closing the list.'),
  ('GMGUIData', 80, 0, 'English', 'Code'), ('GMGUIData', 80, 1, 'English', 'Label'), ('GMGUIData', 80, 3, 'English', 'cash desk model(s)'),
  ('GMGUIData', 80, 10, 'English', 'Filter'), ('GMGUIData', 80, 11, 'English', 'Cash desk model'),
  ('GMGUIData', 81, 4, 'English', 'Identification'), ('GMGUIData', 81, 5, 'English', 'Code'),
  ('GMGUIData', 81, 7, 'English', 'Characteristics'), ('GMGUIData', 81, 9, 'English', 'Restrictions'),
  ('GMGUIData', 81, 10, 'English', 'Account'), ('GMGUIData', 81, 11, 'English', 'Calendar'),
  ('GMGUIData', 81, 12, 'English', 'Valid'), ('GMGUIData', 81, 13, 'English', 'Sale authorization'),
  ('GMGUIData', 81, 18, 'English', 'Price groups of the model'), ('GMGUIData', 81, 19, 'English', 'Price groups'),
  ('GMGUIData', 81, 22, 'English', 'Groups of the model'), ('GMGUIData', 81, 23, 'English', 'Groups'),
  ('GMGUIData', 81, 26, 'English', 'Companies'), ('GMGUIData', 81, 27, 'English', 'Password'),
  ('GMGUIData', 81, 28, 'English', 'Contract customers'), ('GMGUIData', 81, 29, 'English', 'Contract customers of the model'),
  ('GMGUIData', 81, 32, 'English', 'No contract customer'), ('GMGUIData', 81, 33, 'English', '&Configure'),
  ('GMGUIData', 81, 34, 'English', 'Paper stock'), ('GMGUIData', 81, 36, 'English', 'Geographic'),
  ('GMGUIData', 81, 40, 'English', 'Paper'), ('GMGUIData', 81, 41, 'English', 'Stock date'),
  ('GMGUIData', 81, 42, 'English', 'Start number'), ('GMGUIData', 81, 43, 'English', 'End number'),
  ('GMGUIData', 81, 44, 'English', 'Quantity'),
  ('GMGUIData', 81, 45, 'English', 'The stock needs its start number and its end number or quantity'),
  ('GMGUIData', 81, 46, 'English', 'The stock is more than the paper allows'),
  ('GMGUIData', 81, 47, 'English', 'The numbers overlap a stock of this paper'),
  ('GMGUIData', 81, 48, 'English', 'Lock the contract customer'),
  ('GMGUIData', 9, 3, 'English', 'Identification'), ('GMGUIData', 9, 13, 'English', 'Ticket'),
  ('GMGUIData', 9, 14, 'English', '&Duplicate'), ('GMGUIData', 9, 15, 'English', 'Support type'),
  ('GMGUIData', 7, 1, 'English', 'support(s)'), ('GMGUIData', 7, 3, 'English', 'Label'),
  ('GMGUIData', 7, 15, 'English', 'Filter'), ('GMGUIData', 7, 16, 'English', 'Code'),
  ('GMGUIData', 82, 4, 'English', 'Identification'), ('GMGUIData', 22, 1, 'English', 'Create from'), ('GMGUIData', 24, 1, 'English', 'Create from'),
  ('GMGUIData', 4, 1, 'English', 'Create from'), ('GMGUIData', 8, 1, 'English', 'Create from'), ('GMGUIData', 12, 1, 'English', 'Create from'),
  ('GMGUIData', 30, 1, 'English', 'Create from'), ('GMGUIData', 35, 1, 'English', 'Create from'), ('GMGUIData', 173, 1, 'English', 'Create from'),
  ('GMGUIData', 243, 1, 'English', 'Create from'),
  ('GMGDevice', 3, 0, 'English', 'None');
-- GuiDevice's other windows (GMGUIDevice, EUIDeviceDomain): 4 the supports window (frmSupportList's ELabel: columns,
-- tabs and the titles of its pick lists), 12 the reader list, 16 the payment terminal, 21 the Windows printers,
-- 22 the camera, 23 the cash drawer, 24 the fiscal device; the DTA virtual printer's dialog (GMGDrvDTA 0:
-- frmConfigureAndTest's ELabel), named after their members.
INSERT INTO Message VALUES ('GMGUIDevice', 4, 2, 'English', 'Support'), ('GMGUIDevice', 4, 3, 'English', 'Printer'),
  ('GMGUIDevice', 4, 4, 'English', 'Paper source'), ('GMGUIDevice', 4, 5, 'English', 'Reader'),
  ('GMGUIDevice', 4, 6, 'English', 'Printing'), ('GMGUIDevice', 4, 7, 'English', 'Reading'),
  ('GMGUIDevice', 4, 8, 'English', 'Choose the printer'), ('GMGUIDevice', 4, 9, 'English', 'Choose the paper source'),
  ('GMGUIDevice', 4, 10, 'English', 'Cancellation'), ('GMGUIDevice', 4, 11, 'English', 'Choose the reader'),
  ('GMGUIDevice', 12, 0, 'English', 'Readers'), ('GMGUIDevice', 12, 1, 'English', 'Number'),
  ('GMGUIDevice', 12, 2, 'English', 'Type'), ('GMGUIDevice', 12, 3, 'English', 'Label'),
  ('GMGUIDevice', 12, 4, 'English', 'Local'), ('GMGUIDevice', 12, 5, 'English', 'Undefined'),
  ('GMGUIDevice', 16, 1, 'English', 'Payment terminal'), ('GMGUIDevice', 16, 2, 'English', 'Type'),
  ('GMGUIDevice', 16, 3, 'English', 'Parameters'), ('GMGUIDevice', 16, 4, 'English', '&Test'),
  ('GMGUIDevice', 16, 5, 'English', 'Amount'),
  ('GMGUIDevice', 21, 0, 'English', 'Windows printers'), ('GMGUIDevice', 21, 1, 'English', 'Default printer'),
  ('GMGUIDevice', 21, 2, 'English', 'Installed printers'),
  ('GMGUIDevice', 22, 0, 'English', 'Camera'), ('GMGUIDevice', 22, 1, 'English', 'Format'),
  ('GMGUIDevice', 22, 2, 'English', 'Source'), ('GMGUIDevice', 22, 3, 'English', 'The camera can''t be reached:'),
  ('GMGUIDevice', 23, 0, 'English', 'Cash drawer'), ('GMGUIDevice', 23, 1, 'English', 'Use a cash drawer'),
  ('GMGUIDevice', 23, 2, 'English', 'Printer'), ('GMGUIDevice', 23, 3, 'English', 'Pulse'),
  ('GMGUIDevice', 23, 4, 'English', '&Test the drawer'),
  ('GMGUIDevice', 24, 0, 'English', 'Fiscal device'), ('GMGUIDevice', 24, 1, 'English', 'Enabled'),
  ('GMGUIDevice', 24, 2, 'English', 'Communication channel'), ('GMGUIDevice', 24, 3, 'English', 'Device id'),
  ('GMGUIDevice', 24, 4, 'English', 'Service dialog'),
  ('GMGDrvDTA', 0, 0, 'English', 'DTA virtual printer'), ('GMGDrvDTA', 0, 1, 'English', 'Partner'),
  ('GMGDrvDTA', 0, 2, 'English', 'Contract'), ('GMGDrvDTA', 0, 3, 'English', 'The partner booking web service answers.'),
  ('GMGDrvDTA', 0, 4, 'English', 'The partner booking web service does not answer.'), ('GMGDrvDTA', 0, 5, 'English', '&Get status'),
  ('GMGDrvDTA', 0, 6, 'English', 'Key card more info');
-- Refusals: a cash desk not found in its company (GMGData 11.0: GMCashDesk's EFindCashDesk, the kiosk's start), a
-- currency or its exchange rate not found (GMGData 12.1: GMPayment's EFindCurrency, the sale integration's orders in
-- another currency), each followed by what it names; a cash desk refused by GuiData's cash desk editor (GMGData 29:
-- GCashDesk's Error_Renamed: a mandatory field, the company's sale or order cash desk limit); a CRM order of the anonymous partner contact or without client
-- (GMGdtaSale 1.20: ErrAnonymousCRMOrder).
INSERT INTO Message VALUES ('GMGData', 11, 0, 'English', 'Cash desk not found'),
  ('GMGData', 12, 1, 'English', 'Currency or exchange rate not found'),
  ('GMGData', 29, 0, 'English', 'The cash desk needs its company.'), ('GMGData', 29, 1, 'English', 'The cash desk needs its code.'),
  ('GMGData', 29, 2, 'English', 'The cash desk needs its label.'), ('GMGData', 29, 3, 'English', 'The cash desk needs its lock key.'),
  ('GMGData', 29, 4, 'English', 'The company has as many sale cash desks as its cash desk limit allows (company editor).'),
  ('GMGData', 29, 5, 'English', 'The company has as many order cash desks as its limit allows (company editor).'),
  ('GMGdtaSale', 1, 20, 'English', 'The order''s customer is the anonymous partner contact or unknown: the CRM order is posted without its customer');
-- GuiData's options dialog (044 frmConfig, File > Options, GMGUIData 108: its ELabel): its title, tabs, frames,
-- labels, options and check boxes, named after their members and comments.
INSERT INTO Message VALUES ('GMGUIData', 108, 0, 'English', 'Options'), ('GMGUIData', 108, 3, 'English', 'General'),
  ('GMGUIData', 108, 4, 'English', 'User interface'), ('GMGUIData', 108, 8, 'English', 'Currency'),
  ('GMGUIData', 108, 9, 'English', 'Main currency'),
  ('GMGUIData', 108, 11, 'English', 'Return to the list when an editor closes'),
  ('GMGUIData', 108, 12, 'English', 'Picture file'), ('GMGUIData', 108, 18, 'English', 'Payment types'),
  ('GMGUIData', 108, 19, 'English', 'Deferred'), ('GMGUIData', 108, 20, 'English', 'Cash'),
  ('GMGUIData', 108, 30, 'English', 'Cancellation number'), ('GMGUIData', 108, 31, 'English', 'Control number'),
  ('GMGUIData', 108, 32, 'English', 'Ticket number'), ('GMGUIData', 108, 36, 'English', 'New fonts of the coding unit'),
  ('GMGUIData', 108, 37, 'English', 'On'), ('GMGUIData', 108, 38, 'English', 'Off'),
  ('GMGUIData', 108, 39, 'English', 'Cancellation'), ('GMGUIData', 108, 41, 'English', 'Font size'),
  ('GMGUIData', 108, 42, 'English', 'Available languages'), ('GMGUIData', 108, 43, 'English', 'Selected languages'),
  ('GMGUIData', 108, 44, 'English', 'Internationalization'), ('GMGUIData', 108, 45, 'English', 'Blocking reasons'),
  ('GMGUIData', 108, 46, 'English', 'Blocking reason'), ('GMGUIData', 108, 47, 'English', 'Sale profiles with inventory'),
  ('GMGUIData', 108, 48, 'English', 'Miscellaneous'), ('GMGUIData', 108, 49, 'English', 'French fiscal rule');
-- The user list (044 frmUserList, GMGUIData 89: its ELabel; 3 follows the row count in the status bar, 5 refuses
-- to delete the user logged in, followed by its code and name) and its printed list (GMGUIData 147: EUserList,
-- title, "printed on" before the date, column headings), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 89, 1, 'English', 'Name'), ('GMGUIData', 89, 2, 'English', 'Users'),
  ('GMGUIData', 89, 3, 'English', 'user(s)'), ('GMGUIData', 89, 4, 'English', 'Profile'),
  ('GMGUIData', 89, 5, 'English', 'The user logged in can''t be deleted.'),
  ('GMGUIData', 89, 10, 'English', 'First name'), ('GMGUIData', 89, 11, 'English', 'Filter'),
  ('GMGUIData', 89, 12, 'English', 'User'),
  ('GMGUIData', 147, 0, 'English', 'User list'), ('GMGUIData', 147, 1, 'English', 'Printed on'),
  ('GMGUIData', 147, 3, 'English', 'Code'), ('GMGUIData', 147, 4, 'English', 'Name'),
  ('GMGUIData', 147, 5, 'English', 'Job'), ('GMGUIData', 147, 6, 'English', 'Valid'),
  ('GMGUIData', 147, 7, 'English', 'Calendar'), ('GMGUIData', 147, 9, 'English', 'Phone'),
  ('GMGUIData', 147, 10, 'English', 'Mobile'), ('GMGUIData', 147, 11, 'English', 'E-mail'),
  ('GMGUIData', 147, 12, 'English', 'Fax'), ('GMGUIData', 147, 13, 'English', 'Comment'),
  ('GMGUIData', 147, 14, 'English', 'Profile');
-- The new-user dialog (044 frmNewUser, GMGUIData 90: its ELabel; 1 is followed by the copied user's code) and the
-- user editor (044 mdiUser, GMGUIData 91: its ELabel; 0 is followed by the user's code), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 90, 0, 'English', 'New user'), ('GMGUIData', 90, 1, 'English', 'New user from'),
  ('GMGUIData', 90, 2, 'English', 'Profile'), ('GMGUIData', 90, 6, 'English', 'Name'),
  ('GMGUIData', 91, 0, 'English', 'User'), ('GMGUIData', 91, 1, 'English', 'Profile'),
  ('GMGUIData', 91, 6, 'English', 'Name'), ('GMGUIData', 91, 7, 'English', 'Fax'),
  ('GMGUIData', 91, 8, 'English', 'E-mail'), ('GMGUIData', 91, 9, 'English', 'First name'),
  ('GMGUIData', 91, 10, 'English', 'Job'), ('GMGUIData', 91, 11, 'English', 'Comment'),
  ('GMGUIData', 91, 14, 'English', 'Activity calendar'), ('GMGUIData', 91, 15, 'English', 'Valid'),
  ('GMGUIData', 91, 16, 'English', 'Sale authorization'), ('GMGUIData', 91, 17, 'English', 'Phone'),
  ('GMGUIData', 91, 18, 'English', 'Password'), ('GMGUIData', 91, 19, 'English', 'Mobile'),
  ('GMGUIData', 91, 20, 'English', 'Start cash'), ('GMGUIData', 91, 21, 'English', 'Amount'),
  ('GMGUIData', 91, 22, 'English', 'Amount monitoring');
-- The site profile list (044 frmSiteProfileList, GMGUIData 249: its ELabel; 1 follows the row count), the site
-- profile editor (044 mdiSiteProfile, GMGUIData 250: its ELabel) and the databases whose frames it shows (GMGData 80:
-- GData's EDatabaseDescriptor, 1 to 7), named after their members and comments.
INSERT INTO Message VALUES ('GMGUIData', 249, 0, 'English', 'Site profiles'), ('GMGUIData', 249, 1, 'English', 'site profile(s)'),
  ('GMGUIData', 249, 2, 'English', 'Site profile'),
  ('GMGUIData', 250, 0, 'English', 'Site profile'), ('GMGUIData', 250, 1, 'English', 'Shared photos'),
  ('GMGUIData', 250, 2, 'English', 'Server name'), ('GMGUIData', 250, 3, 'English', 'Photo path'),
  ('GMGUIData', 250, 4, 'English', 'Enabled'), ('GMGUIData', 250, 5, 'English', 'Shared path'),
  ('GMGData', 80, 1, 'English', 'Partner sales (GDTA)'), ('GMGData', 80, 2, 'English', 'Clients (DallaBex)'),
  ('GMGData', 80, 3, 'English', 'Rental'), ('GMGData', 80, 4, 'English', 'Stock'),
  ('GMGData', 80, 5, 'English', 'Accounting'), ('GMGData', 80, 6, 'English', 'Invoicing'),
  ('GMGData', 80, 7, 'English', 'Sale');
-- The new-profile dialog (044 frmNewProfile, GMGUIData 241: its ELabel; 1 is followed by the copied profile's code)
-- and the profile editor's title (044 mdiProfile, GMGUIData 242, followed by the profile's code).
INSERT INTO Message VALUES ('GMGUIData', 241, 0, 'English', 'New profile'), ('GMGUIData', 241, 1, 'English', 'New profile from'),
  ('GMGUIData', 242, 0, 'English', 'Profile');
-- The new-ticket dialog and its Create from box (044 frmNewTicket, GMGUIData 33: its ELabel; 1 is followed by the
-- copied ticket's code and usages), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 33, 0, 'English', 'New ticket'), ('GMGUIData', 33, 1, 'English', 'New ticket from'),
  ('GMGUIData', 33, 4, 'English', 'Product type'), ('GMGUIData', 33, 5, 'English', 'Customer type'),
  ('GMGUIData', 33, 6, 'English', 'Usage unit'), ('GMGUIData', 33, 7, 'English', 'Min. usage');
-- The product type editor (044 mdiProductType, GMGUIData 18: its ELabel; 0 is followed by the code; 8 and 9 the
-- question, and its title, whether to rebuild the labels of the type's tickets after its label changed).
INSERT INTO Message VALUES ('GMGUIData', 18, 0, 'English', 'Product type'), ('GMGUIData', 18, 1, 'English', 'New product type'),
  ('GMGUIData', 18, 3, 'English', 'Identification'), ('GMGUIData', 18, 7, 'English', 'Label'),
  ('GMGUIData', 18, 8, 'English', 'The label of the product type has changed. Rebuild the labels of its tickets?'),
  ('GMGUIData', 18, 9, 'English', 'Ticket labels');
-- The new-price-group dialog (044 frmNewPriceGroup, GMGUIData 13: its ELabel, the type of the new price group),
-- named after its members.
INSERT INTO Message VALUES ('GMGUIData', 13, 0, 'English', 'New price group'), ('GMGUIData', 13, 3, 'English', 'Type'),
  ('GMGUIData', 13, 4, 'English', 'Discount'), ('GMGUIData', 13, 5, 'English', 'Described');
-- The described price group editor (044 mdiPriceGroupDescribed, GMGUIData 14: its ELabel; 0 and 1 the grid's ticket
-- columns, 2 the title followed by the code, 3 and 4 tool tips, 18 to 20 the question, its title and the refusal of
-- Delete the prices), named after its members and comments.
INSERT INTO Message VALUES ('GMGUIData', 14, 0, 'English', 'Ticket'), ('GMGUIData', 14, 1, 'English', 'Usage'),
  ('GMGUIData', 14, 2, 'English', 'Price group'), ('GMGUIData', 14, 3, 'English', 'Calculate the prices'),
  ('GMGUIData', 14, 4, 'English', 'Search a ticket'), ('GMGUIData', 14, 5, 'English', 'Base group pricing'),
  ('GMGUIData', 14, 6, 'English', 'Extra price'), ('GMGUIData', 14, 9, 'English', 'Currency'),
  ('GMGUIData', 14, 13, 'English', 'Identification'), ('GMGUIData', 14, 14, 'English', 'Ticket group'),
  ('GMGUIData', 14, 15, 'English', 'Calendar'), ('GMGUIData', 14, 16, 'English', 'Code'),
  ('GMGUIData', 14, 17, 'English', 'Sale'),
  ('GMGUIData', 14, 18, 'English', 'Delete all the prices of this price group?'),
  ('GMGUIData', 14, 19, 'English', 'Delete the prices'),
  ('GMGUIData', 14, 20, 'English', 'The prices could not be deleted.'),
  ('GMGUIData', 14, 21, 'English', 'Delete the prices'), ('GMGUIData', 14, 22, 'English', 'Loyalty'),
  ('GMGUIData', 14, 23, 'English', 'Tab 1'), ('GMGUIData', 14, 24, 'English', 'Tab 2'),
  ('GMGUIData', 14, 25, 'English', 'Reserved for'), ('GMGUIData', 14, 26, 'English', 'Copy'),
  ('GMGUIData', 14, 27, 'English', 'Paste');
-- The new described price group dialog and its Create from box (044 frmNewPriceGroupDescribed, GMGUIData 15: its
-- ELabel; 1 is followed by the copied price group's code), named after its members.
INSERT INTO Message VALUES ('GMGUIData', 15, 0, 'English', 'New described price group'),
  ('GMGUIData', 15, 1, 'English', 'New price group from'), ('GMGUIData', 15, 4, 'English', 'Identification'),
  ('GMGUIData', 15, 6, 'English', 'Ticket group'), ('GMGUIData', 15, 7, 'English', 'Calendar');
-- The new-group dialog and its Create from box (044 frmNewGroup, GMGUIData 32: its ELabel; 1 is followed by the
-- copied group's code) and the group editor (044 mdiGroup, GMGUIData 31: its ELabel; 0 is followed by the group
-- type's label and the code), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 32, 0, 'English', 'New group'), ('GMGUIData', 32, 1, 'English', 'New group from'),
  ('GMGUIData', 32, 4, 'English', 'Identification'), ('GMGUIData', 32, 6, 'English', 'Type'),
  ('GMGUIData', 31, 0, 'English', 'Group'), ('GMGUIData', 31, 4, 'English', 'Tickets'),
  ('GMGUIData', 31, 5, 'English', 'Tickets of the group'), ('GMGUIData', 31, 8, 'English', 'Identification'),
  ('GMGUIData', 31, 9, 'English', 'Code');
-- The new list of values dialog (044 frmNewInfoList, GMGUIData 105: its ELabel; 1 is followed by the copied list's
-- code) and the list of values editor (044 mdiInfoList, GMGUIData 104: its ELabel; 13 the refusal when the list of
-- end-of-validity dates holds a value that is not a date, followed by those values), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 105, 0, 'English', 'New list of values'),
  ('GMGUIData', 105, 1, 'English', 'New list of values from'), ('GMGUIData', 105, 4, 'English', 'Identification'),
  ('GMGUIData', 104, 0, 'English', 'List of values'), ('GMGUIData', 104, 4, 'English', 'Identification'),
  ('GMGUIData', 104, 7, 'English', 'Values'), ('GMGUIData', 104, 11, 'English', 'Code'),
  ('GMGUIData', 104, 12, 'English', 'Label'),
  ('GMGUIData', 104, 13, 'English', 'Every value of this list must be a date.');
-- The titles of the lists that frmDataList shows (message 0 of its domain, followed by " - Object list"): tickets 4,
-- product types 8, price groups 12, groups 24, lists of values 30, calendars 35, printing formats 22, pictures 173,
-- profiles 243.
INSERT INTO Message VALUES ('GMGUIData', 4, 0, 'English', 'Tickets'), ('GMGUIData', 8, 0, 'English', 'Product types'),
  ('GMGUIData', 12, 0, 'English', 'Price groups'), ('GMGUIData', 24, 0, 'English', 'Groups'),
  ('GMGUIData', 30, 0, 'English', 'Lists of values'), ('GMGUIData', 35, 0, 'English', 'Calendars'),
  ('GMGUIData', 22, 0, 'English', 'Printing formats'), ('GMGUIData', 173, 0, 'English', 'Pictures'),
  ('GMGUIData', 243, 0, 'English', 'Profiles');
-- The rest of the cash desk and support domains: the cash desk list's title (78.2: frmCashDeskList's ELabel), the
-- cash desk editor's title (79.0: mdiCashDesk's ELabel, followed by the code), the cash desk model list's title (80.2),
-- the cash desk model editor (81: MDICashDeskModel's ELabel, 0 the title followed by the code), the new-model dialog
-- (82: frmNewCashDeskModel's ELabel, 1 followed by the copied model's code), the support editor (9: mdiSupport's
-- ELabel, 0 new, 1 followed by the code, 2 the status, 8 to 12 tool tips) and the support list (7: frmSupportList's
-- ELabel, 0 its title, 2 the code column, 9 to 14 tool tips), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 78, 2, 'English', 'Cash desks'), ('GMGUIData', 79, 0, 'English', 'Cash desk'),
  ('GMGUIData', 80, 2, 'English', 'Cash desk models'),
  ('GMGUIData', 81, 0, 'English', 'Cash desk model'), ('GMGUIData', 81, 8, 'English', 'Companies'),
  ('GMGUIData', 81, 14, 'English', 'Of the model'), ('GMGUIData', 81, 15, 'English', 'Available'),
  ('GMGUIData', 81, 16, 'English', 'Add'), ('GMGUIData', 81, 17, 'English', 'Delete'),
  ('GMGUIData', 81, 35, 'English', 'Geographic model'), ('GMGUIData', 81, 37, 'English', 'Stock'),
  ('GMGUIData', 82, 0, 'English', 'New cash desk model'), ('GMGUIData', 82, 1, 'English', 'New cash desk model from'),
  ('GMGUIData', 9, 0, 'English', 'New support'), ('GMGUIData', 9, 1, 'English', 'Support'),
  ('GMGUIData', 9, 2, 'English', 'support(s)'), ('GMGUIData', 9, 8, 'English', 'Identification'),
  ('GMGUIData', 9, 9, 'English', 'Code'), ('GMGUIData', 9, 10, 'English', 'Label'),
  ('GMGUIData', 9, 11, 'English', 'OK'), ('GMGUIData', 9, 12, 'English', 'Cancel'),
  ('GMGUIData', 7, 0, 'English', 'Supports'), ('GMGUIData', 7, 2, 'English', 'Code'),
  ('GMGUIData', 7, 9, 'English', 'List'), ('GMGUIData', 7, 10, 'English', 'Open'),
  ('GMGUIData', 7, 11, 'English', 'New'), ('GMGUIData', 7, 12, 'English', 'Delete'),
  ('GMGUIData', 7, 13, 'English', 'Print'), ('GMGUIData', 7, 14, 'English', 'Close');
-- The reservations that the described price group editor's combo offers (GMGUIData 228: EUIDDReservedCriteria, the
-- codes of GuiData's EPriceGroupReservedCriteria), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 228, 0, 'English', 'Contract customers'), ('GMGUIData', 228, 1, 'English', 'Loyalty');
-- The new calendar window (044 frmNewCalendar, domain 36 of GMGUIData: its ELabel): the title by the
-- calendar's type (8 day code, 9 activity, 10 event allocation, 11 company, 12 list of dates, as LoadMessage
-- maps them), followed by " - New" (0) or " - Copy of" and the copied calendar's code (1); its frame and label.
INSERT INTO Message VALUES ('GMGUIData', 36, 0, 'English', ' - New'), ('GMGUIData', 36, 1, 'English', ' - Copy of'),
  ('GMGUIData', 36, 2, 'English', 'Identification'), ('GMGUIData', 36, 6, 'English', 'Type'),
  ('GMGUIData', 36, 8, 'English', 'Day code calendar'), ('GMGUIData', 36, 9, 'English', 'Activity calendar'),
  ('GMGUIData', 36, 10, 'English', 'Event allocation calendar'), ('GMGUIData', 36, 11, 'English', 'Company calendar'),
  ('GMGUIData', 36, 12, 'English', 'Calendar of listed dates');
-- The calendar window (044 mdiCalendar, domain 37 of GMGUIData: its ELabel): the titles of a price and of a
-- show calendar (each followed by the code), the scheduler's columns and legend, the overlap check's box
-- (8 its title, 9 when nothing overlaps, 10 before each of the two overlapping periods), tabs, buttons,
-- labels, the views of the combo, the period type list's headings and the context menu (37 followed by the
-- period type's name), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 37, 0, 'English', 'Price calendar'), ('GMGUIData', 37, 1, 'English', 'Period type'),
  ('GMGUIData', 37, 2, 'English', 'Period'), ('GMGUIData', 37, 3, 'English', 'No.'),
  ('GMGUIData', 37, 4, 'English', 'Start'), ('GMGUIData', 37, 5, 'English', 'End'),
  ('GMGUIData', 37, 6, 'English', 'Duration'), ('GMGUIData', 37, 7, 'English', 'Legend'),
  ('GMGUIData', 37, 8, 'English', 'Overlap check'), ('GMGUIData', 37, 9, 'English', 'No period overlaps another.'),
  ('GMGUIData', 37, 10, 'English', 'Period'), ('GMGUIData', 37, 12, 'English', '&Characteristics'),
  ('GMGUIData', 37, 13, 'English', 'Price period types'), ('GMGUIData', 37, 14, 'English', '&Periods'),
  ('GMGUIData', 37, 15, 'English', 'Days'), ('GMGUIData', 37, 16, 'English', 'Check &overlaps'),
  ('GMGUIData', 37, 17, 'English', 'Code'), ('GMGUIData', 37, 18, 'English', 'Label'),
  ('GMGUIData', 37, 21, 'English', 'Default period'), ('GMGUIData', 37, 22, 'English', 'View'),
  ('GMGUIData', 37, 26, 'English', 'Type'), ('GMGUIData', 37, 29, 'English', 'Identification'),
  ('GMGUIData', 37, 30, 'English', 'Code'), ('GMGUIData', 37, 31, 'English', 'Day'),
  ('GMGUIData', 37, 32, 'English', 'Week'), ('GMGUIData', 37, 33, 'English', 'Month'),
  ('GMGUIData', 37, 34, 'English', 'Season'), ('GMGUIData', 37, 35, 'English', '&Weekdays'),
  ('GMGUIData', 37, 36, 'English', 'Delete'), ('GMGUIData', 37, 37, 'English', 'Delete all the periods of'),
  ('GMGUIData', 37, 38, 'English', 'Checks'), ('GMGUIData', 37, 39, 'English', 'Check &gaps'),
  ('GMGUIData', 37, 40, 'English', 'Show calendar'), ('GMGUIData', 37, 41, 'English', 'Show period types'),
  ('GMGUIData', 37, 42, 'English', 'Hour');
-- The calendar types that the calendar window shows as its type (domain 34 of GMGUIData:
-- EUIDDECalendarType, numbered as GData's ECalendarType), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 34, 0, 'English', 'None'), ('GMGUIData', 34, 1, 'English', 'Weather'),
  ('GMGUIData', 34, 2, 'English', 'Activity'), ('GMGUIData', 34, 3, 'English', 'Price'),
  ('GMGUIData', 34, 4, 'English', 'Sale'), ('GMGUIData', 34, 5, 'English', 'Day code'),
  ('GMGUIData', 34, 6, 'English', 'Show'), ('GMGUIData', 34, 7, 'English', 'Free'),
  ('GMGUIData', 34, 8, 'English', 'Instance'), ('GMGUIData', 34, 9, 'English', 'Validity'),
  ('GMGUIData', 34, 10, 'English', 'Company'), ('GMGUIData', 34, 11, 'English', 'List of dates'),
  ('GMGUIData', 34, 12, 'English', 'Event allocation');
-- The names of months, time units and week days of the calendar and day code calendar windows (domain 39
-- of GMGUIData: GDeclaration's EDurationLabel; 27-45 the short names), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 39, 0, 'English', 'January'), ('GMGUIData', 39, 1, 'English', 'February'),
  ('GMGUIData', 39, 2, 'English', 'March'), ('GMGUIData', 39, 3, 'English', 'April'),
  ('GMGUIData', 39, 4, 'English', 'May'), ('GMGUIData', 39, 5, 'English', 'June'),
  ('GMGUIData', 39, 6, 'English', 'July'), ('GMGUIData', 39, 7, 'English', 'August'),
  ('GMGUIData', 39, 8, 'English', 'September'), ('GMGUIData', 39, 9, 'English', 'October'),
  ('GMGUIData', 39, 10, 'English', 'November'), ('GMGUIData', 39, 11, 'English', 'December'),
  ('GMGUIData', 39, 12, 'English', 'Year'), ('GMGUIData', 39, 13, 'English', 'Quarter'),
  ('GMGUIData', 39, 14, 'English', 'Month'), ('GMGUIData', 39, 15, 'English', 'Week'),
  ('GMGUIData', 39, 16, 'English', 'Day'), ('GMGUIData', 39, 17, 'English', 'Hour'),
  ('GMGUIData', 39, 18, 'English', 'Minute'), ('GMGUIData', 39, 19, 'English', 'Second'),
  ('GMGUIData', 39, 20, 'English', 'Monday'), ('GMGUIData', 39, 21, 'English', 'Tuesday'),
  ('GMGUIData', 39, 22, 'English', 'Wednesday'), ('GMGUIData', 39, 23, 'English', 'Thursday'),
  ('GMGUIData', 39, 24, 'English', 'Friday'), ('GMGUIData', 39, 25, 'English', 'Saturday'),
  ('GMGUIData', 39, 26, 'English', 'Sunday'),
  ('GMGUIData', 39, 27, 'English', 'Mon'), ('GMGUIData', 39, 28, 'English', 'Tue'),
  ('GMGUIData', 39, 29, 'English', 'Wed'), ('GMGUIData', 39, 30, 'English', 'Thu'),
  ('GMGUIData', 39, 31, 'English', 'Fri'), ('GMGUIData', 39, 32, 'English', 'Sat'),
  ('GMGUIData', 39, 33, 'English', 'Sun'),
  ('GMGUIData', 39, 34, 'English', 'Jan'), ('GMGUIData', 39, 35, 'English', 'Feb'),
  ('GMGUIData', 39, 36, 'English', 'Mar'), ('GMGUIData', 39, 37, 'English', 'Apr'),
  ('GMGUIData', 39, 38, 'English', 'May'), ('GMGUIData', 39, 39, 'English', 'Jun'),
  ('GMGUIData', 39, 40, 'English', 'Jul'), ('GMGUIData', 39, 41, 'English', 'Aug'),
  ('GMGUIData', 39, 42, 'English', 'Sep'), ('GMGUIData', 39, 43, 'English', 'Oct'),
  ('GMGUIData', 39, 44, 'English', 'Nov'), ('GMGUIData', 39, 45, 'English', 'Dec');
-- The day code calendar window (044 mdiCalendarDayCode, domain 50 of GMGUIData: its ELabel): its title
-- (followed by the code), frame and code label.
INSERT INTO Message VALUES ('GMGUIData', 50, 0, 'English', 'Day code calendar'), ('GMGUIData', 50, 5, 'English', 'Identification'),
  ('GMGUIData', 50, 6, 'English', 'Code');
-- The printer picture window (044 mdiPictureLoaded, domain 174 of GMGUIData: its ELabel): titles (1 followed
-- by the code), status text, frame, label and the tool tips (9-14), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 174, 0, 'English', 'New printer picture'), ('GMGUIData', 174, 1, 'English', 'Printer picture'),
  ('GMGUIData', 174, 2, 'English', 'printer picture(s)'), ('GMGUIData', 174, 3, 'English', 'Identification'),
  ('GMGUIData', 174, 5, 'English', 'Printer'), ('GMGUIData', 174, 9, 'English', 'Identification of the picture'),
  ('GMGUIData', 174, 10, 'English', 'Code of the picture'), ('GMGUIData', 174, 11, 'English', 'Printer that holds the picture'),
  ('GMGUIData', 174, 12, 'English', 'Label of the picture'), ('GMGUIData', 174, 13, 'English', 'Save and close'),
  ('GMGUIData', 174, 14, 'English', 'Close without saving');
-- The receipt layouts window (044 mdiReceipt, domain 67 of GMGUIData: its ELabel): its titles as receipt (0)
-- or duplicate (12), the printing format grids' headings, labels and tabs, and the undefined support (14).
INSERT INTO Message VALUES ('GMGUIData', 67, 0, 'English', 'Receipt'), ('GMGUIData', 67, 1, 'English', 'Code'),
  ('GMGUIData', 67, 2, 'English', 'Label'), ('GMGUIData', 67, 6, 'English', 'Support'),
  ('GMGUIData', 67, 7, 'English', 'Printing formats of the receipt'), ('GMGUIData', 67, 8, 'English', 'Printing formats'),
  ('GMGUIData', 67, 11, 'English', 'Printer'), ('GMGUIData', 67, 12, 'English', 'Duplicate'),
  ('GMGUIData', 67, 13, 'English', 'Printing formats of the duplicate'), ('GMGUIData', 67, 14, 'English', 'Undefined'),
  ('GMGUIData', 67, 15, 'English', 'Support'), ('GMGUIData', 67, 16, 'English', 'Printing formats of the cancellation'),
  ('GMGUIData', 67, 17, 'English', '&1 - Sale'), ('GMGUIData', 67, 18, 'English', '&2 - Cancellation'),
  ('GMGUIData', 67, 19, 'English', 'Cancellation printing formats');
-- The list of tickets in price groups (044 frmParamTicketList, domain 47 of GMGUIData: its ELabel): the
-- headings, title, status (after the count) and criteria frame.
INSERT INTO Message VALUES ('GMGUIData', 47, 0, 'English', 'Ticket'), ('GMGUIData', 47, 1, 'English', 'Price group'),
  ('GMGUIData', 47, 2, 'English', 'Min. unit'), ('GMGUIData', 47, 3, 'English', 'Tickets'),
  ('GMGUIData', 47, 4, 'English', 'ticket(s)'), ('GMGUIData', 47, 11, 'English', 'Criteria');
-- Its printed lists (domains 93, 94 and 95 of GMGUIData: its ETicketReport, ELinkTicketReport and
-- ELinkMoreInfoReport; 0 of 93 is followed by the date), headings named after their members.
INSERT INTO Message VALUES ('GMGUIData', 93, 0, 'English', 'Printed on'), ('GMGUIData', 93, 1, 'English', 'Copyright'),
  ('GMGUIData', 93, 2, 'English', 'Ticket'), ('GMGUIData', 93, 3, 'English', 'Label'),
  ('GMGUIData', 93, 4, 'English', 'Price group'), ('GMGUIData', 93, 5, 'English', 'Validity'),
  ('GMGUIData', 93, 6, 'English', 'Authorization'), ('GMGUIData', 93, 7, 'English', 'Printing'),
  ('GMGUIData', 93, 8, 'English', 'Format'), ('GMGUIData', 93, 9, 'English', 'Linked tickets'),
  ('GMGUIData', 93, 10, 'English', 'More information'), ('GMGUIData', 93, 11, 'English', 'Default'),
  ('GMGUIData', 93, 12, 'English', 'Prorata'), ('GMGUIData', 93, 13, 'English', 'Discount'),
  ('GMGUIData', 93, 14, 'English', 'Manual'), ('GMGUIData', 93, 15, 'English', 'Automatic'),
  ('GMGUIData', 93, 16, 'English', 'Unit'), ('GMGUIData', 93, 17, 'English', 'Duration'),
  ('GMGUIData', 93, 18, 'English', 'None'), ('GMGUIData', 93, 19, 'English', 'Printable'),
  ('GMGUIData', 93, 20, 'English', 'Duplicate'), ('GMGUIData', 93, 22, 'English', 'Not printable'),
  ('GMGUIData', 93, 23, 'English', 'End of season'), ('GMGUIData', 93, 24, 'English', 'Deposit allowed'),
  ('GMGUIData', 94, 0, 'English', 'Ticket'), ('GMGUIData', 94, 1, 'English', 'Label'),
  ('GMGUIData', 94, 2, 'English', 'Quantity deducted'), ('GMGUIData', 94, 3, 'English', 'Link type'),
  ('GMGUIData', 94, 4, 'English', 'Printed once'), ('GMGUIData', 94, 5, 'English', 'Support used'),
  ('GMGUIData', 94, 6, 'English', 'Free'), ('GMGUIData', 94, 7, 'English', 'More information'),
  ('GMGUIData', 94, 8, 'English', 'No'), ('GMGUIData', 94, 9, 'English', 'Yes'),
  ('GMGUIData', 95, 0, 'English', 'Ticket'), ('GMGUIData', 95, 1, 'English', 'Label'),
  ('GMGUIData', 95, 2, 'English', 'Use'), ('GMGUIData', 95, 3, 'English', 'Stored'),
  ('GMGUIData', 95, 4, 'English', 'Mandatory'), ('GMGUIData', 95, 5, 'English', 'Order'),
  ('GMGUIData', 95, 6, 'English', 'Start date'), ('GMGUIData', 95, 7, 'English', 'End date'),
  ('GMGUIData', 95, 8, 'English', 'No'), ('GMGUIData', 95, 9, 'English', 'Yes');
-- The new ticket of a price group (044 frmNewParamTicket, domain 46 of GMGUIData: its ELabel): titles (1
-- followed by the copied ticket's code) and labels.
INSERT INTO Message VALUES ('GMGUIData', 46, 0, 'English', 'New ticket'), ('GMGUIData', 46, 1, 'English', 'Copy of the ticket'),
  ('GMGUIData', 46, 2, 'English', 'Ticket'), ('GMGUIData', 46, 3, 'English', 'Price group');
-- The customer type list (044 frmCustomerTypeList, domain 3 of GMGUIData: its ELabel): headings, title and
-- status (after the count); its printed list (domain 111: its ECustomerType; 1 followed by the date).
INSERT INTO Message VALUES ('GMGUIData', 3, 0, 'English', 'Code'), ('GMGUIData', 3, 1, 'English', 'Label'),
  ('GMGUIData', 3, 2, 'English', 'Customer types'), ('GMGUIData', 3, 3, 'English', 'customer type(s)'),
  ('GMGUIData', 111, 0, 'English', 'Customer type list'), ('GMGUIData', 111, 1, 'English', 'Printed on'),
  ('GMGUIData', 111, 3, 'English', 'Code'), ('GMGUIData', 111, 4, 'English', 'Label');
-- The customer type window (044 mdiCustomerType, domain 19 of GMGUIData: its ELabel): titles (0 followed by
-- the code), frame, age labels, and the question (8, titled 9) asked when a renamed type has tickets.
INSERT INTO Message VALUES ('GMGUIData', 19, 0, 'English', 'Customer type'), ('GMGUIData', 19, 1, 'English', 'New customer type'),
  ('GMGUIData', 19, 5, 'English', 'Identification'),
  ('GMGUIData', 19, 8, 'English', 'The label has changed. Rebuild the labels of the tickets of this customer type?'),
  ('GMGUIData', 19, 9, 'English', 'Ticket labels'), ('GMGUIData', 19, 10, 'English', 'Min. age'),
  ('GMGUIData', 19, 11, 'English', 'Max. age');
-- The unit list (044 frmUnitList, domain 10 of GMGUIData: its ELabel): headings, title and status (after the
-- count); its printed list (domain 112: its EProductType; 1 followed by the date).
INSERT INTO Message VALUES ('GMGUIData', 10, 0, 'English', 'Code'), ('GMGUIData', 10, 1, 'English', 'Label'),
  ('GMGUIData', 10, 2, 'English', 'Units'), ('GMGUIData', 10, 3, 'English', 'unit(s)'),
  ('GMGUIData', 112, 0, 'English', 'Unit list'), ('GMGUIData', 112, 1, 'English', 'Printed on'),
  ('GMGUIData', 112, 3, 'English', 'Code'), ('GMGUIData', 112, 4, 'English', 'Label'),
  ('GMGUIData', 112, 6, 'English', 'Day'), ('GMGUIData', 112, 7, 'English', 'Hour'),
  ('GMGUIData', 112, 8, 'English', 'Minute'), ('GMGUIData', 112, 9, 'English', 'Week'),
  ('GMGUIData', 112, 10, 'English', 'Month'), ('GMGUIData', 112, 11, 'English', 'Year'),
  ('GMGUIData', 112, 12, 'English', 'Number of reference units');
-- The unit window (044 mdiUnit, domain 11 of GMGUIData: its ELabel; 0 followed by the code) and the new
-- unit window (frmNewUnit, domain 158: its EfrmNewUnit).
INSERT INTO Message VALUES ('GMGUIData', 11, 0, 'English', 'Unit'), ('GMGUIData', 11, 1, 'English', 'Code'),
  ('GMGUIData', 11, 2, 'English', 'Reference unit'), ('GMGUIData', 11, 3, 'English', 'Number of reference units'),
  ('GMGUIData', 158, 0, 'English', 'New unit');
-- The more information list (044 frmMoreInfoList, domain 27 of GMGUIData: its ELabel): headings, title and
-- status (after the count); its printed list (domain 135: its EMoreInfo; 1 followed by the date).
INSERT INTO Message VALUES ('GMGUIData', 27, 0, 'English', 'Code'), ('GMGUIData', 27, 1, 'English', 'Label'),
  ('GMGUIData', 27, 2, 'English', 'More information'), ('GMGUIData', 27, 3, 'English', 'more information item(s)'),
  ('GMGUIData', 135, 0, 'English', 'More information list'), ('GMGUIData', 135, 1, 'English', 'Printed on'),
  ('GMGUIData', 135, 3, 'English', 'Code'), ('GMGUIData', 135, 4, 'English', 'Label'),
  ('GMGUIData', 135, 5, 'English', 'Information list'), ('GMGUIData', 135, 6, 'English', 'Format'),
  ('GMGUIData', 135, 8, 'English', 'Min.'), ('GMGUIData', 135, 9, 'English', 'Max.'),
  ('GMGUIData', 135, 10, 'English', 'Multi-line'), ('GMGUIData', 135, 11, 'English', 'Outside the list'),
  ('GMGUIData', 135, 12, 'English', 'Type'), ('GMGUIData', 135, 13, 'English', 'Process type'),
  ('GMGUIData', 135, 14, 'English', 'Yes'), ('GMGUIData', 135, 15, 'English', 'No'),
  ('GMGUIData', 135, 16, 'English', 'Numeric'), ('GMGUIData', 135, 17, 'English', 'Text'),
  ('GMGUIData', 135, 18, 'English', 'Checked'), ('GMGUIData', 135, 19, 'English', 'Not checked'),
  ('GMGUIData', 135, 20, 'English', 'Other'), ('GMGUIData', 135, 21, 'English', 'Visible'),
  ('GMGUIData', 135, 22, 'English', 'System information'), ('GMGUIData', 135, 23, 'English', 'Default value'),
  ('GMGUIData', 135, 24, 'English', 'Every day'), ('GMGUIData', 135, 25, 'English', 'Every period'),
  ('GMGUIData', 135, 26, 'English', 'List'), ('GMGUIData', 135, 27, 'English', 'Show'),
  ('GMGUIData', 135, 28, 'English', 'Date'), ('GMGUIData', 135, 29, 'English', 'Date and time'),
  ('GMGUIData', 135, 30, 'English', 'Yes or no'), ('GMGUIData', 135, 31, 'English', 'Photo'),
  ('GMGUIData', 135, 32, 'English', 'Regular expression'), ('GMGUIData', 135, 33, 'English', 'Additional information'),
  ('GMGUIData', 135, 34, 'English', 'Personal data');
-- The more information window (044 mdiMoreInfo, domain 28 of GMGUIData: its ELabel): titles (0 followed by
-- the code), tabs, labels, check boxes, the constraint types (27, 28; 28 also asks for a pattern), and what
-- it refuses (23 and 26, in a box titled 24); the pattern names of its pattern picker (domain 71:
-- EUIDDMoreInfoRegExprLabels, its ERegExprLabel).
INSERT INTO Message VALUES ('GMGUIData', 28, 0, 'English', 'More information'), ('GMGUIData', 28, 1, 'English', 'New more information'),
  ('GMGUIData', 28, 3, 'English', '&Characteristics'), ('GMGUIData', 28, 4, 'English', 'Cont&rol'),
  ('GMGUIData', 28, 6, 'English', 'Max. length'), ('GMGUIData', 28, 7, 'English', 'Min. length'),
  ('GMGUIData', 28, 8, 'English', 'List'), ('GMGUIData', 28, 9, 'English', 'Process type'),
  ('GMGUIData', 28, 11, 'English', 'Type'), ('GMGUIData', 28, 12, 'English', 'Format'),
  ('GMGUIData', 28, 13, 'English', 'Max. value'), ('GMGUIData', 28, 14, 'English', 'Min. value'),
  ('GMGUIData', 28, 15, 'English', 'Constraint type'), ('GMGUIData', 28, 16, 'English', 'Constraint'),
  ('GMGUIData', 28, 17, 'English', 'Checked'), ('GMGUIData', 28, 18, 'English', 'Values outside the list allowed'),
  ('GMGUIData', 28, 19, 'English', 'Multi-line'), ('GMGUIData', 28, 20, 'English', 'System information'),
  ('GMGUIData', 28, 21, 'English', 'Visible'), ('GMGUIData', 28, 22, 'English', 'Default value'),
  ('GMGUIData', 28, 23, 'English', 'The default value is not in the list.'), ('GMGUIData', 28, 24, 'English', 'Default value'),
  ('GMGUIData', 28, 25, 'English', 'Calendar'),
  ('GMGUIData', 28, 26, 'English', 'The default value does not meet the type, limits or constraint.'),
  ('GMGUIData', 28, 27, 'English', 'Format'), ('GMGUIData', 28, 28, 'English', 'Regular expression'),
  ('GMGUIData', 28, 29, 'English', 'Personal data'),
  ('GMGUIData', 71, 0, 'English', 'Address'), ('GMGUIData', 71, 1, 'English', 'Key card number');
-- The support type list (044 frmSupportTypeList, domain 232 of GMGUIData: its ELabel): title, status (after
-- the count) and filter label; its printed list (domain 248: EUIDDSupportTypeReport, its EReport).
INSERT INTO Message VALUES ('GMGUIData', 232, 0, 'English', 'Support types'), ('GMGUIData', 232, 1, 'English', 'support type(s)'),
  ('GMGUIData', 232, 2, 'English', 'Support type'),
  ('GMGUIData', 248, 0, 'English', 'Support type list'), ('GMGUIData', 248, 1, 'English', 'Cash desk'),
  ('GMGUIData', 248, 2, 'English', 'Coder family'), ('GMGUIData', 248, 3, 'English', 'Print strobe'),
  ('GMGUIData', 248, 4, 'English', 'Erase strobe'), ('GMGUIData', 248, 5, 'English', 'Fast erase strobe'),
  ('GMGUIData', 248, 6, 'English', 'Pressure'), ('GMGUIData', 248, 7, 'English', 'Erase length');
-- The support type window (044 mdiSupportType, domain 233 of GMGUIData: its ELabel; 0 followed by the code).
INSERT INTO Message VALUES ('GMGUIData', 233, 0, 'English', 'Support type'), ('GMGUIData', 233, 1, 'English', 'New support type'),
  ('GMGUIData', 233, 2, 'English', 'Code'), ('GMGUIData', 233, 3, 'English', 'Kind'),
  ('GMGUIData', 233, 4, 'English', 'Erase length');
-- The paper list (044 frmPaperList, domain 152 of GMGUIData: its ELabel): headings, title and status (after
-- the count); its printed list (domain 154: its EPaper; 1 followed by the date).
INSERT INTO Message VALUES ('GMGUIData', 152, 0, 'English', 'Code'), ('GMGUIData', 152, 1, 'English', 'Label'),
  ('GMGUIData', 152, 2, 'English', 'Papers'), ('GMGUIData', 152, 3, 'English', 'paper(s)'),
  ('GMGUIData', 154, 0, 'English', 'Paper list'), ('GMGUIData', 154, 1, 'English', 'Printed on'),
  ('GMGUIData', 154, 3, 'English', 'Code'), ('GMGUIData', 154, 4, 'English', 'Label'),
  ('GMGUIData', 154, 5, 'English', 'Stock'), ('GMGUIData', 154, 6, 'English', 'Quantity'),
  ('GMGUIData', 154, 7, 'English', 'Yes'), ('GMGUIData', 154, 8, 'English', 'No'),
  ('GMGUIData', 154, 9, 'English', 'Sequential numbers'), ('GMGUIData', 154, 10, 'English', 'Price'),
  ('GMGUIData', 154, 11, 'English', 'Stock at the cash desk'), ('GMGUIData', 154, 12, 'English', 'Filling date'),
  ('GMGUIData', 154, 13, 'English', 'First number'), ('GMGUIData', 154, 14, 'English', 'Last number');
-- The paper window (044 mdiPaper, domain 153 of GMGUIData: its ELabel): titles (0 followed by the code),
-- frame, labels, check boxes, the stock grid's headings, and what it refuses (18 numbers that don't agree,
-- 19 overlapping numbers, 20 a stock the cash desk models' papers exceed) and asks (21, before deleting a
-- stock that cash desk models use).
INSERT INTO Message VALUES ('GMGUIData', 153, 0, 'English', 'Paper'), ('GMGUIData', 153, 1, 'English', 'New paper'),
  ('GMGUIData', 153, 5, 'English', 'Identification'), ('GMGUIData', 153, 8, 'English', 'Price'),
  ('GMGUIData', 153, 9, 'English', 'Stock at the cash desk'), ('GMGUIData', 153, 10, 'English', 'Sequential numbers'),
  ('GMGUIData', 153, 13, 'English', 'Stock'), ('GMGUIData', 153, 14, 'English', 'Date'),
  ('GMGUIData', 153, 15, 'English', 'Start number'), ('GMGUIData', 153, 16, 'English', 'End number'),
  ('GMGUIData', 153, 17, 'English', 'Quantity'),
  ('GMGUIData', 153, 18, 'English', 'The numbers do not agree: the end number is below the start number, or the quantity is not the count from start to end.'),
  ('GMGUIData', 153, 19, 'English', 'The numbers overlap another stock of this paper.'),
  ('GMGUIData', 153, 20, 'English', 'The stock of this paper does not cover what the cash desk models are given of it.'),
  ('GMGUIData', 153, 21, 'English', 'Cash desk models use this paper. Delete the stock all the same?');
-- The tax list (044 frmTaxList, domain 60 of GMGUIData: its ELabel): headings, title and status (after the
-- count); its printed list (domain 118: its ETax; 1 followed by the date).
INSERT INTO Message VALUES ('GMGUIData', 60, 0, 'English', 'Code'), ('GMGUIData', 60, 1, 'English', 'Label'),
  ('GMGUIData', 60, 2, 'English', 'Taxes'), ('GMGUIData', 60, 3, 'English', 'tax(es)'),
  ('GMGUIData', 118, 0, 'English', 'Tax list'), ('GMGUIData', 118, 1, 'English', 'Printed on'),
  ('GMGUIData', 118, 3, 'English', 'Code'), ('GMGUIData', 118, 4, 'English', 'Label'),
  ('GMGUIData', 118, 5, 'English', 'Start date'), ('GMGUIData', 118, 6, 'English', 'Rate');
-- The tax window (044 mdiTax, domain 61 of GMGUIData: its ELabel): titles (0 followed by the code), frames,
-- the periods' headings and the fiscal identifier.
INSERT INTO Message VALUES ('GMGUIData', 61, 0, 'English', 'Tax'), ('GMGUIData', 61, 1, 'English', 'New tax'),
  ('GMGUIData', 61, 5, 'English', 'Identification'), ('GMGUIData', 61, 8, 'English', 'Start date'),
  ('GMGUIData', 61, 9, 'English', 'End date'), ('GMGUIData', 61, 10, 'English', 'Rate'),
  ('GMGUIData', 61, 11, 'English', 'Periods'), ('GMGUIData', 61, 12, 'English', 'Fiscal ID');
-- The printed list of cash desks (044 frmCashDeskList's print, domain 114 of GMGUIData: its ECashDeskList;
-- 1 followed by the date), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 114, 0, 'English', 'Cash desk list'), ('GMGUIData', 114, 1, 'English', 'Printed on'),
  ('GMGUIData', 114, 3, 'English', 'Code'), ('GMGUIData', 114, 4, 'English', 'Label'),
  ('GMGUIData', 114, 5, 'English', 'Sale cash desk'), ('GMGUIData', 114, 6, 'English', 'Transmission'),
  ('GMGUIData', 114, 7, 'English', 'General data'), ('GMGUIData', 114, 8, 'English', 'Accounting data'),
  ('GMGUIData', 114, 9, 'English', 'Yes'), ('GMGUIData', 114, 10, 'English', 'No'),
  ('GMGUIData', 114, 11, 'English', 'Lock key'), ('GMGUIData', 114, 12, 'English', 'Cash desk type'),
  ('GMGUIData', 114, 13, 'English', 'Site profile'), ('GMGUIData', 114, 14, 'English', 'Network path'),
  ('GMGUIData', 114, 15, 'English', 'FTP'), ('GMGUIData', 114, 16, 'English', 'Inventory received automatically'),
  ('GMGUIData', 114, 17, 'English', 'Shift sent automatically');
-- The printed lists of cash desk models (044 frmCashDeskModelList's print, domain 115 of GMGUIData: its
-- ECashDeskModelList; 0 the model list, 13 the models' papers; 1 followed by the date).
INSERT INTO Message VALUES ('GMGUIData', 115, 0, 'English', 'Cash desk model list'), ('GMGUIData', 115, 1, 'English', 'Printed on'),
  ('GMGUIData', 115, 3, 'English', 'Code'), ('GMGUIData', 115, 4, 'English', 'Label'),
  ('GMGUIData', 115, 5, 'English', 'Activity'), ('GMGUIData', 115, 6, 'English', 'Account'),
  ('GMGUIData', 115, 7, 'English', 'Company name'), ('GMGUIData', 115, 8, 'English', 'Price groups'),
  ('GMGUIData', 115, 9, 'English', 'Groups'), ('GMGUIData', 115, 10, 'English', 'Valid'),
  ('GMGUIData', 115, 11, 'English', 'Not valid'), ('GMGUIData', 115, 12, 'English', 'Contract customers'),
  ('GMGUIData', 115, 13, 'English', 'Cash desk model papers'), ('GMGUIData', 115, 14, 'English', 'Stock date'),
  ('GMGUIData', 115, 15, 'English', 'Last number'), ('GMGUIData', 115, 16, 'English', 'Quantity'),
  ('GMGUIData', 115, 17, 'English', 'Start number');
-- The printed list of supports (044 frmSupportList's print, domain 116 of GMGUIData: its ESupport; 1 followed
-- by the date).
INSERT INTO Message VALUES ('GMGUIData', 116, 0, 'English', 'Support list'), ('GMGUIData', 116, 1, 'English', 'Printed on'),
  ('GMGUIData', 116, 3, 'English', 'Code'), ('GMGUIData', 116, 4, 'English', 'Label'),
  ('GMGUIData', 116, 5, 'English', 'Duplicate'), ('GMGUIData', 116, 6, 'English', 'Deposit'),
  ('GMGUIData', 116, 7, 'English', 'Yes'), ('GMGUIData', 116, 8, 'English', 'No'),
  ('GMGUIData', 116, 9, 'English', 'Support type');
-- The company list (GuiData frmCompanyList, domain 87 of GMGUIData: EUIDDCompanyList, its ELabel): the
-- columns, the title and the status bar's count (after the number of companies), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 87, 0, 'English', 'Code'), ('GMGUIData', 87, 1, 'English', 'Label'),
  ('GMGUIData', 87, 2, 'English', 'Companies'), ('GMGUIData', 87, 3, 'English', 'company(ies)');
-- The new company window (GuiData frmNewCompany, domain 88 of GMGUIData: its ELabel), named after its members.
INSERT INTO Message VALUES ('GMGUIData', 88, 0, 'English', 'New company'),
  ('GMGUIData', 88, 4, 'English', 'Identification'), ('GMGUIData', 88, 6, 'English', 'Label'),
  ('GMGUIData', 88, 7, 'English', 'Template'), ('GMGUIData', 88, 8, 'English', 'Description');
-- The company editor (GuiData mdiCompany, domain 63 of GMGUIData: EUIDDCompany, its ELabel): the title (followed by
-- the code), its ten tabs, their fields, frames, options and buttons, the logo's file dialog (44), the question
-- when taxes are turned off (116, titled 117), its refusals (112 and 114 followed by the counts "n / limit", 158
-- the logo's size, 160 the end of validity list), and the members that no control shows, named after their members.
INSERT INTO Message VALUES ('GMGUIData', 63, 0, 'English', 'Company'),
  ('GMGUIData', 63, 2, 'English', 'Characteristics'), ('GMGUIData', 63, 3, 'English', 'Parameters'),
  ('GMGUIData', 63, 6, 'English', 'Identification'), ('GMGUIData', 63, 7, 'English', 'Code'),
  ('GMGUIData', 63, 8, 'English', 'Label'), ('GMGUIData', 63, 9, 'English', 'Address'),
  ('GMGUIData', 63, 10, 'English', 'Post code'), ('GMGUIData', 63, 11, 'English', 'Town'),
  ('GMGUIData', 63, 12, 'English', 'Country'), ('GMGUIData', 63, 13, 'English', 'Telephone'),
  ('GMGUIData', 63, 14, 'English', 'Fax'), ('GMGUIData', 63, 15, 'English', 'E-mail'),
  ('GMGUIData', 63, 16, 'English', 'Contact name'), ('GMGUIData', 63, 17, 'English', 'External reference'),
  ('GMGUIData', 63, 18, 'English', 'Activity code'), ('GMGUIData', 63, 19, 'English', 'Legal status'),
  ('GMGUIData', 63, 20, 'English', 'Capital'), ('GMGUIData', 63, 21, 'English', 'Comment'),
  ('GMGUIData', 63, 23, 'English', 'Contact details'), ('GMGUIData', 63, 24, 'English', 'Accounts'),
  ('GMGUIData', 63, 25, 'English', 'Price group'), ('GMGUIData', 63, 26, 'English', 'Calendars'),
  ('GMGUIData', 63, 27, 'English', 'Activity calendar'), ('GMGUIData', 63, 28, 'English', 'Weather calendar'),
  ('GMGUIData', 63, 29, 'English', 'Day calendar'), ('GMGUIData', 63, 30, 'English', 'Code'),
  ('GMGUIData', 63, 31, 'English', 'Label'), ('GMGUIData', 63, 32, 'English', 'Number'),
  ('GMGUIData', 63, 36, 'English', 'Authorised services'), ('GMGUIData', 63, 39, 'English', 'Sale authorisations'),
  ('GMGUIData', 63, 40, 'English', 'Available companies'), ('GMGUIData', 63, 41, 'English', 'Selected companies'),
  ('GMGUIData', 63, 42, 'English', 'Logo'), ('GMGUIData', 63, 44, 'English', 'Choose the logo'),
  ('GMGUIData', 63, 45, 'English', 'Cash desk limit'), ('GMGUIData', 63, 47, 'English', 'Configure'),
  ('GMGUIData', 63, 101, 'English', 'Add'), ('GMGUIData', 63, 102, 'English', 'Remove'),
  ('GMGUIData', 63, 103, 'English', 'Code'), ('GMGUIData', 63, 104, 'English', 'IBAN'),
  ('GMGUIData', 63, 105, 'English', 'Code'), ('GMGUIData', 63, 106, 'English', 'Label'),
  ('GMGUIData', 63, 107, 'English', 'Number'), ('GMGUIData', 63, 108, 'English', 'IBANs'),
  ('GMGUIData', 63, 109, 'English', 'IBANs of the company'), ('GMGUIData', 63, 110, 'English', 'VAT number'),
  ('GMGUIData', 63, 111, 'English', 'With lock key'),
  ('GMGUIData', 63, 112, 'English', 'The company has more selling cash desks than its cash desk limit (selling cash desks / limit).'),
  ('GMGUIData', 63, 113, 'English', 'Cash desks with orders'),
  ('GMGUIData', 63, 114, 'English', 'More cash desks with orders than the cash desk limit (cash desks with orders / limit).'),
  ('GMGUIData', 63, 115, 'English', 'Use taxes'),
  ('GMGUIData', 63, 116, 'English', 'The company no longer uses taxes: reset its tax data?'),
  ('GMGUIData', 63, 117, 'English', 'Taxes'), ('GMGUIData', 63, 118, 'English', 'Use the configuration data of'),
  ('GMGUIData', 63, 119, 'English', 'Use the operating data of'),
  ('GMGUIData', 63, 120, 'English', 'Selected companies'), ('GMGUIData', 63, 121, 'English', 'Available companies'),
  ('GMGUIData', 63, 122, 'English', 'Company links'), ('GMGUIData', 63, 123, 'English', 'Sort B2B items by'),
  ('GMGUIData', 63, 124, 'English', 'Second currency'),
  ('GMGUIData', 63, 125, 'English', 'Information on cancellation reasons'),
  ('GMGUIData', 63, 126, 'English', 'Cancellation'), ('GMGUIData', 63, 127, 'English', 'Sent automatically'),
  ('GMGUIData', 63, 128, 'English', 'Sent manually'), ('GMGUIData', 63, 129, 'English', 'Statements'),
  ('GMGUIData', 63, 130, 'English', 'Free tickets statement'),
  ('GMGUIData', 63, 131, 'English', 'Term and deposit statement'),
  ('GMGUIData', 63, 132, 'English', 'Information 1'), ('GMGUIData', 63, 133, 'English', 'Information 2'),
  ('GMGUIData', 63, 134, 'English', 'Sale discount'), ('GMGUIData', 63, 135, 'English', 'Information'),
  ('GMGUIData', 63, 136, 'English', 'Browse'), ('GMGUIData', 63, 137, 'English', '(size: 175x32, format: .bmp)'),
  ('GMGUIData', 63, 138, 'English', 'Clear'), ('GMGUIData', 63, 139, 'English', 'Mail server'),
  ('GMGUIData', 63, 140, 'English', 'SMTP server'), ('GMGUIData', 63, 141, 'English', 'Server name'),
  ('GMGUIData', 63, 142, 'English', 'Server port'), ('GMGUIData', 63, 143, 'English', 'Login'),
  ('GMGUIData', 63, 144, 'English', 'Password'), ('GMGUIData', 63, 145, 'English', 'SSL protocol'),
  ('GMGUIData', 63, 146, 'English', 'Receipt footer'), ('GMGUIData', 63, 147, 'English', 'Receipt footer'),
  ('GMGUIData', 63, 148, 'English', 'Change font'), ('GMGUIData', 63, 149, 'English', 'Additional report'),
  ('GMGUIData', 63, 150, 'English', 'Based on the information'),
  ('GMGUIData', 63, 151, 'English', 'Bilingual receipt'),
  ('GMGUIData', 63, 152, 'English', 'Footer in the second language'),
  ('GMGUIData', 63, 153, 'English', 'FTP enabled'), ('GMGUIData', 63, 154, 'English', 'FTP host'),
  ('GMGUIData', 63, 155, 'English', 'FTP user'), ('GMGUIData', 63, 156, 'English', 'FTP password'),
  ('GMGUIData', 63, 157, 'English', 'FTP'),
  ('GMGUIData', 63, 158, 'English', 'The logo file is too large (20 MB at most).'),
  ('GMGUIData', 63, 159, 'English', 'End of validity list'),
  ('GMGUIData', 63, 160, 'English', 'Tickets take their end of validity from the list: it cannot be cleared.'),
  ('GMGUIData', 63, 161, 'English', 'Text of the e-mail sent with a receipt'),
  ('GMGUIData', 63, 162, 'English', 'Second language');
-- The company sheet that the company editor prints (domain 138 of GMGUIData: EUIDDReportCompany, mdiCompany's
-- ECompany): its title, the print line (followed by the date and the season) and its headings, named after their members.
INSERT INTO Message VALUES ('GMGUIData', 138, 0, 'English', 'Company'),
  ('GMGUIData', 138, 1, 'English', 'Printed on'), ('GMGUIData', 138, 3, 'English', 'Account'),
  ('GMGUIData', 138, 4, 'English', 'Activity calendar'), ('GMGUIData', 138, 5, 'English', 'Activity'),
  ('GMGUIData', 138, 6, 'English', 'Address'), ('GMGUIData', 138, 7, 'English', 'Capital'),
  ('GMGUIData', 138, 8, 'English', 'Comment'), ('GMGUIData', 138, 9, 'English', 'Contact'),
  ('GMGUIData', 138, 10, 'English', 'Day calendar'), ('GMGUIData', 138, 11, 'English', 'E-mail'),
  ('GMGUIData', 138, 12, 'English', 'Fax'), ('GMGUIData', 138, 13, 'English', 'Logo'),
  ('GMGUIData', 138, 14, 'English', 'Telephone'), ('GMGUIData', 138, 15, 'English', 'Price group'),
  ('GMGUIData', 138, 16, 'English', 'SIRET number'), ('GMGUIData', 138, 17, 'English', 'Legal status'),
  ('GMGUIData', 138, 18, 'English', 'Weather calendar'), ('GMGUIData', 138, 19, 'English', 'Address'),
  ('GMGUIData', 138, 20, 'English', 'Status'), ('GMGUIData', 138, 21, 'English', 'Parameters'),
  ('GMGUIData', 138, 22, 'English', 'Accounts'), ('GMGUIData', 138, 23, 'English', 'VAT number');
-- The contract customer list (GuiData frmContractCustomerList, domain 68 of GMGUIData: its ELabel): columns, title,
-- the status bar's count, the filter's labels and the refusal to delete a customer that has invoices (titled with
-- the customer's name), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 68, 0, 'English', 'Code'), ('GMGUIData', 68, 1, 'English', 'Name'),
  ('GMGUIData', 68, 2, 'English', 'Contract customers'), ('GMGUIData', 68, 3, 'English', 'contract customer(s)'),
  ('GMGUIData', 68, 4, 'English', 'Type'), ('GMGUIData', 68, 5, 'English', 'Contract'),
  ('GMGUIData', 68, 10, 'English', 'Filter'), ('GMGUIData', 68, 11, 'English', 'Customer'),
  ('GMGUIData', 68, 12, 'English', 'Contract type'), ('GMGUIData', 68, 14, 'English', 'Contract type'),
  ('GMGUIData', 68, 15, 'English', 'Valid'),
  ('GMGUIData', 68, 16, 'English', 'This contract customer has invoices: it cannot be deleted.');
-- The choices of the contract customer list's Valid filter (domain 251 of GMGUIData: EUIDDValidOrNot; 1 lists the
-- valid customers, any other code those that are not).
INSERT INTO Message VALUES ('GMGUIData', 251, 0, 'English', 'Not valid'), ('GMGUIData', 251, 1, 'English', 'Valid');
-- The list and the price group tickets that the contract customer list prints (domain 195 of GMGUIData:
-- EUIDDReportContractCustomerList, its EContractCustomerList): title, print line and headings.
INSERT INTO Message VALUES ('GMGUIData', 195, 0, 'English', 'Contract customer list'),
  ('GMGUIData', 195, 1, 'English', 'Printed on'), ('GMGUIData', 195, 3, 'English', 'Code'),
  ('GMGUIData', 195, 4, 'English', 'Name'), ('GMGUIData', 195, 5, 'English', 'Contract type'),
  ('GMGUIData', 195, 6, 'English', 'Contract');
-- The contract customer sheet that the contract customer list prints (domain 143 of GMGUIData:
-- EUIDDReportContractCustomer, frmContractCustomerList's EContractCustomer): title, print line, headings, yes/no,
-- the contract types and the price group tickets' title (39), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 143, 0, 'English', 'Contract customer'),
  ('GMGUIData', 143, 1, 'English', 'Printed on'), ('GMGUIData', 143, 3, 'English', 'Nationality'),
  ('GMGUIData', 143, 4, 'English', 'Activity calendar'), ('GMGUIData', 143, 5, 'English', 'Business sector'),
  ('GMGUIData', 143, 6, 'English', 'Address'), ('GMGUIData', 143, 7, 'English', 'Contract type'),
  ('GMGUIData', 143, 8, 'English', 'Comment'), ('GMGUIData', 143, 9, 'English', 'Contact'),
  ('GMGUIData', 143, 10, 'English', 'Voucher'), ('GMGUIData', 143, 11, 'English', 'E-mail'),
  ('GMGUIData', 143, 12, 'English', 'Fax'), ('GMGUIData', 143, 13, 'English', 'Payment at the cash desk'),
  ('GMGUIData', 143, 14, 'English', 'Telephone'), ('GMGUIData', 143, 15, 'English', 'Payment due date'),
  ('GMGUIData', 143, 16, 'English', 'SIRET number'), ('GMGUIData', 143, 17, 'English', 'Legal status'),
  ('GMGUIData', 143, 18, 'English', 'Due date calculation'), ('GMGUIData', 143, 19, 'English', 'Billing period'),
  ('GMGUIData', 143, 20, 'English', 'Default payment type'), ('GMGUIData', 143, 21, 'English', 'Customer type'),
  ('GMGUIData', 143, 22, 'English', 'Yes'), ('GMGUIData', 143, 23, 'English', 'No'),
  ('GMGUIData', 143, 24, 'English', 'Order entry'), ('GMGUIData', 143, 25, 'English', 'Address'),
  ('GMGUIData', 143, 26, 'English', 'Status'), ('GMGUIData', 143, 27, 'English', 'Sale'),
  ('GMGUIData', 143, 28, 'English', 'Invoicing'), ('GMGUIData', 143, 29, 'English', 'Invoicing address'),
  ('GMGUIData', 143, 30, 'English', 'Customer activity'), ('GMGUIData', 143, 31, 'English', 'Compulsory'),
  ('GMGUIData', 143, 32, 'English', 'Price groups'), ('GMGUIData', 143, 33, 'English', 'Invoicing'),
  ('GMGUIData', 143, 34, 'English', 'Price group'), ('GMGUIData', 143, 35, 'English', 'Price group list'),
  ('GMGUIData', 143, 36, 'English', 'Contract'), ('GMGUIData', 143, 37, 'English', 'Post code'),
  ('GMGUIData', 143, 38, 'English', 'VAT number'), ('GMGUIData', 143, 39, 'English', 'Price group tickets'),
  ('GMGUIData', 143, 40, 'English', 'No contract'), ('GMGUIData', 143, 41, 'English', 'Standard contract'),
  ('GMGUIData', 143, 42, 'English', 'Block contract'), ('GMGUIData', 143, 44, 'English', 'Bed contract'),
  ('GMGUIData', 143, 45, 'English', 'Reservation contract'),
  ('GMGUIData', 143, 46, 'English', 'Commission contract'), ('GMGUIData', 143, 47, 'English', 'Ride contract'),
  ('GMGUIData', 143, 48, 'English', 'Town'), ('GMGUIData', 143, 49, 'English', 'Country'),
  ('GMGUIData', 143, 50, 'English', 'Valid'), ('GMGUIData', 143, 51, 'English', 'Telephone / fax / e-mail');
-- The new contract customer window (GuiData frmNewContractCustomer, domain 70 of GMGUIData: its ELabel; 1 is the
-- title of a copy, followed by the copied customer's code), named after its members.
INSERT INTO Message VALUES ('GMGUIData', 70, 0, 'English', 'New contract customer'),
  ('GMGUIData', 70, 1, 'English', 'New contract customer from'), ('GMGUIData', 70, 4, 'English', 'Identification'),
  ('GMGUIData', 70, 6, 'English', 'Name');
-- The contract customer editor (GuiData mdiContractCustomer, domain 69 of GMGUIData: EUIDDContractCustomer, its
-- ELabel): the title (followed by the code), its tabs, fields, frames and check boxes, the refusal of a change to a
-- customer that has invoices (90, titled with the customer's name), and the members that no control shows, named
-- after their members and their comments.
INSERT INTO Message VALUES ('GMGUIData', 69, 0, 'English', 'Contract customer'),
  ('GMGUIData', 69, 4, 'English', 'Customer identity'), ('GMGUIData', 69, 5, 'English', 'Code'),
  ('GMGUIData', 69, 6, 'English', 'Corporate name'), ('GMGUIData', 69, 7, 'English', 'Address'),
  ('GMGUIData', 69, 8, 'English', 'Post code'), ('GMGUIData', 69, 9, 'English', 'Town'),
  ('GMGUIData', 69, 10, 'English', 'Country'), ('GMGUIData', 69, 11, 'English', 'Telephone'),
  ('GMGUIData', 69, 12, 'English', 'Fax'), ('GMGUIData', 69, 13, 'English', 'E-mail'),
  ('GMGUIData', 69, 14, 'English', 'Name'), ('GMGUIData', 69, 15, 'English', 'Operator code'),
  ('GMGUIData', 69, 16, 'English', 'Business sector'), ('GMGUIData', 69, 17, 'English', 'Legal status'),
  ('GMGUIData', 69, 18, 'English', 'First name'), ('GMGUIData', 69, 19, 'English', 'Position'),
  ('GMGUIData', 69, 20, 'English', 'Comment'), ('GMGUIData', 69, 21, 'English', 'Contact details'),
  ('GMGUIData', 69, 22, 'English', 'Characteristics'), ('GMGUIData', 69, 23, 'English', 'Invoicing'),
  ('GMGUIData', 69, 24, 'English', 'Invoicing details'), ('GMGUIData', 69, 25, 'English', 'Sale'),
  ('GMGUIData', 69, 26, 'English', 'Activity calendar'), ('GMGUIData', 69, 27, 'English', 'Invoicing address'),
  ('GMGUIData', 69, 28, 'English', 'Post code'), ('GMGUIData', 69, 29, 'English', 'Town'),
  ('GMGUIData', 69, 30, 'English', 'Country'), ('GMGUIData', 69, 31, 'English', 'Telephone'),
  ('GMGUIData', 69, 32, 'English', 'Fax'), ('GMGUIData', 69, 33, 'English', 'E-mail'),
  ('GMGUIData', 69, 34, 'English', 'Contact name'), ('GMGUIData', 69, 35, 'English', 'Contact'),
  ('GMGUIData', 69, 36, 'English', 'Customer type'), ('GMGUIData', 69, 37, 'English', 'Valid'),
  ('GMGUIData', 69, 38, 'English', 'Validity'), ('GMGUIData', 69, 39, 'English', 'Sale parameters'),
  ('GMGUIData', 69, 40, 'English', 'Payment at the cash desk'), ('GMGUIData', 69, 41, 'English', 'Voucher'),
  ('GMGUIData', 69, 42, 'English', 'Payment due date'), ('GMGUIData', 69, 43, 'English', 'Due date calculation'),
  ('GMGUIData', 69, 44, 'English', 'Billing period'), ('GMGUIData', 69, 45, 'English', 'Default payment type'),
  ('GMGUIData', 69, 46, 'English', 'Invoicing with the group'), ('GMGUIData', 69, 47, 'English', 'Contract type'),
  ('GMGUIData', 69, 49, 'English', 'Invoicing'), ('GMGUIData', 69, 50, 'English', 'Nationality'),
  ('GMGUIData', 69, 51, 'English', 'Order entry'), ('GMGUIData', 69, 52, 'English', 'Payment group'),
  ('GMGUIData', 69, 53, 'English', 'Available groups'), ('GMGUIData', 69, 54, 'English', 'Selected groups'),
  ('GMGUIData', 69, 55, 'English', 'Add'), ('GMGUIData', 69, 56, 'English', 'Remove'),
  ('GMGUIData', 69, 57, 'English', 'Invoicing groups'), ('GMGUIData', 69, 58, 'English', 'Contract'),
  ('GMGUIData', 69, 59, 'English', 'IBAN'), ('GMGUIData', 69, 60, 'English', 'VAT number'),
  ('GMGUIData', 69, 61, 'English', 'Delivery note'), ('GMGUIData', 69, 62, 'English', 'Delivery note valid'),
  ('GMGUIData', 69, 63, 'English', 'Format'), ('GMGUIData', 69, 64, 'English', 'Header'),
  ('GMGUIData', 69, 65, 'English', 'Company'), ('GMGUIData', 69, 66, 'English', 'Corporate name'),
  ('GMGUIData', 69, 67, 'English', 'Logo'), ('GMGUIData', 69, 68, 'English', 'Address'),
  ('GMGUIData', 69, 69, 'English', 'SIRET number'), ('GMGUIData', 69, 70, 'English', 'Account number'),
  ('GMGUIData', 69, 71, 'English', 'VAT number'), ('GMGUIData', 69, 72, 'English', 'Addressee'),
  ('GMGUIData', 69, 73, 'English', 'Detail'), ('GMGUIData', 69, 74, 'English', 'Data carrier number'),
  ('GMGUIData', 69, 75, 'English', 'Printed'), ('GMGUIData', 69, 76, 'English', 'Term information'),
  ('GMGUIData', 69, 77, 'English', 'Printed'), ('GMGUIData', 69, 78, 'English', 'Production'),
  ('GMGUIData', 69, 79, 'English', 'Print'), ('GMGUIData', 69, 80, 'English', 'Automatic'),
  ('GMGUIData', 69, 81, 'English', 'Display'), ('GMGUIData', 69, 82, 'English', 'Without the previous ones'),
  ('GMGUIData', 69, 83, 'English', 'Number of copies'),
  ('GMGUIData', 69, 84, 'English', 'Days between dunning levels'), ('GMGUIData', 69, 85, 'English', 'Overwrite'),
  ('GMGUIData', 69, 86, 'English', 'Cash desk items from the rides'),
  ('GMGUIData', 69, 87, 'English', 'Ride contract'), ('GMGUIData', 69, 88, 'English', 'Internet'),
  ('GMGUIData', 69, 89, 'English', 'Term payment of internet sales'),
  ('GMGUIData', 69, 90, 'English', 'This contract customer has invoices: the change cannot be saved.'),
  ('GMGUIData', 69, 91, 'English', 'Delivery note confirmation');
-- GuiData's currency list (044 frmCurrencyList, GMGUIData 55: its ELabel; 3 follows the row count in the
-- status bar) and its printed list (GMGUIData 132: ETCurrency, the report's title, the "printed on" line
-- followed by the date and season, headings, currency types In/Out and the round rules Next/Greather/Less),
-- named after their members.
INSERT INTO Message VALUES ('GMGUIData', 55, 0, 'English', 'Code'), ('GMGUIData', 55, 1, 'English', 'Label'),
  ('GMGUIData', 55, 2, 'English', 'Currencies'), ('GMGUIData', 55, 3, 'English', 'currency(ies)'),
  ('GMGUIData', 132, 0, 'English', 'Currency list'), ('GMGUIData', 132, 1, 'English', 'Printed on'),
  ('GMGUIData', 132, 3, 'English', 'Code'), ('GMGUIData', 132, 4, 'English', 'Label'),
  ('GMGUIData', 132, 5, 'English', 'Format'), ('GMGUIData', 132, 6, 'English', 'Type'),
  ('GMGUIData', 132, 7, 'English', 'Precision'), ('GMGUIData', 132, 8, 'English', 'Currency'),
  ('GMGUIData', 132, 9, 'English', 'Cash'), ('GMGUIData', 132, 10, 'English', 'Business'),
  ('GMGUIData', 132, 11, 'English', 'Round'), ('GMGUIData', 132, 12, 'English', 'Round rule'),
  ('GMGUIData', 132, 13, 'English', 'Local'), ('GMGUIData', 132, 14, 'English', 'External'),
  ('GMGUIData', 132, 15, 'English', 'Nearest'), ('GMGUIData', 132, 16, 'English', 'Highest'),
  ('GMGUIData', 132, 17, 'English', 'Lowest');
-- The currency editor (044 mdiCurrency, GMGUIData 56: its ELabel): its title (0, followed by the alphabetic
-- code and the code; 1 when new), frames, labels and check boxes (9, the type, labels the check box chkIn:
-- checked is a local currency, unchecked an external one), the delete-prices button (24) and its question
-- (25; title 26 followed by the currency's label) and refusal (27), the refusal of a cash precision finer
-- than the currency's (22, title 23), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 56, 0, 'English', 'Currency'), ('GMGUIData', 56, 1, 'English', 'New currency'),
  ('GMGUIData', 56, 2, 'English', 'With a blank'),
  ('GMGUIData', 56, 5, 'English', 'Identification'), ('GMGUIData', 56, 6, 'English', 'Code'),
  ('GMGUIData', 56, 8, 'English', 'Alphabetic code'), ('GMGUIData', 56, 9, 'English', 'Local currency'),
  ('GMGUIData', 56, 10, 'English', 'Local'), ('GMGUIData', 56, 11, 'English', 'External'),
  ('GMGUIData', 56, 12, 'English', 'Round'), ('GMGUIData', 56, 13, 'English', 'Round rule'),
  ('GMGUIData', 56, 14, 'English', 'Cash precision'), ('GMGUIData', 56, 15, 'English', 'Precision'),
  ('GMGUIData', 56, 16, 'English', 'Format'), ('GMGUIData', 56, 17, 'English', 'Rate'),
  ('GMGUIData', 56, 18, 'English', 'Rate from'), ('GMGUIData', 56, 19, 'English', 'Rate to'),
  ('GMGUIData', 56, 20, 'English', 'Business'), ('GMGUIData', 56, 21, 'English', 'Precision'),
  ('GMGUIData', 56, 22, 'English', 'The cash precision may not be finer than the currency''s precision.'),
  ('GMGUIData', 56, 23, 'English', 'Invalid parameters'),
  ('GMGUIData', 56, 24, 'English', 'Delete the prices in this currency'),
  ('GMGUIData', 56, 25, 'English', 'Delete every price in this currency?'),
  ('GMGUIData', 56, 26, 'English', 'Delete the prices:'),
  ('GMGUIData', 56, 27, 'English', 'The prices could not be deleted.'),
  ('GMGUIData', 56, 28, 'English', 'ISO code'), ('GMGUIData', 56, 29, 'English', 'Symbol first'),
  ('GMGUIData', 56, 30, 'English', 'Display preview');
-- The exchange rates (044 frmRate, GMGUIData 66: its ELabel, the title and the grid's columns: one unit of the
-- first currency is worth the rate in the second) and their printed list (GMGUIData 133: EExchangeRate), named
-- after their members.
INSERT INTO Message VALUES ('GMGUIData', 66, 0, 'English', 'Exchange rates'), ('GMGUIData', 66, 3, 'English', 'From currency'),
  ('GMGUIData', 66, 4, 'English', 'Rate'), ('GMGUIData', 66, 5, 'English', 'To currency'),
  ('GMGUIData', 133, 0, 'English', 'Exchange rate list'), ('GMGUIData', 133, 1, 'English', 'Printed on'),
  ('GMGUIData', 133, 3, 'English', 'From currency'), ('GMGUIData', 133, 4, 'English', 'Rate'),
  ('GMGUIData', 133, 5, 'English', 'To currency');
-- The payment type list (044 frmPaymentTypeList, GMGUIData 58: its ELabel) and its printed list (GMGUIData 113:
-- EProductType, headings and the Yes/No of its check columns), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 58, 0, 'English', 'Code'), ('GMGUIData', 58, 1, 'English', 'Label'),
  ('GMGUIData', 58, 2, 'English', 'Payment types'), ('GMGUIData', 58, 3, 'English', 'payment type(s)'),
  ('GMGUIData', 58, 9, 'English', 'Global'), ('GMGUIData', 58, 10, 'English', 'Order'),
  ('GMGUIData', 58, 11, 'English', 'Key'),
  ('GMGUIData', 113, 0, 'English', 'Payment type list'), ('GMGUIData', 113, 1, 'English', 'Printed on'),
  ('GMGUIData', 113, 3, 'English', 'Order'), ('GMGUIData', 113, 4, 'English', 'Code'),
  ('GMGUIData', 113, 5, 'English', 'Label'), ('GMGUIData', 113, 6, 'English', 'Key'),
  ('GMGUIData', 113, 7, 'English', 'Currency'), ('GMGUIData', 113, 8, 'English', 'Main currency'),
  ('GMGUIData', 113, 9, 'English', 'Default'), ('GMGUIData', 113, 10, 'English', 'Currency entered'),
  ('GMGUIData', 113, 11, 'English', 'Yes'), ('GMGUIData', 113, 12, 'English', 'No'),
  ('GMGUIData', 113, 13, 'English', 'Cash drawer');
-- The payment type editor (044 mdiPaymentType, GMGUIData 59: its ELabel): title (0 followed by the code; 1 when
-- new), frames, labels, check boxes, tabs, the more-information tab's labels and columns, and the refusal of an
-- order number that another payment type holds (27), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 59, 0, 'English', 'Payment type'), ('GMGUIData', 59, 1, 'English', 'New payment type'),
  ('GMGUIData', 59, 5, 'English', 'Identification'), ('GMGUIData', 59, 8, 'English', 'Currency'),
  ('GMGUIData', 59, 9, 'English', 'Linked to the main currency'), ('GMGUIData', 59, 10, 'English', 'Default currency'),
  ('GMGUIData', 59, 11, 'English', 'Currency entered at payment'), ('GMGUIData', 59, 12, 'English', 'Associated key'),
  ('GMGUIData', 59, 13, 'English', 'Order number'), ('GMGUIData', 59, 14, 'English', 'Cash'),
  ('GMGUIData', 59, 15, 'English', 'Accepted in sale'), ('GMGUIData', 59, 16, 'English', 'Features'),
  ('GMGUIData', 59, 17, 'English', 'More information'), ('GMGUIData', 59, 20, 'English', 'Available more information'),
  ('GMGUIData', 59, 21, 'English', 'Linked more information'), ('GMGUIData', 59, 22, 'English', 'Code'),
  ('GMGUIData', 59, 23, 'English', 'Mandatory'), ('GMGUIData', 59, 24, 'English', 'Order'),
  ('GMGUIData', 59, 25, 'English', 'Label'), ('GMGUIData', 59, 26, 'English', 'Use the cash drawer'),
  ('GMGUIData', 59, 27, 'English', 'This order number is already used by another payment type.');
-- The bank accounts (GMGUIData 64, shared by the list 044 frmAccountList and the editor mdiAccount: their ELabel).
-- The list: title (1), filter frame and label (2, 3), columns (12, 13), status (14, after the row count), its
-- printed list's title and headings (15, 18, 19). The editor: title (0 followed by the code; 7 when new),
-- frames and labels, the question on an IBAN that fails its check or is not unique (16, title 17; Yes saves
-- it), the refusal of an empty or used code (21, title 22), and its members no code reads (5, 20). Named after
-- their members.
INSERT INTO Message VALUES ('GMGUIData', 64, 0, 'English', 'Bank account'), ('GMGUIData', 64, 1, 'English', 'Bank accounts'),
  ('GMGUIData', 64, 2, 'English', 'Filter'), ('GMGUIData', 64, 3, 'English', 'Account'),
  ('GMGUIData', 64, 5, 'English', 'Label'), ('GMGUIData', 64, 6, 'English', 'Identification'),
  ('GMGUIData', 64, 7, 'English', 'New bank account'), ('GMGUIData', 64, 9, 'English', 'Bank account number'),
  ('GMGUIData', 64, 10, 'English', 'Country'), ('GMGUIData', 64, 11, 'English', 'IBAN'),
  ('GMGUIData', 64, 12, 'English', 'IBAN'), ('GMGUIData', 64, 13, 'English', 'Label'),
  ('GMGUIData', 64, 14, 'English', 'bank account(s)'), ('GMGUIData', 64, 15, 'English', 'Bank account list'),
  ('GMGUIData', 64, 16, 'English', 'This IBAN fails its check or is already used. Save it anyway?'),
  ('GMGUIData', 64, 17, 'English', 'IBAN'),
  ('GMGUIData', 64, 18, 'English', 'Label'), ('GMGUIData', 64, 19, 'English', 'IBAN'),
  ('GMGUIData', 64, 20, 'English', 'An IBAN must be unique.'),
  ('GMGUIData', 64, 21, 'English', 'The code is empty or already used: give another code.'),
  ('GMGUIData', 64, 22, 'English', 'Code'),
  ('GMGUIData', 64, 23, 'English', 'Bank'), ('GMGUIData', 64, 24, 'English', 'Bank name'),
  ('GMGUIData', 64, 25, 'English', 'BIC'), ('GMGUIData', 64, 26, 'English', 'Address'),
  ('GMGUIData', 64, 27, 'English', 'Post code'), ('GMGUIData', 64, 28, 'English', 'Town'),
  ('GMGUIData', 64, 29, 'English', 'Country');
-- The bank account list's printed "printed on" line, code and country headings (frmAccountList's EFRHNow,
-- EFRHCode and EFRHLanguage: 30, 31, 32).
INSERT INTO Message VALUES ('GMGUIData', 64, 30, 'English', 'Printed on'), ('GMGUIData', 64, 31, 'English', 'Code'),
  ('GMGUIData', 64, 32, 'English', 'Country');
-- The standard contract list (044 frmStandardContractList, GMGUIData 100: its ELabel, the contract customer
-- filter 11/12), its printed list (GMGUIData 144) and the standard contract editor (mdiStandardContract,
-- GMGUIData 99: its ELabel; 0 is followed by "New" when new and the code), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 100, 0, 'English', 'Code'), ('GMGUIData', 100, 1, 'English', 'Label'),
  ('GMGUIData', 100, 2, 'English', 'Standard contracts'), ('GMGUIData', 100, 3, 'English', 'standard contract(s)'),
  ('GMGUIData', 100, 10, 'English', 'Contract customer'), ('GMGUIData', 100, 11, 'English', 'Filter'),
  ('GMGUIData', 100, 12, 'English', 'Customer'),
  ('GMGUIData', 144, 0, 'English', 'Standard contract list'), ('GMGUIData', 144, 1, 'English', 'Printed on'),
  ('GMGUIData', 144, 3, 'English', 'Code'), ('GMGUIData', 144, 4, 'English', 'Label'),
  ('GMGUIData', 144, 5, 'English', 'Contract customer'), ('GMGUIData', 144, 6, 'English', 'Price group'),
  ('GMGUIData', 99, 0, 'English', 'Standard contract'), ('GMGUIData', 99, 4, 'English', 'Identification'),
  ('GMGUIData', 99, 5, 'English', 'Code'), ('GMGUIData', 99, 6, 'English', 'Price groups'),
  ('GMGUIData', 99, 7, 'English', 'Price groups of the contract'), ('GMGUIData', 99, 12, 'English', 'Label'),
  ('GMGUIData', 99, 13, 'English', 'Contract customer code'), ('GMGUIData', 99, 14, 'English', 'Sale');
-- The pay later linear contracts: list (044 frmPaylaterLinearContractList, GMGUIData 236: its ELabel), printed
-- list (GMGUIData 237: EReportPaylaterLinearContractList) and editor (mdiPaylaterLinearContract, GMGUIData 235:
-- its ELabel; 0 is followed by "New" when new and the code), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 236, 0, 'English', 'Pay later linear contracts'), ('GMGUIData', 236, 1, 'English', 'contract(s)'),
  ('GMGUIData', 236, 2, 'English', 'Filter'), ('GMGUIData', 236, 3, 'English', 'Contract'),
  ('GMGUIData', 237, 0, 'English', 'Pay later linear contract list'), ('GMGUIData', 237, 1, 'English', 'Default ticket'),
  ('GMGUIData', 237, 2, 'English', 'Maximum ticket'), ('GMGUIData', 237, 3, 'English', 'Printed on'),
  ('GMGUIData', 235, 0, 'English', 'Pay later linear contract'), ('GMGUIData', 235, 1, 'English', 'Default ticket'),
  ('GMGUIData', 235, 2, 'English', 'Maximum ticket');
-- The pay later non-linear contracts: list (044 frmPaylaterNoLinearContractList, GMGUIData 239: its ELabel),
-- printed list (GMGUIData 240: EReportPaylaterNoLinearContractList) and editor (mdiPaylaterNoLinearContract,
-- GMGUIData 238: its ELabel; 3 and 4 head the selected tickets' duration bands, 6 replaces the longest band's
-- end, 5 refuses two selected tickets of one duration), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 239, 0, 'English', 'Pay later non-linear contracts'), ('GMGUIData', 239, 1, 'English', 'contract(s)'),
  ('GMGUIData', 239, 2, 'English', 'Filter'), ('GMGUIData', 239, 3, 'English', 'Contract'),
  ('GMGUIData', 240, 0, 'English', 'Pay later non-linear contract list'), ('GMGUIData', 240, 1, 'English', 'Ticket'),
  ('GMGUIData', 240, 2, 'English', 'Printed on'),
  ('GMGUIData', 238, 0, 'English', 'Pay later non-linear contract'), ('GMGUIData', 238, 1, 'English', 'Tickets'),
  ('GMGUIData', 238, 2, 'English', 'Selected tickets'), ('GMGUIData', 238, 3, 'English', 'From'),
  ('GMGUIData', 238, 4, 'English', 'Until'),
  ('GMGUIData', 238, 5, 'English', 'Two selected tickets have the same duration: keep one ticket per duration.'),
  ('GMGUIData', 238, 6, 'English', 'Maximum time');
-- The advert list (044 frmAdvertList, GMGUIData 148: its ELabel), its printed list (GMGUIData 150: EAdvert) and
-- the advert editor (mdiAdvert, GMGUIData 149: its ELabel; 0 is followed by the code), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 148, 0, 'English', 'Code'), ('GMGUIData', 148, 1, 'English', 'Label'),
  ('GMGUIData', 148, 2, 'English', 'Adverts'), ('GMGUIData', 148, 3, 'English', 'advert(s)'),
  ('GMGUIData', 148, 9, 'English', 'Filter'), ('GMGUIData', 148, 10, 'English', 'Advert'),
  ('GMGUIData', 150, 0, 'English', 'Advert list'), ('GMGUIData', 150, 1, 'English', 'Printed on'),
  ('GMGUIData', 150, 3, 'English', 'Code'), ('GMGUIData', 150, 4, 'English', 'Label'),
  ('GMGUIData', 150, 5, 'English', 'Start date'), ('GMGUIData', 150, 6, 'English', 'Message'),
  ('GMGUIData', 149, 0, 'English', 'Advert'), ('GMGUIData', 149, 1, 'English', 'New advert'),
  ('GMGUIData', 149, 5, 'English', 'Identification'), ('GMGUIData', 149, 8, 'English', 'Start date'),
  ('GMGUIData', 149, 9, 'English', 'End date'), ('GMGUIData', 149, 10, 'English', 'Message'),
  ('GMGUIData', 149, 11, 'English', 'Periods');
-- The background list (044 frmBackgroundList, GMGUIData 20: its ELabel, its tool tips 10-15), its printed list
-- (GMGUIData 117: EBackground) and the background editor (mdiBackground, GMGUIData 21: its ELabel; 1 is followed
-- by the code, 0 when new; tool tips 9-14), named after their members.
INSERT INTO Message VALUES ('GMGUIData', 20, 0, 'English', 'Backgrounds'), ('GMGUIData', 20, 1, 'English', 'background(s)'),
  ('GMGUIData', 20, 2, 'English', 'Printer'), ('GMGUIData', 20, 3, 'English', 'Code'),
  ('GMGUIData', 20, 4, 'English', 'Label'), ('GMGUIData', 20, 10, 'English', 'List'),
  ('GMGUIData', 20, 11, 'English', 'Open'), ('GMGUIData', 20, 12, 'English', 'New'),
  ('GMGUIData', 20, 13, 'English', 'Delete'), ('GMGUIData', 20, 14, 'English', 'Print'),
  ('GMGUIData', 20, 15, 'English', 'Close'),
  ('GMGUIData', 117, 0, 'English', 'Background list'), ('GMGUIData', 117, 1, 'English', 'Printed on'),
  ('GMGUIData', 117, 3, 'English', 'Code'), ('GMGUIData', 117, 4, 'English', 'Label'),
  ('GMGUIData', 117, 5, 'English', 'Printer'),
  ('GMGUIData', 21, 0, 'English', 'New background'), ('GMGUIData', 21, 1, 'English', 'Background'),
  ('GMGUIData', 21, 2, 'English', 'background(s)'), ('GMGUIData', 21, 3, 'English', 'Identification'),
  ('GMGUIData', 21, 5, 'English', 'Printer'), ('GMGUIData', 21, 9, 'English', 'Identification'),
  ('GMGUIData', 21, 10, 'English', 'Code'), ('GMGUIData', 21, 11, 'English', 'Printer'),
  ('GMGUIData', 21, 12, 'English', 'Label'), ('GMGUIData', 21, 13, 'English', 'OK'),
  ('GMGUIData', 21, 14, 'English', 'Cancel');
-- GuiData's refusals of a resetting password (GMGData 0: GGData's ELabel), named after their members.
INSERT INTO Message VALUES ('GMGData', 0, 0, 'English', 'Wrong resetting password.'),
  ('GMGData', 0, 1, 'English', 'The resetting password could not be changed.');
-- Companies (GMGData 1: GMCompany's Error_Renamed; 0 ships): a duplicate or receipt printing format not
-- found, the company list's delete refused while the company still holds data (FindSaleAutorisation).
INSERT INTO Message VALUES ('GMGData', 1, 1, 'English', 'Sale authorisation not found'),
  ('GMGData', 1, 2, 'English', 'Duplicate printing format not found'),
  ('GMGData', 1, 3, 'English', 'Receipt printing format not found'),
  ('GMGData', 1, 4, 'English', 'The company still holds data (users, supports, calendars, tickets, price groups, cash desks...) and cannot be deleted.'),
  ('GMGData', 1, 5, 'English', 'Label not found');
-- Contract customers (GMGData 2: GMContractCustomer's Error_renamed): not found, and the column headings of the
-- contract-customer list (the cash desk's New_B2BCustomer, GetObjectsPadPage), from their view columns.
INSERT INTO Message VALUES ('GMGData', 2, 0, 'English', 'Contract customer not found'),
  ('GMGData', 2, 1, 'English', 'Contract not found'), ('GMGData', 2, 2, 'English', 'Code'),
  ('GMGData', 2, 3, 'English', 'Name'), ('GMGData', 2, 4, 'English', 'Postcode'),
  ('GMGData', 2, 5, 'English', 'Town'), ('GMGData', 2, 6, 'English', 'Country'),
  ('GMGData', 2, 7, 'English', 'Client type'), ('GMGData', 2, 8, 'English', 'External reference'),
  ('GMGData', 2, 9, 'English', 'Company');
-- Users (GMGData 4: GMCashier's Error_Renamed; 0 ships): a profile given to users can't be deleted.
INSERT INTO Message VALUES ('GMGData', 4, 1, 'English', 'This profile is given to users and cannot be deleted.');
-- Tickets (GMGData 5: GMTicket's Error_Renamed; 21-27 ship): not found, the package's shares, the end of validity,
-- the labels of the links that block a ticket's delete ("<label> <company> - <code>"), a bed-day contract's ticket.
INSERT INTO Message VALUES ('GMGData', 5, 0, 'English', 'Product type not found'),
  ('GMGData', 5, 1, 'English', 'Customer type not found'), ('GMGData', 5, 2, 'English', 'Unit not found'),
  ('GMGData', 5, 3, 'English', 'Ticket not found'), ('GMGData', 5, 4, 'English', 'Linked ticket not found'),
  ('GMGData', 5, 5, 'English', 'Printing format not found'),
  ('GMGData', 5, 7, 'English', 'Ticket parameters not found'),
  ('GMGData', 5, 8, 'English', 'The shares of the package''s tickets do not add up to 100%.'),
  ('GMGData', 5, 9, 'English', 'Ticket'), ('GMGData', 5, 10, 'English', 'Ticket group'),
  ('GMGData', 5, 11, 'English', 'Package'),
  ('GMGData', 5, 12, 'English', 'The end of validity of this ticket cannot be calculated.'),
  ('GMGData', 5, 13, 'English', 'Printing format'), ('GMGData', 5, 14, 'English', 'Support'),
  ('GMGData', 5, 15, 'English', 'Bed day contract'),
  ('GMGData', 5, 16, 'English', 'This ticket is used in a bed day contract and cannot be deleted.'),
  ('GMGData', 5, 17, 'English', 'Ticket label not found'),
  ('GMGData', 5, 18, 'English', 'Product type label not found'),
  ('GMGData', 5, 19, 'English', 'Customer type label not found'),
  ('GMGData', 5, 20, 'English', 'Unit label not found'),
  ('GMGData', 5, 28, 'English', 'The end of validity date of the list item cannot be read.');
-- Ticket groups (GMGData 6: GMTicketGroup's Error_Renamed), named after their members.
INSERT INTO Message VALUES ('GMGData', 6, 0, 'English', 'Group type not found'),
  ('GMGData', 6, 1, 'English', 'Group not found'), ('GMGData', 6, 2, 'English', 'Linked ticket not found');
-- More info (GMGData 7: GMMoreInfo's Error_Renamed): not found, and the label of a more info that uses an info list
-- ("More info : <code>").
INSERT INTO Message VALUES ('GMGData', 7, 0, 'English', 'More info not found'),
  ('GMGData', 7, 1, 'English', 'Info list not found'), ('GMGData', 7, 2, 'English', 'Info list item not found'),
  ('GMGData', 7, 3, 'English', 'The info list has no item'), ('GMGData', 7, 4, 'English', 'More info'),
  ('GMGData', 7, 5, 'English', 'Linked more info not found');
-- Price groups (GMGData 8: GMPriceGroup's Error_Renamed): not found, a delete refused by a contract that uses the
-- price group, the labels of the links ("<label> <company> - <code>") and the list's column headings.
INSERT INTO Message VALUES ('GMGData', 8, 0, 'English', 'Price group not found'),
  ('GMGData', 8, 1, 'English', 'Price not found'), ('GMGData', 8, 2, 'English', 'Default price group not found'),
  ('GMGData', 8, 3, 'English', 'No price for this date'), ('GMGData', 8, 4, 'English', 'Contract customer'),
  ('GMGData', 8, 5, 'English', 'Cash desk model'), ('GMGData', 8, 6, 'English', 'Block contract'),
  ('GMGData', 8, 7, 'English', 'This price group is used by a block contract and cannot be deleted.'),
  ('GMGData', 8, 8, 'English', 'Price group'),
  ('GMGData', 8, 9, 'English', 'This price group is used by a bed contract and cannot be deleted.'),
  ('GMGData', 8, 11, 'English', 'Bed contract'), ('GMGData', 8, 13, 'English', 'Bed day contract'),
  ('GMGData', 8, 14, 'English', 'This price group is used by a reservation contract and cannot be deleted.'),
  ('GMGData', 8, 15, 'English', 'Reservation contract'),
  ('GMGData', 8, 16, 'English', 'This price group is used by a ride contract and cannot be deleted.'),
  ('GMGData', 8, 17, 'English', 'Ride contract'),
  ('GMGData', 8, 18, 'English', 'This price group is used by a commission contract and cannot be deleted.'),
  ('GMGData', 8, 19, 'English', 'Code'), ('GMGData', 8, 20, 'English', 'Name'),
  ('GMGData', 8, 21, 'English', 'Company');
-- Calendars and periods (GMGData 9: GMPlanning's Error_Renamed), named after their members.
INSERT INTO Message VALUES ('GMGData', 9, 0, 'English', 'Calendar not found'),
  ('GMGData', 9, 1, 'English', 'No period type of the calendar covers this date'),
  ('GMGData', 9, 2, 'English', 'Period not found'), ('GMGData', 9, 3, 'English', 'The calendar has no period type'),
  ('GMGData', 9, 4, 'English', 'The calendar has no period');
-- Printing (GMGData 10: GMPrinting's Error_Renamed), named after their members.
INSERT INTO Message VALUES ('GMGData', 10, 0, 'English', 'The printing format has no text field'),
  ('GMGData', 10, 1, 'English', 'Advert not found'), ('GMGData', 10, 2, 'English', 'Printing format not found'),
  ('GMGData', 10, 3, 'English', 'Support not found'), ('GMGData', 10, 4, 'English', 'Background not found'),
  ('GMGData', 10, 5, 'English', 'Printer type not found'), ('GMGData', 10, 6, 'English', 'Advert message not found'),
  ('GMGData', 10, 7, 'English', 'Paper not found'), ('GMGData', 10, 8, 'English', 'Picture not found'),
  ('GMGData', 10, 9, 'English', 'No paper found');
-- Cash desks (GMGData 11: GMCashDesk's Error_Renamed; 0 ships), named after their members.
INSERT INTO Message VALUES ('GMGData', 11, 1, 'English', 'Cash desk model not found'),
  ('GMGData', 11, 2, 'English', 'The cash desk model is not linked to this company'),
  ('GMGData', 11, 3, 'English', 'Master cash desk not found'),
  ('GMGData', 11, 4, 'English', 'No cash desk has this lock key'),
  ('GMGData', 11, 5, 'English', 'Central cash desk not found'),
  ('GMGData', 11, 6, 'English', 'Cash desk type not found'),
  ('GMGData', 11, 7, 'English', 'No cash desk code for this lock key'),
  ('GMGData', 11, 8, 'English', 'No cash desk found'), ('GMGData', 11, 9, 'English', 'No cash desk model found');
-- Payment data (GMGData 12: GMPayment's Error_Renamed; 1 ships), named after their members.
INSERT INTO Message VALUES ('GMGData', 12, 0, 'English', 'Account not found'),
  ('GMGData', 12, 2, 'English', 'Tax not found'), ('GMGData', 12, 3, 'English', 'Payment type not found'),
  ('GMGData', 12, 4, 'English', 'Tax rate not found'), ('GMGData', 12, 5, 'English', 'No tax has this rate'),
  ('GMGData', 12, 6, 'English', 'No payment type can be used for sales'),
  ('GMGData', 12, 7, 'English', 'Linked more info not found');
-- GuiData's company editor (GMGData 13: GCompany's Error_Renamed, in GCompanyEnum): mandatory fields, a calendar,
-- account or price group of another company, a service the company is not granted (Allow).
INSERT INTO Message VALUES ('GMGData', 13, 0, 'English', 'The company needs its code.'),
  ('GMGData', 13, 1, 'English', 'The company needs its name.'),
  ('GMGData', 13, 2, 'English', 'This account belongs to another company.'),
  ('GMGData', 13, 3, 'English', 'This account belongs to another company.'),
  ('GMGData', 13, 4, 'English', 'The weather calendar belongs to another company.'),
  ('GMGData', 13, 5, 'English', 'The activity calendar belongs to another company.'),
  ('GMGData', 13, 6, 'English', 'The day code calendar belongs to another company.'),
  ('GMGData', 13, 7, 'English', 'The duplicate support is not valid.'),
  ('GMGData', 13, 8, 'English', 'The receipt support is not valid.'),
  ('GMGData', 13, 9, 'English', 'The price group belongs to another company.'),
  ('GMGData', 13, 10, 'English', 'The price group must be a described price group.'),
  ('GMGData', 13, 11, 'English', 'The price group must not belong to a group.'),
  ('GMGData', 13, 12, 'English', 'The printing format is not valid.'),
  ('GMGData', 13, 13, 'English', 'Access refused: the company is not granted this service.');
-- GuiData's currency editor and list (GMGData 15: GCurrency's MessageEnum): mandatory fields, the rounding, and the
-- main currency and the euro, which can't be deleted (Payment > Currencies, Delete).
INSERT INTO Message VALUES ('GMGData', 15, 0, 'English', 'The currency needs its code.'),
  ('GMGData', 15, 1, 'English', 'The currency needs its alphabetic code.'),
  ('GMGData', 15, 2, 'English', 'The currency needs its label.'),
  ('GMGData', 15, 3, 'English', 'The currency needs its format.'),
  ('GMGData', 15, 4, 'English', 'The currency needs its currency type.'),
  ('GMGData', 15, 5, 'English', 'The currency needs its rounding rule.'),
  ('GMGData', 15, 6, 'English', 'The precision must not be greater than the business rounding.'),
  ('GMGData', 15, 7, 'English', 'The main currency and the euro cannot be deleted.'),
  ('GMGData', 15, 8, 'English', 'The currency needs its ISO code.');
-- GuiData's tax editor (GMGData 16: GTax's EError), mandatory fields.
INSERT INTO Message VALUES ('GMGData', 16, 0, 'English', 'The tax needs its company.'),
  ('GMGData', 16, 1, 'English', 'The tax needs its code.'), ('GMGData', 16, 2, 'English', 'The tax needs its label.');
-- GuiData's payment type editor and list (GMGData 17: GPaymentType's Error_Renamed): mandatory fields, the cash and
-- term payment types of the configuration, a tape key already taken (the message is followed by the payment's code).
INSERT INTO Message VALUES ('GMGData', 17, 0, 'English', 'The payment type needs its code.'),
  ('GMGData', 17, 1, 'English', 'The payment type needs its label.'),
  ('GMGData', 17, 2, 'English', 'The cash and term payment types of the configuration cannot be deleted.'),
  ('GMGData', 17, 3, 'English', 'This associated key is already used by another payment type.');
-- GuiData's product type editor (GMGData 18: GProductType's EError), mandatory fields.
INSERT INTO Message VALUES ('GMGData', 18, 0, 'English', 'The product type needs its company.'),
  ('GMGData', 18, 1, 'English', 'The product type needs its code.'),
  ('GMGData', 18, 2, 'English', 'The product type needs its label.');
-- GuiData's customer type editor (GMGData 19: GCustomerType's Error_Renamed), mandatory fields.
INSERT INTO Message VALUES ('GMGData', 19, 0, 'English', 'The customer type needs its company.'),
  ('GMGData', 19, 1, 'English', 'The customer type needs its code.'),
  ('GMGData', 19, 2, 'English', 'The customer type needs its label.');
-- GuiData's ticket editor (GMGData 21: GTicket's EError): mandatory fields, the unit range, a package's tickets,
-- a sale outside the ticket's calendar.
INSERT INTO Message VALUES ('GMGData', 21, 0, 'English', 'The ticket needs its company.'),
  ('GMGData', 21, 1, 'English', 'The ticket needs its label.'),
  ('GMGData', 21, 2, 'English', 'The ticket needs its type.'),
  ('GMGData', 21, 3, 'English', 'The ticket needs its price mode.'),
  ('GMGData', 21, 4, 'English', 'The ticket needs its product type.'),
  ('GMGData', 21, 5, 'English', 'The ticket needs its customer type.'),
  ('GMGData', 21, 6, 'English', 'The ticket needs its unit.'),
  ('GMGData', 21, 9, 'English', 'The minimum unit must not be greater than the maximum unit.'),
  ('GMGData', 21, 10, 'English', 'The unit range overlaps another ticket with the same code.'),
  ('GMGData', 21, 19, 'English', 'A package must have 1 as its minimum and maximum unit.'),
  ('GMGData', 21, 20, 'English', 'Only a package can hold tickets.'),
  ('GMGData', 21, 21, 'English', 'Only a simple ticket can be put in a package.'),
  ('GMGData', 21, 22, 'English', 'A package can only hold tickets of its own company.'),
  ('GMGData', 21, 23, 'English', 'No period of the ticket''s calendar covers this date: the ticket cannot be sold.');
-- GuiData's print layout editor: text fields (GMGData 23: GTextField's EError), bar code fields (24: GBarCodeField's
-- Error_Renamed) and picture fields (25: GPictureField's EError), mandatory fields.
INSERT INTO Message VALUES ('GMGData', 23, 0, 'English', 'The text field needs its company.'),
  ('GMGData', 23, 1, 'English', 'The text field needs its internal reference.'),
  ('GMGData', 23, 2, 'English', 'The text field needs its label.'),
  ('GMGData', 23, 3, 'English', 'The text field needs its printing format.'),
  ('GMGData', 23, 4, 'English', 'The text field cannot be prepared for editing.'),
  ('GMGData', 24, 0, 'English', 'The bar code field needs its company.'),
  ('GMGData', 24, 1, 'English', 'The bar code field needs its label.'),
  ('GMGData', 24, 2, 'English', 'The bar code field needs its printing format.'),
  ('GMGData', 25, 0, 'English', 'The picture field needs its company.'),
  ('GMGData', 25, 1, 'English', 'The picture field needs its label.'),
  ('GMGData', 25, 2, 'English', 'The picture field needs its printing format.');
-- GuiData's support editor (GMGData 26: GSupport's EError), mandatory fields.
INSERT INTO Message VALUES ('GMGData', 26, 0, 'English', 'The support needs its company.'),
  ('GMGData', 26, 1, 'English', 'The support needs its code.'),
  ('GMGData', 26, 2, 'English', 'The support needs its label.');
-- GuiData's user editor and the login (GMGData 28: GCashier's Error_Renamed; 7 and 8 ship): mandatory fields, a
-- calendar or profile of another company, no activity period now, and the administrator's name (EAdminName).
INSERT INTO Message VALUES ('GMGData', 28, 0, 'English', 'The user needs its code.'),
  ('GMGData', 28, 1, 'English', 'The user needs its company.'),
  ('GMGData', 28, 2, 'English', 'No period of the user''s activity calendar covers this moment.'),
  ('GMGData', 28, 3, 'English', 'The calendar belongs to another company.'),
  ('GMGData', 28, 4, 'English', 'The user needs its name.'),
  ('GMGData', 28, 5, 'English', 'The user needs its profile.'),
  ('GMGData', 28, 6, 'English', 'The profile belongs to another company.'),
  ('GMGData', 28, 9, 'English', 'This user''s validity date is over.'),
  ('GMGData', 28, 10, 'English', 'Administrator');
-- GuiData's cash desk model editor and the cash desk's login (GMGData 30: GCashDeskModel's Error_Renamed): mandatory
-- fields, a calendar, account, price group, group or contract customer of a company the model may not use.
INSERT INTO Message VALUES ('GMGData', 30, 0, 'English', 'The cash desk model needs its company.'),
  ('GMGData', 30, 1, 'English', 'The cash desk model needs its code.'),
  ('GMGData', 30, 2, 'English', 'The cash desk model needs its label.'),
  ('GMGData', 30, 3, 'English', 'The calendar belongs to another company.'),
  ('GMGData', 30, 4, 'English', 'The account belongs to another company.'),
  ('GMGData', 30, 5, 'English', 'The account''s company cannot be linked to this cash desk model.'),
  ('GMGData', 30, 6, 'English', 'This company cannot be linked to this cash desk model.'),
  ('GMGData', 30, 7, 'English', 'The price group''s company cannot be linked to this cash desk model.'),
  ('GMGData', 30, 8, 'English', 'The group''s company cannot be linked to this cash desk model.'),
  ('GMGData', 30, 9, 'English', 'Wrong password for this cash desk model.'),
  ('GMGData', 30, 10, 'English', 'No period of the cash desk model''s calendar covers this moment.'),
  ('GMGData', 30, 11, 'English', 'This cash desk model is not valid.'),
  ('GMGData', 30, 12, 'English', 'The contract customer''s company cannot be linked to this cash desk model.');
-- GuiData's calendar editor (GMGData 31: GCalendar's Error_Renamed), period types (32: GPeriodType's Error_Renamed:
-- none in an activity or sale calendar, followed by the calendar) and periods (33: GPeriod's EError).
INSERT INTO Message VALUES ('GMGData', 31, 0, 'English', 'The calendar needs its company.'),
  ('GMGData', 31, 1, 'English', 'The calendar needs its code.'),
  ('GMGData', 31, 2, 'English', 'The calendar needs its label.'),
  ('GMGData', 31, 3, 'English', 'The calendar needs its type.'),
  ('GMGData', 31, 7, 'English', 'This calendar is used by a bed contract and cannot be deleted.'),
  ('GMGData', 32, 0, 'English', 'The period type needs its company.'),
  ('GMGData', 32, 1, 'English', 'The period type needs its code.'),
  ('GMGData', 32, 2, 'English', 'The period type needs its label.'),
  ('GMGData', 32, 3, 'English', 'The period type needs its calendar.'),
  ('GMGData', 32, 4, 'English', 'An activity or sale calendar cannot have period types.'),
  ('GMGData', 32, 6, 'English', 'This period type is used by a bed contract and cannot be deleted.'),
  ('GMGData', 33, 0, 'English', 'The period needs its company.'),
  ('GMGData', 33, 1, 'English', 'The period needs its calendar.'),
  ('GMGData', 33, 2, 'English', 'The period needs its period type.'),
  ('GMGData', 33, 3, 'English', 'The period needs its start date.'),
  ('GMGData', 33, 4, 'English', 'The period needs its end date.');
-- GuiData's price group editor (GMGData 34: GPriceGroup's EError): mandatory fields, the company's standard price
-- group, copies of prices and discounts, links to period types.
INSERT INTO Message VALUES ('GMGData', 34, 0, 'English', 'The price group needs its company.'),
  ('GMGData', 34, 1, 'English', 'The price group needs its code.'),
  ('GMGData', 34, 2, 'English', 'The price group needs its label.'),
  ('GMGData', 34, 3, 'English', 'The price group needs its type.'),
  ('GMGData', 34, 4, 'English', 'The price group needs its calendar.'),
  ('GMGData', 34, 5, 'English', 'A discount price group needs its base price group.'),
  ('GMGData', 34, 6, 'English', 'The company''s standard price group cannot be deleted.'),
  ('GMGData', 34, 9, 'English', 'The ticket group is not valid.'),
  ('GMGData', 34, 10, 'English', 'The base price group is not valid.'),
  ('GMGData', 34, 11, 'English', 'The calendar is not valid.'),
  ('GMGData', 34, 12, 'English', 'Prices can only be copied from a price group with the same calendar.'),
  ('GMGData', 34, 13, 'English', 'Prices can only be copied from a price group of the same company.'),
  ('GMGData', 34, 14, 'English', 'Only a discount price group can be linked to a period type.'),
  ('GMGData', 34, 15, 'English', 'The period type belongs to another company.'),
  ('GMGData', 34, 16, 'English', 'The period type is not in the calendar of the base price group.'),
  ('GMGData', 34, 17, 'English', 'Prices can only be copied from a price group of the same type.'),
  ('GMGData', 34, 18, 'English', 'Discounts can only be copied from a price group of the same company.'),
  ('GMGData', 34, 19, 'English', 'Discounts can only be copied from a price group with the same calendar.'),
  ('GMGData', 34, 20, 'English', 'Discounts can only be copied from a price group of the same type.');
-- GuiData's prices (GMGData 35: GPrice's EError): mandatory fields, a period type of another calendar.
INSERT INTO Message VALUES ('GMGData', 35, 0, 'English', 'The price needs its company.'),
  ('GMGData', 35, 1, 'English', 'The price needs its price group.'),
  ('GMGData', 35, 2, 'English', 'The price needs its ticket.'),
  ('GMGData', 35, 3, 'English', 'The price needs its period type.'),
  ('GMGData', 35, 4, 'English', 'The price needs its currency.'),
  ('GMGData', 35, 5, 'English', 'The period type is not in the price group''s calendar.'),
  ('GMGData', 35, 6, 'English', 'The ticket is not valid.');
-- GuiData's more info editor (GMGData 38: GMoreInfo's EError): mandatory fields, one used by a printing format
-- (followed by its company and code), a system more info.
INSERT INTO Message VALUES ('GMGData', 38, 0, 'English', 'The more info needs its company.'),
  ('GMGData', 38, 1, 'English', 'The more info needs its code.'),
  ('GMGData', 38, 2, 'English', 'The more info needs its label.'),
  ('GMGData', 38, 3, 'English', 'The more info needs its type.'),
  ('GMGData', 38, 4, 'English', 'This more info is used by a printing format and cannot be hidden.'),
  ('GMGData', 38, 5, 'English', 'A system more info cannot be deleted.');
-- GuiData's ticket parameters (GMGData 41: GParamTicket's Error_Renamed), mandatory fields.
INSERT INTO Message VALUES ('GMGData', 41, 0, 'English', 'The ticket parameters need their company.'),
  ('GMGData', 41, 1, 'English', 'The ticket parameters need their price group.'),
  ('GMGData', 41, 2, 'English', 'The ticket parameters need their ticket.'),
  ('GMGData', 41, 3, 'English', 'The ticket parameters need their price mode.');
-- GuiData's contract customer editor and the cash desk's sale (GMGData 42: GDataContractCustomer's Error_Renamed).
INSERT INTO Message VALUES ('GMGData', 42, 0, 'English', 'The contract customer needs its company.'),
  ('GMGData', 42, 1, 'English', 'The contract customer needs its code.'),
  ('GMGData', 42, 2, 'English', 'The contract customer needs its name.'),
  ('GMGData', 42, 3, 'English', 'The activity calendar belongs to another company.'),
  ('GMGData', 42, 4, 'English', 'No period of the contract customer''s calendar covers this moment: no sale to it now.');
-- GuiData's contract editor (GMGData 43: GContract's Error_Renamed).
INSERT INTO Message VALUES ('GMGData', 43, 0, 'English', 'The contract needs its company.'),
  ('GMGData', 43, 1, 'English', 'The contract needs its code.'),
  ('GMGData', 43, 2, 'English', 'This price group cannot be linked to the contract.'),
  ('GMGData', 43, 3, 'English', 'The contract needs its contract customer.'),
  ('GMGData', 43, 4, 'English', 'The contract needs its label.');
-- GuiData's info list items (GMGData 44: GInfoListItem's Error_Renamed), papers (45: GPaper's Error_Renamed) and
-- loaded pictures (46: GPictureLoaded's EError), mandatory fields.
INSERT INTO Message VALUES ('GMGData', 44, 0, 'English', 'The item needs its company.'),
  ('GMGData', 44, 1, 'English', 'The item needs its code.'),
  ('GMGData', 44, 2, 'English', 'The item needs its label.'),
  ('GMGData', 44, 3, 'English', 'The item needs its info list.'),
  ('GMGData', 45, 0, 'English', 'The paper needs its company.'),
  ('GMGData', 45, 1, 'English', 'The paper needs its code.'),
  ('GMGData', 45, 2, 'English', 'The paper needs its label.'),
  ('GMGData', 46, 0, 'English', 'The picture needs its company.'),
  ('GMGData', 46, 1, 'English', 'The picture needs its printer type.'),
  ('GMGData', 46, 2, 'English', 'The picture needs its code.'),
  ('GMGData', 46, 3, 'English', 'The picture needs its label.');
-- The default data and system info lists a new company gets (GMGData 48: GCompany's EDefaultDataLabel, 49: the
-- info list types, 54: the group types), the members the shipped rows leave out.
INSERT INTO Message VALUES ('GMGData', 48, 10, 'English', 'GESKI'), ('GMGData', 49, 0, 'English', 'Standard'),
  ('GMGData', 54, 16, 'English', 'Product information');
-- The print layout's information fields (GMGData 58: GData's EInfoCode), the members the shipped rows leave out.
INSERT INTO Message VALUES ('GMGData', 58, 0, 'English', 'None'),
  ('GMGData', 58, 19, 'English', 'Linked ticket code'), ('GMGData', 58, 20, 'English', 'Linked ticket label'),
  ('GMGData', 58, 107, 'English', 'Main ticket amount'), ('GMGData', 58, 108, 'English', 'Order currency code'),
  ('GMGData', 58, 109, 'English', 'Entry client code'), ('GMGData', 58, 110, 'English', 'Code 128'),
  ('GMGData', 58, 111, 'English', 'Customer name (bold)'), ('GMGData', 58, 112, 'English', 'Number (bold)'),
  ('GMGData', 58, 113, 'English', 'Value date');
-- The services of the company editor (GMGData 59: GServiceDef's EServiceLabel), the members the shipped rows leave out.
INSERT INTO Message VALUES ('GMGData', 59, 8, 'English', 'Weather calendar'),
  ('GMGData', 59, 22, 'English', 'Package'), ('GMGData', 59, 37, 'English', 'Bed contract'),
  ('GMGData', 59, 48, 'English', 'Sale to other company'), ('GMGData', 59, 85, 'English', 'Loyalty'),
  ('GMGData', 59, 86, 'English', 'Resource'), ('GMGData', 59, 113, 'English', 'Reservation contract'),
  ('GMGData', 59, 130, 'English', 'Reservation'), ('GMGData', 59, 148, 'English', 'Access supervisor'),
  ('GMGData', 59, 149, 'English', 'Configuration'), ('GMGData', 59, 150, 'English', 'Network'),
  ('GMGData', 59, 151, 'English', 'Network update'), ('GMGData', 59, 152, 'English', 'Equipment'),
  ('GMGData', 59, 153, 'English', 'Equipment update'), ('GMGData', 59, 154, 'English', 'Lane'),
  ('GMGData', 59, 155, 'English', 'Lane update'), ('GMGData', 59, 156, 'English', 'Gate'),
  ('GMGData', 59, 157, 'English', 'Gate update'), ('GMGData', 59, 158, 'English', 'Sector'),
  ('GMGData', 59, 159, 'English', 'Sector update'), ('GMGData', 59, 160, 'English', 'Event type'),
  ('GMGData', 59, 161, 'English', 'Event type update'), ('GMGData', 59, 162, 'English', 'Event'),
  ('GMGData', 59, 163, 'English', 'Event update'), ('GMGData', 59, 164, 'English', 'Supervision'),
  ('GMGData', 59, 165, 'English', 'Supervision activation'),
  ('GMGData', 59, 166, 'English', 'Supervision deactivation'), ('GMGData', 59, 167, 'English', 'Supervision reset'),
  ('GMGData', 59, 168, 'English', 'Supervision control'), ('GMGData', 59, 169, 'English', 'Import'),
  ('GMGData', 59, 170, 'English', 'Export'), ('GMGData', 59, 252, 'English', 'External inventory');
-- GuiData's cash desk types (GMGData 62: GCashDeskType's Error_Renamed).
INSERT INTO Message VALUES ('GMGData', 62, 1, 'English', 'The cash desk type needs its code.'),
  ('GMGData', 62, 2, 'English', 'The cash desk type needs its label.'),
  ('GMGData', 62, 3, 'English', 'A system cash desk type cannot be deleted.');
-- The ticket editor's sale validity rule combo (GMGData 64: GData's ESaleValidityRule), named after their members.
INSERT INTO Message VALUES ('GMGData', 64, 0, 'English', 'None'), ('GMGData', 64, 1, 'English', 'Sale date'),
  ('GMGData', 64, 2, 'English', 'Start of validity date'), ('GMGData', 64, 3, 'English', 'End of validity date');
-- The card types that BririRix's translations and values offer (GMGData 65: GData's ECardType), named after their
-- members and comments.
INSERT INTO Message VALUES ('GMGData', 65, 0, 'English', 'CMQ'), ('GMGData', 65, 1, 'English', 'Privative'),
  ('GMGData', 65, 3, 'English', 'Club'), ('GMGData', 65, 4, 'English', 'Action'),
  ('GMGData', 65, 5, 'English', 'Tempo'), ('GMGData', 65, 6, 'English', 'Liberty'),
  ('GMGData', 65, 7, 'English', 'Privilege'), ('GMGData', 65, 8, 'English', 'Hobbies'),
  ('GMGData', 65, 9, 'English', 'Hotel'), ('GMGData', 65, 10, 'English', 'Activity'),
  ('GMGData', 65, 11, 'English', 'Subscription'), ('GMGData', 65, 20, 'English', 'STGM loyalty'),
  ('GMGData', 65, 21, 'English', 'Free time'), ('GMGData', 65, 22, 'English', 'Loyalty miles');
-- Action pads (GMGData 68: GActionPad's EError).
INSERT INTO Message VALUES ('GMGData', 68, 0, 'English', 'The action pad needs its company.'),
  ('GMGData', 68, 1, 'English', 'The action pad needs its code.'),
  ('GMGData', 68, 2, 'English', 'The action pad needs its label.'),
  ('GMGData', 68, 3, 'English', 'The action pad needs its description.'),
  ('GMGData', 68, 4, 'English', 'A system action pad cannot be changed.'),
  ('GMGData', 68, 5, 'English', 'Action pad not found');
-- The codes GuiData proposes for new items (GMGData 70: GCodeGenerator's EError_Code): every code is taken.
INSERT INTO Message VALUES ('GMGData', 70, 1, 'English', 'No free cash desk model code is left.'),
  ('GMGData', 70, 2, 'English', 'No free group code is left.'),
  ('GMGData', 70, 3, 'English', 'No free currency code is left.'),
  ('GMGData', 70, 4, 'English', 'No free more info code is left.'),
  ('GMGData', 70, 5, 'English', 'No free calendar code is left.'),
  ('GMGData', 70, 6, 'English', 'No free tax code is left.'),
  ('GMGData', 70, 7, 'English', 'No free price group code is left.'),
  ('GMGData', 70, 8, 'English', 'No free info list code is left.'),
  ('GMGData', 70, 9, 'English', 'No free info list item code is left.'),
  ('GMGData', 70, 10, 'English', 'No free period type code is left.'),
  ('GMGData', 70, 11, 'English', 'No free printing format code is left.'),
  ('GMGData', 70, 12, 'English', 'No free support code is left.'),
  ('GMGData', 70, 13, 'English', 'No free customer type code is left.'),
  ('GMGData', 70, 14, 'English', 'No free product type code is left.'),
  ('GMGData', 70, 15, 'English', 'No free unit code is left.'),
  ('GMGData', 70, 16, 'English', 'No free ticket code is left.'),
  ('GMGData', 70, 17, 'English', 'No free support type code is left.');
-- A support no printer can take (GMGData 71: GPrintSupport's ELabel; "<1 or 2> <0>", followed by the support).
INSERT INTO Message VALUES ('GMGData', 71, 0, 'English', 'Check the device configuration.'),
  ('GMGData', 71, 1, 'English', 'No printer can print this support.'),
  ('GMGData', 71, 2, 'English', 'No printer can cancel this support.');
-- Pay-later contracts (GMGData 72/74: GPaylaterLinearContract's and GPaylaterNoLinearContract's Error_Renamed; 73/75:
-- their GM modules' EFindContract) and the ticket editor's pay-later type combos (76: EPaylaterContractType).
INSERT INTO Message VALUES ('GMGData', 72, 0, 'English', 'The pay-later contract needs its company.'),
  ('GMGData', 72, 1, 'English', 'The pay-later contract needs its code.'),
  ('GMGData', 72, 2, 'English', 'The pay-later contract needs its label.'),
  ('GMGData', 72, 3, 'English', 'The pay-later contract needs its ticket.'),
  ('GMGData', 73, 0, 'English', 'Pay-later contract not found'),
  ('GMGData', 74, 0, 'English', 'The pay-later contract needs its company.'),
  ('GMGData', 74, 1, 'English', 'The pay-later contract needs its code.'),
  ('GMGData', 74, 2, 'English', 'The pay-later contract needs its label.'),
  ('GMGData', 75, 0, 'English', 'Pay-later contract not found'), ('GMGData', 76, 0, 'English', 'None'),
  ('GMGData', 76, 1, 'English', 'Linear'), ('GMGData', 76, 2, 'English', 'Not linear');
-- Data presentations (GMGData 77: GDataPresentation's EError; ENotFound followed by the company and data type, e.g.
-- an import into a company without its data presentations).
INSERT INTO Message VALUES ('GMGData', 77, 0, 'English', 'The data presentation needs its company.'),
  ('GMGData', 77, 1, 'English', 'The data presentation needs its data type.'),
  ('GMGData', 77, 2, 'English', 'Data presentation not found');
-- The link types of the ticket editor's linked tickets and the ticket list (GMGData 78: GData's ELinkTicketType).
INSERT INTO Message VALUES ('GMGData', 78, 0, 'English', 'Mandatory'), ('GMGData', 78, 1, 'English', 'Recommended'),
  ('GMGData', 78, 2, 'English', 'Optional'), ('GMGData', 78, 3, 'English', 'Merchandise'),
  ('GMGData', 78, 4, 'English', 'Product');
-- GData's proxy (GMGData 81: GDataProxy's Error_Renamed), named after their members.
INSERT INTO Message VALUES ('GMGData', 81, 0, 'English', 'Product not found'),
  ('GMGData', 81, 1, 'English', 'Payment type not found'), ('GMGData', 81, 2, 'English', 'Currency not found'),
  ('GMGData', 81, 3, 'English', 'Contract customer not found'),
  ('GMGData', 81, 4, 'English', 'Price group not found'), ('GMGData', 81, 5, 'English', 'Company not found'),
  ('GMGData', 81, 6, 'English', 'Product type not found'), ('GMGData', 81, 7, 'English', 'Customer type not found'),
  ('GMGData', 81, 8, 'English', 'Unit not found'), ('GMGData', 81, 9, 'English', 'User not found'),
  ('GMGData', 81, 10, 'English', 'More info not found'), ('GMGData', 81, 11, 'English', 'Support not found'),
  ('GMGData', 81, 12, 'English', 'Cash desk model not found'), ('GMGData', 81, 13, 'English', 'Cash desk not found'),
  ('GMGData', 81, 14, 'English', 'Calendar not found'), ('GMGData', 81, 15, 'English', 'Printing format not found'),
  ('GMGData', 81, 16, 'English', 'Validity not found'), ('GMGData', 81, 17, 'English', 'Group not found'),
  ('GMGData', 81, 18, 'English', 'Action pad not found'),
  ('GMGData', 81, 19, 'English', 'Data presentation not found'),
  ('GMGData', 81, 20, 'English', 'Info list not found'), ('GMGData', 81, 21, 'English', 'Info list items not found'),
  ('GMGData', 81, 22, 'English', 'Info list item not found'), ('GMGData', 81, 23, 'English', 'Tax not found');
-- The information window (046 frmInfo, GMGUIInfo 1: its EMessage, every member): the title, the tabs
-- (activation key, Windows, ODBC, files, language), the dongle frame, the software tab's headings and rows
-- (version, paths, language, season, cash desk, issuing company, databases' photos, access control data), the
-- files tab's headings, folders and not-found text, the export's question and notice, the language tab's
-- check boxes and buttons (156 is followed by the DTA version, 157 the taskbar notice), named after their
-- members.
INSERT INTO Message VALUES ('GMGUIInfo', 1, 0, 'English', 'Nothing'), ('GMGUIInfo', 1, 1, 'English', 'Information'),
  ('GMGUIInfo', 1, 3, 'English', 'Activation key'),
  ('GMGUIInfo', 1, 4, 'English', 'The activation key of this installation (copied to the clipboard):'),
  ('GMGUIInfo', 1, 6, 'English', 'Windows'), ('GMGUIInfo', 1, 7, 'English', 'Can''t read the serial number'),
  ('GMGUIInfo', 1, 8, 'English', 'ODBC'), ('GMGUIInfo', 1, 9, 'English', 'Files'),
  ('GMGUIInfo', 1, 10, 'English', 'Language'), ('GMGUIInfo', 1, 11, 'English', 'Property'),
  ('GMGUIInfo', 1, 12, 'English', 'Value'), ('GMGUIInfo', 1, 13, 'English', 'Property'),
  ('GMGUIInfo', 1, 14, 'English', 'Value'), ('GMGUIInfo', 1, 15, 'English', 'Version'),
  ('GMGUIInfo', 1, 16, 'English', 'Path'), ('GMGUIInfo', 1, 17, 'English', 'Installation path'),
  ('GMGUIInfo', 1, 18, 'English', 'Program path'), ('GMGUIInfo', 1, 19, 'English', 'Current path'),
  ('GMGUIInfo', 1, 20, 'English', 'Shared path'), ('GMGUIInfo', 1, 21, 'English', 'Temporary path'),
  ('GMGUIInfo', 1, 22, 'English', 'Active language'), ('GMGUIInfo', 1, 23, 'English', 'Active season'),
  ('GMGUIInfo', 1, 24, 'English', 'Floppy disk'), ('GMGUIInfo', 1, 98, 'English', 'System panel'),
  ('GMGUIInfo', 1, 99, 'English', 'ODBC panel'), ('GMGUIInfo', 1, 104, 'English', 'The file exists'),
  ('GMGUIInfo', 1, 105, 'English', 'The file already exists. Do you want to add the rows to it?'),
  ('GMGUIInfo', 1, 106, 'English', 'Export'), ('GMGUIInfo', 1, 107, 'English', 'The export is done.'),
  ('GMGUIInfo', 1, 108, 'English', 'File'), ('GMGUIInfo', 1, 109, 'English', 'Version'),
  ('GMGUIInfo', 1, 110, 'English', 'Attributes'), ('GMGUIInfo', 1, 111, 'English', 'Size'),
  ('GMGUIInfo', 1, 112, 'English', 'Date'), ('GMGUIInfo', 1, 116, 'English', 'Tools'),
  ('GMGUIInfo', 1, 117, 'English', 'Administration'), ('GMGUIInfo', 1, 118, 'English', 'Local databases'),
  ('GMGUIInfo', 1, 119, 'English', 'Local settings'), ('GMGUIInfo', 1, 120, 'English', 'Databases'),
  ('GMGUIInfo', 1, 121, 'English', 'Settings'), ('GMGUIInfo', 1, 122, 'English', 'Work databases'),
  ('GMGUIInfo', 1, 123, 'English', 'Models'), ('GMGUIInfo', 1, 124, 'English', 'Messages'),
  ('GMGUIInfo', 1, 125, 'English', 'Data'), ('GMGUIInfo', 1, 132, 'English', 'Cash desk'),
  ('GMGUIInfo', 1, 133, 'English', 'Installation date'), ('GMGUIInfo', 1, 137, 'English', '&Export'),
  ('GMGUIInfo', 1, 138, 'English', '&All'), ('GMGUIInfo', 1, 139, 'English', 'Not found'),
  ('GMGUIInfo', 1, 140, 'English', 'Required'), ('GMGUIInfo', 1, 141, 'English', 'Language'),
  ('GMGUIInfo', 1, 142, 'English', 'Dongle'), ('GMGUIInfo', 1, 143, 'English', 'Dongle ID'),
  ('GMGUIInfo', 1, 144, 'English', 'Company ID'), ('GMGUIInfo', 1, 145, 'English', 'With sale'),
  ('GMGUIInfo', 1, 146, 'English', 'Without sale'), ('GMGUIInfo', 1, 147, 'English', 'Issuing company'),
  ('GMGUIInfo', 1, 148, 'English', 'New cash desk'), ('GMGUIInfo', 1, 149, 'English', 'Network path'),
  ('GMGUIInfo', 1, 150, 'English', 'Photo'), ('GMGUIInfo', 1, 151, 'English', 'Site profile'),
  ('GMGUIInfo', 1, 152, 'English', 'Automatic update'),
  ('GMGUIInfo', 1, 153, 'English', 'Create the trace compilation shortcut in the quick launch bar'),
  ('GMGUIInfo', 1, 154, 'English', 'Trace compilation'), ('GMGUIInfo', 1, 155, 'English', 'Access control data'),
  ('GMGUIInfo', 1, 156, 'English', 'Change DTA to version '),
  ('GMGUIInfo', 1, 157, 'English', 'The folder of the trace compilation program opens: pin the selected program to the taskbar.');
-- The product and its applications (GMGPLApplication, lib/GPLApplication's GGPLApplication: domain 0 the
-- product by EProduct: name, copyright, disclaimer, protection law; domains 1 to 4 each application of
-- ApplicationEnum by its number: 1 its name, "product 'application'" as the about box and splash screen part
-- it, 2 its title (main windows, logins, message boxes), 3 its about text, 4 its shortcut's name), named after
-- their members; 28 (CAL) titles GuiData's login, 33 the configurator.
INSERT INTO Message VALUES ('GMGPLApplication', 0, 1, 'English', 'G7'),
  ('GMGPLApplication', 0, 2, 'English', 'Copyright (c) G7. All rights reserved.'),
  ('GMGPLApplication', 0, 3, 'English', 'Unauthorized reproduction or distribution of this program, or of any part of it, may result in civil and criminal penalties.'),
  ('GMGPLApplication', 0, 4, 'English', 'This program is protected by copyright law and international treaties.'),
  ('GMGPLApplication', 1, 0, 'English', 'G7 ''Undefined'''), ('GMGPLApplication', 1, 1, 'English', 'G7 ''Data'''),
  ('GMGPLApplication', 1, 2, 'English', 'G7 ''Accounting'''),
  ('GMGPLApplication', 1, 3, 'English', 'G7 ''Control interface'''),
  ('GMGPLApplication', 1, 4, 'English', 'G7 ''Articles'''), ('GMGPLApplication', 1, 5, 'English', 'G7 ''Invoicing'''),
  ('GMGPLApplication', 1, 6, 'English', 'G7 ''Export'''), ('GMGPLApplication', 1, 7, 'English', 'G7 ''Import'''),
  ('GMGPLApplication', 1, 8, 'English', 'G7 ''DTA'''), ('GMGPLApplication', 1, 9, 'English', 'G7 ''Inventory'''),
  ('GMGPLApplication', 1, 10, 'English', 'G7 ''Key ticket reader'''),
  ('GMGPLApplication', 1, 11, 'English', 'G7 ''Clients'''),
  ('GMGPLApplication', 1, 12, 'English', 'G7 ''Administration'''),
  ('GMGPLApplication', 1, 13, 'English', 'G7 ''Cards'''), ('GMGPLApplication', 1, 14, 'English', 'G7 ''Devices'''),
  ('GMGPLApplication', 1, 15, 'English', 'G7 ''Rental'''), ('GMGPLApplication', 1, 16, 'English', 'G7 ''Sale'''),
  ('GMGPLApplication', 1, 17, 'English', 'G7 ''Invoice'''),
  ('GMGPLApplication', 1, 18, 'English', 'G7 ''Transmission'''),
  ('GMGPLApplication', 1, 19, 'English', 'G7 ''Stock'''), ('GMGPLApplication', 1, 20, 'English', 'G7 ''Print task'''),
  ('GMGPLApplication', 1, 21, 'English', 'G7 ''Rental task'''),
  ('GMGPLApplication', 1, 22, 'English', 'G7 ''Information'''),
  ('GMGPLApplication', 1, 23, 'English', 'G7 ''Photo archive'''),
  ('GMGPLApplication', 1, 24, 'English', 'G7 ''Key card reader'''),
  ('GMGPLApplication', 1, 25, 'English', 'G7 ''Trace viewer'''),
  ('GMGPLApplication', 1, 26, 'English', 'G7 ''Cash desk'''),
  ('GMGPLApplication', 1, 27, 'English', 'G7 ''Update check'''),
  ('GMGPLApplication', 1, 28, 'English', 'G7 ''Login'''),
  ('GMGPLApplication', 1, 29, 'English', 'G7 ''Application process management'''),
  ('GMGPLApplication', 1, 30, 'English', 'G7 ''Back-office administration'''),
  ('GMGPLApplication', 1, 31, 'English', 'G7 ''BririRix'''),
  ('GMGPLApplication', 1, 32, 'English', 'G7 ''Inventory service'''),
  ('GMGPLApplication', 1, 33, 'English', 'G7 ''Configurator'''), ('GMGPLApplication', 2, 0, 'English', 'G7 Undefined'),
  ('GMGPLApplication', 2, 1, 'English', 'G7 Data'), ('GMGPLApplication', 2, 2, 'English', 'G7 Accounting'),
  ('GMGPLApplication', 2, 3, 'English', 'G7 Control interface'), ('GMGPLApplication', 2, 4, 'English', 'G7 Articles'),
  ('GMGPLApplication', 2, 5, 'English', 'G7 Invoicing'), ('GMGPLApplication', 2, 6, 'English', 'G7 Export'),
  ('GMGPLApplication', 2, 7, 'English', 'G7 Import'), ('GMGPLApplication', 2, 8, 'English', 'G7 DTA'),
  ('GMGPLApplication', 2, 9, 'English', 'G7 Inventory'),
  ('GMGPLApplication', 2, 10, 'English', 'G7 Key ticket reader'), ('GMGPLApplication', 2, 11, 'English', 'G7 Clients'),
  ('GMGPLApplication', 2, 12, 'English', 'G7 Administration'), ('GMGPLApplication', 2, 13, 'English', 'G7 Cards'),
  ('GMGPLApplication', 2, 14, 'English', 'G7 Devices'), ('GMGPLApplication', 2, 15, 'English', 'G7 Rental'),
  ('GMGPLApplication', 2, 16, 'English', 'G7 Sale'), ('GMGPLApplication', 2, 17, 'English', 'G7 Invoice'),
  ('GMGPLApplication', 2, 18, 'English', 'G7 Transmission'), ('GMGPLApplication', 2, 19, 'English', 'G7 Stock'),
  ('GMGPLApplication', 2, 20, 'English', 'G7 Print task'), ('GMGPLApplication', 2, 21, 'English', 'G7 Rental task'),
  ('GMGPLApplication', 2, 22, 'English', 'G7 Information'), ('GMGPLApplication', 2, 23, 'English', 'G7 Photo archive'),
  ('GMGPLApplication', 2, 24, 'English', 'G7 Key card reader'),
  ('GMGPLApplication', 2, 25, 'English', 'G7 Trace viewer'), ('GMGPLApplication', 2, 26, 'English', 'G7 Cash desk'),
  ('GMGPLApplication', 2, 27, 'English', 'G7 Update check'), ('GMGPLApplication', 2, 28, 'English', 'G7 Login'),
  ('GMGPLApplication', 2, 29, 'English', 'G7 Application process management'),
  ('GMGPLApplication', 2, 30, 'English', 'G7 Back-office administration'),
  ('GMGPLApplication', 2, 31, 'English', 'G7 BririRix'),
  ('GMGPLApplication', 2, 32, 'English', 'G7 Inventory service'),
  ('GMGPLApplication', 2, 33, 'English', 'G7 Configurator'), ('GMGPLApplication', 3, 0, 'English', 'No application.'),
  ('GMGPLApplication', 3, 1, 'English', 'Back office: master data of tickets, prices, companies, users, cash desks, calendars and contracts.'),
  ('GMGPLApplication', 3, 2, 'English', 'Accounting of the sales.'),
  ('GMGPLApplication', 3, 3, 'English', 'Interface with the access control.'),
  ('GMGPLApplication', 3, 4, 'English', 'Management of the articles.'),
  ('GMGPLApplication', 3, 5, 'English', 'Invoicing of the contract customers.'),
  ('GMGPLApplication', 3, 6, 'English', 'Export of data.'), ('GMGPLApplication', 3, 7, 'English', 'Import of data.'),
  ('GMGPLApplication', 3, 8, 'English', 'Partner bookings (DTA).'),
  ('GMGPLApplication', 3, 9, 'English', 'Inventory of the cash desks.'),
  ('GMGPLApplication', 3, 10, 'English', 'Reads key tickets.'),
  ('GMGPLApplication', 3, 11, 'English', 'Management of the clients.'),
  ('GMGPLApplication', 3, 12, 'English', 'Administration.'),
  ('GMGPLApplication', 3, 13, 'English', 'Management of the cards.'),
  ('GMGPLApplication', 3, 14, 'English', 'Configure and test printers, displays, readers and payment terminals.'),
  ('GMGPLApplication', 3, 15, 'English', 'Rental.'),
  ('GMGPLApplication', 3, 16, 'English', 'The cash desk: sell, pay, issue.'),
  ('GMGPLApplication', 3, 17, 'English', 'Invoices of the cash desk.'),
  ('GMGPLApplication', 3, 18, 'English', 'Transmission of data.'),
  ('GMGPLApplication', 3, 19, 'English', 'Management of the stock.'),
  ('GMGPLApplication', 3, 20, 'English', 'Serves the print queue.'),
  ('GMGPLApplication', 3, 21, 'English', 'Rental task.'),
  ('GMGPLApplication', 3, 22, 'English', 'Installation, database and version information, activation key, language.'),
  ('GMGPLApplication', 3, 23, 'English', 'Archives the photos.'),
  ('GMGPLApplication', 3, 24, 'English', 'Shows the permissions of a key card.'),
  ('GMGPLApplication', 3, 25, 'English', 'Shows the traces.'),
  ('GMGPLApplication', 3, 26, 'English', 'The cash desk.'),
  ('GMGPLApplication', 3, 27, 'English', 'Checks for updates.'), ('GMGPLApplication', 3, 28, 'English', 'Login.'),
  ('GMGPLApplication', 3, 29, 'English', 'Application process management.'),
  ('GMGPLApplication', 3, 30, 'English', 'Back-office administration.'),
  ('GMGPLApplication', 3, 31, 'English', 'Defines and runs data export batches.'),
  ('GMGPLApplication', 3, 32, 'English', 'Inventory service.'),
  ('GMGPLApplication', 3, 33, 'English', 'The configurator: inventory, preferences, action pads.'),
  ('GMGPLApplication', 4, 0, 'English', 'Undefined'), ('GMGPLApplication', 4, 1, 'English', 'Data'),
  ('GMGPLApplication', 4, 2, 'English', 'Accounting'), ('GMGPLApplication', 4, 3, 'English', 'Control interface'),
  ('GMGPLApplication', 4, 4, 'English', 'Articles'), ('GMGPLApplication', 4, 5, 'English', 'Invoicing'),
  ('GMGPLApplication', 4, 6, 'English', 'Export'), ('GMGPLApplication', 4, 7, 'English', 'Import'),
  ('GMGPLApplication', 4, 8, 'English', 'DTA'), ('GMGPLApplication', 4, 9, 'English', 'Inventory'),
  ('GMGPLApplication', 4, 10, 'English', 'Key ticket reader'), ('GMGPLApplication', 4, 11, 'English', 'Clients'),
  ('GMGPLApplication', 4, 12, 'English', 'Administration'), ('GMGPLApplication', 4, 13, 'English', 'Cards'),
  ('GMGPLApplication', 4, 14, 'English', 'Devices'), ('GMGPLApplication', 4, 15, 'English', 'Rental'),
  ('GMGPLApplication', 4, 16, 'English', 'Sale'), ('GMGPLApplication', 4, 17, 'English', 'Invoice'),
  ('GMGPLApplication', 4, 18, 'English', 'Transmission'), ('GMGPLApplication', 4, 19, 'English', 'Stock'),
  ('GMGPLApplication', 4, 20, 'English', 'Print task'), ('GMGPLApplication', 4, 21, 'English', 'Rental task'),
  ('GMGPLApplication', 4, 22, 'English', 'Information'), ('GMGPLApplication', 4, 23, 'English', 'Photo archive'),
  ('GMGPLApplication', 4, 24, 'English', 'Key card reader'), ('GMGPLApplication', 4, 25, 'English', 'Trace viewer'),
  ('GMGPLApplication', 4, 26, 'English', 'Cash desk'), ('GMGPLApplication', 4, 27, 'English', 'Update check'),
  ('GMGPLApplication', 4, 28, 'English', 'Login'),
  ('GMGPLApplication', 4, 29, 'English', 'Application process management'),
  ('GMGPLApplication', 4, 30, 'English', 'Back-office administration'),
  ('GMGPLApplication', 4, 31, 'English', 'BririRix'), ('GMGPLApplication', 4, 32, 'English', 'Inventory service'),
  ('GMGPLApplication', 4, 33, 'English', 'Configurator');
-- The about box of the GUI library (014 frmAbout, GMGUI 8: its ELabel): its title (followed by "...") and
-- the version label (followed by the version).
INSERT INTO Message VALUES ('GMGUI', 8, 0, 'English', 'About'), ('GMGUI', 8, 1, 'English', 'Version');
-- GuiDevice's options (045 frmConfig, GMGUIDevice 8: its ELabel): title, return list, logo, date, picture;
-- the new-reader dialog (frmNewReader, 13: title, type); the reader window (mdiReader, 14: its ELabel, every
-- member: connections, frames, tabs, parities, card supports, 28 an unknown type, 29 its refusal when the
-- reader's driver can't start, followed by the reader's name), named after their members.
INSERT INTO Message VALUES ('GMGUIDevice', 8, 0, 'English', 'Options'),
  ('GMGUIDevice', 8, 3, 'English', 'Return to the list after closing a window'),
  ('GMGUIDevice', 8, 4, 'English', '&Logo:'), ('GMGUIDevice', 8, 6, 'English', 'Date'),
  ('GMGUIDevice', 8, 8, 'English', 'Picture'), ('GMGUIDevice', 13, 1, 'English', 'New reader'),
  ('GMGUIDevice', 13, 2, 'English', 'Type'), ('GMGUIDevice', 14, 0, 'English', 'Reader'),
  ('GMGUIDevice', 14, 1, 'English', 'Keyboard'), ('GMGUIDevice', 14, 2, 'English', 'Disk'),
  ('GMGUIDevice', 14, 3, 'English', 'Printer'), ('GMGUIDevice', 14, 4, 'English', 'Identification'),
  ('GMGUIDevice', 14, 6, 'English', 'Local'), ('GMGUIDevice', 14, 7, 'English', 'Type'),
  ('GMGUIDevice', 14, 8, 'English', 'Serial'), ('GMGUIDevice', 14, 9, 'English', 'Parallel'),
  ('GMGUIDevice', 14, 10, 'English', 'Connection'), ('GMGUIDevice', 14, 11, 'English', 'Speed'),
  ('GMGUIDevice', 14, 12, 'English', 'Parity'), ('GMGUIDevice', 14, 13, 'English', 'None'),
  ('GMGUIDevice', 14, 14, 'English', 'Even'), ('GMGUIDevice', 14, 15, 'English', 'Odd'),
  ('GMGUIDevice', 14, 16, 'English', 'Communication'), ('GMGUIDevice', 14, 17, 'English', 'General'),
  ('GMGUIDevice', 14, 19, 'English', 'Undefined'), ('GMGUIDevice', 14, 20, 'English', '&Configure and test'),
  ('GMGUIDevice', 14, 21, 'English', 'Word length'), ('GMGUIDevice', 14, 22, 'English', 'Stop bits'),
  ('GMGUIDevice', 14, 23, 'English', '&Swallow an expired card'),
  ('GMGUIDevice', 14, 24, 'English', '(Magnetic card)'), ('GMGUIDevice', 14, 25, 'English', '(Smart card)'),
  ('GMGUIDevice', 14, 26, 'English', 'Maximum waiting time'), ('GMGUIDevice', 14, 27, 'English', 'second(s)'),
  ('GMGUIDevice', 14, 28, 'English', 'Reader type unknown:'),
  ('GMGUIDevice', 14, 29, 'English', 'Error initializing the reader:'),
  ('GMGUIDevice', 14, 30, 'English', 'Parallel port'), ('GMGUIDevice', 14, 31, 'English', 'Serial port');
-- The reader types that GuiDevice's new-reader dialog and reader window show (GMGDevice 6: GDevice's
-- EReaderType, read by GReaderType), named after their members.
INSERT INTO Message VALUES ('GMGDevice', 6, 0, 'English', 'Printer'), ('GMGDevice', 6, 1, 'English', 'Bar code'),
  ('GMGDevice', 6, 2, 'English', 'TC42'), ('GMGDevice', 6, 3, 'English', 'Smart card');
-- The KeyDuo printer's Configure and test (032 frmConfigureAndTest, GMGDrvKeyDuo 0: its ELabel): title, read,
-- the card's application ID checks, version, firmware update; the chip's lines of the card read (005 GKDEncode,
-- GMGSDKeyD 3: its ELabel; 2 labels the length of the chip's UID), named after their members.
INSERT INTO Message VALUES ('GMGDrvKeyDuo', 0, 0, 'English', 'KeyDuo printer'),
  ('GMGDrvKeyDuo', 0, 1, 'English', '&Read key card'),
  ('GMGDrvKeyDuo', 0, 3, 'English', 'The application ID of the card is correct.'),
  ('GMGDrvKeyDuo', 0, 4, 'English', 'The application ID of the card is wrong.'),
  ('GMGDrvKeyDuo', 0, 5, 'English', '&Version'), ('GMGDrvKeyDuo', 0, 6, 'English', '&Update firmware'),
  ('GMGSDKeyD', 3, 0, 'English', 'Chip name'), ('GMGSDKeyD', 3, 1, 'English', 'Chip manufacturer'),
  ('GMGSDKeyD', 3, 2, 'English', 'Chip UID size (bytes)'), ('GMGSDKeyD', 3, 7, 'English', 'Manufacturer');
-- BririRix's batch list (GMBririRix 12, EGGEXPDfrmBatchList: its EfrmBatchList, the buttons ship): the
-- title and the list's headings, named after their members.
INSERT INTO Message VALUES ('GMBririRix', 12, 0, 'English', 'Batches'), ('GMBririRix', 12, 6, 'English', 'Code'),
  ('GMBririRix', 12, 7, 'English', 'Label');
-- BririRix's batch window (GMBririRix 15, EGGEXPDfrmBatch: its EfrmBatch, the buttons ship): the title and
-- its "New", the frame, labels, tabs, headings, the options of the batch file's combos, the check box, the
-- trace levels (23-27, not shown) and the question of Clear (title, two lines joined by a vbCrLf), named
-- after their members.
INSERT INTO Message VALUES ('GMBririRix', 15, 0, 'English', 'Batch'), ('GMBririRix', 15, 3, 'English', 'Identification'),
  ('GMBririRix', 15, 4, 'English', 'Code'), ('GMBririRix', 15, 5, 'English', 'Label'), ('GMBririRix', 15, 6, 'English', 'Move'),
  ('GMBririRix', 15, 9, 'English', 'Exports'), ('GMBririRix', 15, 10, 'English', 'Parameters'),
  ('GMBririRix', 15, 11, 'English', 'Archive'), ('GMBririRix', 15, 12, 'English', 'Code'), ('GMBririRix', 15, 13, 'English', 'Label'),
  ('GMBririRix', 15, 17, 'English', 'Batch file'), ('GMBririRix', 15, 18, 'English', 'Trace level :'),
  ('GMBririRix', 15, 19, 'English', 'Fixed path'), ('GMBririRix', 15, 20, 'English', 'Append to the file'),
  ('GMBririRix', 15, 21, 'English', 'Replace the file'), ('GMBririRix', 15, 22, 'English', 'Allow automatic runs'),
  ('GMBririRix', 15, 23, 'English', 'No trace'), ('GMBririRix', 15, 24, 'English', 'Batch'),
  ('GMBririRix', 15, 25, 'English', 'Exports'), ('GMBririRix', 15, 26, 'English', 'Table exports'),
  ('GMBririRix', 15, 27, 'English', 'Lines'), ('GMBririRix', 15, 28, 'English', 'Archive path :'),
  ('GMBririRix', 15, 29, 'English', 'History'), ('GMBririRix', 15, 30, 'English', 'Files'),
  ('GMBririRix', 15, 32, 'English', 'New'), ('GMBririRix', 15, 33, 'English', 'Encoding :'),
  ('GMBririRix', 15, 35, 'English', 'Clear the history'),
  ('GMBririRix', 15, 36, 'English', 'Every archived run of this batch will be deleted.'),
  ('GMBririRix', 15, 37, 'English', 'Do you want to continue?'),
  ('GMBririRix', 15, 38, 'English', 'Path built by a line'), ('GMBririRix', 15, 39, 'English', 'Existing file :'),
  ('GMBririRix', 15, 40, 'English', 'Start date :'), ('GMBririRix', 15, 41, 'English', 'End date :'),
  ('GMBririRix', 15, 42, 'English', 'Default running dates'), ('GMBririRix', 15, 43, 'English', 'Shell command :'),
  ('GMBririRix', 15, 44, 'English', 'Culture :'), ('GMBririRix', 15, 45, 'English', 'Batch file :'),
  ('GMBririRix', 15, 46, 'English', 'File path :');
-- BririRix's object names (GMBririRix 32, EGGEXPDObjectNames: EObjectName), which begin the Trace file's
-- lines and head the batch's printed tree; named after their members.
INSERT INTO Message VALUES ('GMBririRix', 32, 0, 'English', 'Batch'), ('GMBririRix', 32, 1, 'English', 'Export'),
  ('GMBririRix', 32, 2, 'English', 'Table export'), ('GMBririRix', 32, 3, 'English', 'Line'),
  ('GMBririRix', 32, 4, 'English', 'Column'), ('GMBririRix', 32, 5, 'English', 'Limit'),
  ('GMBririRix', 32, 6, 'English', 'Translation'), ('GMBririRix', 32, 7, 'English', 'Counter');
-- BririRix's Trace file and progress window (GMBririRix 33, EGGEXPDTrace: ETraceMessage): the steps of a
-- run (0 and 6 shown followed by "...", 9 after a count) and the parts of an error line (10-15, followed
-- by ":"), named after their members.
INSERT INTO Message VALUES ('GMBririRix', 33, 0, 'English', 'Creating the archive'), ('GMBririRix', 33, 1, 'English', 'Start of the work'),
  ('GMBririRix', 33, 2, 'English', 'Finding the previous file'), ('GMBririRix', 33, 3, 'English', 'Copying the previous file'),
  ('GMBririRix', 33, 4, 'English', 'Copying the file'), ('GMBririRix', 33, 5, 'English', 'End of the work'),
  ('GMBririRix', 33, 6, 'English', 'Reading the database'), ('GMBririRix', 33, 7, 'English', 'Creating the work table'),
  ('GMBririRix', 33, 8, 'English', 'Inserting the data'), ('GMBririRix', 33, 9, 'English', 'insertions'),
  ('GMBririRix', 33, 10, 'English', 'Error'), ('GMBririRix', 33, 11, 'English', 'Warning'),
  ('GMBririRix', 33, 12, 'English', 'Class'), ('GMBririRix', 33, 13, 'English', 'Method'),
  ('GMBririRix', 33, 14, 'English', 'Description'), ('GMBririRix', 33, 15, 'English', 'Code'),
  ('GMBririRix', 33, 16, 'English', 'Sorting the table exports'), ('GMBririRix', 33, 17, 'English', 'Balancing the table exports');
-- BririRix's Summary file (GMBririRix 34, EGGEXPDSummary: ESummaryMessage, written by GMBatch.WriteSummary):
-- its title, the run mode, the user, the dates, the start, end and duration (padded, then " : "), the
-- result; named after their members.
INSERT INTO Message VALUES ('GMBririRix', 34, 0, 'English', 'Result of the batch run'), ('GMBririRix', 34, 1, 'English', 'Run mode:'),
  ('GMBririRix', 34, 2, 'English', 'Automatic'), ('GMBririRix', 34, 3, 'English', 'Manual'),
  ('GMBririRix', 34, 4, 'English', 'User:'), ('GMBririRix', 34, 5, 'English', 'Start date:'),
  ('GMBririRix', 34, 6, 'English', 'End date:'), ('GMBririRix', 34, 7, 'English', 'Start of the run'),
  ('GMBririRix', 34, 8, 'English', 'End of the run'), ('GMBririRix', 34, 9, 'English', 'Result:'),
  ('GMBririRix', 34, 10, 'English', 'Success'), ('GMBririRix', 34, 11, 'English', 'Failure'),
  ('GMBririRix', 34, 12, 'English', 'Run duration');
-- BririRix's run window (GMBririRix 26, EGGEXPDfrmWorking: its EfrmWorking, the buttons ship): the title
-- (followed by the batch's code) and the state of the run (3 followed by "..."), named after their members.
INSERT INTO Message VALUES ('GMBririRix', 26, 0, 'English', 'Run of the batch'), ('GMBririRix', 26, 3, 'English', 'Running'),
  ('GMBririRix', 26, 4, 'English', 'The batch ran successfully.'), ('GMBririRix', 26, 5, 'English', 'The batch failed.');
-- A catalogue import's texts (034 GImporter, GMGDTAImport 4: its GImporter_Text, numbered from 1; 14
-- ships): the progress lines that the import raises (20, 47 and 49 followed by a name), the summary of
-- EndProcess ("<58> <n> <59>, <m> <60>"), the refusals of the catalogue's rows (followed by their
-- name; 57 by " (type) : name"), the trace lines of each step (followed by a label and " ==> " its
-- result) and the labels of the rows it makes; named after the members and their comments.
INSERT INTO Message VALUES ('GMGDTAImport', 4, 1, 'English', 'Cash desk model'),
  ('GMGDTAImport', 4, 2, 'English', 'Group of sellable products'),
  ('GMGDTAImport', 4, 3, 'English', 'Too many boolean attributes of the same type for the same product'),
  ('GMGDTAImport', 4, 4, 'English', 'The product type can''t be found'),
  ('GMGDTAImport', 4, 5, 'English', 'The consumer can''t be found'),
  ('GMGDTAImport', 4, 6, 'English', 'The validity can''t be found'),
  ('GMGDTAImport', 4, 7, 'English', 'The price group can''t be found'),
  ('GMGDTAImport', 4, 8, 'English', 'No time period defined'),
  ('GMGDTAImport', 4, 9, 'English', 'Empty catalogue'),
  ('GMGDTAImport', 4, 10, 'English', 'Too many product types'),
  ('GMGDTAImport', 4, 11, 'English', 'Too many consumers'),
  ('GMGDTAImport', 4, 12, 'English', 'No currency defined'),
  ('GMGDTAImport', 4, 13, 'English', 'Too many currencies defined'),
  ('GMGDTAImport', 4, 15, 'English', 'Unit'), ('GMGDTAImport', 4, 16, 'English', 'Customer'),
  ('GMGDTAImport', 4, 17, 'English', 'Product type'), ('GMGDTAImport', 4, 18, 'English', 'Price category'),
  ('GMGDTAImport', 4, 19, 'English', 'Currency'),
  ('GMGDTAImport', 4, 20, 'English', 'Importing the contractor'),
  ('GMGDTAImport', 4, 21, 'English', 'Invalidated product'),
  ('GMGDTAImport', 4, 22, 'English', 'Create sale profile'), ('GMGDTAImport', 4, 23, 'English', 'Update sale profile'),
  ('GMGDTAImport', 4, 24, 'English', 'Create product group'), ('GMGDTAImport', 4, 25, 'English', 'Update product group'),
  ('GMGDTAImport', 4, 26, 'English', 'Create product'), ('GMGDTAImport', 4, 27, 'English', 'Update product'),
  ('GMGDTAImport', 4, 28, 'English', 'Create attributes'), ('GMGDTAImport', 4, 29, 'English', 'Create reference list'),
  ('GMGDTAImport', 4, 30, 'English', 'Update reference list'), ('GMGDTAImport', 4, 31, 'English', 'Create media'),
  ('GMGDTAImport', 4, 32, 'English', 'Create print masks'), ('GMGDTAImport', 4, 33, 'English', 'Create validity categories'),
  ('GMGDTAImport', 4, 34, 'English', 'Create validity'), ('GMGDTAImport', 4, 35, 'English', 'Create consumer categories'),
  ('GMGDTAImport', 4, 36, 'English', 'Create tax'), ('GMGDTAImport', 4, 37, 'English', 'Update tax'),
  ('GMGDTAImport', 4, 38, 'English', 'Create product categories'), ('GMGDTAImport', 4, 39, 'English', 'Create calendar'),
  ('GMGDTAImport', 4, 40, 'English', 'Update calendar'), ('GMGDTAImport', 4, 41, 'English', 'Create price periods'),
  ('GMGDTAImport', 4, 42, 'English', 'Create price categories'),
  ('GMGDTAImport', 4, 43, 'English', 'Update price category assignment'),
  ('GMGDTAImport', 4, 44, 'English', 'Update validity'), ('GMGDTAImport', 4, 45, 'English', 'Update consumer categories'),
  ('GMGDTAImport', 4, 46, 'English', 'Update product categories'),
  ('GMGDTAImport', 4, 47, 'English', 'Checking the contractor'), ('GMGDTAImport', 4, 48, 'English', 'None'),
  ('GMGDTAImport', 4, 49, 'English', 'Version up to date:'), ('GMGDTAImport', 4, 50, 'English', 'Ticket to be removed'),
  ('GMGDTAImport', 4, 51, 'English', 'No print mask defined'), ('GMGDTAImport', 4, 52, 'English', 'Controlled ticket'),
  ('GMGDTAImport', 4, 53, 'English', 'Paper ticket'), ('GMGDTAImport', 4, 54, 'English', 'Merchandise'),
  ('GMGDTAImport', 4, 55, 'English', 'Ticket defined without any validity'),
  ('GMGDTAImport', 4, 56, 'English', 'Attribute type not supported'),
  ('GMGDTAImport', 4, 57, 'English', 'Unmanaged data type'),
  ('GMGDTAImport', 4, 58, 'English', 'Import summary:'), ('GMGDTAImport', 4, 59, 'English', 'errors'),
  ('GMGDTAImport', 4, 60, 'English', 'warnings'), ('GMGDTAImport', 4, 61, 'English', 'Package');
-- The report viewer of the printed lists (014 frmReportViewer, GMGUI 26: its EfrmReportViewer): its tool bar's
-- tips, print and zoom menus, page label and the custom zoom's question, named after their members.
INSERT INTO Message VALUES ('GMGUI', 26, 1, 'English', 'Print'), ('GMGUI', 26, 2, 'English', 'Export'),
  ('GMGUI', 26, 3, 'English', 'Search'), ('GMGUI', 26, 4, 'English', 'Zoom'), ('GMGUI', 26, 5, 'English', 'First page'),
  ('GMGUI', 26, 6, 'English', 'Previous page'), ('GMGUI', 26, 7, 'English', 'Next page'), ('GMGUI', 26, 8, 'English', 'Last page'),
  ('GMGUI', 26, 9, 'English', 'Zoom'), ('GMGUI', 26, 10, 'English', 'Zoom (percent)'), ('GMGUI', 26, 11, 'English', 'Page'),
  ('GMGUI', 26, 12, 'English', 'Page width'), ('GMGUI', 26, 13, 'English', 'Whole page'), ('GMGUI', 26, 14, 'English', 'Custom'),
  ('GMGUI', 26, 15, 'English', 'Print with settings'), ('GMGUI', 26, 16, 'English', 'Send by mail');
-- The configurator's preferences (009 GPreferenceService, GMGInventoryService 20: its LocalizationEnum, 0-4 ship):
-- its refusals, the members no code reads (the login's) and the name of a new cash desk, sale profile or user
-- preference, named after their members.
INSERT INTO Message VALUES ('GMGInventoryService', 20, 5, 'English', 'No user is logged in.'),
  ('GMGInventoryService', 20, 6, 'English', 'No preference is given.'),
  ('GMGInventoryService', 20, 7, 'English', 'The preference could not be saved.'),
  ('GMGInventoryService', 20, 8, 'English', 'The preference could not be deleted.'),
  ('GMGInventoryService', 20, 9, 'English', 'Choose a sale profile.'),
  ('GMGInventoryService', 20, 10, 'English', 'Wrong sale profile password.'),
  ('GMGInventoryService', 20, 11, 'English', 'Choose a user.'), ('GMGInventoryService', 20, 12, 'English', 'Unknown user.'),
  ('GMGInventoryService', 20, 13, 'English', 'Wrong user password.'),
  ('GMGInventoryService', 20, 14, 'English', 'Not allowed during a transaction.'),
  ('GMGInventoryService', 20, 15, 'English', 'This is not a preference.'),
  ('GMGInventoryService', 20, 16, 'English', 'This function is not allowed on preferences.'),
  ('GMGInventoryService', 20, 17, 'English', 'The cash desk already has its preference.'),
  ('GMGInventoryService', 20, 18, 'English', 'The cash desk preference cannot be removed.'),
  ('GMGInventoryService', 20, 19, 'English', 'New cash desk preference'),
  ('GMGInventoryService', 20, 20, 'English', 'New sale profile preference'),
  ('GMGInventoryService', 20, 21, 'English', 'New user preference');
-- GuiDevice's supports window title (045 frmSupportList, GMGUIDevice 4.0: ETitle).
INSERT INTO Message VALUES ('GMGUIDevice', 4, 0, 'English', 'Supports');
-- The sale integration's refusals and errors that its caller is handed (GMGdtaSale 1: GSaleGenerator's
-- ErrGsaleGenerator, through ErrorEvent, each followed by what it names in the error's Info), the warning of
-- a ticket without control number (21, CashStateEvent) and the note of a contract customer on order entry
-- (30, MessageEvent, followed by the order code). Its history-log lines (17, 25-29, 31) stay as they are.
INSERT INTO Message VALUES ('GMGdtaSale', 1, 1, 'English', 'Partner order not found'),
  ('GMGdtaSale', 1, 2, 'English', 'The partner order''s sales could not be rolled back'),
  ('GMGdtaSale', 1, 3, 'English', 'The partner orders to post could not be read'),
  ('GMGdtaSale', 1, 4, 'English', 'Partner not found'),
  ('GMGdtaSale', 1, 5, 'English', 'Partner contract not found'),
  ('GMGdtaSale', 1, 15, 'English', 'The order''s contact not found'),
  ('GMGdtaSale', 1, 16, 'English', 'The order''s contact could not be made a client'),
  ('GMGdtaSale', 1, 21, 'English', 'The ticket has no access control number'),
  ('GMGdtaSale', 1, 22, 'English', 'The order''s items name another company contact than the order'),
  ('GMGdtaSale', 1, 30, 'English', 'CRM order of a contract customer on order entry');
-- The passage's operation in a card's ride history (GMGACHSH2 2: GMRide's ELabel), as the CRM's person
-- sheet lists it under the HS2 access control.
INSERT INTO Message VALUES ('GMGACHSH2', 2, 1, 'English', 'Entry'), ('GMGACHSH2', 2, 2, 'English', 'Exit');
-- DallaBex (GMDallaBex, domains of its EGGCDomain): clients not found and the client grid's captions (0:
-- GMClient's Error_Renamed), the cash desk's last codes (1.0: GDallaBex's EFindLastCode), refusals of a
-- client (11), of a client's sale and payment operation (14, 15), its settings not found (16.2:
-- GCConfig's EFindConfig), the order grid's captions (19: GMOrder's LocalizationEnum), refusals of an
-- authorised more info (20), no unused card number (21.1), refusals of a family (22), families and members
-- not found, the member line of a family's delete refusal and the family grid's captions (23: GMFamily's
-- Error_Renamed), refusals of a member (24), limits (28: GMLimit's EGMLimit) and a miles card's delete
-- refusal (34).
INSERT INTO Message VALUES ('GMDallaBex', 0, 0, 'English', 'Customer not found'),
  ('GMDallaBex', 0, 1, 'English', 'Customer card not found'),
  ('GMDallaBex', 0, 2, 'English', 'The customer has no card'),
  ('GMDallaBex', 0, 3, 'English', 'No blocked card of the customer found'),
  ('GMDallaBex', 0, 4, 'English', 'Code'), ('GMDallaBex', 0, 5, 'English', 'Name'),
  ('GMDallaBex', 0, 6, 'English', 'First name'), ('GMDallaBex', 0, 7, 'English', 'Postcode'),
  ('GMDallaBex', 0, 8, 'English', 'Town'), ('GMDallaBex', 0, 9, 'English', 'Country'),
  ('GMDallaBex', 0, 10, 'English', 'Customer type'), ('GMDallaBex', 0, 11, 'English', 'Contract customer'),
  ('GMDallaBex', 0, 12, 'English', 'External reference'), ('GMDallaBex', 0, 13, 'English', 'Birth date'),
  ('GMDallaBex', 0, 14, 'English', 'The customer has no favourite card'),
  ('GMDallaBex', 0, 15, 'English', 'No miles card linked to the customer''s card found'),
  ('GMDallaBex', 1, 0, 'English', 'The cash desk''s last customer, order and payment order codes could not be read from the settings'),
  ('GMDallaBex', 11, 0, 'English', 'The customer needs its company.'),
  ('GMDallaBex', 11, 1, 'English', 'The customer needs its code.'),
  ('GMDallaBex', 11, 2, 'English', 'The customer needs its name.'),
  ('GMDallaBex', 11, 3, 'English', 'The customer owns the miles card that defines the contract of linked miles cards: it can''t be deleted.'),
  ('GMDallaBex', 14, 0, 'English', 'The customer''s sale operation needs its company.'),
  ('GMDallaBex', 14, 1, 'English', 'The customer''s sale operation needs its shift.'),
  ('GMDallaBex', 14, 2, 'English', 'The customer''s sale operation needs its date.'),
  ('GMDallaBex', 15, 0, 'English', 'The customer''s payment operation needs its company.'),
  ('GMDallaBex', 15, 1, 'English', 'The customer''s payment operation needs its shift.'),
  ('GMDallaBex', 15, 2, 'English', 'The customer''s payment operation needs its date.'),
  ('GMDallaBex', 16, 2, 'English', 'No customer settings (DallaBex Config) for the company'),
  ('GMDallaBex', 19, 5, 'English', 'Status'), ('GMDallaBex', 19, 6, 'English', 'Type'),
  ('GMDallaBex', 19, 7, 'English', 'Order date'), ('GMDallaBex', 19, 8, 'English', 'Order'),
  ('GMDallaBex', 19, 9, 'English', 'Customer name'), ('GMDallaBex', 19, 10, 'English', 'Customer code'),
  ('GMDallaBex', 19, 11, 'English', 'External reference'), ('GMDallaBex', 19, 12, 'English', 'Amount'),
  ('GMDallaBex', 19, 13, 'English', 'Delivery date'), ('GMDallaBex', 19, 14, 'English', 'Location'),
  ('GMDallaBex', 19, 15, 'English', 'Rejection'), ('GMDallaBex', 19, 16, 'English', 'Contract customer'),
  ('GMDallaBex', 20, 0, 'English', 'The authorised more info needs its company.'),
  ('GMDallaBex', 20, 1, 'English', 'The authorised more info needs its code.'),
  ('GMDallaBex', 20, 2, 'English', 'The authorised more info needs its label.'),
  ('GMDallaBex', 20, 3, 'English', 'The authorised more info needs the customer field it fills.'),
  ('GMDallaBex', 21, 1, 'English', 'No unused card number found'),
  ('GMDallaBex', 22, 0, 'English', 'The family needs its company.'),
  ('GMDallaBex', 22, 1, 'English', 'The family needs its code.'),
  ('GMDallaBex', 23, 0, 'English', 'Family not found'), ('GMDallaBex', 23, 1, 'English', 'Family member not found'),
  ('GMDallaBex', 23, 2, 'English', 'Member'), ('GMDallaBex', 23, 3, 'English', 'The family has no member'),
  ('GMDallaBex', 23, 4, 'English', 'The family has no head'), ('GMDallaBex', 23, 5, 'English', 'Head of the family not found'),
  ('GMDallaBex', 23, 6, 'English', 'The customer belongs to no family'),
  ('GMDallaBex', 23, 7, 'English', 'Code'), ('GMDallaBex', 23, 8, 'English', 'Name'),
  ('GMDallaBex', 23, 9, 'English', 'Family type'), ('GMDallaBex', 23, 10, 'English', 'External reference'),
  ('GMDallaBex', 23, 11, 'English', 'Head of family'), ('GMDallaBex', 23, 12, 'English', 'Head''s code'),
  ('GMDallaBex', 24, 0, 'English', 'The member needs its company.'),
  ('GMDallaBex', 24, 1, 'English', 'The member needs its family.'),
  ('GMDallaBex', 24, 2, 'English', 'The member needs its customer.'),
  ('GMDallaBex', 28, 0, 'English', 'Limit not found'), ('GMDallaBex', 28, 1, 'English', 'The limit could not be added'),
  ('GMDallaBex', 34, 0, 'English', 'The card''s owner defines the contract of linked miles cards: it can''t be deleted.');
-- A catalogue import's note of a monthly or yearly time period series, which it skips (GMGDTAImport 1.1:
-- EntitiesBase.MsgNr.NotImplemented, MessageEvent, followed by the series' type and name).
INSERT INTO Message VALUES ('GMGDTAImport', 1, 1, 'English', 'Not implemented');
-- The cash desk's refusal of a function on a DTA product (GMGDTAServices 0.0: 036 GProductOperationService's
-- FunctionNotAllowed, followed by the function).
INSERT INTO Message VALUES ('GMGDTAServices', 0, 0, 'English', 'Function not allowed:');
-- The invoicing's refusal of a sold ticket without label (GMGInvoicing 1.1: GGInvoicing's ETicketNotFound,
-- followed by its reference and date) and the other headings of a printed invoice (domain 8: GInvoice.Edition's
-- formulas: amounts, balance, discounts, the company's and customer's identifiers, payment terms).
INSERT INTO Message VALUES ('GMGInvoicing', 1, 1, 'English', 'Ticket not found'),
  ('GMGInvoicing', 8, 15, 'English', 'Paid at sale'), ('GMGInvoicing', 8, 16, 'English', 'Extra discount'),
  ('GMGInvoicing', 8, 23, 'English', 'Capital'), ('GMGInvoicing', 8, 24, 'English', 'Registration no.'),
  ('GMGInvoicing', 8, 25, 'English', 'Activity code'), ('GMGInvoicing', 8, 26, 'English', 'Payment'),
  ('GMGInvoicing', 8, 27, 'English', 'Payment due by'), ('GMGInvoicing', 8, 29, 'English', 'Payment type'),
  ('GMGInvoicing', 8, 30, 'English', 'Bank account'), ('GMGInvoicing', 8, 31, 'English', 'Total invoiced'),
  ('GMGInvoicing', 8, 32, 'English', 'Total paid'), ('GMGInvoicing', 8, 33, 'English', 'Balance carried over'),
  ('GMGInvoicing', 8, 34, 'English', 'Partial payment'), ('GMGInvoicing', 8, 35, 'English', 'Tel.'),
  ('GMGInvoicing', 8, 36, 'English', 'Fax'), ('GMGInvoicing', 8, 37, 'English', 'Tax amount (on payments)'),
  ('GMGInvoicing', 8, 38, 'English', 'Sales amount'), ('GMGInvoicing', 8, 39, 'English', 'Deduction'),
  ('GMGInvoicing', 8, 40, 'English', 'Surcharge'), ('GMGInvoicing', 8, 41, 'English', 'Contract discount'),
  ('GMGInvoicing', 8, 45, 'English', 'Credit note'), ('GMGInvoicing', 8, 47, 'English', 'Commission'),
  ('GMGInvoicing', 8, 48, 'English', 'Tax ID'), ('GMGInvoicing', 8, 49, 'English', 'Your tax ID');
-- GUI's dialogs (014, GMGUI: EGUIDomain): the delete list's title and "used by" label (2: frmDeleteList's ELabel), the
-- calculator's window title that GCalculate looks for (3), the invalid password box's title (6.7: frmPassword's
-- ELabel), the splash's version label (7: EfrmSplash), the shortcuts' Tools folder (9.2: EGUISubFolder.Tools), the
-- print list's title, tips and cancel button (11: EfrmPrintList), the confirmation's title and buttons (13:
-- frmConfirm's ELabel), the picture browser's title and file type (14.50, 51: EGUTitleConfig, EGUPicMask), the colon
-- after a label (14.57: EGUColon), the day names (16: EGUIDaylabel), the day, date, period, integer and amount
-- dialogs' titles and labels (21-25), the mail dialog's title, labels and buttons (28: EGUIDfrmMailMessage, its
-- ELabel), named after their members.
INSERT INTO Message VALUES ('GMGUI', 2, 0, 'English', 'Deletion'), ('GMGUI', 2, 1, 'English', 'is used by:'),
  ('GMGUI', 3, 0, 'English', 'Calculator'), ('GMGUI', 6, 7, 'English', 'Invalid password'),
  ('GMGUI', 7, 0, 'English', 'Version'), ('GMGUI', 9, 2, 'English', 'Tools'),
  ('GMGUI', 11, 0, 'English', 'Print'), ('GMGUI', 11, 1, 'English', 'Print'),
  ('GMGUI', 11, 2, 'English', 'Preview'), ('GMGUI', 11, 3, 'English', 'Cancel'),
  ('GMGUI', 13, 0, 'English', 'Confirmation'), ('GMGUI', 13, 1, 'English', 'OK'),
  ('GMGUI', 13, 2, 'English', 'OK for all'), ('GMGUI', 13, 3, 'English', 'Cancel'),
  ('GMGUI', 14, 50, 'English', 'Choose a picture'), ('GMGUI', 14, 51, 'English', 'Pictures'),
  ('GMGUI', 14, 57, 'English', ':'),
  ('GMGUI', 16, 1, 'English', 'Monday'), ('GMGUI', 16, 2, 'English', 'Tuesday'), ('GMGUI', 16, 3, 'English', 'Wednesday'),
  ('GMGUI', 16, 4, 'English', 'Thursday'), ('GMGUI', 16, 5, 'English', 'Friday'), ('GMGUI', 16, 6, 'English', 'Saturday'),
  ('GMGUI', 16, 7, 'English', 'Sunday'),
  ('GMGUI', 21, 0, 'English', 'Day'), ('GMGUI', 22, 0, 'English', 'Date'),
  ('GMGUI', 23, 0, 'English', 'Period'), ('GMGUI', 23, 1, 'English', 'Start date'),
  ('GMGUI', 23, 2, 'English', 'End date'), ('GMGUI', 23, 3, 'English', 'Out of range'),
  ('GMGUI', 24, 0, 'English', 'Number'), ('GMGUI', 24, 1, 'English', 'Value'),
  ('GMGUI', 25, 0, 'English', 'Amount'), ('GMGUI', 25, 1, 'English', 'Amount'),
  ('GMGUI', 28, 0, 'English', 'Send by mail'), ('GMGUI', 28, 1, 'English', 'Type the message and send it.'),
  ('GMGUI', 28, 2, 'English', 'From'), ('GMGUI', 28, 3, 'English', 'To'), ('GMGUI', 28, 4, 'English', 'Cc'),
  ('GMGUI', 28, 5, 'English', 'Bcc'), ('GMGUI', 28, 6, 'English', 'Subject'), ('GMGUI', 28, 7, 'English', 'Message'),
  ('GMGUI', 28, 8, 'English', 'Send'), ('GMGUI', 28, 9, 'English', 'Attachment'),
  ('GMGUI', 28, 10, 'English', 'Delivery notification');
-- GuiData's windows (044, GMGUIData): the discount price group's new and copy windows (16: frmNewPriceGroupDiscount's
-- ELabel), the weekdays of a calendar (44: frmCalendarDays; 49: frmCalendarAutoDays, a show calendar's, with its
-- period type), the day codes' Next button and refusal (51), a list value's editor (106: frmInfoListItem), the
-- language list's heading (157.3), the printed list choice (196: frmPrintList), the text style (40:
-- frmPrintingFormatStyle), a price or show calendar's period type (65: frmPeriodType), the layout editor's test
-- refusals and support choice (23.5, 133, 140, 141) and a picture's italic style (23.128: EFieldStyle.EFSItalic is 2)
-- and the picture formats (172: EPictureFormat), named after their members and the comments around.
INSERT INTO Message VALUES ('GMGUIData', 16, 0, 'English', 'New discount price group'),
  ('GMGUIData', 16, 1, 'English', 'New discount price group from'), ('GMGUIData', 16, 4, 'English', 'Identification'),
  ('GMGUIData', 16, 6, 'English', 'Reference price group'), ('GMGUIData', 16, 8, 'English', 'Calendar'),
  ('GMGUIData', 16, 9, 'English', 'Ticket group'),
  ('GMGUIData', 44, 0, 'English', 'Weekdays'), ('GMGUIData', 44, 1, 'English', 'Start'),
  ('GMGUIData', 44, 2, 'English', 'End'), ('GMGUIData', 44, 4, 'English', 'Apply'),
  ('GMGUIData', 44, 5, 'English', 'Period'),
  ('GMGUIData', 44, 6, 'English', 'Remove the time slots already in this period first? (No adds the new ones to them.)'),
  ('GMGUIData', 44, 7, 'English', 'Weekdays'),
  ('GMGUIData', 44, 8, 'English', 'The period must lie within the calendar''s dates.'),
  ('GMGUIData', 44, 9, 'English', 'The end date must not be before the start date.'),
  ('GMGUIData', 49, 0, 'English', 'Weekdays'), ('GMGUIData', 49, 1, 'English', 'Start'),
  ('GMGUIData', 49, 2, 'English', 'End'), ('GMGUIData', 49, 4, 'English', 'Apply'),
  ('GMGUIData', 49, 5, 'English', 'Period'),
  ('GMGUIData', 49, 6, 'English', 'Remove the time slots already in this period first? (No adds the new ones to them.)'),
  ('GMGUIData', 49, 7, 'English', 'Weekdays'),
  ('GMGUIData', 49, 8, 'English', 'The period must lie within the calendar''s dates.'),
  ('GMGUIData', 49, 9, 'English', 'The end date must not be before the start date.'),
  ('GMGUIData', 49, 10, 'English', 'Period type'),
  ('GMGUIData', 51, 0, 'English', 'Next'), ('GMGUIData', 51, 1, 'English', 'This code is already used.'),
  ('GMGUIData', 106, 0, 'English', 'List value'), ('GMGUIData', 106, 5, 'English', 'Identification'),
  ('GMGUIData', 106, 6, 'English', 'New list value'),
  ('GMGUIData', 157, 3, 'English', 'Language'),
  ('GMGUIData', 196, 0, 'English', 'Print'), ('GMGUIData', 196, 1, 'English', 'Preview'),
  ('GMGUIData', 196, 2, 'English', 'Print'), ('GMGUIData', 196, 3, 'English', 'Cancel'),
  ('GMGUIData', 40, 0, 'English', 'Style'), ('GMGUIData', 40, 1, 'English', 'Small font'),
  ('GMGUIData', 40, 2, 'English', 'Italic'), ('GMGUIData', 40, 3, 'English', 'Underline'),
  ('GMGUIData', 40, 4, 'English', 'Bold'), ('GMGUIData', 40, 5, 'English', 'Reverse'),
  ('GMGUIData', 40, 8, 'English', 'Side bar'),
  ('GMGUIData', 65, 0, 'English', 'Price period type'), ('GMGUIData', 65, 6, 'English', 'Identification'),
  ('GMGUIData', 65, 7, 'English', 'New price period type'), ('GMGUIData', 65, 8, 'English', 'New show period type'),
  ('GMGUIData', 65, 9, 'English', 'Show period type'),
  ('GMGUIData', 23, 5, 'English', 'The printing task could not be started.'),
  ('GMGUIData', 23, 128, 'English', 'italic'), ('GMGUIData', 23, 133, 'English', 'Printing test'),
  ('GMGUIData', 23, 140, 'English', 'No paper or key-card support is set up: no printing format can be tested.'),
  ('GMGUIData', 23, 141, 'English', 'Select a support to test the printing format'),
  ('GMGUIData', 172, 0, 'English', 'Unknown'), ('GMGUIData', 172, 1, 'English', 'bmp'),
  ('GMGUIData', 172, 2, 'English', 'jpg'), ('GMGUIData', 172, 3, 'English', 'wmf'),
  ('GMGUIData', 172, 4, 'English', 'ico'), ('GMGUIData', 172, 5, 'English', 'emf');
-- GuiDevice's printer of another installation (045 mdiPrinterDist, GMGUIDevice 7: its ELabel): title, labels, and the
-- refusal of a folder that holds no other season's installation.
INSERT INTO Message VALUES ('GMGUIDevice', 7, 0, 'English', 'Remote printer'), ('GMGUIDevice', 7, 1, 'English', 'Identification'),
  ('GMGUIDevice', 7, 2, 'English', 'Number'), ('GMGUIDevice', 7, 3, 'English', 'Remote'),
  ('GMGUIDevice', 7, 4, 'English', 'Installation folder'), ('GMGUIDevice', 7, 5, 'English', 'Remote printer'),
  ('GMGUIDevice', 7, 7, 'English', 'This folder holds no installation of another season.'),
  ('GMGUIDevice', 7, 8, 'English', 'Remote printer');
-- GDevice (017, GMGDevice): the "all printers" choice of the printer types (3.255: SEL_TEXT), a payment terminal
-- without payment selectors (20.0: PaymentModeUndefined), the question when a print request has not started (25:
-- GMRequest's ELabel, a Retry/Cancel box) and the print task that did not start (27.0: EStartTskFailed).
INSERT INTO Message VALUES ('GMGDevice', 3, 255, 'English', 'All printers'),
  ('GMGDevice', 20, 0, 'English', 'Payment mode verification not defined'),
  ('GMGDevice', 25, 0, 'English', 'Printing'),
  ('GMGDevice', 25, 1, 'English', 'The print request has not started yet. Retry to wait for it again?'),
  ('GMGDevice', 27, 0, 'English', 'The printing task did not start within 30 seconds.');
-- The Coder Unlimited driver's configuration and test window (031 frmConfigAndTest, GMGDrvCoUnlimited 1: its MsgEnum;
-- 2: the transport positions of its recycling boxes and source list, by their Co460.TransportPosition values; 3: the
-- test patterns, TestEnum), named after their members.
INSERT INTO Message VALUES ('GMGDrvCoUnlimited', 1, 0, 'English', 'Configuration and test'),
  ('GMGDrvCoUnlimited', 1, 1, 'English', 'Firmware versions'), ('GMGDrvCoUnlimited', 1, 2, 'English', 'Default values'),
  ('GMGDrvCoUnlimited', 1, 5, 'English', 'Metamorphosis'), ('GMGDrvCoUnlimited', 1, 7, 'English', 'Print strobe'),
  ('GMGDrvCoUnlimited', 1, 8, 'English', 'Erase strobe'), ('GMGDrvCoUnlimited', 1, 10, 'English', 'Fast erase strobe'),
  ('GMGDrvCoUnlimited', 1, 12, 'English', 'Load firmware'), ('GMGDrvCoUnlimited', 1, 13, 'English', 'Print test'),
  ('GMGDrvCoUnlimited', 1, 14, 'English', 'Source'), ('GMGDrvCoUnlimited', 1, 16, 'English', 'Print'),
  ('GMGDrvCoUnlimited', 1, 17, 'English', 'Erase'), ('GMGDrvCoUnlimited', 1, 18, 'English', 'Eject'),
  ('GMGDrvCoUnlimited', 1, 19, 'English', 'Read'), ('GMGDrvCoUnlimited', 1, 20, 'English', 'Load from...'),
  ('GMGDrvCoUnlimited', 1, 21, 'English', 'Save as...'), ('GMGDrvCoUnlimited', 1, 22, 'English', 'Automatic recycling'),
  ('GMGDrvCoUnlimited', 1, 24, 'English', 'Parameters'), ('GMGDrvCoUnlimited', 1, 25, 'English', 'Tests'),
  ('GMGDrvCoUnlimited', 1, 26, 'English', 'Clean the head'), ('GMGDrvCoUnlimited', 1, 30, 'English', 'Erase length'),
  ('GMGDrvCoUnlimited', 1, 33, 'English', 'Delete expired levels'), ('GMGDrvCoUnlimited', 1, 34, 'English', 'Read all'),
  ('GMGDrvCoUnlimited', 1, 35, 'English', 'done'), ('GMGDrvCoUnlimited', 1, 36, 'English', 'Pressure'),
  ('GMGDrvCoUnlimited', 1, 38, 'English', 'Read infrared bar code'), ('GMGDrvCoUnlimited', 1, 39, 'English', 'Scan hardware'),
  ('GMGDrvCoUnlimited', 1, 40, 'English', 'Read bar code'), ('GMGDrvCoUnlimited', 1, 41, 'English', 'High-speed eject'),
  ('GMGDrvCoUnlimited', 2, 1, 'English', 'Stack 1'), ('GMGDrvCoUnlimited', 2, 2, 'English', 'Stack 2'),
  ('GMGDrvCoUnlimited', 2, 4, 'English', 'Stack 3'), ('GMGDrvCoUnlimited', 2, 8, 'English', 'Front'),
  ('GMGDrvCoUnlimited', 2, 4096, 'English', 'Recycle up'),
  ('GMGDrvCoUnlimited', 3, 0, 'English', 'Version'), ('GMGDrvCoUnlimited', 3, 1, 'English', 'Black'),
  ('GMGDrvCoUnlimited', 3, 2, 'English', 'Geometry');
-- The PF4 USB printer driver's test window (033 frmTest, GMGDrvPF4USB 0: its MsgEnum) and its picture print (frmPrintImage,
-- 1: its MsgEnum).
INSERT INTO Message VALUES ('GMGDrvPF4USB', 0, 0, 'English', 'Test'), ('GMGDrvPF4USB', 0, 1, 'English', 'Printer information'),
  ('GMGDrvPF4USB', 0, 2, 'English', 'Send command'), ('GMGDrvPF4USB', 0, 3, 'English', 'Print sample'),
  ('GMGDrvPF4USB', 0, 5, 'English', 'Load file'),
  ('GMGDrvPF4USB', 0, 6, 'English', 'The command could not be sent to the printer.'),
  ('GMGDrvPF4USB', 1, 0, 'English', 'Print a picture'), ('GMGDrvPF4USB', 1, 1, 'English', 'Picture');
-- The Evolis printers' driver (037, GMGEvoSB): its configuration and test window (0: frmConfigureAndTest's ELabel) and
-- its initialisation refusals (2: GGEvoSB's ELabel, shown after GuiDevice's "Error initializing the printer").
INSERT INTO Message VALUES ('GMGEvoSB', 0, 0, 'English', 'Card printer'), ('GMGEvoSB', 0, 1, 'English', 'Configuration'),
  ('GMGEvoSB', 0, 2, 'English', 'Test'), ('GMGEvoSB', 0, 3, 'English', 'Adjustment'),
  ('GMGEvoSB', 0, 4, 'English', 'Key detector'), ('GMGEvoSB', 0, 5, 'English', 'Eject back'),
  ('GMGEvoSB', 0, 6, 'English', 'Eject front'), ('GMGEvoSB', 0, 7, 'English', 'Move to the antenna'),
  ('GMGEvoSB', 0, 8, 'English', 'Move to the print head'), ('GMGEvoSB', 0, 11, 'English', 'Test print'),
  ('GMGEvoSB', 0, 12, 'English', 'Contrast'), ('GMGEvoSB', 0, 13, 'English', 'Luminosity'),
  ('GMGEvoSB', 0, 14, 'English', 'Serial port'), ('GMGEvoSB', 0, 15, 'English', 'Ticket printer'),
  ('GMGEvoSB', 0, 16, 'English', 'Sublimation print mode'), ('GMGEvoSB', 0, 17, 'English', 'Turn the format'),
  ('GMGEvoSB', 0, 20, 'English', 'Test the stacker'), ('GMGEvoSB', 0, 21, 'English', 'Compatible with CO370'),
  ('GMGEvoSB', 0, 22, 'English', 'Feeder'), ('GMGEvoSB', 0, 23, 'English', 'Version'),
  ('GMGEvoSB', 0, 24, 'English', 'Read key card (inside)'), ('GMGEvoSB', 0, 25, 'English', 'Read key card (outside)'),
  ('GMGEvoSB', 0, 26, 'English', 'Key detector model'),
  ('GMGEvoSB', 2, 1, 'English', 'The Evolis driver could not be initialized.'),
  ('GMGEvoSB', 2, 2, 'English', 'The feeder setting does not match the printer type.');
-- The translations of a label (044 frmNamesManager, GMGUIData 222.0, the title before the object's code), which the
-- editors' translation button opens (list values, tickets, product and customer types, price groups, more info).
INSERT INTO Message VALUES ('GMGUIData', 222, 0, 'English', 'Translations');
-- The Evolis driver's feeder choice on its test tab (037 frmConfigureAndTest, GMGEvoSB 1: EDomainStack, the values
-- that sbEvSetBacSelection takes, ESetBacSelection).
INSERT INTO Message VALUES ('GMGEvoSB', 1, 0, 'English', 'Both trays'), ('GMGEvoSB', 1, 1, 'English', 'Tray 1'),
  ('GMGEvoSB', 1, 2, 'English', 'Tray 2');
-- The configurator's cash desk topic (009 CashDeskTaskPad, GMGInventoryService 7: its links to update the system
-- action pads or load them from a folder, and their answers), the translation window (FormTranslation 9: its header,
-- followed by the language's name, and label), the custom sort's grid (FormCustom 18), the version of the splash
-- screen (GApplicationService 19: XX.XX.XX.XX takes the installed version), the touch screen refusal
-- (GTouchScreenService 5) and the services' refusals and the None item of their filters: the preferences
-- (GPreferenceServiceForInventory 21, GPreferenceServiceForCashDesk 22), the contract customers (B2BCustomerService.vb:
-- GB2BCustomerService 23, GB2BCustomerServiceForCashDesk 24, GB2BCustomerServiceForInventory 25), the price categories
-- (GPriceCategoryService 26, ...ForCashDesk 27, ...ForInventory 28) and the products (GProductService 29,
-- ...ForCashDesk 30, ...ForInventory 31), named after their LocalizationEnum members.
INSERT INTO Message VALUES ('GMGInventoryService', 7, 0, 'English', 'Update the system action pads'),
  ('GMGInventoryService', 7, 1, 'English', 'Load action pads from a folder'),
  ('GMGInventoryService', 7, 2, 'English', 'The action pads are updated.'),
  ('GMGInventoryService', 7, 3, 'English', 'The action pads could not be updated.'),
  ('GMGInventoryService', 9, 0, 'English', 'Language:'), ('GMGInventoryService', 9, 1, 'English', 'Translation'),
  ('GMGInventoryService', 18, 0, 'English', 'Code'), ('GMGInventoryService', 18, 1, 'English', 'Label'),
  ('GMGInventoryService', 19, 0, 'English', 'Version XX.XX.XX.XX'),
  ('GMGInventoryService', 5, 0, 'English', 'The touch screen is not allowed.'),
  ('GMGInventoryService', 21, 0, 'English', 'No user is logged in.'), ('GMGInventoryService', 21, 1, 'English', 'This is not a preference.'),
  ('GMGInventoryService', 21, 2, 'English', 'This function is not allowed on preferences.'),
  ('GMGInventoryService', 22, 0, 'English', 'No user is logged in.'), ('GMGInventoryService', 22, 1, 'English', 'This is not a preference.'),
  ('GMGInventoryService', 22, 2, 'English', 'This function is not allowed on preferences.'),
  ('GMGInventoryService', 23, 0, 'English', 'None'), ('GMGInventoryService', 23, 1, 'English', 'No user is logged in.'),
  ('GMGInventoryService', 23, 2, 'English', 'No contract customer is given.'),
  ('GMGInventoryService', 23, 4, 'English', 'This function is not allowed on contract customers.'),
  ('GMGInventoryService', 24, 0, 'English', 'No user is logged in.'), ('GMGInventoryService', 24, 1, 'English', 'No contract customer is given.'),
  ('GMGInventoryService', 24, 3, 'English', 'This function is not allowed on contract customers.'),
  ('GMGInventoryService', 25, 0, 'English', 'No user is logged in.'), ('GMGInventoryService', 25, 1, 'English', 'No contract customer is given.'),
  ('GMGInventoryService', 25, 3, 'English', 'This function is not allowed on contract customers.'),
  ('GMGInventoryService', 26, 0, 'English', 'None'), ('GMGInventoryService', 26, 1, 'English', 'No user is logged in.'),
  ('GMGInventoryService', 26, 2, 'English', 'No price category is given.'),
  ('GMGInventoryService', 26, 4, 'English', 'This function is not allowed on price categories.'),
  ('GMGInventoryService', 27, 0, 'English', 'No user is logged in.'), ('GMGInventoryService', 27, 1, 'English', 'No price category is given.'),
  ('GMGInventoryService', 27, 3, 'English', 'This function is not allowed on price categories.'),
  ('GMGInventoryService', 28, 0, 'English', 'No user is logged in.'), ('GMGInventoryService', 28, 1, 'English', 'No price category is given.'),
  ('GMGInventoryService', 28, 3, 'English', 'This function is not allowed on price categories.'),
  ('GMGInventoryService', 29, 0, 'English', 'No user is logged in.'), ('GMGInventoryService', 29, 1, 'English', 'No product is given.'),
  ('GMGInventoryService', 29, 3, 'English', 'This function is not allowed on products.'),
  ('GMGInventoryService', 30, 0, 'English', 'No user is logged in.'), ('GMGInventoryService', 30, 1, 'English', 'No product is given.'),
  ('GMGInventoryService', 30, 3, 'English', 'This function is not allowed on products.'), ('GMGInventoryService', 30, 4, 'English', 'None'),
  ('GMGInventoryService', 31, 0, 'English', 'No user is logged in.'), ('GMGInventoryService', 31, 1, 'English', 'No product is given.'),
  ('GMGInventoryService', 31, 3, 'English', 'This function is not allowed on products.');
-- BririRix's definition lists (GMBririRix 16 exports, 17 table exports, 18 lines, 19 translations, 20 limits,
-- 46 counters: each list's EfrmBatchList/EfrmNumCounterList; New, Delete, Close and Print ship): the title,
-- Open or, when the list is opened to pick one, Select, and the list's headings, named after their members.
INSERT INTO Message VALUES ('GMBririRix', 16, 0, 'English', 'Exports'), ('GMBririRix', 16, 1, 'English', 'Open'),
  ('GMBririRix', 16, 5, 'English', 'Select'), ('GMBririRix', 16, 6, 'English', 'Code'), ('GMBririRix', 16, 7, 'English', 'Label'),
  ('GMBririRix', 17, 0, 'English', 'Table exports'), ('GMBririRix', 17, 1, 'English', 'Open'),
  ('GMBririRix', 17, 5, 'English', 'Select'), ('GMBririRix', 17, 6, 'English', 'Code'), ('GMBririRix', 17, 7, 'English', 'Label'),
  ('GMBririRix', 17, 8, 'English', 'Export type'),
  ('GMBririRix', 18, 0, 'English', 'Lines'), ('GMBririRix', 18, 1, 'English', 'Open'),
  ('GMBririRix', 18, 5, 'English', 'Select'), ('GMBririRix', 18, 6, 'English', 'Code'), ('GMBririRix', 18, 7, 'English', 'Label'),
  ('GMBririRix', 18, 8, 'English', 'Export type'),
  ('GMBririRix', 19, 0, 'English', 'Translations'), ('GMBririRix', 19, 1, 'English', 'Open'),
  ('GMBririRix', 19, 9, 'English', 'Select'), ('GMBririRix', 19, 5, 'English', 'Code'), ('GMBririRix', 19, 6, 'English', 'Label'),
  ('GMBririRix', 19, 7, 'English', 'Field'),
  ('GMBririRix', 20, 0, 'English', 'Limits'), ('GMBririRix', 20, 1, 'English', 'Open'),
  ('GMBririRix', 20, 5, 'English', 'Select'), ('GMBririRix', 20, 6, 'English', 'Code'), ('GMBririRix', 20, 7, 'English', 'Label'),
  ('GMBririRix', 46, 0, 'English', 'Counters'), ('GMBririRix', 46, 1, 'English', 'Open'),
  ('GMBririRix', 46, 7, 'English', 'Select'), ('GMBririRix', 46, 5, 'English', 'Code'), ('GMBririRix', 46, 6, 'English', 'Label');
-- BririRix's export window (GMBririRix 21, frmExport's EfrmExport; 11, "New", also ends a new line's title in
-- frmLine): the title (followed by " - " and the code or New), the frame, labels, buttons, the check box, the
-- table exports' frame and list headings, named after their members.
INSERT INTO Message VALUES ('GMBririRix', 21, 0, 'English', 'Export'), ('GMBririRix', 21, 1, 'English', 'Identification'),
  ('GMBririRix', 21, 2, 'English', 'Code'), ('GMBririRix', 21, 3, 'English', 'Label'), ('GMBririRix', 21, 4, 'English', 'Move'),
  ('GMBririRix', 21, 5, 'English', 'Add'), ('GMBririRix', 21, 6, 'English', 'Delete'), ('GMBririRix', 21, 7, 'English', 'Code'),
  ('GMBririRix', 21, 8, 'English', 'Label'), ('GMBririRix', 21, 9, 'English', 'OK'), ('GMBririRix', 21, 10, 'English', 'Cancel'),
  ('GMBririRix', 21, 11, 'English', 'New'), ('GMBririRix', 21, 12, 'English', 'Group the table exports'),
  ('GMBririRix', 21, 13, 'English', 'Table exports');
-- BririRix's table export window (GMBririRix 22, frmTableExp's EfrmExport; OK and Cancel ship): the title (followed
-- by " - " and the code or New), the frame and labels (12 follows the offset), named after their members; and the
-- working dates (GMBririRix 45, EWorkingDate) that its combo offers and the printed batch tree names.
INSERT INTO Message VALUES ('GMBririRix', 22, 0, 'English', 'Table export'), ('GMBririRix', 22, 1, 'English', 'Identification'),
  ('GMBririRix', 22, 2, 'English', 'Code'), ('GMBririRix', 22, 3, 'English', 'Label'), ('GMBririRix', 22, 6, 'English', 'New'),
  ('GMBririRix', 22, 7, 'English', 'Export type :'), ('GMBririRix', 22, 8, 'English', 'Limit :'),
  ('GMBririRix', 22, 9, 'English', 'Line :'), ('GMBririRix', 22, 10, 'English', 'Working date :'),
  ('GMBririRix', 22, 11, 'English', 'Offset :'), ('GMBririRix', 22, 12, 'English', 'days'),
  ('GMBririRix', 22, 13, 'English', 'Section start tag :'), ('GMBririRix', 22, 14, 'English', 'Section end tag :'),
  ('GMBririRix', 22, 15, 'English', 'Heading line :'),
  ('GMBririRix', 45, 0, 'English', 'None'), ('GMBririRix', 45, 1, 'English', 'Accounting date'),
  ('GMBririRix', 45, 2, 'English', 'Invoice validation date'), ('GMBririRix', 45, 3, 'English', 'Invoice payment date'),
  ('GMBririRix', 45, 4, 'English', 'Operation date'), ('GMBririRix', 45, 5, 'English', 'Insert date'),
  ('GMBririRix', 45, 6, 'English', 'Update date'), ('GMBririRix', 45, 7, 'English', 'Invoice date'),
  ('GMBririRix', 45, 8, 'English', 'Encashment date'), ('GMBririRix', 45, 9, 'English', 'Start of validity'),
  ('GMBririRix', 45, 10, 'English', 'End of validity');
-- BririRix's line window (GMBririRix 10, frmLine's EfrmLine; the buttons ship): the title (followed by " - " and
-- the code or 21.11), the frame, labels, the grid's headings and the refusal of a line whose columns mix
-- operations and none (26, under the title 25), named after their members (23, the export type, in the few
-- pixels left before its combo).
INSERT INTO Message VALUES ('GMBririRix', 10, 0, 'English', 'Line'), ('GMBririRix', 10, 1, 'English', 'Field'),
  ('GMBririRix', 10, 2, 'English', 'Translation'), ('GMBririRix', 10, 3, 'English', 'Operation'),
  ('GMBririRix', 10, 4, 'English', 'Value'), ('GMBririRix', 10, 8, 'English', 'Min. size'),
  ('GMBririRix', 10, 9, 'English', 'Max. size'), ('GMBririRix', 10, 10, 'English', 'Format'),
  ('GMBririRix', 10, 18, 'English', 'Identification'), ('GMBririRix', 10, 19, 'English', 'Code'),
  ('GMBririRix', 10, 20, 'English', 'Label'), ('GMBririRix', 10, 21, 'English', 'Move'),
  ('GMBririRix', 10, 23, 'English', 'Type'), ('GMBririRix', 10, 24, 'English', 'Sort'),
  ('GMBririRix', 10, 25, 'English', 'Line not valid'),
  ('GMBririRix', 10, 26, 'English', 'Either every column of the line has an operation or none has.'),
  ('GMBririRix', 10, 28, 'English', 'Comment');
-- BririRix's column window (GMBririRix 23, frmColExp's EfrmBatchList; OK and Cancel ship): the title (followed by
-- " n°" and the column's number), labels and check boxes, named after their members.
INSERT INTO Message VALUES ('GMBririRix', 23, 0, 'English', 'Column'), ('GMBririRix', 23, 3, 'English', 'Field'),
  ('GMBririRix', 23, 4, 'English', 'Operation'), ('GMBririRix', 23, 5, 'English', 'Translation'),
  ('GMBririRix', 23, 6, 'English', 'Value'), ('GMBririRix', 23, 7, 'English', 'Allow empty'),
  ('GMBririRix', 23, 8, 'English', 'Allow zero'), ('GMBririRix', 23, 9, 'English', 'Counter'),
  ('GMBririRix', 23, 10, 'English', 'Min. size'), ('GMBririRix', 23, 11, 'English', 'Max. size'),
  ('GMBririRix', 23, 12, 'English', 'Format'), ('GMBririRix', 23, 13, 'English', 'Visible'),
  ('GMBririRix', 23, 14, 'English', 'Sort'), ('GMBririRix', 23, 15, 'English', 'Comment'),
  ('GMBririRix', 23, 16, 'English', 'Balancing group');
-- BririRix's translation window (GMBririRix 5, frmTranslation's EfrmTranslation; Print, OK and Cancel ship): the
-- title (followed by " - " and the code or New), frame, labels and the grid's headings; its special rows
-- (GMBririRix 37, EAccSystem: the two system accounting groups of invoices without a ticket, the signs, the
-- separator, the default value), also printed; named after their members.
INSERT INTO Message VALUES ('GMBririRix', 5, 0, 'English', 'Translation'), ('GMBririRix', 5, 2, 'English', 'Identification'),
  ('GMBririRix', 5, 3, 'English', 'Code'), ('GMBririRix', 5, 4, 'English', 'Label'), ('GMBririRix', 5, 5, 'English', 'New'),
  ('GMBririRix', 5, 6, 'English', 'Field'), ('GMBririRix', 5, 7, 'English', 'Value'),
  ('GMBririRix', 5, 8, 'English', 'Export value'),
  ('GMBririRix', 37, 0, 'English', 'Commission invoices'), ('GMBririRix', 37, 1, 'English', 'Invoices on behalf of customers'),
  ('GMBririRix', 37, 2, 'English', 'Positive sign'), ('GMBririRix', 37, 3, 'English', 'Negative sign'),
  ('GMBririRix', 37, 4, 'English', 'Separator'), ('GMBririRix', 37, 5, 'English', 'Default value');
-- BririRix's limit window (GMBririRix 24, frmLimit's EfrmExport; its buttons ship) and the comment label that it
-- and the counter window read (GMBririRix 56, EGlobalMessage); the criterion window (42, frmLimitCriteria) and its
-- value picker (25, frmValue's EfrmValue, which sets no title); named after their members.
INSERT INTO Message VALUES ('GMBririRix', 24, 0, 'English', 'Limit'), ('GMBririRix', 24, 1, 'English', 'Identification'),
  ('GMBririRix', 24, 2, 'English', 'Code'), ('GMBririRix', 24, 3, 'English', 'Label'), ('GMBririRix', 24, 4, 'English', 'New'),
  ('GMBririRix', 24, 7, 'English', 'Criterion'), ('GMBririRix', 24, 8, 'English', 'Value'),
  ('GMBririRix', 24, 12, 'English', 'Comment'), ('GMBririRix', 24, 13, 'English', 'Parameters'),
  ('GMBririRix', 56, 0, 'English', 'Comment'),
  ('GMBririRix', 42, 0, 'English', 'Criterion'), ('GMBririRix', 42, 1, 'English', 'OK'), ('GMBririRix', 42, 2, 'English', 'Cancel'),
  ('GMBririRix', 42, 3, 'English', 'Criterion :'), ('GMBririRix', 42, 4, 'English', 'Comparison :'),
  ('GMBririRix', 42, 5, 'English', 'Value :'),
  ('GMBririRix', 25, 1, 'English', 'OK'), ('GMBririRix', 25, 2, 'English', 'Cancel'), ('GMBririRix', 25, 3, 'English', 'Search'),
  ('GMBririRix', 25, 4, 'English', 'Search :');
-- BririRix's counter window (GMBririRix 47, frmNumCounter's EfrmNumCounter; OK and Cancel ship): the title
-- (followed by " - " and the code or New), frame, labels and the caption shown when the current value is past
-- the end value; named after their members.
INSERT INTO Message VALUES ('GMBririRix', 47, 0, 'English', 'Counter'), ('GMBririRix', 47, 1, 'English', 'Identification'),
  ('GMBririRix', 47, 2, 'English', 'Code'), ('GMBririRix', 47, 3, 'English', 'Label'),
  ('GMBririRix', 47, 6, 'English', 'Current value :'), ('GMBririRix', 47, 7, 'English', 'End value :'),
  ('GMBririRix', 47, 8, 'English', 'Step :'), ('GMBririRix', 47, 9, 'English', 'New'),
  ('GMBririRix', 47, 10, 'English', 'The current value is past the end value.');
-- BririRix's field picker (GMBririRix 39, frmRefInfoList's EfrmExport; OK, Cancel and Search ship): the title,
-- tabs, search label and the first item of the domains list; the data types of its Types tab (GMBririRix 38,
-- EDataType); named after their members.
INSERT INTO Message VALUES ('GMBririRix', 39, 0, 'English', 'Fields'), ('GMBririRix', 39, 3, 'English', 'Alphabetical'),
  ('GMBririRix', 39, 4, 'English', 'Types'), ('GMBririRix', 39, 6, 'English', 'Search :'),
  ('GMBririRix', 39, 7, 'English', 'Domains'), ('GMBririRix', 39, 8, 'English', '(No domain)'),
  ('GMBririRix', 38, 0, 'English', 'Text'), ('GMBririRix', 38, 1, 'English', 'Number'), ('GMBririRix', 38, 2, 'English', 'Date'),
  ('GMBririRix', 38, 3, 'English', 'Sign'), ('GMBririRix', 38, 4, 'English', 'Amount'), ('GMBririRix', 38, 5, 'English', 'Boolean');
-- BririRix's running dates window (GMBririRix 28, frmDates; OK and Cancel ship: its dates' labels short, in the
-- room left before their boxes), the file types (27, EFileType)
-- that the batch window's Archive tab lists and that title the file viewer (29, frmFileExp; its buttons ship:
-- 3 shown in place of a file too long for it, 5 the Save as filter, followed by " (*.txt)"); named after their
-- members.
INSERT INTO Message VALUES ('GMBririRix', 28, 0, 'English', 'Running dates'), ('GMBririRix', 28, 3, 'English', 'From'),
  ('GMBririRix', 28, 4, 'English', 'To'),
  ('GMBririRix', 27, 0, 'English', 'Batch file'), ('GMBririRix', 27, 1, 'English', 'Trace file'),
  ('GMBririRix', 27, 2, 'English', 'Summary file'),
  ('GMBririRix', 29, 3, 'English', 'The file is too long to be shown here.'), ('GMBririRix', 29, 5, 'English', 'Text files');
-- BririRix's printed lists: the batch tree (GMBririRix 51, EBatchTreeList: title, "printed on" followed by the
-- date and season, headings followed by ":"), a line (41, EReportLine: "printed on", the columns' headings) and a
-- translation (40, EReportTranslation: "printed on", the export value's heading); named after their members.
INSERT INTO Message VALUES ('GMBririRix', 51, 0, 'English', 'Batch tree'), ('GMBririRix', 51, 1, 'English', 'Printed on'),
  ('GMBririRix', 51, 2, 'English', 'Working date'), ('GMBririRix', 51, 3, 'English', 'Export type'),
  ('GMBririRix', 51, 4, 'English', 'Offset'), ('GMBririRix', 51, 5, 'English', 'Group the table exports'),
  ('GMBririRix', 41, 0, 'English', 'Printed on'), ('GMBririRix', 41, 1, 'English', 'Field'),
  ('GMBririRix', 41, 2, 'English', 'Translation'), ('GMBririRix', 41, 3, 'English', 'Operation'),
  ('GMBririRix', 41, 4, 'English', 'Sort'), ('GMBririRix', 41, 5, 'English', 'Value'), ('GMBririRix', 41, 6, 'English', 'Format'),
  ('GMBririRix', 41, 7, 'English', 'Min. size'), ('GMBririRix', 41, 8, 'English', 'Max. size'),
  ('GMBririRix', 41, 9, 'English', 'Comment'),
  ('GMBririRix', 40, 0, 'English', 'Printed on'), ('GMBririRix', 40, 1, 'English', 'Export value');
-- BririRix's refusals (each followed by the code or value as its detail): a batch (8, EGMBatch), export (13,
-- EGMexport), table export (9, EGMTableExp), line (1, EGMLine: 1 a field that a file path built by a line
-- cannot hold), limit (7, EGMLimit, read with the code left out) or counter (44, EGMNumCounter: not found, at its
-- end, overflowing) not found, a value without translation (36, EGMTranslation), a file not written (11,
-- EGFileExp), and the columns' values that a run refuses (2, EGMColExp); the run's window and Trace file show these last ones in a line that goes on with
-- ", Code:" (GGlobal.ErrMessage), so they end without a full stop; named after their members.
INSERT INTO Message VALUES ('GMBririRix', 8, 0, 'English', 'Batch not found.'), ('GMBririRix', 13, 0, 'English', 'Export not found.'),
  ('GMBririRix', 9, 1, 'English', 'Table export not found.'), ('GMBririRix', 1, 0, 'English', 'Line not found.'),
  ('GMBririRix', 1, 1, 'English', 'This field cannot be used in a path built by a line'),
  ('GMBririRix', 44, 0, 'English', 'Counter not found.'), ('GMBririRix', 7, 0, 'English', 'Limit not found.'),
  ('GMBririRix', 44, 1, 'English', 'The counter has reached its end value'),
  ('GMBririRix', 44, 2, 'English', 'The counter''s value is out of range'),
  ('GMBririRix', 36, 0, 'English', 'No translation for this value'),
  ('GMBririRix', 11, 0, 'English', 'The file could not be written'),
  ('GMBririRix', 2, 0, 'English', 'The format is not valid'),
  ('GMBririRix', 2, 1, 'English', 'The text was cut to the column''s maximum size'),
  ('GMBririRix', 2, 2, 'English', 'The number is longer than the column''s maximum size'),
  ('GMBririRix', 2, 3, 'English', 'The date is longer than the column''s maximum size'),
  ('GMBririRix', 2, 4, 'English', 'Unknown ticket'), ('GMBririRix', 2, 5, 'English', 'Unknown account'),
  ('GMBririRix', 2, 6, 'English', 'The value is longer than the column''s maximum size'),
  ('GMBririRix', 2, 7, 'English', 'Unknown ticket type'), ('GMBririRix', 2, 8, 'English', 'Empty value not allowed'),
  ('GMBririRix', 2, 9, 'English', 'The number of reference units could not be calculated'),
  ('GMBririRix', 2, 10, 'English', 'The data carrier number is not valid');
-- BririRix's column choices (GMBririRix 6 EOperation, 30 ESort, 49 ELateFunction, 50 EEarlyFunction), which the
-- line window's grid and the column window's combos offer and the printed line names, named after their members.
INSERT INTO Message VALUES ('GMBririRix', 6, 0, 'English', 'None'), ('GMBririRix', 6, 1, 'English', 'Group'),
  ('GMBririRix', 6, 2, 'English', 'Sum'), ('GMBririRix', 6, 3, 'English', 'Count'), ('GMBririRix', 6, 4, 'English', 'Min'),
  ('GMBririRix', 6, 5, 'English', 'Max'),
  ('GMBririRix', 30, 0, 'English', 'None'), ('GMBririRix', 30, 1, 'English', 'Ascending'), ('GMBririRix', 30, 2, 'English', 'Descending'),
  ('GMBririRix', 49, 0, 'English', 'None'), ('GMBririRix', 49, 1, 'English', 'Sign'), ('GMBririRix', 49, 2, 'English', 'Absolute value'),
  ('GMBririRix', 49, 3, 'English', 'Minus'),
  ('GMBririRix', 50, 0, 'English', 'None'), ('GMBririRix', 50, 1, 'English', 'Minus');
-- The partner catalogue publisher's refusals and warnings (GMGDTAPublish 1: GGlobal's EPublishMessages, which
-- its warnings read too), each followed by what it names (the ticket, price group, contract, ...); its log's
-- own texts (domain 3) are left as they are.
INSERT INTO Message VALUES ('GMGDTAPublish', 1, 3, 'English', 'The ticket cannot be coded: the access control has no product for it'),
  ('GMGDTAPublish', 1, 4, 'English', 'No tax for the ticket'),
  ('GMGDTAPublish', 1, 5, 'English', 'No product to publish for the cash desk model'),
  ('GMGDTAPublish', 1, 6, 'English', 'No price group to publish for the cash desk model'),
  ('GMGDTAPublish', 1, 7, 'English', 'Contract not found'),
  ('GMGDTAPublish', 1, 8, 'English', 'The main currency has no ISO code'),
  ('GMGDTAPublish', 1, 9, 'English', 'Label not found in the language'),
  ('GMGDTAPublish', 1, 10, 'English', 'No tax period for the tax'),
  ('GMGDTAPublish', 1, 11, 'English', 'No language to publish for the contract'),
  ('GMGDTAPublish', 1, 12, 'English', 'No chip type to publish'),
  ('GMGDTAPublish', 1, 13, 'English', 'No price to publish for the ticket in the price group'),
  ('GMGDTAPublish', 1, 14, 'English', 'The more info of an optional linked ticket is not managed'),
  ('GMGDTAPublish', 1, 15, 'English', 'The ticket''s duration differs from that of its product'),
  ('GMGDTAPublish', 1, 16, 'English', 'A ticket with a manual price cannot be published'),
  ('GMGDTAPublish', 1, 17, 'English', 'The catalogue could not be serialized'),
  ('GMGDTAPublish', 1, 18, 'English', 'The ticket''s tax differs from that of its product'),
  ('GMGDTAPublish', 1, 19, 'English', 'A free linked ticket is not managed'),
  ('GMGDTAPublish', 1, 20, 'English', 'No printing format'),
  ('GMGDTAPublish', 1, 21, 'English', 'Text field not managed: it is not published'),
  ('GMGDTAPublish', 1, 22, 'English', 'Connection to the access control failed'),
  ('GMGDTAPublish', 1, 23, 'English', 'The printing format has no layout size'),
  ('GMGDTAPublish', 1, 24, 'English', 'The default language is not published for the contract'),
  ('GMGDTAPublish', 1, 25, 'English', 'The ticket''s depot setting differs from that of its product'),
  ('GMGDTAPublish', 1, 26, 'English', 'The object type (paper ticket or not) is not the same for all tickets of the product'),
  ('GMGDTAPublish', 1, 27, 'English', 'The ticket''s customer details requirement differs from that of its product'),
  ('GMGDTAPublish', 1, 28, 'English', 'More info type not managed'),
  ('GMGDTAPublish', 1, 29, 'English', 'Too many deposit tickets: the catalogue takes one'),
  ('GMGDTAPublish', 1, 30, 'English', 'The deposit is not in every price group of the catalogue'),
  ('GMGDTAPublish', 1, 31, 'English', 'Unknown or empty value'),
  ('GMGDTAPublish', 1, 32, 'English', 'The ticket''s validity calendar differs from that of its product'),
  ('GMGDTAPublish', 1, 33, 'English', 'The validity calendar is too complex to publish'),
  ('GMGDTAPublish', 1, 34, 'English', 'The ticket''s printable setting differs from that of its product'),
  ('GMGDTAPublish', 1, 35, 'English', 'The ticket''s coding setting differs from that of its product'),
  ('GMGDTAPublish', 1, 36, 'English', 'The price period is too short'),
  ('GMGDTAPublish', 1, 37, 'English', 'The ticket''s object type differs from that of its product');
-- The kiosk's payment (GMGAutomat 2: GDeclaration's EReferential): the label stored with a sale's payment
-- (GSaleAutomat.AddPayment), followed by the payment type's label.
INSERT INTO Message VALUES ('GMGAutomat', 2, 1, 'English', 'Payment');
-- GuiData's language window (044 frmLanguage, GMGUIData 157: its ELabel; 3 ships), opened by the company list's
-- New while GData holds no company: its title (ETitle, read as FindMessage(157), code 0).
INSERT INTO Message VALUES ('GMGUIData', 157, 0, 'English', 'Language');
