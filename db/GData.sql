-- GData: the central master data (companies, tickets, price groups and prices, cash desks,
-- cashiers, contracts, print layouts), with the tables and columns that GData's SQL reads and
-- writes. Booleans are smallint (GBasic writes them as 1/0); dates are timestamp. The rights of
-- GSafe (Profile, Service, ProfileService) live here too, reached by the DSN GSafe, and so do the
-- contracts of the contract modules GDC* (table Contract) when Ini\GData.ini names their DSN.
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
  Ticket_MinUnit integer
);
CREATE TABLE Calendar (
  Code varchar,
  CompanyCode varchar,
  Label varchar,
  Type integer,
  PeriodType_Code varchar,
  InsertDate timestamp,
  UpdateDate timestamp,
  ExternalRef varchar
);
CREATE TABLE CashDeskModel (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  Password varchar,
  Valid smallint,
  InsertDate timestamp,
  UpdateDate timestamp,
  Calendar_CompanyCode varchar,
  Calendar_Code varchar,
  Calendar_Type integer,
  Account_CompanyCode varchar,
  Account_Code varchar,
  Geographic smallint,
  LockContractCustomer smallint,
  ExternalRef varchar,
  SortOrder integer
);
CREATE TABLE Cashier (
  CompanyCode varchar,
  Code varchar,
  Name varchar,
  AmountMonitoring smallint,
  Calendar_Code varchar,
  Calendar_CompanyCode varchar,
  Calendar_Type integer,
  Comment varchar,
  EndDate timestamp,
  ExternalRef varchar,
  FaxNumber varchar,
  InsertDate timestamp,
  Job varchar,
  Mail varchar,
  MailAdvertCompta integer,
  MailAdvertDTA integer,
  MailAdvertExport integer,
  MailAdvertRide integer,
  MailAdvertInvoice integer,
  Password varchar,
  PortableNumber varchar,
  Profile_Code varchar,
  Profile_CompanyCode varchar,
  StartCash double precision,
  StartDate timestamp,
  Surname varchar,
  TelephonNumber varchar,
  UpdateDate timestamp,
  Valid smallint
);
CREATE TABLE TCurrency (
  CompanyCode varchar,
  CodeAlpha varchar,
  Label varchar,
  Code varchar,
  Format varchar,
  CurrencyType integer,
  CurrencyPrecision double precision,
  CashPrecision double precision,
  BusinessRound double precision,
  BusinessRoundRule integer,
  CashRoundRule integer,
  CodeIso varchar,
  WithBlank smallint,
  ExternalRef varchar,
  SymbolFirst smallint
);
CREATE TABLE Price (
  TCurrency_Code varchar,
  TCurrency_CompanyCode varchar,
  CompanyCode varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer,
  PeriodType_CompanyCode varchar,
  PeriodType_Cal varchar,
  PeriodType_CalType integer,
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
  contracttype integer,
  Contract_Code varchar,
  Valid smallint,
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
  CustomerType integer,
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
  CashDeskPayment smallint,
  NumberOfVoucher smallint,
  OrderEntry smallint,
  InvoicingWithGroup smallint,
  InsertDate timestamp,
  UpdateDate timestamp,
  ActCalendar_CompanyCode varchar,
  ActCalendar_Code varchar,
  ActCalendar_Type integer,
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
  DeliveryNoteValid smallint,
  SmallDeliveryNote integer,
  BigDeliveryNote integer,
  DeliveryNoteCopyQuantity integer,
  ExternalRef varchar,
  SortOrder integer,
  DunningDate_CompanyCode varchar,
  DunningDate_Code varchar,
  RideContract_Code varchar,
  RideContract_CompanyCode varchar,
  TermPaymentForInternet smallint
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
  ExternalRef varchar
);
CREATE TABLE GESKI (
  LastUpdateDate timestamp,
  ResettingPassword integer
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
  Valid smallint,
  Autorisation integer,
  CashDeskLimit integer,
  InsertDate timestamp,
  UpdateDate timestamp,
  ActCalendar_CompanyCode varchar,
  ActCalendar_Code varchar,
  ActCalendar_Type integer,
  WeaCalendar_CompanyCode varchar,
  WeaCalendar_Code varchar,
  WeaCalendar_Type integer,
  DayCalendar_CompanyCode varchar,
  DayCalendar_Code varchar,
  DayCalendar_Type integer,
  DuplicateSupport_CompanyCode varchar,
  DuplicateSupport_Code varchar,
  ReceiptSupport_CompanyCode varchar,
  ReceiptSupport_Code varchar,
  CDuplicateSupport_CompanyCode varchar,
  CDuplicateSupport_Code varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  TaxID varchar,
  WithDongle smallint,
  CDKOrderLimit integer,
  UseTax smallint,
  B2BOrderBy integer,
  FreeBookSaleDiscount_CompanyCode varchar,
  FreeBookSaleDiscount_Code varchar,
  FreeBookInfo1_CompanyCode varchar,
  FreeBookInfo1_Code varchar,
  FreeBookInfo2_CompanyCode varchar,
  FreeBookInfo2_Code varchar,
  TermBookInfo_CompanyCode varchar,
  TermBookInfo_Code varchar,
  AutomaticMoreInfoCancel smallint,
  SecondCurrency_CompanyCode varchar,
  SecondCurrency_Code varchar,
  ExternalRef varchar,
  MailServerName varchar,
  MailServerPort integer,
  MailServerLogin varchar,
  MailServerPwd varchar,
  MailSSL smallint,
  AddReportInfo_CompanyCode varchar,
  AddReportInfo_Code varchar,
  FtpEnabled smallint,
  FtpHost varchar,
  FtpUser varchar,
  FtpPassword varchar
);
CREATE TABLE CashDeskModelPaper (
  StartNum integer,
  EndNum integer,
  CompanyCode varchar,
  Paper_CompanyCode varchar,
  Paper_Code varchar,
  CashDeskModel_Code varchar,
  Quantity integer,
  InternalRef double precision,
  StockDate timestamp
);
CREATE TABLE Stock (
  EndNum integer,
  CompanyCode varchar,
  Paper_Code varchar,
  StartNum integer,
  Quantity integer,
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
  type integer,
  Sale smallint,
  Loyalty smallint,
  Group_CompanyCode varchar,
  Group_Code varchar,
  Group_Type varchar,
  SortOrder integer,
  BPriceGroup_Code varchar,
  Exclusive smallint,
  InsertDate timestamp,
  UpdateDate timestamp,
  BPriceGroup_CompanyCode varchar,
  Calendar_CompanyCode varchar,
  Calendar_Code varchar,
  Calendar_Type integer,
  ExternalRef varchar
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
  IsSystem smallint,
  ExternalRef varchar
);
CREATE TABLE CashDesk (
  CompanyCode varchar,
  Code varchar,
  Sale smallint,
  Label varchar,
  TicketMachine smallint,
  LockKey varchar,
  Calendar_CompanyCode varchar,
  Calendar_Type integer,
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
  AutomatLanguage1 integer,
  AutomatLanguage2 integer,
  AutomatLanguage3 integer,
  AutomatLanguage4 integer,
  AutomatLanguage5 integer,
  AutomatLanguage6 integer,
  AutomatType integer,
  AutomatReceiptRequired smallint,
  AutomatForceDeposit smallint,
  AutomatDisplayMode integer,
  AutomatRestartHour timestamp,
  AutomatDisplayTermAmount smallint,
  AutomatSendOnDisk smallint,
  AutomatStartHour timestamp,
  AReloadPGroup_CompanyCode varchar,
  AutomatReloadPriceGroupCode varchar,
  AExtensionPGroup_CompanyCode varchar,
  AutomatExtensionPriceGroupCode varchar,
  AReloadEnabled smallint,
  AExtensionEnabled smallint,
  APayLaterEnabled smallint,
  APayLaterFilter_CompanyCode varchar,
  APayLaterFilter_GroupType varchar,
  APayLaterFilter_Code varchar,
  AutoReceiveInventory smallint,
  AutoSendShift smallint,
  UseFtp smallint,
  CashDeskType_Code varchar,
  COrder smallint,
  KeepPermissionData smallint,
  ExternalRef varchar,
  NetworkPath varchar,
  SiteProfileCode varchar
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
  TFunction integer,
  Master_CompanyCode varchar,
  Master_Code varchar
);
CREATE TABLE CoderHeating (
  CashDesk_CompanyCode varchar,
  CashDesk_Code varchar,
  SupportType_CompanyCode varchar,
  SupportType_Code varchar,
  CoderFamily integer,
  UseMetamorphosis smallint,
  PrintStrobe integer,
  EraseStrobe integer,
  FastEraseStrobe integer,
  Pressure integer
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
  PriceGroup_Code varchar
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
  SaleContractCustomer smallint
);
CREATE TABLE Ticket (
  CompanyCode varchar,
  Code varchar,
  MinUnit integer,
  MaxUnit integer,
  Label varchar,
  SortOrder integer,
  ProductType_CompanyCode varchar,
  ProductType_Code varchar,
  Unit_CompanyCode varchar,
  Unit_Code varchar,
  CustomerType_CompanyCode varchar,
  CustomerType_Code varchar,
  Type integer,
  InsertDate timestamp,
  UpdateDate timestamp,
  UsedForStock smallint
);
CREATE TABLE GroupTicket (
  CompanyCode varchar,
  Group_Type varchar,
  Group_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer,
  Group_CompanyCode varchar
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
  PriceGroup_Sale smallint,
  PriceGroup_Loyalty smallint
);
CREATE TABLE TmpCDMTicket (
  CashDeskModel_CompanyCode varchar,
  CashDeskModel_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer,
  Ticket_MaxUnit integer,
  Ticket_Label varchar,
  Ticket_Usage integer
);
CREATE TABLE TmpCashDeskOpen (
  CompanyCode varchar,
  CashDeskModelCode varchar,
  CashDeskCode varchar,
  UserCode varchar,
  OpenDate timestamp,
  Mode integer
);
CREATE TABLE TmpCashDeskModelOpen (
  CompanyCode varchar,
  CashDeskModelCode varchar,
  OpenDate timestamp
);
CREATE TABLE CashDeskType (
  Code varchar,
  Label varchar,
  IsSystem smallint,
  CDTCodeModel varchar
);
CREATE TABLE CompanyService (
  Company_Code varchar,
  Service_Code varchar
);
CREATE TABLE TmpAllTicket (
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer,
  Ticket_MaxUnit integer,
  Ticket_Label varchar,
  Ticket_Usage integer
);
CREATE TABLE Account (
  CompanyCode varchar,
  Code varchar,
  Num varchar,
  Label varchar,
  Country integer,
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
  PFType integer
);
CREATE TABLE Receipt (
  Company_Code varchar,
  PrintingFormat_CompanyCode varchar,
  PrintingFormat_Code varchar
);
CREATE TABLE CompanyLink (
  CompanyCode varchar,
  SupplierCompany_Code varchar,
  UseConfigData smallint,
  UseExploitationData smallint
);
CREATE TABLE PriceGroupTicketPrintFormat (
  CompanyCode varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer,
  PFType integer,
  PrintingFormat_CompanyCode varchar,
  PrintingFormat_Code varchar
);
CREATE TABLE PriceGroupTicketMoreInfo (
  CompanyCode varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer,
  MoreInfo_CompanyCode varchar,
  MoreInfo_Code varchar,
  Store smallint,
  Obligatory smallint,
  StartDate timestamp,
  EndDate timestamp,
  Use integer,
  MIOrder integer,
  ApplyForAll smallint
);
CREATE TABLE PriceGroupLinkTicket (
  CompanyCode varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  MTicket_CompanyCode varchar,
  MTicket_Code varchar,
  MTicket_MinUnit integer,
  LTicket_CompanyCode varchar,
  LTicket_Code varchar,
  LTicket_MinUnit integer,
  LinkTicketType integer,
  OnePrinting smallint,
  FreeLink smallint,
  QuantityDeducted smallint,
  Quantity integer,
  MoreInfoLink smallint
);
CREATE TABLE ParamTicket (
  CompanyCode varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer,
  ValidityDateType integer,
  Duration double precision,
  DurationUnit integer,
  WithoutUsage smallint,
  ValidityDate timestamp,
  EndSeason smallint,
  Printable smallint,
  OnePrinting smallint,
  Duplicate smallint,
  PriceMode integer,
  Tax_CompanyCode varchar,
  TaxCode varchar,
  DefaultPrice smallint,
  ProrataPrice smallint,
  Discount smallint,
  Valid smallint,
  VariableSupport smallint,
  Calendar_CompanyCode varchar,
  Calendar_Code varchar,
  Calendar_Type integer,
  SaleValidityRule integer,
  Support_CompanyCode varchar,
  Support_Code varchar,
  CRetraining smallint,
  CRetrainingType integer,
  CDuplicate smallint,
  CSupport_CompanyCode varchar,
  CSupport_Code varchar,
  CVariableSupport smallint,
  RefundTicket_CompanyCode varchar,
  RefundTicket_Code varchar,
  RefundTicket_MinUnit integer,
  ReloadGroupTicket_CompanyCode varchar,
  ReloadGroupTicket_Code varchar,
  PermissionType integer,
  PermissionNumberOfUnits integer,
  DuplicatePrintingFormat_Code varchar,
  DuplicatePrintingFormat_CompanyCode varchar,
  ExternalRef varchar,
  DepositAllowed smallint,
  B2CRequired smallint,
  PaylaterContractOver_CompanyCode varchar,
  PaylaterContractOver_Code varchar,
  PaylaterContractOver_Type integer,
  PaylaterContractRefund_CompanyCode varchar,
  PaylaterContractRefund_Code varchar,
  PaylaterContractRefund_Type integer,
  LinkedCancelable smallint,
  TomorrowSaleAllowed smallint,
  DepositRequired smallint,
  EndValidityReference_CompanyCode varchar,
  EndValidityReference_Code varchar
);
CREATE TABLE PriceGroupTicketSupport (
  CompanyCode varchar,
  PriceGroup_CompanyCode varchar,
  PriceGroup_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer,
  TicketSupportType integer,
  Support_CompanyCode varchar,
  Support_Code varchar
);
CREATE TABLE InfoList (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  Type integer,
  ExternalRef varchar
);
CREATE TABLE Support (
  CompanyCode varchar,
  ExternalRef varchar,
  Code varchar,
  Label varchar,
  Duplicate smallint,
  Logo bytea,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer,
  SupportType_CompanyCode varchar,
  SupportType_Code varchar,
  InsertDate timestamp,
  UpdateDate timestamp
);
CREATE TABLE TextField (
  CompanyCode varchar,
  InternalRef double precision,
  Label varchar,
  XPos double precision,
  YPos double precision,
  XDim integer,
  YDim integer,
  FrameWidth double precision,
  FrameHeight double precision,
  Alignment integer,
  LineAlignment integer,
  Info varchar,
  InfoType integer,
  InfoCode varchar,
  FirstChar integer,
  NumberOfChar integer,
  DisplayFormat integer,
  BackColor integer,
  TextColor integer,
  WritingDirection integer,
  Style integer,
  Font varchar,
  ULCase integer,
  PrintingFormat_Code varchar,
  AutoIncr integer,
  Editable smallint,
  TicketInfoType integer,
  MoreInfo_CompanyCode varchar,
  MoreInfo_Code varchar,
  Advert_CompanyCode varchar,
  Advert_Code varchar,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer
);
CREATE TABLE PaymentTypeMoreInfo (
  MoreInfo_CompanyCode varchar,
  Obligatory smallint,
  MIOrder integer,
  PaymentType_Code varchar,
  PaymentType_CompanyCode varchar,
  CompanyCode varchar,
  MoreInfo_Code varchar
);
CREATE TABLE Package (
  CompanyCode varchar,
  STicket_Code varchar,
  STicket_MinUnit integer,
  PTicket_Code varchar,
  PTicket_MinUnit integer,
  Quantity integer,
  RateTax double precision,
  WithLink smallint,
  Use integer
);
CREATE TABLE Validity (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  Usage integer,
  ExternalRef varchar,
  SortOrder integer,
  RefUnit integer,
  NumberOfRefUnit integer
);
CREATE TABLE Unit (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  RefUnit integer,
  NumberOfRefUnit integer,
  InsertDate timestamp,
  UpdateDate timestamp,
  ExternalRef varchar
);
CREATE TABLE CustomerType (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  UpdateDate timestamp,
  AgeMin integer,
  AgeMax integer,
  ExternalRef varchar,
  SortOrder integer,
  InsertDate integer
);
CREATE TABLE ProductType (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  UpdateDate timestamp,
  ExternalRef varchar,
  SortOrder integer,
  InsertDate timestamp
);
CREATE TABLE LocalizedLabel (
  CompanyCode varchar,
  Code integer,
  Type integer,
  Label varchar,
  Language integer,
  Unit integer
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
  ExternalRef varchar
);
CREATE TABLE Period (
  CompanyCode varchar,
  Calendar_Type integer,
  Calendar_Code varchar,
  InternalRef double precision,
  Startdate timestamp,
  EndDate timestamp,
  PeriodType_Code varchar
);
CREATE TABLE PeriodType (
  CompanyCode varchar,
  Calendar_Code varchar,
  Calendar_Type integer,
  Code varchar,
  Label varchar,
  ExternalRef varchar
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
  ZoomX integer,
  ZoomY integer,
  Path varchar,
  InfoCode varchar,
  Style integer,
  Rotation integer,
  Format integer,
  PrintingFormat_Code varchar,
  PictureLoaded_CompanyCode varchar,
  PictureLoaded_PrinterTypeCode integer,
  PictureLoaded_Code varchar,
  MoreInfo_CompanyCode varchar,
  MoreInfo_Code varchar
);
CREATE TABLE PictureLoaded (
  CompanyCode varchar,
  PrinterType_Code integer,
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
  MinLength integer,
  MaxLength integer,
  Format varchar,
  RegExp varchar,
  Type integer,
  FreeEdit smallint,
  MultiLine smallint,
  ProcessType integer,
  InfoSys smallint,
  Visible smallint,
  PersonalData smallint,
  MIDefaultValue varchar,
  MinValue varchar,
  MaxValue varchar,
  InsertDate timestamp,
  UpdateDate timestamp,
  ExternalRef varchar,
  New integer
);
CREATE TABLE PrintingFormatBackground (
  CompanyCode varchar,
  Background_CompanyCode varchar,
  PrintingFormat_Code varchar,
  Background_Printer integer,
  Background_Code varchar
);
CREATE TABLE PrintingFormat (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  XDim integer,
  YDim integer,
  InsertDate timestamp,
  UpdateDate timestamp,
  PrinterType_Code integer,
  Support_CompanyCode varchar,
  Support_Code varchar,
  OPOSUsage integer,
  ExternalRef varchar
);
CREATE TABLE Paper (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  Price double precision,
  Currency_CompanyCode varchar,
  CurrencyCode varchar,
  CashDeskStock smallint,
  SequentialPaper smallint
);
CREATE TABLE Background (
  CompanyCode varchar,
  PrinterType_Code integer,
  Code varchar,
  Label varchar,
  InsertDate timestamp,
  UpdateDate timestamp
);
CREATE TABLE PaymentType (
  CompanyCode varchar,
  Label varchar,
  PrincipalCurrency smallint,
  Sale smallint,
  DefaultCurrency_CompanyCode varchar,
  DefaultCurrency varchar,
  SelectCurrency smallint,
  Tape integer,
  DisplayOrder integer,
  Cash smallint,
  ExternalRef varchar,
  SortOrder integer,
  UseCashDrawer smallint,
  Code varchar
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
  UseControlTicketNumber smallint,
  NewFontsCodingUnit smallint,
  StartDate timestamp,
  EndDate timestamp,
  BlockingReason_CompanyCode varchar,
  BlockingReason_Code varchar,
  SaleProfileWithInventory smallint,
  EndValidityList_CompanyCode varchar,
  EndValidityList_Code varchar,
  FrenchFiscalRule smallint
);
CREATE TABLE DataPresentation (
  CompanyCode varchar,
  DataType integer,
  Representation integer,
  SortOrder integer
);
CREATE TABLE PaylaterLinear (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  InsertDate timestamp,
  UpdateDate timestamp,
  Ticket_CompanyCode varchar,
  Ticket_Code varchar,
  Ticket_MinUnit integer,
  Max_TicketCompanyCode varchar,
  Max_TicketCode varchar,
  Max_TicketMinUnit integer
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
  Ticket_MinUnit integer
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
  Code integer,
  Label varchar,
  PaperSource integer,
  speed integer,
  LongWord integer,
  Parity varchar,
  StopBit integer,
  ConnectType integer
);
CREATE TABLE BarCodeField (
  CompanyCode varchar,
  InternalRef double precision,
  Label varchar,
  XPos double precision,
  YPos double precision,
  XDim integer,
  YDim integer,
  Info varchar,
  InfoCode varchar,
  Style integer,
  WritingDirection integer,
  Format integer,
  PrintingFormat_Code varchar
);
CREATE TABLE RefInfo (
  Code integer,
  Type integer,
  Label varchar
);
CREATE TABLE SupportType (
  CompanyCode varchar,
  Code varchar,
  Label varchar,
  Kind integer,
  EraseLength integer
);
CREATE TABLE SiteProfile (
  Code varchar,
  Label varchar,
  CRMPhotoPath varchar,
  SharedDataPath varchar
);
CREATE TABLE SiteProfileItem (
  SiteProfileCode varchar,
  ItemType integer,
  Enabled smallint,
  DatabaseType integer,
  ServerName varchar
);
CREATE TABLE GroupType (
  Label varchar,
  Code varchar,
  Exclusive smallint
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
-- The installation's company; its accounting database is GAccount01 (db/GAccount.sql).
INSERT INTO Company (Code) VALUES ('01');
-- GGData.Init reads the date of the last update from the one row of Geski.
INSERT INTO GESKI (LastUpdateDate) VALUES (NULL);
