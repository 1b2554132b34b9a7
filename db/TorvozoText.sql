-- TorvozoText: the text catalogues of the C# assemblies (formerly "<Assembly>.mdb" files), read by
-- Torvozo.Internationalization. Numbered texts: Domain + Number; keyed texts: Domain = key, Number 0.
-- Culture 'Undefined' holds the text for every culture. A missing text shows its key.
CREATE TABLE LocalizedText (
  FileName varchar(100) NOT NULL,
  Domain varchar(100) NOT NULL,
  Number integer NOT NULL DEFAULT 0,
  Culture varchar(20) NOT NULL DEFAULT 'Undefined',
  Text varchar(2000),
  PRIMARY KEY (FileName, Domain, Number, Culture)
);
-- The list panel's tool bar and menus (059 ObjectPadControl, through 006's CGL_ texts): their
-- designer texts are blank.
INSERT INTO LocalizedText (FileName, Domain, Text) VALUES
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonOpen_Text', 'Open'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonAdd_Text', 'Add'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonAddSplit_Text', 'Add'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonDuplicate_Text', 'Duplicate'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonDelete_Text', 'Delete'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonUpdateAdditionalFilters_ToolTip', 'Extra filters'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonApplyFilter_ToolTip', 'Apply the filter'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonResetFilter_ToolTip', 'Reset the filter'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemOpen_Text', 'Open'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemDuplicate_Text', 'Duplicate'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemDelete_Text', 'Delete'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemViewGrid_Text', 'List'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemViewGridReportSheet_Text', 'List and report'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemViewGridAdvancedFilter_Text', 'List and filter'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemApplyFilter_Text', 'Apply the filter'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemResetFilter_Text', 'Reset the filter'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemUpdateAdditionalFilters_Text', 'Extra filters'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemPrintGrid_Text', 'Print the list'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemPreviewGrid_Text', 'List'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemPreviewReportSheet_Text', 'Report'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemPrintGrid_Text', 'List'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemPrintReportSheet_Text', 'Report');
-- The property sheet's tool bar (059 PropertySheetForm).
INSERT INTO LocalizedText (FileName, Domain, Text) VALUES
  ('Torvozo.PresentationLayer.mdb', 'CGL_PropertySheetForm_ToolBarButtonPreview_ToolTip', 'Preview'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_PropertySheetForm_ToolBarButtonPrint_ToolTip', 'Print'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_PropertySheetForm_MenuItemPreviewReportSheet_Text', 'Report'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_PropertySheetForm_MenuItemPrintReportSheet_Text', 'Report');
-- The configurator's preference list (052, domain 0): its title and the kinds of preference it adds.
INSERT INTO LocalizedText (FileName, Domain, Number, Text) VALUES ('Torvozo.ConfiguratorApplication.mdb', '0', 19, 'Preferences'),
  ('Torvozo.ConfiguratorApplication.mdb', '0', 21, 'Cash desk preference'), ('Torvozo.ConfiguratorApplication.mdb', '0', 22, 'Sale profile preference'),
  ('Torvozo.ConfiguratorApplication.mdb', '0', 23, 'User preference');
-- The warnings the cash desk gives when a card's customer is chosen (054 CRMApplicationHelper, domain 1).
INSERT INTO LocalizedText (FileName, Domain, Number, Text) VALUES ('Torvozo.CRMApplication.mdb', '1', 0, 'The card is blocked.'),
  ('Torvozo.CRMApplication.mdb', '1', 1, 'The card is out of date.');
-- The CRM's customer, group and company sheet (054 PropertySheetB2CCustomer, domain 0): its tabs, field labels, options
-- and check boxes, named after their enum members.
INSERT INTO LocalizedText (FileName, Domain, Number, Text) VALUES ('Torvozo.CRMApplication.mdb', '0', 0, 'Features'),
  ('Torvozo.CRMApplication.mdb', '0', 1, 'Sale history'), ('Torvozo.CRMApplication.mdb', '0', 2, 'Ride history'),
  ('Torvozo.CRMApplication.mdb', '0', 3, 'Personal information'), ('Torvozo.CRMApplication.mdb', '0', 4, 'Contact information'),
  ('Torvozo.CRMApplication.mdb', '0', 5, 'Mailing'), ('Torvozo.CRMApplication.mdb', '0', 6, 'Photo'),
  ('Torvozo.CRMApplication.mdb', '0', 7, 'General information'), ('Torvozo.CRMApplication.mdb', '0', 9, 'Address'),
  ('Torvozo.CRMApplication.mdb', '0', 10, 'Name'), ('Torvozo.CRMApplication.mdb', '0', 11, 'First name'),
  ('Torvozo.CRMApplication.mdb', '0', 12, 'Birth date'), ('Torvozo.CRMApplication.mdb', '0', 13, 'Nationality'),
  ('Torvozo.CRMApplication.mdb', '0', 14, 'Gender'), ('Torvozo.CRMApplication.mdb', '0', 15, 'Female'),
  ('Torvozo.CRMApplication.mdb', '0', 16, 'Male'), ('Torvozo.CRMApplication.mdb', '0', 17, 'Phone'),
  ('Torvozo.CRMApplication.mdb', '0', 18, 'Mobile phone'), ('Torvozo.CRMApplication.mdb', '0', 19, 'Fax'),
  ('Torvozo.CRMApplication.mdb', '0', 20, 'E-mail'), ('Torvozo.CRMApplication.mdb', '0', 21, 'Internal reference'),
  ('Torvozo.CRMApplication.mdb', '0', 22, 'External reference'), ('Torvozo.CRMApplication.mdb', '0', 23, 'Allowed'),
  ('Torvozo.CRMApplication.mdb', '0', 24, 'Title'), ('Torvozo.CRMApplication.mdb', '0', 25, 'Company'),
  ('Torvozo.CRMApplication.mdb', '0', 26, 'Customer type'), ('Torvozo.CRMApplication.mdb', '0', 29, 'Postal code'),
  ('Torvozo.CRMApplication.mdb', '0', 30, 'Town'), ('Torvozo.CRMApplication.mdb', '0', 31, 'Country'),
  ('Torvozo.CRMApplication.mdb', '0', 33, 'Cards'), ('Torvozo.CRMApplication.mdb', '0', 34, 'Unknown'),
  ('Torvozo.CRMApplication.mdb', '0', 35, 'Order history'), ('Torvozo.CRMApplication.mdb', '0', 36, 'Family'),
  ('Torvozo.CRMApplication.mdb', '0', 37, 'Status'), ('Torvozo.CRMApplication.mdb', '0', 38, 'Head of the family'),
  ('Torvozo.CRMApplication.mdb', '0', 39, 'Relationship'), ('Torvozo.CRMApplication.mdb', '0', 41, 'One card'),
  ('Torvozo.CRMApplication.mdb', '0', 42, 'Several cards'), ('Torvozo.CRMApplication.mdb', '0', 43, 'Comment'),
  ('Torvozo.CRMApplication.mdb', '0', 44, 'Miles history'), ('Torvozo.CRMApplication.mdb', '0', 45, 'Groups'),
  ('Torvozo.CRMApplication.mdb', '0', 46, 'Parent groups'), ('Torvozo.CRMApplication.mdb', '0', 47, 'Members'),
  ('Torvozo.CRMApplication.mdb', '0', 48, 'Use this card'), ('Torvozo.CRMApplication.mdb', '0', 49, 'Newsletter'),
  ('Torvozo.CRMApplication.mdb', '0', 50, 'Commercial offers'), ('Torvozo.CRMApplication.mdb', '0', 51, 'Third parties');
-- The shift's closing from the sales screen and a deposit line's mark (049 CashDeskWindowManager, domain 0), the shift history
-- (049 ShiftHistoryWindowManager, domain 16), the reports window (049 ReportsWindowManager, domain 38) and
-- the money window (049 MoneyWindowManager, domain 67; 050 FormMoney, domain 42), named after their enum members.
INSERT INTO LocalizedText (FileName, Domain, Number, Text) VALUES ('Torvozo.CashDeskApplication.mdb', '0', 2, 'Yes'),
  ('Torvozo.CashDeskApplication.mdb', '0', 3, 'No'), ('Torvozo.CashDeskApplication.mdb', '0', 4, 'Close the shift?'),
  ('Torvozo.CashDeskApplication.mdb', '0', 5, 'The shift is closed.'), ('Torvozo.CashDeskApplication.mdb', '0', 8, 'Deposit'),
  ('Torvozo.CashDeskApplication.mdb', '0', 9, 'Opened on'), ('Torvozo.CashDeskApplication.mdb', '0', 10, 'Accounting date'), ('Torvozo.CashDeskApplication.mdb', '0', 48, 'How do you leave the cash desk?'),
  ('Torvozo.CashDeskApplication.mdb', '0', 49, 'Close the shift'), ('Torvozo.CashDeskApplication.mdb', '0', 50, 'Exit'),
  ('Torvozo.CashDeskApplication.mdb', '0', 51, 'Cancel'),
  ('Torvozo.CashDeskApplication.mdb', '16', 0, 'Shift history'), ('Torvozo.CashDeskApplication.mdb', '16', 1, 'Transactions'),
  ('Torvozo.CashDeskApplication.mdb', '16', 2, 'The sales and money movements of the shift.'), ('Torvozo.CashDeskApplication.mdb', '16', 4, 'Filter'),
  ('Torvozo.CashDeskApplication.mdb', '38', 6, 'Loading the report, please wait...'),
  ('Torvozo.CashDeskApplication.mdb', '67', 0, 'Money in and out'), ('Torvozo.CashDeskApplication.mdb', '67', 1, 'Money put into or taken out of the cash drawer.'),
  ('Torvozo.CashDeskApplication.mdb', '67', 2, 'Money in'), ('Torvozo.CashDeskApplication.mdb', '67', 3, 'Money put into the cash drawer.'),
  ('Torvozo.CashDeskApplication.mdb', '67', 4, 'Money out'), ('Torvozo.CashDeskApplication.mdb', '67', 5, 'Money taken out of the cash drawer.'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '42', 1, 'Payment type'), ('Torvozo.CashDeskPresentationLayer.mdb', '42', 2, 'Amount'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '42', 3, 'Documents'), ('Torvozo.CashDeskPresentationLayer.mdb', '42', 4, 'Comment');
-- The wizard's buttons (006 FormAdditionalData, e.g. the cash desk's quick group wizard).
INSERT INTO LocalizedText (FileName, Domain, Text) VALUES ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_ApplyToAll', 'Apply to all'),
  ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_Back', '< Back'), ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_Next', 'Next >'),
  ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_Finish', 'Finish'), ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_Cancel', 'Cancel'),
  ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_Skip', 'Skip'), ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_FinishSkip', 'Skip and finish'),
  ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_Ok', 'OK');
