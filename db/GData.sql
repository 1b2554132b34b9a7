-- GData: the central master data (companies, tickets, price groups and prices, cash desks,
-- cashiers, contracts, print layouts), with the tables and columns that GData's SQL reads and
-- writes. Booleans are smallint (GBasic writes them as 1/0); dates are timestamp; whole numbers
-- default to 0, as the Access number fields did. The rights of GSafe (Profile, Service,
-- ProfileService) live here too, reached by the DSN GSafe, and so do the contracts of the
-- contract modules GDC* (table Contract) when Ini\GData.ini names their DSN.
-- A row that GData's AddNew* writes with a plain INSERT, taking the refusal of a repeated row as
-- the answer, has its key on the columns that GData's Find* finds it by: company and code for a
-- product, customer type, unit, price group, support, support type, tax, currency, cash desk,
-- cash-desk model, print layout, paper, payment type and cashier, company, type and code for a
-- calendar (its period types also by their code), and also the group type for a group (TGroup, FindGroup); a
-- price group's link to a cash-desk model (CashDeskModelPriceGroup, LinkPriceGroup, which a
-- catalogue import calls again for each price group it finds) is stored once.
-- dsn: GData
-- dsn: GSafe
CREATE TABLE Contract (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  InsertDate timestamp,
  UpdateDate timestamp,
  PrivilegedPriceGroup varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer DEFAULT 0
);
CREATE TABLE Calendar (
  Code varchar,
  CompanyCode varchar,
  Label varchar,
  Type integer DEFAULT 0,
  PeriodType_Code varchar,
  InsertDate timestamp,
  UpdateDate timestamp,
  ExternalRef varchar,
  PRIMARY KEY (CompanyCode, Type, Code)
);
CREATE TABLE CashDeskModel (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  Password varchar,
  Valid smallint DEFAULT 0,
  InsertDate timestamp,
  UpdateDate timestamp,
  Calendar_CompanyCode varchar,
  Calendar_Code varchar,
  Calendar_Type integer DEFAULT 0,
  Account_CompanyCode varchar,
  Account_Code varchar,
  Geographic smallint DEFAULT 0,
  LockContractCustomer smallint DEFAULT 0,
  ExternalRef varchar,
  SortOrder integer DEFAULT 0,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE Cashier (
  CompanyCode varchar,
  Code varchar,
  Name varchar,
  AmountMonitoring smallint DEFAULT 0,
  Calendar_Code varchar,
  Calendar_CompanyCode varchar,
  Calendar_Type integer DEFAULT 0,
  Comment varchar,
  EndDate timestamp,
  ExternalRef varchar,
  FaxNumber varchar,
  InsertDate timestamp,
  Job varchar,
  Mail varchar,
  MailAdvertCompta integer DEFAULT 0,
  MailAdvertDTA integer DEFAULT 0,
  MailAdvertExport integer DEFAULT 0,
  MailAdvertRide integer DEFAULT 0,
  MailAdvertInvoice integer DEFAULT 0,
  Password varchar,
  PortableNumber varchar,
  Profile_Code varchar,
  Profile_CompanyCode varchar,
  StartCash double precision,
  StartDate timestamp,
  Surname varchar,
  TelephonNumber varchar,
  UpdateDate timestamp,
  Valid smallint DEFAULT 0,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE TCurrency (
  CompanyCode varchar,
  CodeAlpha varchar,
  Label varchar,
  Code varchar,
  Format varchar,
  CurrencyType integer DEFAULT 0,
  CurrencyPrecision double precision,
  CashPrecision double precision,
  BusinessRound double precision,
  BusinessRoundRule integer DEFAULT 0,
  CashRoundRule integer DEFAULT 0,
  CodeIso varchar,
  WithBlank smallint DEFAULT 0,
  ExternalRef varchar,
  SymbolFirst smallint DEFAULT 0,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE Price (
  TCurrency_Code varchar,
  TCurrency_CompanyCode varchar,
  CompanyCode varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer DEFAULT 0,
  PeriodType_CompanyCode varchar,
  PeriodType_Cal varchar,
  PeriodType_CalType integer DEFAULT 0,
  PeriodType_Code varchar,
  Price double precision,
  MoreUnitPrice double precision,
  DiscountPrice double precision,
  DiscountMoreUnitPrice double precision,
  InsertDate timestamp,
  UpdateDate timestamp,
  ExternalRef varchar
);
CREATE TABLE ContractCustomer (
  Code varchar,
  CompanyCode varchar,
  Name varchar,
  contracttype integer DEFAULT 0,
  Contract_Code varchar,
  Valid smallint DEFAULT 0,
  Address1 varchar,
  Address2 varchar,
  Address3 varchar,
  PostCode varchar,
  Town varchar,
  Country varchar,
  TelephonNumber varchar,
  FaxNumber varchar,
  Mail varchar,
  ContactName varchar,
  ContactSurName varchar,
  ContactJob varchar,
  ExternRef varchar,
  ActivityCode varchar,
  LegalStatus varchar,
  Comment varchar,
  CustomerType_CompanyCode varchar,
  CustomerType varchar,
  DateOfPayment_CompanyCode varchar,
  DateOfPayment varchar,
  DateOfPaymentType_CompanyCode varchar,
  DateOfPaymentType varchar,
  BillingPeriod_CompanyCode varchar,
  BillingPeriod varchar,
  DefaultPayment_CompanyCode varchar,
  DefaultPayment varchar,
  Nationality_CompanyCode varchar,
  Nationality varchar,
  CashDeskPayment smallint DEFAULT 0,
  NumberOfVoucher smallint DEFAULT 0,
  OrderEntry smallint DEFAULT 0,
  InvoicingWithGroup smallint DEFAULT 0,
  InsertDate timestamp,
  UpdateDate timestamp,
  ActCalendar_CompanyCode varchar,
  ActCalendar_Code varchar,
  ActCalendar_Type integer DEFAULT 0,
  BAddress1 varchar,
  BAddress2 varchar,
  BAddress3 varchar,
  BPostCode varchar,
  BTown varchar,
  BCountry varchar,
  BTelephonNumber varchar,
  BFaxNumber varchar,
  BMail varchar,
  BContactName varchar,
  Group_CompanyCode varchar,
  Group_Code varchar,
  Group_Type varchar,
  PaymentGroup_CompanyCode varchar,
  PaymentGroup_Code varchar,
  PaymentGroup_Type varchar,
  Contract_CompanyCode varchar,
  Account_Code varchar,
  Account_CompanyCode varchar,
  TaxID varchar,
  DeliveryNoteValid smallint DEFAULT 0,
  SmallDeliveryNote integer DEFAULT 0,
  BigDeliveryNote integer DEFAULT 0,
  DeliveryNoteCopyQuantity integer DEFAULT 0,
  ExternalRef varchar,
  SortOrder integer DEFAULT 0,
  DunningDate_CompanyCode varchar,
  DunningDate_Code varchar,
  RideContract_Code varchar,
  RideContract_CompanyCode varchar,
  TermPaymentForInternet smallint DEFAULT 0
);
CREATE TABLE ContractCustomerGroup (
  Group_Code varchar,
  CompanyCode varchar,
  ContractCustomer_Code varchar,
  Group_Type varchar,
  Group_CompanyCode varchar
);
CREATE TABLE TGroup (
  Code varchar,
  CompanyCode varchar,
  GroupType_Code varchar,
  Label varchar,
  InsertDate timestamp,
  UpdateDate timestamp,
  ExternalRef varchar,
  PRIMARY KEY (CompanyCode, GroupType_Code, Code)
);
CREATE TABLE GESKI (
  LastUpdateDate timestamp,
  ResettingPassword integer DEFAULT 0
);
CREATE TABLE Company (
  Code varchar(10) PRIMARY KEY,
  Name varchar,
  Address1 varchar,
  Address2 varchar,
  Address3 varchar,
  PostCode varchar,
  Town varchar,
  Country varchar,
  TelephonNumber varchar,
  FaxNumber varchar,
  Mail varchar,
  ContactName varchar,
  ExternRef varchar,
  ActivityCode varchar,
  LegalStatus varchar,
  Capital varchar,
  Comment varchar,
  Logo bytea,
  Valid smallint DEFAULT 0,
  Autorisation integer DEFAULT 0,
  CashDeskLimit integer DEFAULT 0,
  InsertDate timestamp,
  UpdateDate timestamp,
  ActCalendar_CompanyCode varchar,
  ActCalendar_Code varchar,
  ActCalendar_Type integer DEFAULT 0,
  WeaCalendar_CompanyCode varchar,
  WeaCalendar_Code varchar,
  WeaCalendar_Type integer DEFAULT 0,
  DayCalendar_CompanyCode varchar,
  DayCalendar_Code varchar,
  DayCalendar_Type integer DEFAULT 0,
  DuplicateSupport_CompanyCode varchar,
  DuplicateSupport_Code varchar,
  ReceiptSupport_CompanyCode varchar,
  ReceiptSupport_Code varchar,
  CDuplicateSupport_CompanyCode varchar,
  CDuplicateSupport_Code varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  TaxID varchar,
  WithDongle smallint DEFAULT 0,
  CDKOrderLimit integer DEFAULT 0,
  UseTax smallint DEFAULT 0,
  B2BOrderBy integer DEFAULT 0,
  FreeBookSaleDiscount_CompanyCode varchar,
  FreeBookSaleDiscount_Code varchar,
  FreeBookInfo1_CompanyCode varchar,
  FreeBookInfo1_Code varchar,
  FreeBookInfo2_CompanyCode varchar,
  FreeBookInfo2_Code varchar,
  TermBookInfo_CompanyCode varchar,
  TermBookInfo_Code varchar,
  AutomaticMoreInfoCancel smallint DEFAULT 0,
  SecondCurrency_CompanyCode varchar,
  SecondCurrency_Code varchar,
  ExternalRef varchar,
  MailServerName varchar,
  MailServerPort integer DEFAULT 0,
  MailServerLogin varchar,
  MailServerPwd varchar,
  MailSSL smallint DEFAULT 0,
  AddReportInfo_CompanyCode varchar,
  AddReportInfo_Code varchar,
  FtpEnabled smallint DEFAULT 0,
  FtpHost varchar,
  FtpUser varchar,
  FtpPassword varchar
);
CREATE TABLE CashDeskModelPaper (
  StartNum integer DEFAULT 0,
  EndNum integer DEFAULT 0,
  CompanyCode varchar,
  Paper_CompanyCode varchar,
  Paper_Code varchar,
  CashDeskModel_Code varchar,
  Quantity integer DEFAULT 0,
  InternalRef double precision,
  StockDate timestamp
);
CREATE TABLE Stock (
  EndNum integer DEFAULT 0,
  CompanyCode varchar,
  Paper_Code varchar,
  StartNum integer DEFAULT 0,
  Quantity integer DEFAULT 0,
  InternalRef double precision,
  StockDate timestamp
);
CREATE TABLE InfoListItem (
  InfoList_Code varchar,
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  ExternalRef varchar
);
CREATE TABLE PriceGroup (
  Code varchar,
  Label varchar,
  CompanyCode varchar,
  type integer DEFAULT 0,
  Sale smallint DEFAULT 0,
  Loyalty smallint DEFAULT 0,
  Group_CompanyCode varchar,
  Group_Code varchar,
  Group_Type varchar,
  SortOrder integer DEFAULT 0,
  BPriceGroup_Code varchar,
  Exclusive smallint DEFAULT 0,
  InsertDate timestamp,
  UpdateDate timestamp,
  BPriceGroup_CompanyCode varchar,
  Calendar_CompanyCode varchar,
  Calendar_Code varchar,
  Calendar_Type integer DEFAULT 0,
  ExternalRef varchar,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE ContractPriceGroup (
  CompanyCode varchar,
  Contract_Code varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar
);
CREATE TABLE ActionPad (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  XMLDescription varchar,
  IsSystem smallint DEFAULT 0,
  ExternalRef varchar
);
CREATE TABLE CashDesk (
  CompanyCode varchar,
  Code varchar,
  Sale smallint DEFAULT 0,
  Label varchar,
  TicketMachine smallint DEFAULT 0,
  LockKey varchar,
  Calendar_CompanyCode varchar,
  Calendar_Type integer DEFAULT 0,
  Calendar_Code varchar,
  InsertDate timestamp,
  UpdateDate timestamp,
  CashDeskModel_CompanyCode varchar,
  CashDeskModel_Code varchar,
  AutomatUserCode varchar,
  AutomatCaskDeskModelCode varchar,
  APaymentType_CompanyCode varchar,
  AutomatPaymentType varchar,
  ACashPaymentType_CompanyCode varchar,
  AutomatCashPaymentType varchar,
  AutomatStopCashDeskHour timestamp,
  AutomatChangeValidityHour timestamp,
  AutomatSendTransactionsHour timestamp,
  AutomatMaxAmountPayment double precision,
  AutomatLanguage1 integer DEFAULT 0,
  AutomatLanguage2 integer DEFAULT 0,
  AutomatLanguage3 integer DEFAULT 0,
  AutomatLanguage4 integer DEFAULT 0,
  AutomatLanguage5 integer DEFAULT 0,
  AutomatLanguage6 integer DEFAULT 0,
  AutomatType integer DEFAULT 0,
  AutomatReceiptRequired smallint DEFAULT 0,
  AutomatForceDeposit smallint DEFAULT 0,
  AutomatDisplayMode integer DEFAULT 0,
  AutomatRestartHour timestamp,
  AutomatDisplayTermAmount smallint DEFAULT 0,
  AutomatSendOnDisk smallint DEFAULT 0,
  AutomatStartHour timestamp,
  AReloadPGroup_CompanyCode varchar,
  AutomatReloadPriceGroupCode varchar,
  AExtensionPGroup_CompanyCode varchar,
  AutomatExtensionPriceGroupCode varchar,
  AReloadEnabled smallint DEFAULT 0,
  AExtensionEnabled smallint DEFAULT 0,
  APayLaterEnabled smallint DEFAULT 0,
  APayLaterFilter_CompanyCode varchar,
  APayLaterFilter_GroupType varchar,
  APayLaterFilter_Code varchar,
  AutoReceiveInventory smallint DEFAULT 0,
  AutoSendShift smallint DEFAULT 0,
  UseFtp smallint DEFAULT 0,
  CashDeskType_Code varchar,
  COrder smallint DEFAULT 0,
  KeepPermissionData smallint DEFAULT 0,
  ExternalRef varchar,
  NetworkPath varchar,
  SiteProfileCode varchar,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE CashDeskSaleProfile (
  CompanyCode varchar,
  CashDesk_Code varchar,
  CashDeskModel_CompanyCode varchar,
  CashDeskModel_Code varchar
);
CREATE TABLE Transmission (
  CompanyCode varchar,
  Code varchar,
  TFunction integer DEFAULT 0,
  Master_CompanyCode varchar,
  Master_Code varchar
);
CREATE TABLE CoderHeating (
  CashDesk_CompanyCode varchar,
  CashDesk_Code varchar,
  SupportType_CompanyCode varchar,
  SupportType_Code varchar,
  CoderFamily integer DEFAULT 0,
  UseMetamorphosis smallint DEFAULT 0,
  PrintStrobe integer DEFAULT 0,
  EraseStrobe integer DEFAULT 0,
  FastEraseStrobe integer DEFAULT 0,
  Pressure integer DEFAULT 0
);
CREATE TABLE CashDeskModelGroup (
  CashDeskModel_CompanyCode varchar,
  CashDeskModel_Code varchar,
  Group_CompanyCode varchar,
  Group_Type varchar,
  Group_Code varchar
);
CREATE TABLE CashDeskModelPriceGroup (
  CashDeskModel_CompanyCode varchar,
  CashDeskModel_Code varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  PRIMARY KEY (CashDeskModel_CompanyCode, CashDeskModel_Code, PriceGroup_CompanyCode, PriceGroup_Code)
);
CREATE TABLE CashDeskModelContractCustomer (
  CashDeskModel_CompanyCode varchar,
  CashDeskModel_Code varchar,
  ContractCustomer_CompanyCode varchar,
  ContractCustomer_Code varchar
);
CREATE TABLE CashDeskModelCompany (
  CashDeskModel_CompanyCode varchar,
  CashDeskModel_Code varchar,
  Company_Code varchar,
  SaleContractCustomer smallint DEFAULT 0
);
-- A ticket is found by company, code and MinUnit (GMTicket.FindTicket), its entry in a price
-- group by the price group and the ticket (ParamTicket, FindParamTicket), its link to a group by
-- the link's company, the group and the ticket (GroupTicket, UnLinkTicket): each is stored once,
-- and the code takes the refusal of a repeated row as the answer.
CREATE TABLE Ticket (
  CompanyCode varchar,
  Code varchar,
  MinUnit integer DEFAULT 0,
  MaxUnit integer DEFAULT 0,
  Label varchar,
  SortOrder integer DEFAULT 0,
  ProductType_CompanyCode varchar,
  ProductType_Code varchar,
  Unit_CompanyCode varchar,
  Unit_Code varchar,
  CustomerType_CompanyCode varchar,
  CustomerType_Code varchar,
  Type integer DEFAULT 0,
  InsertDate timestamp,
  UpdateDate timestamp,
  UsedForStock smallint DEFAULT 0,
  PRIMARY KEY (CompanyCode, Code, MinUnit)
);
CREATE TABLE GroupTicket (
  CompanyCode varchar,
  Group_Type varchar,
  Group_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer DEFAULT 0,
  Group_CompanyCode varchar,
  PRIMARY KEY (CompanyCode, Group_CompanyCode, Group_Type, Group_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit)
);
CREATE TABLE TmpCDMCompany (
  CashDeskModel_CompanyCode varchar,
  CashDeskModel_Code varchar,
  Company_Code varchar,
  Company_Name varchar
);
CREATE TABLE TmpCDMContractCustomer (
  CashDeskModel_CompanyCode varchar,
  CashDeskModel_Code varchar,
  ContractCustomer_CompanyCode varchar,
  ContractCustomer_Code varchar,
  ContractCustomer_Name varchar
);
CREATE TABLE TmpCDMPriceGroup (
  CashDeskModel_CompanyCode varchar,
  CashDeskModel_Code varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  PriceGroup_Label varchar,
  PriceGroup_Sale smallint DEFAULT 0,
  PriceGroup_Loyalty smallint DEFAULT 0
);
CREATE TABLE TmpCDMTicket (
  CashDeskModel_CompanyCode varchar,
  CashDeskModel_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer DEFAULT 0,
  Ticket_MaxUnit integer DEFAULT 0,
  Ticket_Label varchar,
  Ticket_Usage integer DEFAULT 0
);
CREATE TABLE TmpCashDeskOpen (
  CompanyCode varchar,
  CashDeskModelCode varchar,
  CashDeskCode varchar,
  UserCode varchar,
  OpenDate timestamp,
  Mode integer DEFAULT 0
);
CREATE TABLE TmpCashDeskModelOpen (
  CompanyCode varchar,
  CashDeskModelCode varchar,
  OpenDate timestamp
);
CREATE TABLE CashDeskType (
  Code varchar,
  Label varchar,
  IsSystem smallint DEFAULT 0,
  CDTCodeModel varchar
);
CREATE TABLE CompanyService (
  Company_Code varchar,
  Service_Code varchar
);
CREATE TABLE TmpAllTicket (
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer DEFAULT 0,
  Ticket_MaxUnit integer DEFAULT 0,
  Ticket_Label varchar,
  Ticket_Usage integer DEFAULT 0
);
CREATE TABLE Account (
  CompanyCode varchar,
  Code varchar,
  Num varchar,
  Label varchar,
  Country integer DEFAULT 0,
  BankName varchar,
  BankBIC varchar,
  BankAddress1 varchar,
  BankAddress2 varchar,
  BankPostCode varchar,
  BankTown varchar,
  BankCountry varchar,
  ExternalRef varchar
);
CREATE TABLE Duplicate (
  Company_Code varchar,
  PrintingFormat_CompanyCode varchar,
  PrintingFormat_Code varchar,
  PFType integer DEFAULT 0
);
CREATE TABLE Receipt (
  Company_Code varchar,
  PrintingFormat_CompanyCode varchar,
  PrintingFormat_Code varchar
);
-- Emptied with the rest of a company's data when it is deleted (GMCompany.DeleteAll).
CREATE TABLE Customer (CompanyCode varchar);
CREATE TABLE CompanyLink (
  CompanyCode varchar,
  SupplierCompany_Code varchar,
  UseConfigData smallint DEFAULT 0,
  UseExploitationData smallint DEFAULT 0
);
CREATE TABLE PriceGroupTicketPrintFormat (
  CompanyCode varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer DEFAULT 0,
  PFType integer DEFAULT 0,
  PrintingFormat_CompanyCode varchar,
  PrintingFormat_Code varchar
);
CREATE TABLE PriceGroupTicketMoreInfo (
  CompanyCode varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer DEFAULT 0,
  MoreInfo_CompanyCode varchar,
  MoreInfo_Code varchar,
  Store smallint DEFAULT 0,
  Obligatory smallint DEFAULT 0,
  StartDate timestamp,
  EndDate timestamp,
  Use integer DEFAULT 0,
  MIOrder integer DEFAULT 0,
  ApplyForAll smallint DEFAULT 0
);
CREATE TABLE PriceGroupLinkTicket (
  CompanyCode varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  MTicket_CompanyCode varchar,
  MTicket_Code varchar,
  MTicket_MinUnit integer DEFAULT 0,
  LTicket_CompanyCode varchar,
  LTicket_Code varchar,
  LTicket_MinUnit integer DEFAULT 0,
  LinkTicketType integer DEFAULT 0,
  OnePrinting smallint DEFAULT 0,
  FreeLink smallint DEFAULT 0,
  QuantityDeducted smallint DEFAULT 0,
  Quantity integer DEFAULT 0,
  MoreInfoLink smallint DEFAULT 0
);
CREATE TABLE ParamTicket (
  CompanyCode varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer DEFAULT 0,
  ValidityDateType integer DEFAULT 0,
  Duration double precision,
  DurationUnit integer DEFAULT 0,
  WithoutUsage smallint DEFAULT 0,
  ValidityDate timestamp,
  EndSeason smallint DEFAULT 0,
  Printable smallint DEFAULT 0,
  OnePrinting smallint DEFAULT 0,
  Duplicate smallint DEFAULT 0,
  PriceMode integer DEFAULT 0,
  Tax_CompanyCode varchar,
  TaxCode varchar,
  DefaultPrice smallint DEFAULT 0,
  ProrataPrice smallint DEFAULT 0,
  Discount smallint DEFAULT 0,
  Valid smallint DEFAULT 0,
  VariableSupport smallint DEFAULT 0,
  Calendar_CompanyCode varchar,
  Calendar_Code varchar,
  Calendar_Type integer DEFAULT 0,
  SaleValidityRule integer DEFAULT 0,
  Support_CompanyCode varchar,
  Support_Code varchar,
  CRetraining smallint DEFAULT 0,
  CRetrainingType integer DEFAULT 0,
  CDuplicate smallint DEFAULT 0,
  CSupport_CompanyCode varchar,
  CSupport_Code varchar,
  CVariableSupport smallint DEFAULT 0,
  RefundTicket_CompanyCode varchar,
  RefundTicket_Code varchar,
  RefundTicket_MinUnit integer DEFAULT 0,
  ReloadGroupTicket_CompanyCode varchar,
  ReloadGroupTicket_Code varchar,
  PermissionType integer DEFAULT 0,
  PermissionNumberOfUnits integer DEFAULT 0,
  DuplicatePrintingFormat_Code varchar,
  DuplicatePrintingFormat_CompanyCode varchar,
  ExternalRef varchar,
  DepositAllowed smallint DEFAULT 0,
  B2CRequired smallint DEFAULT 0,
  PaylaterContractOver_CompanyCode varchar,
  PaylaterContractOver_Code varchar,
  PaylaterContractOver_Type integer DEFAULT 0,
  PaylaterContractRefund_CompanyCode varchar,
  PaylaterContractRefund_Code varchar,
  PaylaterContractRefund_Type integer DEFAULT 0,
  LinkedCancelable smallint DEFAULT 0,
  TomorrowSaleAllowed smallint DEFAULT 0,
  DepositRequired smallint DEFAULT 0,
  EndValidityReference_CompanyCode varchar,
  EndValidityReference_Code varchar,
  PRIMARY KEY (PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit)
);
CREATE TABLE PriceGroupTicketSupport (
  CompanyCode varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer DEFAULT 0,
  TicketSupportType integer DEFAULT 0,
  Support_CompanyCode varchar,
  Support_Code varchar
);
CREATE TABLE InfoList (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  Type integer DEFAULT 0,
  ExternalRef varchar
);
CREATE TABLE Support (
  CompanyCode varchar,
  ExternalRef varchar,
  Code varchar,
  Label varchar,
  Duplicate smallint DEFAULT 0,
  Logo bytea,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer DEFAULT 0,
  SupportType_CompanyCode varchar,
  SupportType_Code varchar,
  InsertDate timestamp,
  UpdateDate timestamp,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE TextField (
  CompanyCode varchar,
  InternalRef double precision,
  Label varchar,
  XPos double precision,
  YPos double precision,
  XDim integer DEFAULT 0,
  YDim integer DEFAULT 0,
  FrameWidth double precision,
  FrameHeight double precision,
  Alignment integer DEFAULT 0,
  LineAlignment integer DEFAULT 0,
  Info varchar,
  InfoType integer DEFAULT 0,
  InfoCode varchar,
  FirstChar integer DEFAULT 0,
  NumberOfChar integer DEFAULT 0,
  DisplayFormat integer DEFAULT 0,
  BackColor integer DEFAULT 0,
  TextColor integer DEFAULT 0,
  WritingDirection integer DEFAULT 0,
  Style integer DEFAULT 0,
  Font varchar,
  ULCase integer DEFAULT 0,
  PrintingFormat_Code varchar,
  AutoIncr integer DEFAULT 0,
  Editable smallint DEFAULT 0,
  TicketInfoType integer DEFAULT 0,
  MoreInfo_CompanyCode varchar,
  MoreInfo_Code varchar,
  Advert_CompanyCode varchar,
  Advert_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer DEFAULT 0
);
CREATE TABLE PaymentTypeMoreInfo (
  MoreInfo_CompanyCode varchar,
  Obligatory smallint DEFAULT 0,
  MIOrder integer DEFAULT 0,
  PaymentType_Code varchar,
  PaymentType_CompanyCode varchar,
  CompanyCode varchar,
  MoreInfo_Code varchar
);
CREATE TABLE Package (
  CompanyCode varchar,
  STicket_Code varchar,
  STicket_MinUnit integer DEFAULT 0,
  PTicket_Code varchar,
  PTicket_MinUnit integer DEFAULT 0,
  Quantity integer DEFAULT 0,
  RateTax double precision,
  WithLink smallint DEFAULT 0,
  Use integer DEFAULT 0
);
CREATE TABLE Validity (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  Usage integer DEFAULT 0,
  ExternalRef varchar,
  SortOrder integer DEFAULT 0,
  RefUnit integer DEFAULT 0,
  NumberOfRefUnit integer DEFAULT 0
);
CREATE TABLE Unit (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  RefUnit integer DEFAULT 0,
  NumberOfRefUnit integer DEFAULT 0,
  InsertDate timestamp,
  UpdateDate timestamp,
  ExternalRef varchar,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE CustomerType (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  UpdateDate timestamp,
  AgeMin integer DEFAULT 0,
  AgeMax integer DEFAULT 0,
  ExternalRef varchar,
  SortOrder integer DEFAULT 0,
  InsertDate timestamp,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE ProductType (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  UpdateDate timestamp,
  ExternalRef varchar,
  SortOrder integer DEFAULT 0,
  InsertDate timestamp,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE LocalizedLabel (
  CompanyCode varchar,
  Code varchar,
  Type integer DEFAULT 0,
  Label varchar,
  Language integer DEFAULT 0,
  Unit integer DEFAULT 0
);
CREATE TABLE TaxPeriod (
  CompanyCode varchar,
  InternalRef double precision,
  Tax_Code varchar,
  StartDate timestamp,
  Rate double precision
);
CREATE TABLE Tax (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  FiscalId varchar,
  ExternalRef varchar,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE Period (
  CompanyCode varchar,
  Calendar_Type integer DEFAULT 0,
  Calendar_Code varchar,
  InternalRef double precision,
  Startdate timestamp,
  EndDate timestamp,
  PeriodType_Code varchar
);
CREATE TABLE PeriodType (
  CompanyCode varchar,
  Calendar_Code varchar,
  Calendar_Type integer DEFAULT 0,
  Code varchar,
  Label varchar,
  ExternalRef varchar,
  PRIMARY KEY (CompanyCode, Calendar_Type, Calendar_Code, Code)
);
CREATE TABLE AdvertPeriod (
  CompanyCode varchar,
  Advert_Code varchar,
  InternalRef double precision,
  StartDate timestamp,
  Message varchar
);
CREATE TABLE Advert (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  ExternalRef varchar
);
CREATE TABLE PictureField (
  CompanyCode varchar,
  InternalRef double precision,
  Label varchar,
  XPos double precision,
  YPos double precision,
  ZoomX integer DEFAULT 0,
  ZoomY integer DEFAULT 0,
  Path varchar,
  InfoCode varchar,
  Style integer DEFAULT 0,
  Rotation integer DEFAULT 0,
  Format integer DEFAULT 0,
  PrintingFormat_Code varchar,
  PictureLoaded_CompanyCode varchar,
  PictureLoaded_PrinterTypeCode integer DEFAULT 0,
  PictureLoaded_Code varchar,
  MoreInfo_CompanyCode varchar,
  MoreInfo_Code varchar
);
CREATE TABLE PictureLoaded (
  CompanyCode varchar,
  PrinterType_Code integer DEFAULT 0,
  Code varchar,
  Label varchar,
  InsertDate timestamp,
  UpdateDate timestamp
);
CREATE TABLE MoreInfo (
  CompanyCode varchar,
  Code varchar,
  InfoListCode varchar,
  InfoList_CompanyCode varchar,
  Label varchar,
  MinLength integer DEFAULT 0,
  MaxLength integer DEFAULT 0,
  Format varchar,
  RegExp varchar,
  Type integer DEFAULT 0,
  FreeEdit smallint DEFAULT 0,
  MultiLine smallint DEFAULT 0,
  ProcessType integer DEFAULT 0,
  InfoSys smallint DEFAULT 0,
  Visible smallint DEFAULT 0,
  PersonalData smallint DEFAULT 0,
  MIDefaultValue varchar,
  MinValue varchar,
  MaxValue varchar,
  InsertDate timestamp,
  UpdateDate timestamp,
  ExternalRef varchar,
  New integer DEFAULT 0
);
CREATE TABLE PrintingFormatBackground (
  CompanyCode varchar,
  Background_CompanyCode varchar,
  PrintingFormat_Code varchar,
  Background_Printer integer DEFAULT 0,
  Background_Code varchar
);
CREATE TABLE PrintingFormat (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  XDim integer DEFAULT 0,
  YDim integer DEFAULT 0,
  InsertDate timestamp,
  UpdateDate timestamp,
  PrinterType_Code integer DEFAULT 0,
  Support_CompanyCode varchar,
  Support_Code varchar,
  OPOSUsage integer DEFAULT 0,
  ExternalRef varchar,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE Paper (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  Price double precision,
  Currency_CompanyCode varchar,
  CurrencyCode varchar,
  CashDeskStock smallint DEFAULT 0,
  SequentialPaper smallint DEFAULT 0,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE Background (
  CompanyCode varchar,
  PrinterType_Code integer DEFAULT 0,
  Code varchar,
  Label varchar,
  InsertDate timestamp,
  UpdateDate timestamp
);
CREATE TABLE PaymentType (
  CompanyCode varchar,
  Label varchar,
  PrincipalCurrency smallint DEFAULT 0,
  Sale smallint DEFAULT 0,
  DefaultCurrency_CompanyCode varchar,
  DefaultCurrency varchar,
  SelectCurrency smallint DEFAULT 0,
  Tape integer DEFAULT 0,
  DisplayOrder integer DEFAULT 0,
  Cash smallint DEFAULT 0,
  ExternalRef varchar,
  SortOrder integer DEFAULT 0,
  UseCashDrawer smallint DEFAULT 0,
  Code varchar,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE ExchangeRate (
  CompanyCode varchar,
  TCurrency_CompanyCode1 varchar,
  TCurrency_CompanyCode2 varchar,
  TCurrency_Code1 varchar,
  TCurrency_Code2 varchar,
  Rate1In2 double precision
);
CREATE TABLE Service (
  Code varchar,
  Flag varchar,
  Label varchar
);
CREATE TABLE AccountCompany (
  CompanyCode varchar,
  Account_Code varchar,
  Account_CompanyCode varchar
);
CREATE TABLE Config (
  MainCurrency_CompanyCode varchar,
  MainCurrency_Code varchar,
  TermPayment_CompanyCode varchar,
  TermPayment_Code varchar,
  CashPayment_CompanyCode varchar,
  CashPayment_Code varchar,
  UseControlTicketNumber smallint DEFAULT 0,
  NewFontsCodingUnit smallint DEFAULT 0,
  StartDate timestamp,
  EndDate timestamp,
  BlockingReason_CompanyCode varchar,
  BlockingReason_Code varchar,
  SaleProfileWithInventory smallint DEFAULT 0,
  EndValidityList_CompanyCode varchar,
  EndValidityList_Code varchar,
  FrenchFiscalRule smallint DEFAULT 0
);
CREATE TABLE DataPresentation (
  CompanyCode varchar,
  DataType integer DEFAULT 0,
  Representation integer DEFAULT 0,
  SortOrder integer DEFAULT 0
);
CREATE TABLE PaylaterLinear (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  InsertDate timestamp,
  UpdateDate timestamp,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer DEFAULT 0,
  Max_TicketCompanyCode varchar,
  Max_TicketCode varchar,
  Max_TicketMinUnit integer DEFAULT 0
);
CREATE TABLE PaylaterNoLinear (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  InsertDate timestamp,
  UpdateDate timestamp
);
CREATE TABLE PaylaterNoLinearTicket (
  Contract_CompanyCode varchar,
  Contract_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer DEFAULT 0
);
CREATE TABLE ContractPriceGroupLink (
  CompanyCode varchar,
  Contract_Code varchar,
  IPriceGroup_CompanyCode varchar,
  IPriceGroup_Code varchar,
  RPriceGroup_CompanyCode varchar,
  RPriceGroup_Code varchar
);
CREATE TABLE PrinterType (
  Code integer DEFAULT 0,
  Label varchar,
  PaperSource integer DEFAULT 0,
  speed integer DEFAULT 0,
  LongWord integer DEFAULT 0,
  Parity varchar,
  StopBit integer DEFAULT 0,
  ConnectType integer DEFAULT 0
);
CREATE TABLE BarCodeField (
  CompanyCode varchar,
  InternalRef double precision,
  Label varchar,
  XPos double precision,
  YPos double precision,
  XDim integer DEFAULT 0,
  YDim integer DEFAULT 0,
  Info varchar,
  InfoCode varchar,
  Style integer DEFAULT 0,
  WritingDirection integer DEFAULT 0,
  Format integer DEFAULT 0,
  PrintingFormat_Code varchar
);
CREATE TABLE RefInfo (
  Code integer DEFAULT 0,
  Type integer DEFAULT 0,
  Label varchar
);
CREATE TABLE SupportType (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  Kind integer DEFAULT 0,
  EraseLength integer DEFAULT 0,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE SiteProfile (
  Code varchar,
  Label varchar,
  CRMPhotoPath varchar,
  SharedDataPath varchar
);
CREATE TABLE SiteProfileItem (
  SiteProfileCode varchar,
  ItemType integer DEFAULT 0,
  Enabled smallint DEFAULT 0,
  DatabaseType integer DEFAULT 0,
  ServerName varchar
);
CREATE TABLE GroupType (
  Label varchar,
  Code varchar,
  Exclusive smallint DEFAULT 0
);
CREATE TABLE ProfileService (
  Profile_CompanyCode varchar,
  Service_Code varchar,
  Profile_Code varchar
);
CREATE TABLE Profile (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  InsertDate timestamp,
  UpdateDate timestamp
);
-- GGData.Init reads the date of the last update from the one row of Geski.
INSERT INTO GESKI (LastUpdateDate) VALUES (NULL);
-- The ski-control company of a G7 company and where its access-control data are (GSDControl
-- GACSkiCompany; DAZDatabase is the DSN of its SD370 database).
CREATE TABLE ACSkiCompany (
  CompanyCode varchar(10) PRIMARY KEY,
  SDCompanyCode varchar(10),
  DAZServer varchar(100),
  DAZDatabase varchar(100)
);
-- The ski-control companies (ACSkiDomain: SDCompanyID is the number their key-card layers carry)
-- and those a G7 company issues key cards for (ACSkiPool). Company 1 is ski-control company 1.
CREATE TABLE ACSkiDomain (
  SDCompanyCode varchar(10) PRIMARY KEY,
  SDCompanyID integer,
  SDLabel varchar(50)
);
CREATE TABLE ACSkiPool (
  CompanyCode varchar(10),
  SDCompanyID integer
);
INSERT INTO ACSkiCompany (CompanyCode, SDCompanyCode, DAZServer, DAZDatabase) VALUES ('1', '1', '', 'SD370');
INSERT INTO ACSkiDomain (SDCompanyCode, SDCompanyID, SDLabel) VALUES ('1', 1, 'Company 1');
INSERT INTO ACSkiPool (CompanyCode, SDCompanyID) VALUES ('1', 1);
-- The paper of company 1 that the printers of LocalIni/GDevice.ini hold (PaperSource_n=1-PAPER).
INSERT INTO Paper (CompanyCode, Code, Label) VALUES ('1', 'PAPER', 'Paper');
-- The contract modules' own terms (lib/GDCBedDay, GDCRide, GDCReservation read them from Contract).
ALTER TABLE Contract ADD COLUMN IF NOT EXISTS SixDays smallint DEFAULT 0,
  ADD COLUMN IF NOT EXISTS NumberOfDay integer DEFAULT 0,
  ADD COLUMN IF NOT EXISTS InvoiceMode integer DEFAULT 0,
  ADD COLUMN IF NOT EXISTS CType integer DEFAULT 0,
  ADD COLUMN IF NOT EXISTS IPriceGroup_CompanyCode varchar,
  ADD COLUMN IF NOT EXISTS IPriceGroup_Code varchar,
  ADD COLUMN IF NOT EXISTS Price double precision DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Duration integer DEFAULT 0,
  ADD COLUMN IF NOT EXISTS DurationUnit integer DEFAULT 0,
  ADD COLUMN IF NOT EXISTS TaxCode varchar;
