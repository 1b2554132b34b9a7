''' <summary>
''' Class containing interface declaration to be used in other assemblies
''' </summary>
''' <remarks></remarks>
Public Module GDeclaration
    ''' <summary>
    ''' Enum to represent the list of GG Data Parameter Domains
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EGDDomain
        ''' <summary>GG Data</summary>
        EGDDGGData
        ''' <summary>GG Data Model, Company Unit</summary>
        EGDDGMCompany
        ''' <summary>GG Data Model, Contract Customer Unit</summary>
        EGDDGMContractCustomer
        ''' <summary>GG Data Model, Customer Unit</summary>
        EGDDGMCustomer
        ''' <summary>GG Data Model, Cashier Unit</summary>
        EGDDGMCashier
        ''' <summary>GG Data Model, Ticket Unit</summary>
        EGDDGMTicket
        ''' <summary>GG Data Model, Ticket Group Unit</summary>
        EGDDGMTicketGroup
        ''' <summary>GG Data Model, More Info Unit</summary>
        EGDDGMMoreInfo
        ''' <summary>GG Data Model, Price Group Unit</summary>
        EGDDGMPriceGroup
        ''' <summary>GG Data Model, Planning Unit</summary>
        EGDDGMPlanning
        ''' <summary>GG Data Model, Printing Unit</summary>
        EGDDGMPrinting
        ''' <summary>GG Data Model, CashDesk Unit</summary>
        EGDDGMCashDesk
        ''' <summary>GG Data Model, Payment Unit</summary>
        EGDDGMPayment
        ''' <summary>Company</summary>
        EGDDGCompany
        ''' <summary>Account</summary>
        EGDDGAccount
        ''' <summary>Currency</summary>
        EGDDGCurrency
        ''' <summary>Tax</summary>
        EGDDGTax
        ''' <summary>Payment Type</summary>
        EGDDGPaymentType
        ''' <summary>Product Type</summary>
        EGDDGProductType
        ''' <summary>Customer Type</summary>
        EGDDGCustomerType
        ''' <summary>Unit</summary>
        EGDDGUnit
        ''' <summary>Ticket</summary>
        EGDDGTicket
        ''' <summary>Background</summary>
        EGDDGBackground
        ''' <summary>TextField</summary>
        EGDDGTextField
        ''' <summary>BarCodeField</summary>
        EGDDGBarCodeField
        ''' <summary>PictureField</summary>
        EGDDGPictureField
        ''' <summary>Support</summary>
        EGDDGSupport
        ''' <summary>Advert</summary>
        EGDDGAdvert
        ''' <summary>Cashier</summary>
        EGDDGCashier
        ''' <summary>CashDesk</summary>
        EGDDGCashDesk
        ''' <summary>CashDesk model</summary>
        EGDDGCashDeskModel
        ''' <summary>Calendar</summary>
        EGDDGCalendar
        ''' <summary>Period Type</summary>
        EGDDGPeriodType
        ''' <summary>Period </summary>
        EGDDGPeriod
        ''' <summary>Price Group</summary>
        EGDDGPriceGroup
        ''' <summary>Price</summary>
        EGDDGPrice
        ''' <summary>Group</summary>
        EGDDGGroup
        ''' <summary>Group Type</summary>
        EGDDGGroupType
        ''' <summary>More Info</summary>
        EGDDGMoreInfo
        ''' <summary>Info List</summary>
        EGDDGInfoList
        ''' <summary>PrinterType</summary>
        EGDDGPrinterType
        ''' <summary>Parameter TICKET_QUALARIX</summary>
        EGDDGParamTicket
        ''' <summary>Contract List</summary>
        EGDDGContractCustomer
        ''' <summary>Contract</summary>
        EGDDGContract
        ''' <summary>InfoListItem</summary>
        EGDDGInfoListItem
        ''' <summary>Paper</summary>
        EGDDGPaper
        ''' <summary>Picture Loaded (with file system)</summary>
        EGDDGPictureLoaded
        ''' <summary>Transfert of GD</summary>
        EGDDGMCopyGD
        ''' <summary>GG Data Default Data Enum Name</summary>
        ECNDDefaultData
        ''' <summary>GG Data Default InfoList Enum Name</summary>
        ECNDInfoList
        ''' <summary>GG Data Default InfoListItem Label Enum Name</summary>
        ECNDInfoListItemLabel
        ''' <summary>GG Data Default InfoListItem Code Enum Name</summary>
        ECNDInfoListItemCode
        ''' <summary>GG Data Default MoreInfo Enum Name</summary>
        ECNDMoreInfo
        ''' <summary>GroupTypeLabel Enum Name</summary>
        ECNCGroupTypeLabel = 54
        ''' <summary>PaymentTypeCode Enum Name</summary>
        ECNCPaymentTypeCode
        ''' <summary>PaymentTtypeLabel Enum Name</summary>
        ECNCPaymentTypeLabel
        ''' <summary>Currency Enum Name</summary>
        ECNCTCurrencyLabel
        ''' <summary>RefInfo Enum Name</summary>
        ECNCRefInfoLabel
        ''' <summary>Service Enum Name</summary>
        ECNCServiceLabel
        ''' <summary>ContractType Enum Name</summary>
        EGDDContractType
        ''' <summary>TicketLabel Enum Name</summary>
        EGDDGTicketLabel
        ''' <summary>CashDeskType Enum Name</summary>
        EGDDGCashDeskType
        ''' <summary>CashDeskTypeLabel Enum Name</summary>
        ECNCCashDeskTypeLabel
        ''' <summary>SaleValidityRule Enum Name</summary>
        EGDDSaleValidityRule
        ''' <summary>CardType Enum Name</summary>
        EGDDCardType
        ''' <summary>RefUnit Enum Name</summary>
        EGDDRefUnit
        ''' <summary>Languages Enum Name</summary>
        EGDDLanguages
        ''' <summary>ActionPad Enum Name</summary>
        EGDDGActionPad
        ''' <summary>MActionPad Enum Name</summary>
        EGDDGMActionPad
        ''' <summary>CodeGenerator Enum Name</summary>
        EGDDGCodeGenerator
        ''' <summary>PrintSupport Enum Nmame</summary>
        GPrintSupport
        ''' <summary>PaylaterLinearContract Enum Name</summary>
        EGDDGPaylaterLinearContract
        ''' <summary>MPaylaterLinearContract Enum Name</summary>
        EGDDGMPaylaterLinearContract
        ''' <summary>PaylaterNoLinearContract Enum Name</summary>
        EGDDGPaylaterNoLinearContract
        ''' <summary>MPaylaterNoLinearContract Enum Name</summary>
        EGDDGMPaylaterNoLinearContract
        ''' <summary>PaylaterContractType Enum Name</summary>
        EGDDPaylaterContractType
        ''' <summary>DataPresentation Enum Name</summary>
        EGDDGDataPresentation
        ''' <summary>LinkTicketType Enum Name</summary>
        EGDDLinkTicketType
        ''' <summary>Countries Enum Name</summary>
        EGDDCountries
        ''' <summary>DatabaseDescriptor Enum Name</summary>
        EGDDDatabaseDescriptor
        ''' <summary>DataProxy Enum Name</summary>
        EGDDGDataProxy
    End Enum

    ''' <summary>
    ''' Information Code
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EInfoCode
        ''' <summary>None</summary>
        EICNone
        ''' <summary>Company Code</summary>
        EICCompanyCode
        ''' <summary>Company Name</summary>
        EICCompanyName
        ''' <summary>User Code</summary>
        EICUserCode
        ''' <summary>User Name</summary>
        EICUserName
        ''' <summary>CashDesk Code</summary>
        EICCashDeskCode
        ''' <summary>CashDesk Label</summary>
        EICCashDeskLabel
        ''' <summary>CashDeskModel Code</summary>
        EICCashDeskModelCode
        ''' <summary>CashDeskModel Label</summary>
        EICCashDeskModelLabel
        ''' <summary>Ticket Code</summary>
        EICTicketCode
        ''' <summary>Ticket Label</summary>
        EICTicketLabel
        ''' <summary>Customer Type</summary>
        EICCustomerType
        ''' <summary>Customer Type Label</summary>
        EICCustomerTypeLabel
        ''' <summary>type ticket</summary>
        EICTicketType
        ''' <summary>Unit</summary>
        EICUnitTicket
        ''' <summary>Used Ticket</summary>
        EICUseTicket
        ''' <summary>Quantity Sold</summary>
        EICSaleQuantity
        ''' <summary>Num Ticket</summary>
        EICNumTicket
        ''' <summary>Amount in selected currency</summary>
        EICAmount
        ''' <summary>Ticket link created with more info list  </summary>
        EICLinkTicketCode
        ''' <summary>label ticket link created with more info list  </summary>
        EICLinkTicketLabel
        ''' <summary>Start validity date </summary>
        EICStartValidityDate = 22
        ''' <summary>Stop validity date</summary>
        EICStopValidityDate
        ''' <summary>Accounting Date </summary>
        EICAccountingDate
        ''' <summary>Date in DateTime format, to retrieve the current system date</summary>
        EICCurrentDate
        ''' <summary>Date in DateTime format, to retrieve the current system date and hour</summary>
        EICCurrentHour
        ''' <summary>Day code number to retriev the current packageTicket</summary>
        EICDayCode
        ''' <summary>Amount of the transaction</summary>
        EICTransactionAmount
        ''' <summary>Amount in the selected currency Type to give the transaction or the produce code for insuring the month</summary>
        EICPaymentType
        ''' <summary>Amount in Euro Unit to insure the contract according to the produce code</summary>
        EICTransactionAmountEURO
        ''' <summary>Amount payed </summary>
        EICPaymentAmount
        ''' <summary>Tax</summary>
        EICTax
        ''' <summary>Euro unit Price Ticket</summary>
        EICEuroTicketPrice
        ''' <summary>Contract Customer Code</summary>
        EICContractCusTomerCode
        ''' <summary>Start Season Date </summary>
        EICStartSeasonDate
        ''' <summary>End Season Date</summary>
        EICEndSeasonDate
        ''' <summary>Contract Customer Name</summary>
        EICContractCustomerName
        ''' <summary>Unit Label</summary>
        EICUnitLabel
        ''' <summary>Product Type Label</summary>
        EICProductTypeLabel
        ''' <summary>Current Date for printing date</summary>
        EICPrintingDate
        ''' <summary>Current Payment Amount (just add this payment)</summary>
        EICCurPaymentAmount
        ''' <summary>PriceGroup Code</summary>
        EICPriceGroupCode
        ''' <summary>Price Group Label</summary>
        EICPriceGroupLabel
        ''' <summary>Num Control Ticket (Verification Ticket Code)</summary>
        EICNumControlTicket
        ''' <summary>Empty Tickets (Verification Ticket Code)</summary>
        EICVoucher
        ''' <summary>Barcode in order to generate a new BarCode of an existing one</summary>
        EICBarCodeTemposki
        ''' <summary>Number of Ticket with Tax Included</summary>
        EICTicketWithTVA = 49
        ''' <summary>Quantity Sold with Tax Included</summary>
        EICQuantityWithTVA
        ''' <summary>Amount with Tax Included</summary>
        EICAmountWithTVA
        ''' <summary>Amount in Euro for control with value added tax Included</summary>
        EICAmountEUROWithTVA
        ''' <summary>Number of Ticket with Tax deducted</summary>
        EICTicketWithoutTVA
        ''' <summary>Quantity Sold with Tax deducted</summary>
        EICQuantityWithoutTVA
        ''' <summary>Amount with Tax deducted</summary>
        EICAmountWithoutTVA
        ''' <summary>Amount in Euro for control with value added tax deducted</summary>
        EICAmountEUROWithoutTVA
        ''' <summary>Tax Rate</summary>
        EICTaxRate
        ''' <summary>Subtotal Tax Amount</summary>
        EICSubTotalTaxAmount
        ''' <summary>SubTotal Tax Amount in Euro</summary>
        EICSubTotalTaxAmountEURO
        ''' <summary>siret Code</summary>
        EICSiretCode
        ''' <summary>Photo Client</summary>
        EICPhotoClient
        ''' <summary>Client Code</summary>
        EICClientCode
        ''' <summary>Client Name</summary>
        EICClientName
        ''' <summary>Client Surname</summary>
        EICClientSurname
        ''' <summary>Main Code Ticket</summary>
        EICMainTicket
        ''' <summary>Num Card</summary>
        EICNumCard
        ''' <summary>Label Card Group</summary>
        EICCardGroupLabel
        ''' <summary>LoyaltyContractCode</summary>
        EICLoyaltyContractCode
        ''' <summary>LoyaltyContract Label</summary>
        EICLoyaltyContractLabel
        ''' <summary>Date of the loyalty card creation </summary>
        EICLoyaltyCardCreation
        ''' <summary>Date of the loyalty card to deliver</summary>
        EICLoyaltyCardDelivery
        ''' <summary>Date of the loyalty card expiration </summary>
        EICLoyaltyCardExpiration
        ''' <summary>Type of Client Guarantee</summary>
        EICClientGuaranteeTypeToEdit
        ''' <summary>Client Guarantee</summary>
        EICClientGuaranteeToEdit
        ''' <summary>CLient Type</summary>
        EICClientTypeListToEdit
        ''' <summary>Number of Control Main Ticket</summary>
        EICNumMainControlTicket
        ''' <summary>Ticket Tax Rate</summary>
        EICTicketTaxRate
        ''' <summary>Product Unit Price Tax Included</summary>
        EICProductUnitPriceTaxIncluded
        ''' <summary>Product Unit Tax Amount </summary>
        EICProductUnitPriceTaxAmount
        ''' <summary>Product Unit Tax Free</summary>
        EICProductUnitPriceTaxFree
        ''' <summary>Validity</summary>
        EICValidity
        ''' <summary>Label Validity</summary>
        EICValidityLabel
        ''' <summary>Address1 for a company</summary>
        EICB2BAddress1
        ''' <summary>Address2 for a company</summary>
        EICB2BAddress2
        ''' <summary>Address3 for a company</summary>
        EICB2BAddress3
        ''' <summary>City for a company</summary>
        EICB2BCity
        ''' <summary>Zipcode for a company</summary>
        EICB2BZipCode
        ''' <summary>Country for a company</summary>
        EICB2BCountry

        ''' <summary>Address1 for a client holder of a loyalty card </summary>
        EICB2CAddress1
        ''' <summary>Address2 for a client holder of a loyalty card </summary>
        EICB2CAddress2
        ''' <summary>Address3 for a client holder of a loyalty card </summary>
        EICB2CAddress3
        ''' <summary>Address4 for a client holder of a loyalty card </summary>
        EICB2CAddress4
        ''' <summary>date of birth of a person</summary>
        EICB2CBirthDate
        ''' <summary>city of a person</summary>
        EICB2CCity
        ''' <summary>Zipcode for a client holder of a loyalty card </summary>
        EICB2CZipCode
        ''' <summary>Name of a person</summary>
        EICB2CTitle
        ''' <summary>nationality of a person</summary>
        EICB2CNationality
        ''' <summary>Country for a client holder of a loyalty card </summary>
        EICB2CCountry
        ''' <summary>Upid of the loyalty organisation</summary>
        EICUpid
        ''' <summary>Count for ticket sold by cashierCashDeskModel</summary>
        EICTicketNumberCashierCashDeskModel
        ''' <summary>Operation Order Number in order to give a number to an operation on the displayed on ticket </summary>
        EICOrderNumber
        ''' <summary>Discount Rate</summary>
        EICDiscountRate
        ''' <summary>Sale or Cancel Operation Date displayed on ticket</summary>
        EICOperationDate
        ''' <summary>Amount in selected currency without symbol</summary>
        EICAmountWithoutSymbol
        ''' <summary>Product Unit Tax Free Without Symbol</summary>
        EICProductUnitPriceWithoutSymbol
        ''' <summary>Additional control BarCode of the pass, product or card.</summary>
        EICAdditionalControlBarCode
        ''' <summary>Amount of the main ticket</summary>
        EICMainTicketAmount
        ''' <summary>Currency code of the order</summary>
        EICOrderCurrencyCode
        ''' <summary>Client code given at entry</summary>
        EICEntryClientCode
        Code128
        CustomerName_Bold
        Number_Bold
        GCX_ValueDate
    End Enum

    ''' <summary>
    ''' Defines Group Type Enumeration to be used
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EGroupTypeCode
        ''' <summary>Customer Type Isolated Group</summary>
        EGTCCOMPT
        ''' <summary>GEO</summary>
        EGTCGEO
        ''' <summary>Statistic</summary>
        EGTCSTAT
        ''' <summary>Customer Type</summary>
        EGTCTYPE
        ''' <summary>Price</summary>
        EGTCTARIF
        ''' <summary>Bed Isolated Group</summary>
        EGTCBED
        ''' <summary>Invoice Isolated Group</summary>
        EGTCInvoice
        ''' <summary>Sector Isolated Group</summary>
        EGTCSector
        ''' <summary>Block Isolated Group</summary>
        EGTCBlock
        ''' <summary>Reservation Isolated Group</summary>
        EGTCReservation
        ''' <summary>Commission Take Over Isolated Group</summary>
        EGTCCommission
        ''' <summary>use for reloading action</summary>
        EGTCReloading = 12
        ''' <summary>use for cash deferred sale </summary>
        EGTCPayLater
        ''' <summary>Loyal Mile Deb collection Isolated Group</summary>
        EGTCLoyalMileDeb
        ''' <summary>Contingent Isolated Group</summary>
        EGTCContingent
        ProductInfo
    End Enum

    ''' <summary>
    ''' Product Validity Enumerations
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EValidityDateMode
        ''' <summary>No time Mode</summary>
        EVDMNone
        ''' <summary>Unit mode</summary>
        EVDMUnit
        ''' <summary>Time of ticket validition</summary>
        EVDMTicket
        ''' <summary>Fixed Date mode</summary>
        EVDMFixedDate
        ''' <summary>Info List mode</summary>
        EVDMReferenceList
        ActualDate
    End Enum

    ''' <summary>
    '''The type of a ticket
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ETicketType
        ''' <summary>None</summary>
        ETTNone
        ''' <summary>Simple Ticket without link and without main</summary>
        ETTSimpleTicket
        ''' <summary>Package Ticket with link or main </summary>
        ETTPackage
        ''' <summary>Refund ticket (offered as a ticket's refund ticket, 044)</summary>
        ETTRefund
    End Enum

    ''' <summary>
    ''' Ticket price mode Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ETicketPriceMode
        ''' <summary>None</summary>
        ETPMNone
        ''' <summary> Manual Price mode</summary>
        ETPMManualPrice
        ''' <summary>Automatic Price mode </summary>
        ETPMAutomaticPrice
        ''' <summary>Manual unit value, can choose from the ticket view </summary>
        ETPMManualUnit
    End Enum

    ''' <summary>
    ''' Default GD Customer Type Code Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ECardType
        ''' <summary>snow card to give cms</summary>
        ECMQ
        ''' <summary>Give promotionnal privative</summary>
        EPRIVATIVE
        ''' <summary>
        ''' The explicit 3 leaves the value 2 with no name in ECardType, because ECMQ and EPRIVATIVE
        ''' take 0 and 1 implicitly. Every member from here to EABONNEMENT counts on from this 3:
        ''' EACTION is 4, ETempo 5, ELIBERTE 6, EPRIVILEGE 7, EHOBBIES 8, EHOTE 9, EACTIVITE 10 and
        ''' EABONNEMENT 11. Inserting a member anywhere between this line and EABONNEMENT shifts
        ''' every later implicit value by one. ESTGMLOYALTY stays at 20 because it is explicit, so
        ''' values 12 to 19 are also unnamed. A cast of 2, or of 12 to 19, to ECardType compiles and
        ''' runs, but the result matches no member and prints as the bare number.
        ''' </summary>
        ECLUB = 3
        ''' <summary>Deguisement day</summary>
        EACTION
        ''' <summary>Pack rando</summary>
        ETempo
        ''' <summary>two team  day  </summary>
        ELIBERTE
        ''' <summary>
        ''' EPRIVILEGE takes 7 implicitly from its place after ELIBERTE at 6, and unlike its
        ''' neighbours it has no summary text.
        ''' </summary>
        EPRIVILEGE
        ''' <summary>Hobbies packs  </summary>
        EHOBBIES
        ''' <summary>Hotel card</summary>
        EHOTE
        ''' <summary>Activite Pack</summary>
        EACTIVITE
        ''' <summary>Abonnement Pack</summary>
        EABONNEMENT
        ''' <summary>Stage Mount Loyalty </summary>
        ESTGMLOYALTY = 20
        ''' <summary>freetime Card group </summary>
        EFREETIME
        ''' <summary>Loyalty mile for Mountain buisness </summary>
        ELOYALTY_MILES = 22
    End Enum

    ''' <summary>
    ''' Payment Flag Enumerations
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EAuthorizationFlag
        ''' <summary>None</summary>
        EAFNone = 0
        ''' <summary>Sending to GD</summary>
        EAFSendingGD = 1
        ''' <summary>Sending to Cash State</summary>
        EAFSendingCashState = 2
        ''' <summary>Reception from GD</summary>
        EAFReceptionGD = 4
        ''' <summary>Reception from Cash state</summary>
        EAFReceptionCashState = 8
    End Enum

    ''' <summary>
    ''' Enumerates the various type of ticket info's that can be selected in the editor
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ETicketInfoType
        ''' <summary>None</summary>
        ETITNone
        ''' <summary>Barcode or Keycode Value depending on the generation mode, the unique value of the ticket</summary>
        ETITCode
        ''' <summary>Label, the user's friendly label for the ticket</summary>
        ETITLabel
        ''' <summary>Quantity code, the unique value of the quantity associated with the ticket</summary>
        ETITQteCode
        ''' <summary>Quantity label, the user's friendly label for the quantity</summary>
        ETITQteLabel
        ''' <summary>Ticket Product Type Label</summary>
        ETITProductTypeLabel
        ''' <summary>Quantity</summary>
        ETITQte
        ''' <summary>Chip ID, Barcode and Magnetic Coding</summary>
        ETITChipId
        ''' <summary>Serial Number, Barcode and Magnetic Coding</summary>
        ETITSerNum
        ''' <summary>Luhn, Barcode and Magnetic Coding</summary>
        ETITLuhn
        ''' <summary>Chip ID/Serial Number, KeyCard Coding</summary>
        ETITChipIdSerNum
        ''' <summary>Unit Price</summary>
        ETITUnitPrice
        ''' <summary>Tax rate</summary>
        ETITTaxRate
        ''' <summary>Unit price without tax</summary>
        ETITUnitPriceWoTax
        ''' <summary>amount of tax </summary>
        ETITUnitTaxAmount
        ''' <summary>Any ticket child type display a fix text at creation time</summary>
        ETITFixText
        DescriptionWithUseRuleAndUC
        InfoCode
        QualifierCode
        UssCode3
        ''' <summary>Reservation, draw finish and start dates, and name kept by a more-info field of a print layout (044)</summary>
        TITYP_RES
        TITYP_DRAW_FINISH_DATE
        TITYP_DRAW_START_DATE
        TITYP_PB_NAME
    End Enum

    ''' <summary>
    ''' Ticket Permission Type Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ETicketPermissionType
        ''' <summary>Define the Ticket Permission Type as None </summary>
        ETPTNone
        ''' <summary>Define the Ticket Permission Type as a days permission </summary>
        ETPTDays
        ''' <summary>Define the Ticket Permission Type as a days non consecutive permission </summary>
        ETPTDaysNonConsecutive
        ''' <summary>Define the Ticket Permission Type as a points permission </summary>
        ETPTPoints
        ''' <summary>Define the Ticket Permission Type as an hours permission </summary>
        ETPTHour
        ''' <summary>Define the Ticket Permission Type as a stored value with handling fee </summary>
        ETPTStoredValueHandFee
    End Enum

    ''' <summary>
    ''' Type of ticket supporter
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ETicketSupportType
        ''' <summary>Sale Support</summary>
        ETSTSale = 1
        ''' <summary>Cancel Support</summary>
        ETSTCancel = 2
        ' Names the back office gives them (Support_Code, CSupport_Code of a ticket).
        Simple = ETSTSale
        Concession = ETSTCancel
        TST_Sale = ETSTSale
        TST_Cancel = ETSTCancel
    End Enum

    ''' <summary>
    ''' Type of Export Trick
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ETransmissionDirection
        ''' <summary>None</summary>
        ETDNone
        ''' <summary>GG Data Transmission Mode</summary>
        ETDGeneralData
        ''' <summary>GG Accounting Transmission Mode</summary>
        ETDAccountingData
        ''' <summary>Upload between a master and a slave cash desk</summary>
        ETDInternalUpload
        ''' <summary>Download between a master and a slave cash desk</summary>
        ETDInternalDownload
    End Enum

    ''' <summary>
    ''' What the Transmission links of a cash desk allow it (flags, GCashDesk.GetAuthorization).
    ''' </summary>
    <Flags()> Public Enum EAuthorizationMask As Short
        EAMCashDeskAddNew = 1
        EAMCashDeskUpdateMachine = 2
        EAMCashDeskModelUpdateHistorical = 4
        EAMCashDeskModelDownload = 8
    End Enum

    ''' <summary>
    ''' Info List Type Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EInfoListType
        ''' <summary>Default Type</summary>
        EDefault
        ''' <summary>Nationality System Type</summary>
        ESysNationality
        ''' <summary>Sale Discount System Type</summary>
        ESysSaleDiscount
        ''' <summary>Contract Customer Type System Type</summary>
        ESysContractCustomerType
        ''' <summary>Date of payment System Type</summary>
        ESysDateOfPayment
        ''' <summary>Date of payment Type System Type</summary>
        ESysDateOfPaymentType
        ''' <summary>Billing Period System Type</summary>
        ESysBillingPeriod
        ''' <summary>Client Type System Type</summary>
        ESysClientType
        ''' <summary>Country Code System Type</summary>
        ESysCountryCode
    End Enum

    ''' <summary>
    ''' More Info Enumerations
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EMoreInfo
        ''' <summary>Gratuity code</summary>
        EMICodeGRAT
        ''' <summary>Gratuity label </summary>
        EMILabelGRAT
        ''' <summary>Name code </summary>
        EMICodeNOM
        ''' <summary>Name label </summary>
        EMILabelNOM
        ''' <summary>First Name code </summary>
        EMICodePRENO
        ''' <summary>First Name label </summary>
        EMILabelPRENO
        ''' <summary>Card Owner Marketing Id code </summary>
        EMICodeMCOWN
        ''' <summary>Card Owner Marketing Id label </summary>
        EMILabelMCOWN
        ''' <summary>Type of Marketing Card code </summary>
        EMICodeMCTYP
        ''' <summary>Type of Marketing Card label</summary>
        EMILabelMCTYP
        ''' <summary>Physical Card Number code </summary>
        EMICodeMCNUM
        ''' <summary>Physical Card Number label </summary>
        EMILabelMCNUM
        ''' <summary>Card Holder Number code </summary>
        EMICodeCTNUM
        ''' <summary>Card Holder Number label </summary>
        EMILabelCTNUM
        ''' <summary>Subscribe Request Code code </summary>
        EMICodeSBRE
        ''' <summary>Subscribe Request Code label </summary>
        EMILabelSBRE
        ''' <summary>Is Loyalty Card code </summary>
        EMICodeLCARD
        ''' <summary>Is Loyalty Card label </summary>
        EMILabelLCARD
        ''' <summary>Code Unique Personal Identifier </summary>
        EMICodeUPID
        ''' <summary>Label Unique Personal Identifier </summary>
        EMILabelUPID
        ''' <summary>Code order in customer request </summary>
        EMICodeOITID
        ''' <summary>Label order in customer request </summary>
        EMILabelOITID
        ''' <summary>Code Order Identifier </summary>
        EMICodeORDID
        ''' <summary>Label Order Identifier </summary>
        EMILabelORDID
        ''' <summary>Code is confirmed </summary>
        EMICodeCNFNR
        ''' <summary>Label is confirmed </summary>
        EMILabelCNFNR
        ''' <summary>Code payment rule made by client </summary>
        EMICodePRULE
        ''' <summary>Label payment rule made by client </summary>
        EMILabelPRULE
        ''' <summary>Code used to know if the card holder is subscribing to newsletters</summary>
        EMICodePSRNM
        ''' <summary>Label used to know if the card holder is subscribing to newsletters</summary>
        EMILabelPSRNM
        ''' <summary>Code to see if a reservation was made when the use of a contract client with this kind of contract </summary>
        EMICodeLMAOT
        ''' <summary>Label to see if a reservation was made when the use of a contract client with this kind of contract </summary>
        EMILabelLMAOT
        ''' <summary>Code to see if the client want to create a fidelity card</summary>
        EMICodeLMCRD
        ''' <summary>Label to see if the client want to create a fidelity card</summary>
        EMILabelLMCRD
    End Enum

    ''' <summary>
    ''' More Info Type 
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EMoreInfoType
        ''' <summary>None</summary>
        EMITNone
        ''' <summary>argument of function changed string</summary>
        EMITInteger
        '''<summary>a character string </summary>
        EMITText
        ''' <summary> Document Format</summary>
        EMITPhoto
        ''' <summary>Code or label display like this format  code - label </summary>
        EMITShow
        ''' <summary>List</summary>
        EMITList
        ''' <summary>Long</summary>
        EMITLong
        ''' <summary>Ulong</summary>
        EMITUlong
        ''' <summary>Date</summary>
        EMITDate
        ''' <summary>DateTime</summary>
        EMITDateTime
        ''' <summary>Boolean</summary>
        EMITBoolean
        EMITAddress
        EMITCity
        EMITState
        EMITKeyCardNumber
        ''' <summary>Kinds of more info that 044's company and configuration forms list (free, sale, user, distribution, deal, free sale, free added day, mandatory, ticket info)</summary>
        Free
        Sale
        User
        Distribution
        Deal
        SaleFree
        User_DayAddFree
        EMandatoryInfo
        ETicketInfo
    End Enum

    ''' <summary>
    ''' More Info Process Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EMoreInfoProcess
        ''' <summary>None</summary>
        EMIPNone
        ''' <summary> No Run Time recurrence </summary>
        EMIPSingle
        ''' <summary>Run Time Recurrence type Day</summary>
        EMIPDay
        ''' <summary>Run Time Recurrence type Period</summary>
        EMIPPeriod
    End Enum

    ''' <summary>
    ''' Picture format Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EPictureFormat
        ''' <summary>None</summary>
        EPFNone
        ''' <summary>Bmp Format </summary>
        EPFBmp
        ''' <summary>Jpeg Format </summary>
        EPFJpeg
        ''' <summary>Tga Format</summary>
        EPFTga
        ''' <summary>Tif Format</summary>
        EPFTif
        ''' <summary>Gif Format</summary>
        EPFGif
    End Enum

    ''' <summary>
    ''' Price Group Type Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EPriceGroupType
        ''' <summary>None</summary>
        EPGTNone
        ''' <summary>Definitive Price mode</summary>
        EPGDescribed
        ''' <summary>Repletion Price Value Type</summary>
        EPGDiscount
    End Enum

    ''' <summary>
    ''' Action Pad Enumerations
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EOPOSUsage
        ''' <summary>No Code based Usage</summary>
        ENone
        ''' <summary>KeyCard based Coding Mode</summary>
        EKeycard
        ''' <summary>BarCode based Coding Mode</summary>
        EBarCode
        ''' <summary>Paper based Coding Mode</summary>
        EPaper
    End Enum

    ''' <summary>
    ''' Payment Flag Enumerations
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EPFType
        ''' <summary>None</summary>
        EPFTNone
        ''' <summary>Sale</summary>
        EPFTSale
        ''' <summary>Cancel</summary>
        EPFTCancel
        ReceiptOp
    End Enum

    ''' <summary>
    ''' Contract Customer Creating Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EOrderContractCustomer
        ''' <summary>Order by Code</summary>
        EOCCCode = 1
        ''' <summary>Order by Name</summary>
        EOCCName
    End Enum

    ''' <summary>
    '''Verificate contract Update Type Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    ''' <summary>Kinds of window that 044 keys in its MDI list (frmContractList.GetFrmKey)</summary>
    Public Enum EInstanceType
        eInstCntList
    End Enum

    Public Enum EContractCUType
        ''' <summary>None</summary>
        ECCUTNone
        ''' <summary>GG Data</summary>
        ECCUTContract
        ''' <summary>Gratuity Block in gcoread</summary>
        ECCUTBlockContract
        ''' <summary>Gratuity Bed in gcoread</summary>
        ECCUTBedContract = 4
        ''' <summary>Gratuity Bed Day in gcoread</summary>
        ECCUTBedDayContract
        ''' <summary>Gratuity Reservation in gcoread</summary>
        ECCUTReservationContract
        ''' <summary>Gratuity Commission in gcoread</summary>
        ECCUTCommContract
        ''' <summary>Gratuity Surcharge in gcoread</summary>
        ECCUTRideContract
        ''' <summary>Green card (the control list leaves its zero-price tickets out)</summary>
        ECCUTGreenCardContract
        ''' <summary>Campaign, group invoice and lease contracts (044's contract customer and contract list)</summary>
        Campaign
        GroupInvoice
        eLeaseContract
    End Enum

    ''' <summary>
    ''' Ticket Support Information Code Enumeration indicating the various line Informations.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ETextFieldInfoType
        ''' <summary>No info</summary>
        ETFITNone
        ''' <summary>Date info</summary>
        ETFITDate
        ''' <summary>Hour info</summary>
        ETFITHour
    End Enum

    ''' <summary>
    '''Link ticket type Enumerations
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ELinkTicketType
        ''' <summary>
        ''' ELTTMandatory is 0, which is the value every ELinkTicketType field or variable holds
        ''' before it is assigned. A link whose type was never set therefore reads as mandatory,
        ''' because this enum has no None member.
        ''' </summary>
        ELTTMandatory
        ''' <summary>
        ''' Implicit value 1. Reordering these three lines changes the numbers behind the existing
        ''' names.
        ''' </summary>
        ELTTRecommended
        ''' <summary>
        ''' Implicit value 2, the highest in ELinkTicketType.
        ''' </summary>
        ELTTOptional
        ''' <summary>Merchandise added to a partner's product (034)</summary>
        Merchandize
        ''' <summary>Ticket product added to a partner's product (034)</summary>
        Product
    End Enum

    ''' <summary>
    ''' Usage (number of units) of a validity: a merchandise validity counts one ticket (034)
    ''' </summary>
    Public Enum EValidityUsage
        Ticket = 1
    End Enum

    ''' <summary>
    ''' language two letters codes, taken from ISO 639-1.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EListLanguage
        ''' <summary>
        ''' fr is 0, the value of any EListLanguage left unassigned, so an unset language reads as
        ''' French. The eight codes from fr to da come ahead of the alphabetical block and are
        ''' numbered 0 to 7 in this order. Moving any of them changes the number behind that name.
        ''' </summary>
        fr
        ''' <summary>
        ''' Implicit value 1, from its place after fr.
        ''' </summary>
        es
        ''' <summary>
        ''' Implicit value 2.
        ''' </summary>
        en
        ''' <summary>
        ''' Implicit value 3.
        ''' </summary>
        de
        ''' <summary>
        ''' Implicit value 4.
        ''' </summary>
        it
        ''' <summary>
        ''' Implicit value 5.
        ''' </summary>
        nl
        ''' <summary>
        ''' Implicit value 6.
        ''' </summary>
        pt
        ''' <summary>
        ''' da closes the leading block at 7. The next member, aa, is pinned to 10, so 8 and 9 name
        ''' no language. The alphabetical block below leaves out fr, es, en, de, it, nl, pt and da,
        ''' since a second member with any of those names would not compile.
        ''' </summary>
        da

        'Afar
        aa = 10
        'Abkhazian
        ab
        ''' <summary>
        ''' ae has no language-name comment, unlike the members around it. Its value is 12, counted
        ''' on from aa at 10 and ab at 11. Every member below is numbered implicitly from this run,
        ''' so inserting a code here renumbers all of them.
        ''' </summary>
        ae
        'Afrikaans
        af
        'Akan
        ak
        'Amharic
        am
        'Aragonese
        an
        'Arabic
        ar
        'Assamese
        [as]
        'Avaric
        av
        'Aymara
        ay
        'Azerbaijani
        az
        'Bashkir
        ba
        'Belorussian
        [be]
        'Bulgarian
        bg
        'Bihari
        bh
        'Bislama
        bi
        'Bambara
        bm
        'Bengali;  Bangla
        bn
        'Tibetan
        bo
        'Breton
        br
        'Bosnian
        bs
        'Catalan
        ca
        'Chechen
        ce
        'Chamorro
        ch
        'Corsican
        co
        'Cree
        cr
        'Czech
        cs
        'Church Slavic
        cu
        'Chuvash
        cv
        'Welsh
        cy
        'Divehi
        dv
        'Dzongkha
        dz
        'Ewe
        ee
        'Greek
        el
        'Esperanto
        eo
        'Estonian
        et
        'Basque
        eu
        'Persian
        fa
        'Fulah
        ff
        'Finnish
        fi
        'Fijian
        fj
        'Faroese
        fo
        'Frisian
        fy
        'Irish
        ga
        'Scots (Scots Gaelic)
        gd
        'Galician
        gl
        'Guarani
        gn
        'Gujarati
        gu
        'Manx
        gv
        'Hausa
        ha
        'Hebrew ¡ Modern (ISO 639-1); formerly iw; Hebrew (ISO 639-2)
        he
        'Hindi
        hi
        'Hiri Motu
        ho
        'Croatian
        hr
        'Haitian;  Haitian Creole
        ht
        'Hungarian
        hu
        'Armenian
        hy
        'Herero
        hz
        'Interlingua
        ia
        'Indonesian ¡ Modern (ISO 639-1); formerly in; Indonesian (ISO 639-2)
        id
        'Interlingue
        ie
        'Igbo
        ig
        'Sichuan Yi
        ii
        'Inupiaq
        ik
        'Ido
        io
        'Icelandic
        [is]
        'Inuktitut
        iu
        'Japanese
        ja
        'Javanese
        jv
        'Georgian
        ka
        'Kongo
        kg
        'Kikuyu; Gikuyu
        ki
        'Kuanyama; Kwanyama
        kj
        'Kazakh
        kk
        'Kalaallisut
        kl
        'Khmer
        km
        'Kannada
        kn
        'Korean
        ko
        'Kanuri
        kr
        'Kashmiri
        ks
        'Kurdish
        ku
        'Komi
        kv
        'Cornish
        kw
        'Kyrgyz
        ky
        'Latin
        la
        'Luxembourgish; Luxemburgish
        lb
        'Ganda
        lg
        'Limburg; Limburgan; Limburger
        li
        'Lingala
        ln
        'Lao
        lo
        'Lithuanian
        lt
        'Luba-Katanga
        lu
        'Latvian
        lv
        'Malagasy
        mg
        'Marshall
        mh
        'Maori
        mi
        'Macedonian
        mk
        'Malayalam
        ml
        'Mongolian
        mn
        'Moldavian
        mo
        'Marathi
        mr
        'Malay
        ms
        'Maltese
        mt
        'Burmese
        my
        'Nauru
        na
        'Norwegian ¡ Bokmå'l; (Norwegian Bokmål); formerly no; Norwegian Bokmål (ISO 639-2)
        nb
        'North Ndebele
        nd
        'Nepali
        ne
        'Ndonga
        ng
        'Norwegian ¡ Nynorsk; (Norwegian Nynorsk); Nynorsk, Norwegian (ISO 639-2)
        nn
        'Norwegian
        no
        'South Ndebele
        nr
        'Navajo; Navaho
        nv
        'Nyanja; Chichewa; Chewa
        ny
        'Occitan (post 1500); Provençal
        oc
        'Ojibwa
        oj
        'Oromo
        om
        'Oriya
        [or]
        'Ossetian; Ossetic
        os
        'Panjabi
        pa
        'Pali
        pi
        'Polish
        pl
        'Pushto
        ps
        'Quechua
        qu
        'Raeto-Romance
        rm
        'Kirundi
        rn
        'Romanian
        ro
        'Russian
        ru
        'Kinyarwanda
        rw
        'Sanskrit
        sa
        'Sardinian
        sc
        'Sindhi
        sd
        'Northern Sami
        se
        'Sango
        sg
        'Serbo-Croatian
        sh
        'Sinhala; Sinhalese
        si
        'Slovak
        sk
        'Slovenian
        sl
        'Samoan
        sm
        'Shona
        sn
        'Somali
        so
        'Albanian
        sq
        'Serbian
        sr
        'Swati
        ss
        'Sotho, Southern
        st
        'Sundanese
        su
        'Swedish
        sv
        'Swahili
        sw
        'Tamil
        ta
        'Telugu
        te
        'Tajik
        tg
        'Thai
        th
        'Tigrinya
        ti
        'Turkmen
        tk
        'Tagalog
        tl
        'Tswana
        tn
        'Tonga
        [to]
        'Turkish
        tr
        'Tsonga
        ts
        'Tatar
        tt
        'Twi
        tw
        'Tahitian
        ty
        'Uighur
        ug
        'Ukrainian
        uk
        'Urdu
        ur
        'Uzbek
        uz
        'Venda
        ve
        'Vietnamese
        vi
        'Volapük
        vo
        'Walloon
        wa
        'Wolof
        wo
        'Xhosa
        xh
        'Yiddish; formerly ji
        yi
        'Yoruba
        yo
        'Zhuang
        za
        'Chinese
        zh
        'Zulu
        zu
        ' The language the program shows; no label is stored under it, so the default language's is found.
        Localized = -1
    End Enum

    ''' <summary>
    ''' Localization Object Type
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ELocalizationObjectType
        ''' <summary>Ticket</summary>
        ETicket
        ''' <summary>MoreInfo</summary>
        EMoreInfo
        ''' <summary>Unit</summary>
        EUnit
        ''' <summary>CustomerType</summary>
        ECustomerType
        ''' <summary>Company</summary>
        ECompany
        ''' <summary>PriceGroup</summary>
        EPriceGroup
        ''' <summary>ProductType</summary>
        EProductType
        ''' <summary>Validity</summary>
        EValidity
        ''' <summary>InfoListItem</summary>
        EInfoListItem
    End Enum

    ''' <summary>
    ''' Sort order Enumerations
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ESortOrder
        ''' <summary>Sort by Representation</summary>
        ESORepresentation
        ''' <summary>Sort by Custom</summary>
        ESOCustom
    End Enum

    ''' <summary>
    ''' Ref Info Enumerations
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ERefInfoType
        ''' <summary>None</summary>
        ERITNone
        ''' <summary>Text</summary>
        ERITText
        ''' <summary>Date</summary>
        ERITDate
        ''' <summary>Number</summary>
        ERITNumber
        ''' <summary>Real</summary>
        ERITReal
        ''' <summary>BarCode</summary>
        ERITBarCode
        ''' <summary>Photo</summary>
        ERITPhoto
    End Enum

    ''' <summary>
    ''' Saleable Product Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ESaleValidityRule
        ''' <summary>None</summary>
        ESVRNone = 0
        ''' <summary>Length sale date</summary>
        ESVRSaleDate
        ''' <summary>Start validity date mode</summary>
        ESVRStartValidityDate
        ''' <summary>End validity date mode</summary>
        ESVREndValidityDate
    End Enum

    ''' <summary>
    ''' Defines Currency Type Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ECurrencyType
        ''' <summary>None</summary>
        ECTNone
        ''' <summary>Incoming Currency, i.e. received money from customer</summary>
        ECTIn
        ''' <summary>Outgoing Currency, i.e. money given back to the customer</summary>
        ECTout
    End Enum

    ''' <summary>
    ''' Global DataBase name Enumerations
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EDatabaseDescriptor
        ''' <summary>GG Data DB Descriptor</summary>
        GDTA = 1
        ''' <summary>GG Client DB Descriptor</summary>
        DallaBex
        ''' <summary>GG Rental DB Descriptor</summary>
        GGRental
        ''' <summary>Stock DB Descriptor</summary>
        GStock
        ''' <summary>Account DB Descriptor</summary>
        GAccount
        ''' <summary>Invoicing DB Descriptor</summary>
        GInvoicing
        ''' <summary>GSale DB Descriptor</summary>
        GSale
    End Enum

    ''' <summary>
    ''' Cash Desk Type
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ECashDeskType
        ''' <summary>Central Cash Desk type</summary>
        ECDTCentral = 1
        ''' <summary>Auxiliary Central Cash Desk type</summary>
        ECDTAuxCentral = 2
        ''' <summary>Inter-Central Cash Desk type</summary>
        ECDTInterCentral = 4
        ''' <summary>Auxiliary Inter-Central Cash Desk type</summary>
        ECDTAuxInterCentral = 8
        ''' <summary>Cash Desk type</summary>
        ECDTCashDesk = 16
        ''' <summary>Slot Machine Cash Desk type</summary>
        ECDTSlotMachine = 32
    End Enum

    ''' <summary>
    ''' Printing Unit properties Enumerations
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EDeliveryNoteProperties
        ''' <summary>None</summary>
        EDNPNone
        ''' <summary>Company Logo</summary>
        EDNPCompanyLogo = 1
        ''' <summary>Company Corporate Name</summary>
        EDNPCompanyCorporateName = 2
        ''' <summary>Company Address</summary>
        EDNPCompanyAddress = 4
        ''' <summary>Company Siret</summary>
        EDNPCompanySiret = 8
        ''' <summary>Company Tax Id</summary>
        EDNPCompanyTaxId = 16
        ''' <summary>Addressee Address</summary>
        EDNPAddresseeAddress = 32
        ''' <summary>Invoice Keycard</summary>
        EDNPInvoiceKeycardOnEachLine = 64
        ''' <summary>Show on Credit Information</summary>
        EDNPInvoiceShowOnCreditInformation = 128
        ''' <summary>Automatic Production</summary>
        EDNPProductionAutomatic = 256
        ''' <summary>Without Preview</summary>
        EDNPProductionWithoutPreview = 512
        ''' <summary>Is Prediction Enabled ?</summary>
        EDNPEnabled = 1024
        ''' <summary>Overwrite Address to prediction ?</summary>
        EDNPOverwriteAddress = 2048
        ''' <summary>Predicted Paper to use for print  ?</summary>
        EDNPPaper = 4096
        ''' <summary>The productions planning uses Email to send the production</summary>
        EDNPEmail = 8192
        ''' <summary>The productions planning uses confirmation to do the production</summary>
        EDNPConfirmation = 16384
    End Enum

    ''' <summary>
    ''' Format that can be used to display a given field
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EFieldDisplayFormat
        ''' <summary>None</summary>
        EFDFNone
        ''' <summary>Display only the day</summary>
        EFDFDay
        ''' <summary>Display the day and the month</summary>
        EFDFDayMonth
        ''' <summary>Display only the month number</summary>
        EFDFMonth
        ''' <summary>Display the month and the year</summary>
        EFDFMonthYear
        ''' <summary>Display the day, the month, and the year</summary>
        EFDFDayMonthYear
        ''' <summary>Display only the year</summary>
        EFDFYear
        ''' <summary>Display a date value using standard short date format as defined by the SQL Server DBMS</summary>
        EFDFDateStd
        ''' <summary>Display an hour value using standard hh:mm format as defined by the SQL Server DBMS</summary>
        EFDFHourStd
        ''' <summary>Display a date without any time (hours, minutes, seconds) information</summary>
        EFDFDate
        ''' <summary>Display an hour without any date (day, month, year) information</summary>
        EFDFHour
        ''' <summary>Display an hour in the standard day format (hours:minutes)</summary>
        EFDFHourMinutes
        ''' <summary>Display a partial date (month and year) using  the standard short format (mm/yy)</summary>
        EFDFMonthShortYear
        ''' <summary>Displayi a year using the 2 last digits only (yy)</summary>
        EFDFShortYear
        ''' <summary>Display a date value using 8 digits : YYYYMMDD</summary>
        EFDFFullDate
        ''' <summary>Display an day using 2 digits : DD</summary>
        EFDFFullDay
        ''' <summary>Display an month using 2 digits : MM</summary>
        EFDFFullMonth
        ''' <summary>Display a date value in an enhanced text format (3 characters month in English, DD, YYYY)</summary>
        EFDFTextDate
        ''' <summary>Display an ISO8601 date value as : (4 digits year, 2 digits month, 2 digits day)</summary>
        EFDFISO8601Date
        ''' <summary>Display an ISO8601 date time value as : (4 digits year, 2 digits month, 2 digits day, 2 digits hour, 2 digits minutes, 2 digits seconds)</summary>
        EFDFISO8601DateTime
    End Enum

    ''' <summary>
    ''' Case to be used when displaying a given field (text can use different case) or check of a given field value
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EFieldULCase
        ''' <summary>No case</summary>
        EFULCNone
        ''' <summary>Full upper case</summary>
        EFULCUpper
        ''' <summary>All in lower case</summary>
        EFULCLower
        ''' <summary>First letter in upper case, rest in unchanged case</summary>
        EFULFirstUpper
    End Enum

    ''' <summary>
    ''' Paylater Contract Type Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EPaylaterContractType
        ''' <summary>No Definition </summary>
        ECCUTNone
        ''' <summary>The ContractType is Linear and referenced by the WHERE</summary>
        EPCTLinear
        ''' <summary>The ContractType is NoLinear and referenced by the SELECT</summary>
        EPCTNoLinear
    End Enum

    ''' <summary>
    ''' Contract Type Enumeration of ticket 
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ETicketPaylaterContractType
        ''' <summary>None</summary>
        ETPCTNone
        ''' <summary>InvoiceTicketType for Paylater calculs depends on Age of client</summary>
        ETPCTLinear
        ''' <summary>Contractype define the criteria to select by Cashier_CD_Model</summary>
        ETPCTNoLinear
    End Enum

    ''' <summary>
    ''' Exe mode Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EExeMode
        ''' <summary>GSales mode</summary>
        EEMGuiSale = 1
    End Enum

    ''' <summary>
    ''' Automat display mode Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EAutomatDisplayMode
        ''' <summary>Single screen</summary>
        SingleScreen
        ''' <summary>Three screens</summary>
        ThreeScreen
        ''' <summary>Four screens</summary>
        FourScreen
    End Enum

    ''' <summary>
    ''' Automat type Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EAutomatType
        ''' <summary>None</summary>
        EATNone
        ''' <summary>Qualarix card</summary>
        EATQualarixCard
        ''' <summary>Qualarix ticket</summary>
        EATQualarixTicket
    End Enum

    ''' <summary>
    ''' CPG type Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ECPGType
        ''' <summary>Sale</summary>
        ECPGTSale
        ''' <summary>Invoice</summary>
        ECPGTInvoice
    End Enum

    ''' <summary>
    ''' Calendar type Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ECalendarType
        ''' <summary>None</summary>
        ECATNone
        ''' <summary>Weather</summary>
        ECATWeather
        ''' <summary>Activity</summary>
        ECATActivity
        ''' <summary>Price</summary>
        ECATPrice
        ''' <summary>Sale</summary>
        ECATSale
        ''' <summary>Day code</summary>
        ECATDayCode
        ''' <summary>Show</summary>
        ECATShow
        FREE
        Instance
        Validity
        ''' <summary>Company calendar with period types (044: default, a ticket's own calendar)</summary>
        CalendarDefault
        ''' <summary>Calendar of listed dates with period types</summary>
        CalendarList
        ''' <summary>Automatic calendar of event allocations</summary>
        CalendarEventAllocation
    End Enum

    ''' <summary>
    ''' Currency ISO code Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ECurrencyCodeIso
        ''' <summary>
        ''' Each currency code here has an explicit value equal to its zero-based position in this
        ''' alphabetical list. ADP is 0 and ZWD is 185, giving 186 members with no gaps. ADP at 0 is
        ''' also what an unassigned ECurrencyCodeIso field or variable holds. Since there is no None
        ''' member, an unset currency cannot be told apart from ADP. Because the values are written
        ''' out, inserting a code in alphabetical order does not shift the others. The new code
        ''' needs a number of its own. Reusing a number gives two names the same value; Visual Basic
        ''' accepts that without warning, and ToString can then return either name.
        ''' </summary>
        ADP = 0
        AED = 1
        AFA = 2
        ALL = 3
        AMD = 4
        ANG = 5
        AOK = 6
        ARA = 7
        ARS = 8
        ATS = 9
        AUD = 10
        AWG = 11
        AZM = 12
        BAD = 13
        BBD = 14
        BDT = 15
        BEF = 16
        BGL = 17
        BHD = 18
        BIF = 19
        BMD = 20
        BND = 21
        BOB = 22
        BRL = 23
        BRR = 24
        BSD = 25
        BWP = 26
        BYR = 27
        BZD = 28
        CAD = 29
        CDP = 30
        CHF = 31
        CLP = 32
        CNY = 33
        COP = 34
        CRC = 35
        CUP = 36
        CVE = 37
        CYP = 38
        CZK = 39
        DEM = 40
        DJF = 41
        DKK = 42
        DOP = 43
        DRP = 44
        DZD = 45
        ECS = 46
        ECU = 47
        EEK = 48
        EGP = 49
        ESP = 50
        ETB = 51
        ''' <summary>
        ''' Worked example: CInt(ECurrencyCodeIso.EUR) is 52, and
        ''' [Enum].Parse(GetType(ECurrencyCodeIso), "EUR") returns this member. Parse also accepts
        ''' "52". Names are matched case-sensitively unless the overload with ignoreCase is used, so
        ''' "eur" fails by default.
        ''' </summary>
        EUR = 52
        FIM = 53
        FJD = 54
        FKP = 55
        FRF = 56
        GBP = 57
        GEK = 58
        GHC = 59
        GIP = 60
        GMD = 61
        GNF = 62
        GRD = 63
        GTQ = 64
        GWP = 65
        GYD = 66
        HKD = 67
        HNL = 68
        HRD = 69
        HTG = 70
        HUF = 71
        IDR = 72
        IEP = 73
        ILS = 74
        INR = 75
        IQD = 76
        IRR = 77
        ISK = 78
        ITL = 79
        JMD = 80
        JOD = 81
        JPY = 82
        KES = 83
        KHR = 84
        KIS = 85
        KMF = 86
        KPW = 87
        KRW = 88
        KWD = 89
        KYD = 90
        KZT = 91
        LAK = 92
        LBP = 93
        LKR = 94
        LRD = 95
        LSL = 96
        LTL = 97
        LUF = 98
        LVL = 99
        LYD = 100
        MAD = 101
        MDL = 102
        MGF = 103
        MNC = 104
        MNT = 105
        MOP = 106
        MRO = 107
        MTL = 108
        MUR = 109
        MVR = 110
        MWK = 111
        MXN = 112
        MXP = 113
        MYR = 114
        MZM = 115
        NGN = 116
        NIC = 117
        NIO = 118
        NIS = 119
        NLG = 120
        NOK = 121
        NPR = 122
        NZD = 123
        OMR = 124
        PAB = 125
        PEI = 126
        PEN = 127
        PES = 128
        PGK = 129
        PHP = 130
        PKR = 131
        PLN = 132
        PLZ = 133
        PTE = 134
        PYG = 135
        QAR = 136
        RMB = 137
        ROL = 138
        RUB = 139
        RUR = 140
        RWF = 141
        SAR = 142
        SBD = 143
        SCR = 144
        SDP = 145
        SEK = 146
        SGD = 147
        SHP = 148
        SIT = 149
        SKK = 150
        SLL = 151
        SOS = 152
        SRG = 153
        STD = 154
        SUR = 155
        SVC = 156
        SYP = 157
        SZL = 158
        THB = 159
        TJR = 160
        TMM = 161
        TND = 162
        TOP = 163
        TPE = 164
        TRL = 165
        TTD = 166
        TWD = 167
        TZS = 168
        UAK = 169
        UGS = 170
        USD = 171
        UYP = 172
        UYU = 173
        VEB = 174
        VND = 175
        VUV = 176
        WST = 177
        XAF = 178
        XCD = 179
        XOF = 180
        YER = 181
        ZAR = 182
        ZMK = 183
        ZRZ = 184
        ''' <summary>
        ''' ZWD closes the range at 185. A cast such as CType(186, ECurrencyCodeIso) does not throw;
        ''' it yields a value that names no member, so [Enum].IsDefined is needed to reject it.
        ''' [Enum].Parse likewise accepts a numeric string such as "186" without error.
        ''' </summary>
        ZWD = 185
    End Enum

    ''' <summary>
    ''' Data type Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EDataType
        ''' <summary>Product category</summary>
        EDTProductCategory
        ''' <summary>Consumer category</summary>
        EDTConsumerCategory
        ''' <summary>Validity category</summary>
        EDTValidityCategory
        ''' <summary>Price category</summary>
        EDTPriceCategory
        ''' <summary>Product</summary>
        EDTProduct
        ''' <summary>B2B customer</summary>
        EDTB2BCustomer
        ''' <summary>Payment</summary>
        EDTPayment
        ''' <summary>Sale profile</summary>
        EDTSaleProfile
    End Enum

    ''' <summary>
    ''' Label barcode format Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ELabelBarFormat
        ''' <summary>
        ''' ELBFNone is 0, the value of an unassigned ELabelBarFormat, so a label with no format
        ''' chosen reads as having none rather than one of the symbologies. The members run from 0
        ''' to 10 implicitly, in declaration order. Reordering the lines changes the number behind
        ''' each name.
        ''' </summary>
        ELBFNone
        ''' <summary>
        ''' Implicit value 1. EAN-8 symbols hold eight digits, the last of them a check digit.
        ''' </summary>
        ELBFEAN8
        ''' <summary>
        ''' Implicit value 2. EAN-13 symbols hold thirteen digits, the last of them a check digit.
        ''' </summary>
        ELBFEAN13
        ''' <summary>
        ''' Implicit value 3. This member is separate from ELBF128 at 7, so a comparison against one
        ''' never matches the other.
        ''' </summary>
        ELBFEAN128
        ''' <summary>
        ''' Implicit value 4.
        ''' </summary>
        ELBF39
        ''' <summary>
        ''' Implicit value 5. UPC-A symbols hold twelve digits, the last of them a check digit.
        ''' </summary>
        ELBFUPCA
        ''' <summary>
        ''' Implicit value 6.
        ''' </summary>
        ELBFUPCE
        ''' <summary>
        ''' Implicit value 7; ELBFEAN128 at 3 is a different member.
        ''' </summary>
        ELBF128
        ''' <summary>
        ''' Implicit value 8.
        ''' </summary>
        ELBFAGES
        ''' <summary>
        ''' Implicit value 9.
        ''' </summary>
        ELBF25
        ''' <summary>
        ''' Implicit value 10, the highest. A cast of 11 or more gives a value with no named format,
        ''' which ToString prints as the bare number.
        ''' </summary>
        ELBF25INT
    End Enum

    ''' <summary>
    ''' Label barcode style Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ELabelBarStyle
        ''' <summary>None</summary>
        ELBSNone
        ''' <summary>Visible</summary>
        ELBSVisible
        ''' <summary>Not visible</summary>
        ELBSNoVisible
    End Enum

    ''' <summary>
    ''' Profile code Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EProfilCode
        ''' <summary>Cash desk type</summary>
        EPCCashDeskType
    End Enum

    ''' <summary>
    ''' Profile item database type Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EProfileItemDatabaseType
        ''' <summary>SQL Server</summary>
        SQLServer = 2
    End Enum

    ''' <summary>
    ''' Reference unit Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ERefUnit
        ''' <summary>None</summary>
        ERUNone
        ''' <summary>Second</summary>
        ERUSecond
        ''' <summary>Minute</summary>
        ERUMinute
        ''' <summary>Hour</summary>
        ERUHour
        ''' <summary>Half day</summary>
        ERUHalfDay
        ''' <summary>Day</summary>
        ERUDay
        ''' <summary>Week</summary>
        ERUWeek
        ''' <summary>Month</summary>
        ERUMonth
        ''' <summary>Year</summary>
        ERUYear
        ''' <summary>Night (half a day); 9 and 10 are the quarter and century of GDCReservation's copy</summary>
        NightTime = 11
        ''' <summary>Ride</summary>
        Ride
        ''' <summary>Relationship</summary>
        Relationship
        ''' <summary>Total duration unit</summary>
        TotDurationUnit
        Meter
    End Enum

    ''' <summary>
    ''' Representation Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ERepresentation
        ''' <summary>Name</summary>
        ERName
        ''' <summary>Name - Code</summary>
        ERNameCode
        ''' <summary>Code - Name</summary>
        ERCodeName
    End Enum

    ''' <summary>
    ''' Retraining type Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ERetrainingType
        ''' <summary>Ticket</summary>
        ERTTicket
        ''' <summary>Badge</summary>
        ERTBadge
        Undefined
    End Enum

    ''' <summary>
    ''' Round mode Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ERoundMode
        ''' <summary>Symetric</summary>
        ERMSymetric
        ''' <summary>Asymetric</summary>
        ERMAsymetric
    End Enum

    ''' <summary>
    ''' Country code Enumerations
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum CountryCodeEnum
        'Andorra
        AD = 1
        'United Arab Emirates
        AE = 2
        'Afghanistan
        AF = 3
        'Antigua & Barbuda
        AG = 4
        'Anguilla
        AI = 5
        'Albania
        AL = 6
        'Armenia
        AM = 7
        'Netherlands Antilles
        AN = 8
        'Angola
        AO = 9
        'Antarctica
        AQ = 10
        'Argentina
        AR = 11
        'American Samoa
        [AS] = 12
        'Austria
        AT = 13
        'Australia
        AU = 14
        'Aruba
        AW = 15
        'Åland Islands
        AX = 16
        'Azerbaijan
        AZ = 17
        'Bosnia & Herzegovina
        BA = 18
        'Barbados
        BB = 19
        'Bangladesh
        BD = 20
        'Belgium
        BE = 21
        'Burkina Faso
        BF = 22
        'Bulgaria
        BG = 23
        'Bahrain
        BH = 24
        'Burundi
        BI = 25
        'Benin
        BJ = 26
        'Bermuda
        BM = 27
        'Brunei Darussalam
        BN = 28
        'Bolivia, Plurinational State of
        BO = 29
        'Brazil
        BR = 30
        'Bahamas
        BS = 31
        'Bhutan
        BT = 32
        'Bouvet Island
        BV = 33
        'Botswana
        BW = 34
        'Belarus
        BY = 35
        'Belize
        BZ = 36
        'Canada
        CA = 37
        'Cocos (Keeling) Islands
        CC = 38
        'Congo, The Democratic Republic of the
        CD = 39
        'Central African Republic
        CF = 40
        'Congo
        CG = 41
        'Switzerland
        CH = 42
        'Cote D'Ivoire
        CI = 43
        'Cook Islands
        CK = 44
        'Chile
        CL = 45
        'Cameroon
        CM = 46
        'China
        CN = 47
        'Colombia
        CO = 48
        'Costa Rica
        CR = 49
        'Cuba
        CU = 50
        'Cape Verde
        CV = 51
        'Christmas Island
        CX = 52
        'Cyprus
        CY = 53
        'Czech Republic
        CZ = 54
        'Germany
        DE = 55
        'Djibouti
        DJ = 56
        'Denmark
        DK = 57
        'Dominica
        DM = 58
        'Dominican Republic
        [DO] = 59
        'Algeria
        DZ = 60
        'Ecuador
        EC = 61
        'Estonia
        EE = 62
        'Egypt
        EG = 63
        'Western Sahara
        EH = 64
        'Eritrea
        ER = 65
        'Spain
        ES = 66
        'Ethiopia
        ET = 67
        'Finland
        FI = 68
        'Fiji
        FJ = 69
        'Falkland Islands (Malvinas)
        FK = 70
        'Micronesia, Federated States of
        FM = 71
        'Faroe Islands
        FO = 72
        'France
        FR = 73
        'Gabon
        GA = 74
        'United Kingdom
        GB = 75
        'Grenada
        GD = 76
        'Georgia
        GE = 77
        'French Guiana
        GF = 78
        'Ghana
        GH = 79
        'Gibraltar
        GI = 80
        'Greenland
        GL = 81
        'Gambia
        GM = 82
        'Guinea
        GN = 83
        'Guadeloupe
        GP = 84
        'Equatorial Guinea
        GQ = 85
        'Greece
        GR = 86
        'South Georgia and the South Sandwich Islands
        GS = 87
        'Guatemala
        GT = 88
        'Guam
        GU = 89
        'Guinea-Bissau
        GW = 90
        'Guyana
        GY = 91
        'Hong Kong
        HK = 92
        'Heard Island and McDonald Islands
        HM = 93
        'Honduras
        HN = 94
        'Croatia
        HR = 95
        'Haiti
        HT = 96
        'Hungary
        HU = 97
        'Indonesia
        ID = 98
        'Ireland
        IE = 99
        'Israel
        IL = 100
        'India
        [IN] = 101
        'British Indian Ocean Territory
        IO = 102
        'Iraq
        IQ = 103
        'Iran, Islamic Republic of
        IR = 104
        'Iceland
        [IS] = 105
        'Italy
        IT = 106
        'Jamaica
        JM = 107
        'Jordan
        JO = 108
        'Japan
        JP = 109
        'Kenya
        KE = 110
        'Kyrgyzstan
        KG = 111
        'Cambodia
        KH = 112
        'Kiribati
        KI = 113
        'Comoros
        KM = 114
        'Saint Kitts and Nevis
        KN = 115
        'Korea, Democratic People's Republic of
        KP = 116
        'South Korea
        KR = 117
        'Kuwait
        KW = 118
        'Cayman Islands
        KY = 119
        'Kazakhstan
        KZ = 120
        'Lao People's Democratic Republic
        LA = 121
        'Lebanon
        LB = 122
        'Saint Lucia
        LC = 123
        'Liechtenstein
        LI = 124
        'Sri Lanka
        LK = 125
        'Liberia
        LR = 126
        'Lesotho
        LS = 127
        'Lithuania
        LT = 128
        'Luxembourg
        LU = 129
        'Latvia
        LV = 130
        'Libyan Arab Jamahiriya
        LY = 131
        'Morocco
        MA = 132
        'Monaco
        MC = 133
        'Moldova, Republic of
        MD = 134
        'Montenegro
        [ME] = 135
        'Madagascar
        MG = 136
        'Marshall Islands
        MH = 137
        'Macedonia
        MK = 138
        'Mali
        ML = 139
        'Myanmar
        MM = 140
        'Mongolian
        MN = 141
        'Macao
        MO = 142
        'Northern Mariana Islands
        MP = 143
        'Martinique
        MQ = 144
        'Mauritania
        MR = 145
        'Montserrat
        MS = 146
        'Malta
        MT = 147
        'Mauritius
        MU = 148
        'Maldives
        MV = 149
        'Malawi
        MW = 150
        'Mexico
        MX = 151
        'Malaysia
        MY = 152
        'Mozambique
        MZ = 153
        'Namibia
        NA = 154
        'New Caledonia
        NC = 155
        'Niger
        NE = 156
        'Norfolk Island
        NF = 157
        'Nigeria
        NG = 158
        'Nicaragua
        NI = 159
        'Netherlands
        NL = 160
        'Norway
        NO = 161
        'Nepal
        NP = 162
        'Nauru
        NR = 163
        'Niue
        NU = 164
        'New Zealand
        NZ = 165
        'Oman
        OM = 166
        'Panama
        PA = 167
        'Peru
        PE = 168
        'French Polynesia
        PF = 169
        'Papua New Guinea
        PG = 170
        'Philippines
        PH = 171
        'Pakistan
        PK = 172
        'Poland
        PL = 173
        'Saint Pierre and Miquelon
        PM = 174
        'Pitcairn
        PN = 175
        'Puerto Rico
        PR = 176
        'Palestinian Territory, Occupied
        PS = 177
        'Portugal
        PT = 178
        'Palau
        PW = 179
        'Paraguay
        PY = 180
        'Qatar
        QA = 181
        'Reunion
        RE = 182
        'Romania
        RO = 183
        'Serbia
        RS = 184
        'Russian Federation
        RU = 185
        'Rwanda
        RW = 186
        'Saudi Arabia
        SA = 187
        'Solomon Islands
        SB = 188
        'Seychelles
        SC = 189
        'Sudan
        SD = 190
        'Sweden
        SE = 191
        'Singapore
        SG = 192
        'Saint Helena
        SH = 193
        'Slovenia
        SI = 194
        'Svalbard and Jan Mayen
        SJ = 195
        'Slovakia
        SK = 196
        'Sierra Leone
        SL = 197
        'San Marino
        SM = 198
        'Senegal
        SN = 199
        'Somalia
        SO = 200
        'Suriname
        SR = 201
        'Sao Tome and Principe
        ST = 202
        'El Salvador
        SV = 203
        'Syrian Arab Republic
        SY = 204
        'Swaziland
        SZ = 205
        'Turks and Caicos Islands
        TC = 206
        'Chad
        TD = 207
        'French Southern Territories
        TF = 208
        'Togo
        TG = 209
        'Thailand
        TH = 210
        'Tajikistan
        TJ = 211
        'Tokelau
        TK = 212
        'Timor-Leste
        TL = 213
        'Turkmenistan
        TM = 214
        'Tunisia
        TN = 215
        'Tonga
        [TO] = 216
        'Turkey
        TR = 217
        'Trinidad and Tobago
        TT = 218
        'Tuvalu
        TV = 219
        'Taiwan, Province of China
        TW = 220
        'Tanzania, United Republic of
        TZ = 221
        'Ukraine
        UA = 222
        'Uganda
        UG = 223
        'United States Minor Outlying Islands
        UM = 224
        'United States
        US = 225
        'Uruguay
        UY = 226
        'Uzbekistan
        UZ = 227
        'Holy See (Vatican City State)
        VA = 228
        'Saint Vincent and the Grenadines
        VC = 229
        'Venezuela, Bolivarian Republic of
        VE = 230
        'Virgin Islands, British
        VG = 231
        'Virgin Islands, U.S.
        VI = 232
        'Vietnam
        VN = 233
        'Vanuatu
        VU = 234
        'Wallis and Futuna
        WF = 235
        'Samoa
        WS = 236
        'Yemen
        YE = 237
        'Mayotte
        YT = 238
        'South Africa
        ZA = 239
        'Zambia
        ZM = 240
        'Zimbabwe
        ZW = 241
    End Enum
End Module