-- The sales screen's end of sale, its refusal to close before issuing, the key card it could not read, and its payments window
-- (049's CashDeskWindowManager, domain 0, and PaymentsWindowManager, domain 15; 050's FormPayments, domain 5), named after their enum members.
INSERT INTO LocalizedText (FileName, Domain, Number, Text) VALUES ('Torvozo.CashDeskApplication.mdb', '0', 18, 'End of the sale'),
  ('Torvozo.CashDeskApplication.mdb', '0', 6, 'No key card could be read.'),
  ('Torvozo.CashDeskApplication.mdb', '0', 19, 'End of the adjustment'), ('Torvozo.CashDeskApplication.mdb', '0', 38, 'The tickets must be issued first.'),
  ('Torvozo.CashDeskApplication.mdb', '15', 0, 'Payments'), ('Torvozo.CashDeskApplication.mdb', '15', 1, 'Payments'),
  ('Torvozo.CashDeskApplication.mdb', '15', 2, 'Choose a payment type and enter the amount paid.'),
  ('Torvozo.CashDeskApplication.mdb', '15', 3, 'Payments'), ('Torvozo.CashDeskApplication.mdb', '15', 4, 'The window can''t be closed before a payment is taken.'),
  ('Torvozo.CashDeskApplication.mdb', '15', 5, 'Payments balance'), ('Torvozo.CashDeskApplication.mdb', '15', 6, 'Pay back or take the balance of the payments.'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '5', 1, 'Remaining'), ('Torvozo.CashDeskPresentationLayer.mdb', '5', 3, 'Edit'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '5', 4, 'Delete'), ('Torvozo.CashDeskPresentationLayer.mdb', '5', 5, 'View'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '5', 6, 'Add'), ('Torvozo.CashDeskPresentationLayer.mdb', '5', 7, 'Money back');
-- The configurator's preference sheet (052 PropertySheetPreference, domain 1) and the preferences' singular and
-- definition (domain 0), named after their enum members.
INSERT INTO LocalizedText (FileName, Domain, Number, Text) VALUES ('Torvozo.ConfiguratorApplication.mdb', '0', 18, 'Preference'), ('Torvozo.ConfiguratorApplication.mdb', '0', 20, 'The settings of the cash desk, of a sale profile or of a cashier.'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 0, 'Features'), ('Torvozo.ConfiguratorApplication.mdb', '1', 1, 'Action pads'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 2, 'B2B preference'), ('Torvozo.ConfiguratorApplication.mdb', '1', 3, 'Owner'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 4, 'Favourites'), ('Torvozo.ConfiguratorApplication.mdb', '1', 5, 'Validity start date'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 6, 'Refund'), ('Torvozo.ConfiguratorApplication.mdb', '1', 7, 'Cancellation'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 8, 'Ticket issuing'), ('Torvozo.ConfiguratorApplication.mdb', '1', 9, 'Invoicing'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 10, 'Owner:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 11, 'Price category:'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 12, 'Product:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 13, 'Quick deposit:'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 14, 'Today at the beginning'), ('Torvozo.ConfiguratorApplication.mdb', '1', 15, 'Day change:'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 16, 'Automatic refund:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 17, 'Cancellation period:'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 18, 'Immediate issuing:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 19, 'Duplicate tickets:'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 20, 'Automatic issuing:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 22, 'Key card serial number'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 23, 'Invoice format:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 24, 'Invoice copies:'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 25, 'Secondary pads'), ('Torvozo.ConfiguratorApplication.mdb', '1', 26, 'Main pads'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 27, 'Products:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 28, 'Payments:'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 30, 'Cash desk:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 31, 'Shift history:'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 32, 'Reports:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 34, 'Favourites:'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 35, 'B2B customer:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 36, 'Quantity validation'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 37, 'Quantity line:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 46, 'Shift'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 47, 'Transmission start'), ('Torvozo.ConfiguratorApplication.mdb', '1', 48, 'Turnover display:'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 49, 'Set as preference'), ('Torvozo.ConfiguratorApplication.mdb', '1', 50, 'By cash'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 51, 'Immediately'), ('Torvozo.ConfiguratorApplication.mdb', '1', 52, 'After the end of the series'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 53, 'Start automatically'), ('Torvozo.ConfiguratorApplication.mdb', '1', 55, 'Print on each line'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 56, 'Show at the cash desk'), ('Torvozo.ConfiguratorApplication.mdb', '1', 57, 'Start the transmission automatically'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 58, 'Credit information'), ('Torvozo.ConfiguratorApplication.mdb', '1', 59, 'Show the amounts'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 60, 'At the beginning of a transaction:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 61, 'Automatic login: sale'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 62, 'Automatic login: consulting'), ('Torvozo.ConfiguratorApplication.mdb', '1', 63, 'Automatic login: adjustment'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 64, 'A4 format'), ('Torvozo.ConfiguratorApplication.mdb', '1', 65, 'Ticket format'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 66, 'Today'), ('Torvozo.ConfiguratorApplication.mdb', '1', 67, 'Keep the selected date'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 68, 'Default value'), ('Torvozo.ConfiguratorApplication.mdb', '1', 69, 'Tomorrow from'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 70, 'Yesterday until'), ('Torvozo.ConfiguratorApplication.mdb', '1', 71, 'Company'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 72, 'Corporate name'), ('Torvozo.ConfiguratorApplication.mdb', '1', 73, 'Logo'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 74, 'Address'), ('Torvozo.ConfiguratorApplication.mdb', '1', 75, 'SIRET'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 76, 'Account number'), ('Torvozo.ConfiguratorApplication.mdb', '1', 77, 'Tax id'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 78, 'Addressee'), ('Torvozo.ConfiguratorApplication.mdb', '1', 79, 'Invoice header'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 80, 'Invoice detail'), ('Torvozo.ConfiguratorApplication.mdb', '1', 81, 'Invoice production'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 82, 'Overwrite the address'), ('Torvozo.ConfiguratorApplication.mdb', '1', 83, 'Payment:'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 84, 'Ride history'), ('Torvozo.ConfiguratorApplication.mdb', '1', 85, 'Start date:'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 86, 'Delivery mode:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 87, 'Paper'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 88, 'E-mail'), ('Torvozo.ConfiguratorApplication.mdb', '1', 89, 'Paper or e-mail'),
  ('Torvozo.ConfiguratorApplication.mdb', '1', 90, 'Confirmation:'), ('Torvozo.ConfiguratorApplication.mdb', '1', 91, 'Confirmation needed');
-- The login windows' fields: the configurator's (006 FormLogin's keyed texts) and the cash desk's (050 FormLogin,
-- domain 14; its header, 049's HelperClass domain 10 ProfileLocal, and its login modes, 049's LoginWindowManager
-- domain 51), named after their enum members.
INSERT INTO LocalizedText (FileName, Domain, Text) VALUES ('Torvozo.PresentationLayer.mdb', 'FormLogin_User', 'User'),
  ('Torvozo.PresentationLayer.mdb', 'FormLogin_Password', 'Password');
INSERT INTO LocalizedText (FileName, Domain, Number, Text) VALUES ('Torvozo.CashDeskPresentationLayer.mdb', '14', 0, 'Mode'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '14', 1, 'Sale profile'), ('Torvozo.CashDeskPresentationLayer.mdb', '14', 2, 'Sale profile password'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '14', 3, 'User'), ('Torvozo.CashDeskPresentationLayer.mdb', '14', 4, 'Password'),
  ('Torvozo.CashDeskApplication.mdb', '10', 14, 'Local profile'), ('Torvozo.CashDeskApplication.mdb', '51', 0, 'Sale'),
  ('Torvozo.CashDeskApplication.mdb', '51', 1, 'Adjustment'), ('Torvozo.CashDeskApplication.mdb', '51', 2, 'Consulting'),
  ('Torvozo.CashDeskApplication.mdb', '51', 3, 'Supervisor');
-- The CRM's types where the cash desk's cashier chooses (054 HelperClass, domain 4): the customer list's
-- Add menu (a customer, a group of customers, a company) and the titles of the customer, family and order
-- lists; the quick group wizard's number of members (FastGroupDisplayerAdditionalData, domain 5).
INSERT INTO LocalizedText (FileName, Domain, Number, Text) VALUES ('Torvozo.CRMApplication.mdb', '4', 110, 'Customer'),
  ('Torvozo.CRMApplication.mdb', '4', 90, 'Group'), ('Torvozo.CRMApplication.mdb', '4', 100, 'Company'),
  ('Torvozo.CRMApplication.mdb', '4', 11, 'Customers'), ('Torvozo.CRMApplication.mdb', '4', 21, 'Families'),
  ('Torvozo.CRMApplication.mdb', '4', 31, 'Orders'), ('Torvozo.CRMApplication.mdb', '5', 0, 'Number of members');
-- The CRM's order sheet (054 PropertySheetOrder, domain 3: its LocalizationEnum): tabs, boxes, field labels, the
-- tool bar's tips, the statuses and delivery modes; the order list's definition and Add menu (054 HelperClass, domain 4:
-- 32, an order, 40-42, and a payment of orders, 70-72) and the order payment's sheet (054 PropertySheetOrderPayment,
-- domain 6), named after their enum members.
INSERT INTO LocalizedText (FileName, Domain, Number, Text) VALUES ('Torvozo.CRMApplication.mdb', '3', 0, 'Features'),
  ('Torvozo.CRMApplication.mdb', '3', 1, 'Operations'), ('Torvozo.CRMApplication.mdb', '3', 2, 'Identification'),
  ('Torvozo.CRMApplication.mdb', '3', 3, 'Order status'), ('Torvozo.CRMApplication.mdb', '3', 4, 'Delivery'),
  ('Torvozo.CRMApplication.mdb', '3', 5, 'Customer'), ('Torvozo.CRMApplication.mdb', '3', 6, 'Company'),
  ('Torvozo.CRMApplication.mdb', '3', 7, 'Voucher'), ('Torvozo.CRMApplication.mdb', '3', 8, 'Order number'),
  ('Torvozo.CRMApplication.mdb', '3', 9, 'External reference'), ('Torvozo.CRMApplication.mdb', '3', 10, 'Source'),
  ('Torvozo.CRMApplication.mdb', '3', 11, 'Order date'), ('Torvozo.CRMApplication.mdb', '3', 12, 'Registration date'),
  ('Torvozo.CRMApplication.mdb', '3', 13, 'Status'), ('Torvozo.CRMApplication.mdb', '3', 14, 'Comment'),
  ('Torvozo.CRMApplication.mdb', '3', 15, 'Reason for rejection'), ('Torvozo.CRMApplication.mdb', '3', 16, 'Issuing date'),
  ('Torvozo.CRMApplication.mdb', '3', 17, 'Delivery date'), ('Torvozo.CRMApplication.mdb', '3', 18, 'Delivery date unknown'),
  ('Torvozo.CRMApplication.mdb', '3', 19, 'Location'), ('Torvozo.CRMApplication.mdb', '3', 20, 'Contact'),
  ('Torvozo.CRMApplication.mdb', '3', 21, 'Address'), ('Torvozo.CRMApplication.mdb', '3', 22, 'Postal code'),
  ('Torvozo.CRMApplication.mdb', '3', 23, 'Town'), ('Torvozo.CRMApplication.mdb', '3', 24, 'Country'),
  ('Torvozo.CRMApplication.mdb', '3', 25, 'Edit the operations'), ('Torvozo.CRMApplication.mdb', '3', 26, 'Edit the customer'),
  ('Torvozo.CRMApplication.mdb', '3', 27, 'Conformity'), ('Torvozo.CRMApplication.mdb', '3', 29, 'Amount excl. tax'),
  ('Torvozo.CRMApplication.mdb', '3', 30, 'Tax amount'), ('Torvozo.CRMApplication.mdb', '3', 31, 'Amount incl. tax'),
  ('Torvozo.CRMApplication.mdb', '3', 32, 'Pending'), ('Torvozo.CRMApplication.mdb', '3', 33, 'Closed'),
  ('Torvozo.CRMApplication.mdb', '3', 34, 'Archived'), ('Torvozo.CRMApplication.mdb', '3', 35, 'Conformity status'),
  ('Torvozo.CRMApplication.mdb', '3', 36, 'Delivery mode'), ('Torvozo.CRMApplication.mdb', '3', 37, 'Home delivery'),
  ('Torvozo.CRMApplication.mdb', '3', 38, 'Undefined'), ('Torvozo.CRMApplication.mdb', '3', 39, 'Collected'),
  ('Torvozo.CRMApplication.mdb', '3', 40, 'Whether the order was checked'), ('Torvozo.CRMApplication.mdb', '3', 41, 'Checked'),
  ('Torvozo.CRMApplication.mdb', '3', 42, 'Not checked'), ('Torvozo.CRMApplication.mdb', '3', 43, 'Blocked'),
  ('Torvozo.CRMApplication.mdb', '4', 32, 'The orders of the customers, to capture, deliver and close.'),
  ('Torvozo.CRMApplication.mdb', '4', 40, 'Order'), ('Torvozo.CRMApplication.mdb', '4', 41, 'Orders'),
  ('Torvozo.CRMApplication.mdb', '4', 42, 'A customer''s order of products, delivered or collected.'),
  ('Torvozo.CRMApplication.mdb', '4', 70, 'Order payment'), ('Torvozo.CRMApplication.mdb', '4', 71, 'Order payments'),
  ('Torvozo.CRMApplication.mdb', '4', 72, 'A payment of a customer''s orders.'),
  ('Torvozo.CRMApplication.mdb', '6', 0, 'Identification'), ('Torvozo.CRMApplication.mdb', '6', 1, 'Payment status'),
  ('Torvozo.CRMApplication.mdb', '6', 2, 'Payment'), ('Torvozo.CRMApplication.mdb', '6', 3, 'Customer'),
  ('Torvozo.CRMApplication.mdb', '6', 4, 'Company'), ('Torvozo.CRMApplication.mdb', '6', 5, 'Payment number'),
  ('Torvozo.CRMApplication.mdb', '6', 6, 'External reference'), ('Torvozo.CRMApplication.mdb', '6', 7, 'Payment date'),
  ('Torvozo.CRMApplication.mdb', '6', 8, 'Registration date'), ('Torvozo.CRMApplication.mdb', '6', 9, 'Status'),
  ('Torvozo.CRMApplication.mdb', '6', 10, 'Comment'), ('Torvozo.CRMApplication.mdb', '6', 11, 'Encashment date'),
  ('Torvozo.CRMApplication.mdb', '6', 12, 'Payment type'), ('Torvozo.CRMApplication.mdb', '6', 13, 'Currency'),
  ('Torvozo.CRMApplication.mdb', '6', 14, 'Amount in the currency'), ('Torvozo.CRMApplication.mdb', '6', 15, 'End of validity'),
  ('Torvozo.CRMApplication.mdb', '6', 16, 'End of validity unknown'), ('Torvozo.CRMApplication.mdb', '6', 17, 'Pending'),
  ('Torvozo.CRMApplication.mdb', '6', 18, 'Closed'), ('Torvozo.CRMApplication.mdb', '6', 19, 'Archived');
-- The CRM's types (054 HelperClass, domain 4: its LocalizationEnum, each type a singular, a plural and the
-- description line that its sheet and list show), for the members that don't ship yet: the customer list
-- (10-12), the family (20, 22), the order list (30), the pending and produced orders (50-52, 60-62), the
-- order conformity statuses (80-82), the group (91, 92), the company (101, 102) and the customer (111, 112),
-- named after their members and the sheets they describe.
INSERT INTO LocalizedText (FileName, Domain, Number, Text) VALUES ('Torvozo.CRMApplication.mdb', '4', 10, 'Customer'),
  ('Torvozo.CRMApplication.mdb', '4', 12, 'The customers of the site: persons, groups and companies.'),
  ('Torvozo.CRMApplication.mdb', '4', 20, 'Family'),
  ('Torvozo.CRMApplication.mdb', '4', 22, 'A family of customers, headed by its head of the family.'),
  ('Torvozo.CRMApplication.mdb', '4', 30, 'Order'),
  ('Torvozo.CRMApplication.mdb', '4', 50, 'Pending order'), ('Torvozo.CRMApplication.mdb', '4', 51, 'Pending orders'),
  ('Torvozo.CRMApplication.mdb', '4', 52, 'A customer''s order that is still pending.'),
  ('Torvozo.CRMApplication.mdb', '4', 60, 'Produced order'), ('Torvozo.CRMApplication.mdb', '4', 61, 'Produced orders'),
  ('Torvozo.CRMApplication.mdb', '4', 62, 'A customer''s order whose products are produced.'),
  ('Torvozo.CRMApplication.mdb', '4', 80, 'Checked'), ('Torvozo.CRMApplication.mdb', '4', 81, 'Invalid'),
  ('Torvozo.CRMApplication.mdb', '4', 82, 'Undefined'),
  ('Torvozo.CRMApplication.mdb', '4', 91, 'Groups'),
  ('Torvozo.CRMApplication.mdb', '4', 92, 'A group of customers, with its members.'),
  ('Torvozo.CRMApplication.mdb', '4', 101, 'Companies'),
  ('Torvozo.CRMApplication.mdb', '4', 102, 'A company, customer of the site under a contract.'),
  ('Torvozo.CRMApplication.mdb', '4', 111, 'Customers'),
  ('Torvozo.CRMApplication.mdb', '4', 112, 'A person, customer of the site, with his cards and history.');
-- The cash desk's shift history (050 FormShiftHistory, domain 7: its LocalizationEnum, read by the ordinal of
-- each member): the tool bar's tips (detail and delete of the focused line or of its transaction, filter,
-- expand or collapse) and the filter and expand menus' items, named after their members.
INSERT INTO LocalizedText (FileName, Domain, Number, Text) VALUES ('Torvozo.CashDeskPresentationLayer.mdb', '7', 0, 'Transaction'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '7', 1, 'Details of the line'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '7', 2, 'Details of the transaction'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '7', 3, 'Filter the transactions'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '7', 4, 'Reset the filter'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '7', 5, 'Cancel the line'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '7', 6, 'Cancel the transaction'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '7', 7, 'Expand or collapse'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '7', 8, 'Expand all'),
  ('Torvozo.CashDeskPresentationLayer.mdb', '7', 9, 'Collapse all');
