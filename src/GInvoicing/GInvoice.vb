' Holds one invoice in memory and drives its life cycle: numbering and storing it, storing its
' detail, payment and information lines, validating and unvalidating it, deleting its parts, and
' printing or mailing it. Storage goes through GGlobal.MInvoice, accounting postings through the
' GA global object and follow-up records through GCCFollowUp. Settings are read from
' GGlobal.GII.IConfig. The expected order is AddNew to assign the code, then the AddNewAll*
' methods that stamp that code on each child line, then Validate to move the status from
' EISControl to EISValid, which UnValidate reverses. Delete and the DeleteAll* methods refuse a
' valid invoice. Edition fills the shared report document CRP from the fields and from the mail
' settings stored by SetSubjectAndBody.
Option Strict Off
Option Explicit On

Imports SelraLia
Imports GData.GDeclaration
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6


''' <summary>
''' Every wrapper field is created with New where it is declared and then reset by
''' Class_Initialize_Renamed from the constructor, so a fresh invoice holds empty strings, null
''' dates, zero amounts and False flags rather than Nothing.
''' </summary>
Public Class GInvoice
    ' Collection
    Public InvoiceDetails As New GCollectionGInvoiceDetail
    ''' <summary>
    ''' Sale and term payment lines share one collection type. AddNewAllPaymentDetail stores the
    ''' sale lines first and stores the term lines only after every sale line has succeeded.
    ''' </summary>
    Public SalePaymentDetails As New GCollectionGSalePaymentDetail
    Public TermPaymentDetails As New GCollectionGSalePaymentDetail
    ''' <summary>
    ''' Information lines use the detail line type, but AddNewAllInformationDetail stores them
    ''' separately and DeleteAllDetail removes them as a separate group.
    ''' </summary>
    Public InformationDetails As New GCollectionGInvoiceDetail
    ''' <summary>
    ''' Voucher values filled by AddAllInvoiceVouchers. When LimitVoucher is set, Validate joins
    ''' them with GetInvoiceVouchersString and passes the result as the message argument of the
    ''' accounting calls.
    ''' </summary>
    Public InvoiceVouchers As New GBasic.GCollectionGBString

    ' Fields
    Private mvarCompanyCode As New GBasic.GBString
    Private mvarCode As New GBasic.GBString
    Private mvarComment As New GBasic.GBString
    Private mvarExternalRef As New GBasic.GBString
    Private mvarCreationDate As New GBasic.GBDate
    Private mvarStartDate As New GBasic.GBDate
    Private mvarEndDate As New GBasic.GBDate
    ''' <summary>
    ''' Either set directly or derived by CalculateInvoiceDate. CalculatePaymentDate uses it as the
    ''' starting point, and Edition prints it as the invoice date.
    ''' </summary>
    Private mvarInvoiceDate As New GBasic.GBDate
    ''' <summary>
    ''' Validate stamps this with the current time. UnValidate nulls it, and so does a Validate that
    ''' fails.
    ''' </summary>
    Private mvarValidationDate As New GBasic.GBDate
    ''' <summary>
    ''' Result of CalculatePaymentDate. It is null when a payment-term lookup fails, and Edition
    ''' then leaves the limit date off the print.
    ''' </summary>
    Private mvarPaymentDate As New GBasic.GBDate
    Private mvarIrrecoverableDate As New GBasic.GBDate
    ''' <summary>
    ''' Only EISControl and EISValid are tested in this class. Validate and UnValidate switch
    ''' between them, and ValidateDelete and ChangeCode both depend on the current value.
    ''' </summary>
    Private mvarStatus As EInvoiceStatus ' VB-ECP OPTION?
    Private mvarEdit As New GBasic.GBBoolean
    Private mvarSaveSaleAmount As New GBasic.GBBoolean

    Private mvarIrrecoverable As New GBasic.GBBoolean
    Private mvarCurrencyCode As New GBasic.GBString
    ''' <summary>
    ''' Validate copies this into PaymentAmountRest. Edition adds it to the carried-over balance to
    ''' form the printed total.
    ''' </summary>
    Private mvarInvoiceAmount As New GBasic.GBDouble    ' TTC
    Private mvarTaxAmount As New GBasic.GBDouble
    Private mvarSaleAmount As New GBasic.GBDouble
    ''' <summary>
    ''' Edition subtracts this from DetailAmount to show the sale amount before adjustment, and its
    ''' sign chooses which adjustment heading is printed.
    ''' </summary>
    Private mvarAdjustmentAmount As New GBasic.GBDouble
    ''' <summary>
    ''' With carry-over enabled, Edition prints InvoiceAmountTotal minus PaymentAmountTotal as the
    ''' previous balance.
    ''' </summary>
    Private mvarInvoiceAmountTotal As New GBasic.GBDouble
    Private mvarPaymentAmountTotal As New GBasic.GBDouble

    Private mvarCreditAmount As New GBasic.GBDouble
    Private mvarCreditAmountRest As New GBasic.GBDouble
    ''' <summary>
    ''' Set to the full InvoiceAmount when the invoice is validated.
    ''' </summary>
    Private mvarPaymentAmountRest As New GBasic.GBDouble

    ''' <summary>
    ''' When nonzero, Edition prints it together with the pre-discount amount DetailAmount -
    ''' AdjustmentAmount + ContractDiscount.
    ''' </summary>
    Private mvarContractDiscount As New GBasic.GBDouble
    Private mvarExtraDiscount As New GBasic.GBDouble
    Private mvarEDComment As New GBasic.GBString

    Private mvarPartialPayment As New GBasic.GBDouble
    Private mvarPPComment As New GBasic.GBString

    ''' <summary>
    ''' AddNew copies these three from configuration. DetailPresentation selects the report layout
    ''' in Edition. TotalsPresentation is a set of bit flags tested with And masks.
    ''' </summary>
    Private mvarDetailPresentation As EIDetailPresentation ' VB-ECP CONVERSION
    Private mvarTotalsPresentation As EITotalsPresentation ' VB-ECP CONVERSION
    Private mvarRollup As EIRollup

    Private mvarGroup_CompanyCode As New GBasic.GBString
    Private mvarGroup_Type As New GBasic.GBString
    Private mvarGroup_Code As New GBasic.GBString

    Private mvarContractcustomer_CompanyCode As New GBasic.GBString
    Private mvarContractcustomer_Code As New GBasic.GBString

    ''' <summary>
    ''' A nonzero value makes Edition set the ComExist formula to 'Oui'.
    ''' </summary>
    Private mvarInformationAmount As New GBasic.GBDouble
    Private mvarTaxInformationAmount As New GBasic.GBDouble

    Private mvarMoreInfo As New GBasic.GBBoolean

    Private mvarPriceGroup As New GBasic.GBBoolean
    Private mvarAdjustment As New GBasic.GBBoolean

    ''' <summary>
    ''' The type drives posting. Standard and ContractDiscount invoices post sales or orders,
    ''' ContractDiscount also posts discounts or commissions, Ride also updates the standard
    ''' follow-up, and Exceeding forces a fixed layout in AddNew.
    ''' </summary>
    Private mvarIType As EInvoiceType ' VB-ECP CONVERSION

    ' Use for Print
    Private mvarDetailAmount As New GBasic.GBDouble
    ''' <summary>
    ''' DetailAmount is the base for the HT, TTC, adjustment and discount figures that Edition
    ''' prints. RoundAmount rounds all three of these print amounts.
    ''' </summary>
    Private mvarSalePayDetailAmount As New GBasic.GBDouble
    Private mvarTermPayDetailAmount As New GBasic.GBDouble

    ''' <summary>
    ''' When True, Validate sends the comma-joined voucher list to the accounting operations.
    ''' Otherwise their message argument stays empty.
    ''' </summary>
    Private mvarLimitVoucher As New GBasic.GBBoolean
    ''' <summary>
    ''' The default EIDMFixedDate leaves InvoiceDate as it was set. EIDMLastAccountingDate lets
    ''' CalculateInvoiceDate overwrite it.
    ''' </summary>
    Private mvarIDateMode As EIDateMode ' VB-ECP CONVERSION

    Private mvarIsAlreadySent As New GBasic.GBBoolean
    ''' <summary>
    ''' Only SetSubjectAndBody fills these, and only Edition reads them, and only when the company
    ''' has a mail server. An empty _EmailFrom also stops the body, subject and copy lists from
    ''' being applied.
    ''' </summary>
    Private _EmailSubject As String
    Private _EmailBody As String
    Private _EmailCC As String
    Private _EmailCCi As String
    Private _EmailFrom As String

    Private Const IContractCustomer As Short = 0
    Private Const ICompany As Short = 1
    Private Const ILimitDateOfPayment As Short = 2
    Private Const ITax As Short = 3
    Private Const IDateOfPayment As Short = 4
    Private Const IPaymentType As Short = 5
    Private Const IAccount As Short = 6
    Private Const IMonthCom As Short = 7

    ''' <summary>
    ''' One report document reused by every Edition call on this instance. Edition calls Reset
    ''' before it fills the document again.
    ''' </summary>
    Private CRP As New GUI.GReportDoc

    ''' <summary>
    ''' Codes passed to the error object by Mandatory and ValidateDelete. Their values follow
    ''' declaration order, starting at 0.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCode
        EValid

    End Enum
    ''' <summary>
    ''' Slot numbers in the report's formula list, counted from 0 in declaration order: EFDAmount is
    ''' 7, EFNumFac is 11 and EFCCapital is 23. Edition uses the names directly only for slots 0 to
    ''' 11. Elsewhere it uses them as offsets from EFCCapital or EFNumFac, or uses literal numbers.
    ''' </summary>
    Private Enum EEdition
        EFdvoucher
        EFDAccDate
        EFDRef
        EFDLabel
        EFDQty
        EFDPU
        EFDTax
        EFDAmount

        EFGDate
        EFGCust
        EFGPage
        EFNumFac
        EFGAmountHT
        EFGTaxAmount
        EFGAmountTTC
        EFGSaleAmount
        EFGExtraDiscount
        EFGTotal
        EFGPerDates1
        EFGPerDates2
        EFGTax
        EFGTotalTax
        EFGTotalHT
        EFCCapital
        EFCSiren
        EFCActCode
        EFGDateOfPayment
        EFGLimitDateOfPayment
        EFGRef
        EFGPaymentType
        EFGAccount
        EFGInvoiceAmountTotal
        EFGPaymentAmountTotal
        EFGSolde
        EFGPartialPay
        EFctel
        EFcfax
        EFGTotalTaxCashing
        EFGSaleDetailAmount
        EFGAdjAmountNeg
        EFGAdjAmountPos
        EFGContractDiscountAmount
        EFGMonthCom

        EFGTaxCom
        EFGTotalTTC
        EInvoiceCredit
        EFGTotalTVA
        EFGContractCommission
        EFCTaxID
        EFCCTaxID
        EFDPUHT
        EFDPUNoTax
        EFDAmountNoTax
        EFGAmountTTCNoTax
    End Enum

    ' Properties
    Public Property IDateMode() As EIDateMode
        Get
            ' CalculateInvoiceDate reads this mode. The setter stores any value without checking
            ' it.
            IDateMode = mvarIDateMode
        End Get
        Set(ByVal Value As EIDateMode)
            mvarIDateMode = Value
        End Set
    End Property
    Public Property LimitVoucher() As GBBoolean
        Get
            LimitVoucher = mvarLimitVoucher
        End Get
        Set(ByVal Value As GBBoolean)
            mvarLimitVoucher = Value
        End Set
    End Property
    Public Property SaveSaleAmount() As GBBoolean
        Get
            SaveSaleAmount = mvarSaveSaleAmount
        End Get
        Set(ByVal Value As GBBoolean)
            mvarSaveSaleAmount = Value
        End Set
    End Property
    Public Property Edit() As GBBoolean
        Get
            Edit = mvarEdit
        End Get
        Set(ByVal Value As GBBoolean)
            mvarEdit = Value
        End Set
    End Property
    Public Property Irrecoverable() As GBBoolean
        Get
            Irrecoverable = mvarIrrecoverable
        End Get
        Set(ByVal Value As GBBoolean)
            mvarIrrecoverable = Value
        End Set
    End Property
    Public Property CompanyCode() As GBString
        Get

            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBString)

            mvarCompanyCode = Value
        End Set
    End Property
    Public Property Code() As GBString
        Get

            Code = mvarCode
        End Get
        Set(ByVal Value As GBString)

            mvarCode = Value
        End Set
    End Property
    Public Property Comment() As GBString
        Get

            Comment = mvarComment
        End Get
        Set(ByVal Value As GBString)

            mvarComment = Value
        End Set
    End Property
    Public Property ExternalRef() As GBString
        Get

            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As GBString)

            mvarExternalRef = Value
        End Set
    End Property
    Public Property Group_CompanyCode() As GBString
        Get

            Group_CompanyCode = mvarGroup_CompanyCode
        End Get
        Set(ByVal Value As GBString)

            mvarGroup_CompanyCode = Value
        End Set
    End Property
    Public Property Group_Type() As GBString
        Get

            Group_Type = mvarGroup_Type
        End Get
        Set(ByVal Value As GBString)

            mvarGroup_Type = Value
        End Set
    End Property
    Public Property Group_Code() As GBString
        Get

            Group_Code = mvarGroup_Code
        End Get
        Set(ByVal Value As GBString)

            mvarGroup_Code = Value
        End Set
    End Property
    Public Property ContractCustomer_Code() As GBString
        Get

            ContractCustomer_Code = mvarContractcustomer_Code
        End Get
        Set(ByVal Value As GBString)

            mvarContractcustomer_Code = Value
        End Set
    End Property
    Public Property ContractCustomer_CompanyCode() As GBString
        Get

            ContractCustomer_CompanyCode = mvarContractcustomer_CompanyCode
        End Get
        Set(ByVal Value As GBString)

            mvarContractcustomer_CompanyCode = Value
        End Set
    End Property
    Public Property CurrencyCode() As GBString
        Get

            CurrencyCode = mvarCurrencyCode
        End Get
        Set(ByVal Value As GBString)

            mvarCurrencyCode = Value
        End Set
    End Property
    Public Property CreationDate() As GBDate
        Get

            CreationDate = mvarCreationDate
        End Get
        Set(ByVal Value As GBDate)

            mvarCreationDate = Value
        End Set
    End Property
    Public Property StartDate() As GBDate
        Get

            StartDate = mvarStartDate
        End Get
        Set(ByVal Value As GBDate)

            mvarStartDate = Value
        End Set
    End Property
    Public Property EndDate() As GBDate
        Get

            EndDate = mvarEndDate
        End Get
        Set(ByVal Value As GBDate)

            mvarEndDate = Value
        End Set
    End Property
    Public Property InvoiceDate() As GBDate
        Get

            InvoiceDate = mvarInvoiceDate
        End Get
        Set(ByVal Value As GBDate)

            mvarInvoiceDate = Value
        End Set
    End Property
    Public Property ValidationDate() As GBDate
        Get

            ValidationDate = mvarValidationDate
        End Get
        Set(ByVal Value As GBDate)

            mvarValidationDate = Value
        End Set
    End Property
    Public Property PaymentDate() As GBDate
        Get

            PaymentDate = mvarPaymentDate
        End Get
        Set(ByVal Value As GBDate)

            mvarPaymentDate = Value
        End Set
    End Property
    Public Property IrrecoverableDate() As GBDate
        Get

            IrrecoverableDate = mvarIrrecoverableDate
        End Get
        Set(ByVal Value As GBDate)

            mvarIrrecoverableDate = Value
        End Set
    End Property

    Public Property DetailAmount() As GBDouble
        Get

            DetailAmount = mvarDetailAmount
        End Get
        Set(ByVal Value As GBDouble)

            mvarDetailAmount = Value
        End Set
    End Property
    Public Property SalePayDetailAmount() As GBDouble
        Get

            SalePayDetailAmount = mvarSalePayDetailAmount
        End Get
        Set(ByVal Value As GBDouble)

            mvarSalePayDetailAmount = Value
        End Set
    End Property
    Public Property AdjustmentAmount() As GBDouble
        Get

            AdjustmentAmount = mvarAdjustmentAmount
        End Get
        Set(ByVal Value As GBDouble)

            mvarAdjustmentAmount = Value
        End Set
    End Property
    Public Property TermPayDetailAmount() As GBDouble
        Get

            TermPayDetailAmount = mvarTermPayDetailAmount
        End Get
        Set(ByVal Value As GBDouble)

            mvarTermPayDetailAmount = Value
        End Set
    End Property

    Public Property InvoiceAmount() As GBDouble
        Get

            InvoiceAmount = mvarInvoiceAmount
        End Get
        Set(ByVal Value As GBDouble)

            mvarInvoiceAmount = Value
        End Set
    End Property
    Public Property TaxAmount() As GBDouble
        Get

            TaxAmount = mvarTaxAmount
        End Get
        Set(ByVal Value As GBDouble)

            mvarTaxAmount = Value
        End Set
    End Property
    Public Property SaleAmount() As GBDouble
        Get

            SaleAmount = mvarSaleAmount
        End Get
        Set(ByVal Value As GBDouble)

            mvarSaleAmount = Value
        End Set
    End Property
    Public Property InvoiceAmountTotal() As GBDouble
        Get

            InvoiceAmountTotal = mvarInvoiceAmountTotal
        End Get
        Set(ByVal Value As GBDouble)

            mvarInvoiceAmountTotal = Value
        End Set
    End Property
    Public Property PaymentAmountTotal() As GBDouble
        Get

            PaymentAmountTotal = mvarPaymentAmountTotal
        End Get
        Set(ByVal Value As GBDouble)

            mvarPaymentAmountTotal = Value
        End Set
    End Property
    Public Property CreditAmount() As GBDouble
        Get

            CreditAmount = mvarCreditAmount
        End Get
        Set(ByVal Value As GBDouble)

            mvarCreditAmount = Value
        End Set
    End Property
    Public Property CreditAmountRest() As GBDouble
        Get

            CreditAmountRest = mvarCreditAmountRest
        End Get
        Set(ByVal Value As GBDouble)

            mvarCreditAmountRest = Value
        End Set
    End Property
    Public Property PaymentAmountRest() As GBDouble
        Get

            PaymentAmountRest = mvarPaymentAmountRest
        End Get
        Set(ByVal Value As GBDouble)

            mvarPaymentAmountRest = Value
        End Set
    End Property
    Public Property ContractDiscount() As GBDouble
        Get

            ContractDiscount = mvarContractDiscount
        End Get
        Set(ByVal Value As GBDouble)

            mvarContractDiscount = Value
        End Set
    End Property
    Public Property ExtraDiscount() As GBDouble
        Get

            ExtraDiscount = mvarExtraDiscount
        End Get
        Set(ByVal Value As GBDouble)

            mvarExtraDiscount = Value
        End Set
    End Property
    Public Property EDComment() As GBString
        Get

            EDComment = mvarEDComment
        End Get
        Set(ByVal Value As GBString)

            mvarEDComment = Value
        End Set
    End Property
    Public Property PartialPayment() As GBDouble
        Get

            PartialPayment = mvarPartialPayment
        End Get
        Set(ByVal Value As GBDouble)

            mvarPartialPayment = Value
        End Set
    End Property
    Public Property PPComment() As GBString
        Get

            PPComment = mvarPPComment
        End Get
        Set(ByVal Value As GBString)

            mvarPPComment = Value
        End Set
    End Property
    ''' <summary>
    ''' On success, Validate changes ContractDiscount to Standard. After validation this property
    ''' therefore no longer shows that the invoice was a contract-discount one.
    ''' </summary>
    Public Property IType() As EInvoiceType
        Get

            IType = mvarIType
        End Get
        Set(ByVal Value As EInvoiceType)

            mvarIType = Value
        End Set
    End Property
    Public Property Status() As EInvoiceStatus
        Get

            ' The setter accepts any status. The transition rules are in Validate and UnValidate,
            ' which check the current value before they change it.
            Status = mvarStatus
        End Get
        Set(ByVal Value As EInvoiceStatus)

            mvarStatus = Value
        End Set
    End Property
    Public Property DetailPresentation() As EIDetailPresentation
        Get

            DetailPresentation = mvarDetailPresentation
        End Get
        Set(ByVal Value As EIDetailPresentation)

            mvarDetailPresentation = Value
        End Set
    End Property
    Public Property TotalsPresentation() As EITotalsPresentation
        Get

            TotalsPresentation = mvarTotalsPresentation
        End Get
        Set(ByVal Value As EITotalsPresentation)

            mvarTotalsPresentation = Value
        End Set
    End Property
    Public Property Rollup() As EIRollup
        Get

            Rollup = mvarRollup
        End Get
        Set(ByVal Value As EIRollup)

            mvarRollup = Value
        End Set
    End Property
    Public Property MoreInfo() As GBBoolean
        Get

            MoreInfo = mvarMoreInfo
        End Get
        Set(ByVal Value As GBBoolean)

            mvarMoreInfo = Value
        End Set
    End Property
    Public Property PriceGroup() As GBBoolean
        Get

            PriceGroup = mvarPriceGroup
        End Get
        Set(ByVal Value As GBBoolean)

            mvarPriceGroup = Value
        End Set
    End Property
    Public Property Adjustment() As GBBoolean
        Get

            Adjustment = mvarAdjustment
        End Get
        Set(ByVal Value As GBBoolean)

            mvarAdjustment = Value
        End Set
    End Property

    Public Property InformationAmount() As GBDouble
        Get

            InformationAmount = mvarInformationAmount
        End Get
        Set(ByVal Value As GBDouble)

            mvarInformationAmount = Value
        End Set
    End Property


    Public Property TaxInformationAmount() As GBDouble
        Get

            TaxInformationAmount = mvarTaxInformationAmount
        End Get
        Set(ByVal Value As GBDouble)

            mvarTaxInformationAmount = Value
        End Set
    End Property

    Public Property IsAlreadySent() As GBBoolean
        Get

            IsAlreadySent = mvarIsAlreadySent
        End Get
        Set(ByVal Value As GBBoolean)

            mvarIsAlreadySent = Value
        End Set
    End Property
    ''' <summary>
    ''' In EIDMLastAccountingDate mode, replaces InvoiceDate with the latest AccountingDate among
    ''' the detail lines. In any other mode InvoiceDate is left untouched. The scan starts from a
    ''' null date and keeps a line's date whenever IsDaySupTo reports it as a later day: lines dated
    ''' day 3, day 9 and day 5 leave day 9. With no detail lines, the value of the null starting
    ''' date is copied in.
    ''' </summary>
    Public Sub CalculateInvoiceDate()
        Dim IniDate As GBDate
        Dim InvoiceD As GInvoiceDetail

        If IDateMode = EIDateMode.EIDMLastAccountingDate Then
            IniDate = New GBDate
            Call IniDate.SetDateNull()
            For Each InvoiceD In Me.InvoiceDetails
                If InvoiceD.AccountingDate.IsDaySupTo(IniDate) Then
                    IniDate.Value = InvoiceD.AccountingDate.Value
                End If
            Next InvoiceD
            mvarInvoiceDate.Value = IniDate.Value
        End If
    End Sub
    ''' <summary>
    ''' Derives PaymentDate from InvoiceDate and the contract customer's payment terms. The
    ''' customer's DateOfPayment and DateOfPaymentType codes are resolved to info-list items.
    ''' Configuration then maps the first item to a day count ii and the second to a start mode. If
    ''' either code is empty or a lookup fails, PaymentDate is set null instead. The return value
    ''' only reports whether the contract customer was found.
    ''' </summary>
    Public Function CalculatePaymentDate() As Boolean
        Dim OK As Boolean
        Dim Found As Boolean
        Dim ContractCu As New GData.GContractCustomer
        Dim DateOfPaymentType As GData.GInfoListItem
        Dim BillingPeriod As GData.GInfoListItem
        Dim Calcul As New GBasic.GBDate
        Dim DateTrouve As Boolean
        Dim ii As Short
        ' This local IDateMode is of a different enum type from the class property and hides that
        ' property inside this function. It receives the start mode chosen by configuration.
        Dim IDateMode As EStartPaymentDateCalculation
        DateOfPaymentType = New GData.GInfoListItem
        BillingPeriod = New GData.GInfoListItem

        ' DateTrouve is raised by every empty code or failed lookup. Once it is raised, it blocks
        ' the calculation and nulls PaymentDate.
        DateTrouve = False
        OK = True

        OK = GDataGDGlobal_definst.GD.FindContractCustomer(mvarCompanyCode, mvarContractcustomer_Code, ContractCu)
        If OK Then
            If ContractCu.DateOfPayment.Value <> "" Then
                ' The list code comes from the system list of dates of payment. The item found
                ' here is later mapped to a number of days.
                Found = GDataGDGlobal_definst.GD.FindInfoListItem(mvarCompanyCode, New GBasic.GBString(GDataGDGlobal_definst.GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysDateOfPayment).Code), ContractCu.DateOfPayment, DateOfPaymentType)
                If Not Found Then
                    DateTrouve = True
                End If
            Else
                DateTrouve = True
            End If

            If ContractCu.DateOfPaymentType.Value <> "" Then
                ' The item found in the date-of-payment-type list is later mapped to a start mode,
                ' which decides whether counting begins at the end of the month.
                Found = GDataGDGlobal_definst.GD.FindInfoListItem(mvarCompanyCode, New GBasic.GBString(GDataGDGlobal_definst.GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysDateOfPaymentType).Code), ContractCu.DateOfPaymentType, BillingPeriod)
                If Not Found Then
                    DateTrouve = True
                End If
            Else
                DateTrouve = True
            End If
        End If

        If Not DateTrouve Then
            ' Both configuration mappings are attempted even when the first one fails. Each
            ' failure only raises the flag.
            Found = GGlobal.GII.IConfig.FindPaymentDateCalculation(DateOfPaymentType, ii)
            If Not Found Then
                DateTrouve = True
            End If
            Found = GGlobal.GII.IConfig.FindStartPaymentDateCalculation(BillingPeriod, IDateMode)
            If Not Found Then
                DateTrouve = True
            End If
        End If

        If Not DateTrouve Then
            ' Example: an invoice on day 10 of a 30-day month, with end-of-month mode and ii = 30,
            ' counts 30 days from day 30. Without end-of-month mode it counts 30 days from day 10.
            Calcul.Value = mvarInvoiceDate.Value
            If IDateMode = EStartPaymentDateCalculation.ESPDCEndMonth Then
                Calcul = Calcul.EndOfMonth()
            End If
            Calcul.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Day, ii, Calcul.Value)
            mvarPaymentDate.Value = Calcul.Value
        Else
            mvarPaymentDate.SetDateNull()
        End If
        CalculatePaymentDate = OK
    End Function

    ''' <summary>
    ''' Reports whether the detail lines cancel each other out. Lines are grouped by company,
    ''' accounting day, reference, tax rate, unit price, voucher and price group, and quantities are
    ''' summed per group. The result is True only if every group sums to zero. For example, +3 and
    ''' -3 of one reference at the same price cancel, but +3 at one price and -3 at another leave
    ''' two nonzero groups. An empty collection returns True.
    ''' </summary>
    Public Function IsAllDetailCancelled() As Boolean
        Dim InvoiceD, LastInvoiceD As GInvoiceDetail
        Dim Total As Integer = 0
        Dim BufferDetail As Dictionary(Of String, GInvoiceDetail) = New Dictionary(Of String, GInvoiceDetail)
        Dim key As String

        For Each InvoiceD In Me.InvoiceDetails

            key = InvoiceD.CompanyCode.Value
            ' Dates enter the key as formatted text, and tax rate and unit price enter through
            ' ToString in the current culture. Two lines therefore match only when these texts are
            ' identical.
            key &= "-" & InvoiceD.AccountingDate.DateFormatString()
            key &= "-" & InvoiceD.Reference.Value
            key &= "-" & InvoiceD.TaxRate.Value.ToString()
            key &= "-" & InvoiceD.UnitPrice.Value.ToString()
            key &= "-" & InvoiceD.Voucher.Value
            key &= "-" & InvoiceD.PriceGroup_Code.Value

            If BufferDetail.ContainsKey(key) Then
                ' Quantities are added on the buffered copy, never on the invoice's own line, so
                ' InvoiceDetails is left unchanged by this check.
                BufferDetail(key).Quantity.Value += InvoiceD.Quantity.Value
            Else

                ' The copy takes its fields from the first line of its group, and only its
                ' Quantity changes afterwards. OperationDate is set null rather than copied.
                LastInvoiceD = New GInvoiceDetail
                LastInvoiceD.AccountingDate.Value = InvoiceD.AccountingDate.Value
                LastInvoiceD.Amount.Value = InvoiceD.Amount.Value
                LastInvoiceD.CompanyCode.Value = InvoiceD.CompanyCode.Value
                LastInvoiceD.IDType = InvoiceD.IDType
                LastInvoiceD.Invoice_Code.Value = InvoiceD.Invoice_Code.Value
                LastInvoiceD.Label.Value = InvoiceD.Label.Value
                LastInvoiceD.Num = InvoiceD.Num
                LastInvoiceD.OperationDate.SetDateNull()
                LastInvoiceD.PriceGroup_Code.Value = InvoiceD.PriceGroup_Code.Value
                LastInvoiceD.PriceGroup_CompanyCode.Value = InvoiceD.PriceGroup_CompanyCode.Value
                LastInvoiceD.Quantity.Value = InvoiceD.Quantity.Value
                LastInvoiceD.Reference.Value = InvoiceD.Reference.Value
                LastInvoiceD.TaxRate.Value = InvoiceD.TaxRate.Value
                LastInvoiceD.UnitPrice.Value = InvoiceD.UnitPrice.Value
                LastInvoiceD.Voucher.Value = InvoiceD.Voucher.Value

                BufferDetail.Add(key, LastInvoiceD)
            End If
        Next InvoiceD

        ' On véfirie que les quantites cumulees font zero.
        For Each kvp As KeyValuePair(Of String, GInvoiceDetail) In BufferDetail
            If kvp.Value.Quantity.Value <> 0 Then
                Return False
            End If
        Next

        Return True

    End Function
    ''' <summary>
    ''' Counts the detail lines whose unit price is exactly zero. An empty collection gives 0.
    ''' </summary>
    Public Function NumberOfDetailFree() As Integer
        Dim InvoiceD As GInvoiceDetail
        Dim Total As Integer
        Dim ii As Integer
        Total = 0
        For ii = 1 To Me.InvoiceDetails.Count
            If Me.InvoiceDetails.Item(ii).UnitPrice.Value = 0 Then
                Total += 1
            End If
        Next ii
        NumberOfDetailFree = Total

    End Function

    ' Add a new GInvoice Document
    ' ----------------------------
    ' Input   : GCommit       : If true Begin, Commit & End Transaction
    '
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        ' Chooses the new invoice code, fills presentation defaults from configuration, checks the
        ' mandatory fields, and passes the invoice and its group (or Nothing) to
        ' MInvoice.AddNewInvoice. Child lines are not stored here. The AddNewAll* methods store
        ' them afterwards, using the code assigned here.
        Dim StepError As String
        Dim Group As GData.GGroup
        Dim GGroupCode As New GBasic.GBString
        Dim OK, Found As Boolean

        OK = True

        StepError = "GInvoicing.GInvoice.AddNew"
        Call Trace.WriteStart(StepError)

        ' Without a group code, the default invoice code from configuration is used and no group
        ' is passed on.
        If Trim(mvarGroup_Code.Value) = "" Then
            mvarCode.Value = GGlobal.GII.IConfig.IInvoiceCode.Value
            Group = Nothing
        Else
            Group = New GData.GGroup
            ' The group is searched in the configured company, not in this invoice's CompanyCode.
            ' If it is not found, OK becomes False, the code keeps its previous value and nothing
            ' is stored.
            OK = GDataGDGlobal_definst.GD.FindGroup(GGlobal.GII.IConfig.CompanyCode, GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCInvoice), mvarGroup_Code, Group)

            If OK Then
                Found = GGlobal.GII.IConfig.FindInvoiceCode(Group, GGroupCode)
                ' A group that has its own non-empty code in configuration gives that code.
                ' Otherwise the invoice falls back to the default code and is stored without a
                ' group.
                If Found And GGroupCode.Value <> "" Then
                    mvarCode.Value = GGroupCode.Value
                Else
                    Group = Nothing
                    mvarCode.Value = GGlobal.GII.IConfig.IInvoiceCode.Value
                End If
            End If
        End If

        ' The trace line is written even when the group lookup failed. In that case it shows
        ' whatever code the invoice already had.
        Call Trace.WriteArgs(StepError, SelraLia.TraceLevel.Info, "New invoice code assigned = {0}", New Object() {mvarCode.Value})

        If OK Then
            ' Replaces the creation time set by the constructor with the moment the invoice is
            ' stored.
            mvarCreationDate.Value = Now
            mvarDetailPresentation = GGlobal.GII.IConfig.IDetailPresentation
            mvarTotalsPresentation = GGlobal.GII.IConfig.ITotalsPresentation
            mvarRollup = GGlobal.GII.IConfig.IRollup
            mvarMoreInfo.Value = GGlobal.GII.IConfig.IMoreInfo.Value
            ' Exceeding invoices always print without extra information and with the MInvoice2
            ' detail layout, whatever the configuration says.
            If mvarIType = EInvoiceType.EITExceeding Then
                mvarMoreInfo.Value = False
                mvarDetailPresentation = GGlobal.GII.MInvoice2
            End If

            ' Add the new Invoice in the database
            'Validate
            OK = ValidateAddNew()

            ' ValidateAddNew only runs Mandatory. A missing CompanyCode, or a code left empty by
            ' configuration, stops here with an error recorded and nothing stored.
            If OK Then
                OK = GGlobal.MInvoice.AddNewInvoice(Me, Group, GCommit)
            End If
        End If

        Call Trace.WriteEnd(StepError)

        AddNew = OK

    End Function
    ''' <summary>
    ''' Stores every detail line under this invoice's code. With GCommit True, the inserts share one
    ''' transaction whose end receives the final OK. With GCommit False, the caller owns the
    ''' transaction. Each line is added with AddNew(False) so it joins that transaction, and the
    ''' loop stops at the first failure, leaving later lines unstamped and unsaved.
    ''' </summary>
    Public Function AddNewAllInvoiceDetail(ByRef GCommit As Boolean) As Boolean
        Dim InvoiceD As GInvoiceDetail
        Dim OK As Boolean
        Dim ii As Integer

        OK = True
        If GCommit Then
            OK = GGlobal.GII.BeginTransaction()
        End If

        If OK Then
            For ii = 1 To Me.InvoiceDetails.Count
                ' Code must already be set, normally by AddNew. Otherwise the line is stored under
                ' whatever Code currently holds.
                Me.InvoiceDetails.Item(ii).Invoice_Code.Value = mvarCode.Value
                ' Add Detail
                OK = InvoiceDetails.Item(ii).AddNew(False)
                If Not OK Then
                    Exit For
                End If
            Next ii
        End If

        If GCommit Then
            Call GGlobal.GII.EndTransaction(OK)
        End If
        AddNewAllInvoiceDetail = OK
    End Function

    ''' <summary>
    ''' Same pattern for payment lines: sale lines first, then term lines only when every sale line
    ''' was stored, all in one transaction when GCommit is True. The outer If is always entered
    ''' because OK was just set to True.
    ''' </summary>
    Public Function AddNewAllPaymentDetail(ByRef GCommit As Boolean) As Boolean
        Dim InvoiceD As GSalePaymentDetail
        Dim OK As Boolean
        Dim ii As Integer

        OK = True

        If OK Then

            If GCommit Then
                OK = GGlobal.GII.BeginTransaction()
            End If

            If OK Then
                For ii = 1 To Me.SalePaymentDetails.Count

                    Me.SalePaymentDetails.Item(ii).Invoice_Code.Value = mvarCode.Value
                    ' Add Detail
                    OK = Me.SalePaymentDetails.Item(ii).AddNew(False)
                    If Not OK Then
                        Exit For
                    End If
                Next

                If OK Then
                    For ii = 1 To Me.TermPaymentDetails.Count

                        Me.TermPaymentDetails.Item(ii).Invoice_Code.Value = mvarCode.Value
                        ' Add Detail
                        OK = Me.TermPaymentDetails.Item(ii).AddNew(False)
                        If Not OK Then
                            Exit For
                        End If
                    Next
                End If
            End If

            If GCommit Then
                Call GGlobal.GII.EndTransaction(OK)
            End If
        End If
        AddNewAllPaymentDetail = OK
    End Function


    ''' <summary>
    ''' Stores the information lines under this invoice's code, stopping at the first failure. A
    ''' transaction is opened only when GCommit is True, and its end receives the final OK.
    ''' </summary>
    Public Function AddNewAllInformationDetail(ByRef GCommit As Boolean) As Boolean
        Dim InvoiceD As GInvoiceDetail
        Dim OK As Boolean
        Dim ii As Integer

        OK = True

        If OK Then
            If GCommit Then
                OK = GGlobal.GII.BeginTransaction()
            End If

            If OK Then
                For ii = 1 To Me.InformationDetails.Count
                    Me.InformationDetails.Item(ii).Invoice_Code.Value = mvarCode.Value
                    ' Add Detail
                    OK = InformationDetails.Item(ii).AddNew(False)
                    If Not OK Then
                        Exit For
                    End If
                Next ii
            End If

            If GCommit Then
                Call GGlobal.GII.EndTransaction(OK)
            End If
        End If
        AddNewAllInformationDetail = OK
    End Function
    ' Delete Current GInvoice Document
    ' ---------------------------------
    ' Input   : GCommit       : If true Begin, Commit & End Transaction
    '
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        ' ValidateDelete refuses an EISValid invoice and records the EValid error. Otherwise the
        ' deletion is left to MInvoice.DeleteInvoice with the caller's GCommit.
        Dim OK As Boolean

        OK = True
        OK = ValidateDelete()
        If OK Then
            OK = GGlobal.MInvoice.DeleteInvoice(Me, GCommit)
        End If
        Delete = OK

    End Function

    ' Validate current GInvoice Document
    ' --------------------------------------
    ' Input   : GCommit       : If true Begin, Commit & End Transaction
    ' Return  : True : Validation Succeed
    '           False: Validation Failed
    '
    Public Function Validate(ByRef GCommit As Boolean) As Boolean
        ' Moves an invoice from EISControl to EISValid and posts it. It stamps the validation
        ' date, sets the remaining amount to the full invoice amount, rounds and saves the
        ' invoice, creates the accounting sale or order and adjustment entries, adds discount or
        ' commission entries for contract-discount invoices, and advances the customer's follow-up
        ' date. Any other starting status returns False with nothing changed.
        Dim OK, Founded As Boolean
        Dim LastDate As New GBasic.GBDate
        Dim CCF As New GCCFollowUp
        Dim StartDate As New GBasic.GBDate
        Dim EndDate As New GBasic.GBDate
        Dim ContractCu As New GData.GContractCustomer
        Dim StepError As String
        Dim Group As New GData.GGroup
        Dim Message As String = ""

        OK = True

        StepError = "GInvoicing.GInvoice.Validate"
        Call Trace.WriteStart(StepError)

        ' Can set invoice as valid only if invoice is at 'control'
        If mvarStatus = EInvoiceStatus.EISControl Then
            mvarStatus = EInvoiceStatus.EISValid
            mvarValidationDate.Value = DateAndTime.Now
            mvarPaymentAmountRest.Value = mvarInvoiceAmount.Value
            ' The voucher list is sent only when LimitVoucher is on. Otherwise Message stays empty
            ' for every accounting call below.
            If LimitVoucher.Value Then
                Message = Me.GetInvoiceVouchersString()
            End If

            ' Two transactions are opened: invoicing first, then accounting, which starts only if
            ' the first one did. They are ended in the opposite order below.
            If GCommit Then
                OK = GGlobal.GII.BeginTransaction()
            End If

            If (GCommit And OK) Then
                OK = GAccountGAGlobal_definst.GA.BeginTransaction()
            End If

            ' Rounding comes before UpdateInvoice so the stored amounts are the rounded ones. It
            ' runs even when a transaction failed to start.
            Me.RoundAmount()

            If OK Then
                OK = GGlobal.MInvoice.UpdateInvoice(Me, False)
            End If
            If OK Then
                ' The customer found here decides between order and sale posting through
                ' OrderEntry, and between discount and commission posting through ContractType.
                OK = GDataGDGlobal_definst.GD.FindContractCustomer(mvarContractcustomer_CompanyCode, mvarContractcustomer_Code, ContractCu)
            End If
            ' Example: a standard invoice for a customer with OrderEntry set gets an order
            ' operation and then the adjustment operation. The same invoice with OrderEntry off
            ' gets a sale operation instead, followed by the same adjustment step.
            If (OK And (mvarIType = EInvoiceType.EITStandard Or mvarIType = EInvoiceType.EITContractDiscount)) Then
                If ContractCu.OrderEntry.Value Then
                    'Do a debt order
                    OK = GAccountGAGlobal_definst.GA.InvoicingOrderOperation(mvarCompanyCode, mvarCode, mvarStartDate, mvarEndDate, mvarGroup_Code, mvarContractcustomer_Code, Message)
                Else
                    ' Do a debt sale
                    OK = GAccountGAGlobal_definst.GA.InvoicingSaleOperation(mvarCompanyCode, mvarCode, mvarStartDate, mvarEndDate, mvarGroup_Code, mvarContractcustomer_Code, Message)
                End If
                If OK Then
                    OK = GGlobal.MInvoice.InvoicingAdjustmentOperation(Me, False)
                End If
            End If
            ' Only contract-discount invoices enter this block. An ECCUTContract customer gets a
            ' discount entry and an ECCUTCommContract customer gets a commission entry. Any other
            ' contract type gets neither, and OK keeps its value.
            If OK And mvarIType = EInvoiceType.EITContractDiscount Then
                If ContractCu.OrderEntry.Value Then
                    ' Do a debt order
                    If ContractCu.ContractType = EContractCUType.ECCUTContract Then
                        OK = GAccountGAGlobal_definst.GA.InvoicingDiscountOrderOperation(mvarCompanyCode, mvarCode, mvarEndDate, mvarGroup_Code, mvarContractcustomer_Code, Message)
                    End If
                    If ContractCu.ContractType = EContractCUType.ECCUTCommContract Then
                        OK = GAccountGAGlobal_definst.GA.InvoicingCommissionOrderOperation(mvarCompanyCode, mvarCode, mvarEndDate, mvarGroup_Code, mvarContractcustomer_Code, Message)
                    End If
                Else
                    ' Do a debt sale
                    If ContractCu.ContractType = EContractCUType.ECCUTContract Then
                        OK = GAccountGAGlobal_definst.GA.InvoicingDiscountSaleOperation(mvarCompanyCode, mvarCode, mvarEndDate, mvarGroup_Code, mvarContractcustomer_Code, Message)
                    End If
                    If ContractCu.ContractType = EContractCUType.ECCUTCommContract Then
                        OK = GAccountGAGlobal_definst.GA.InvoicingCommissionSaleOperation(mvarCompanyCode, mvarCode, mvarEndDate, mvarGroup_Code, mvarContractcustomer_Code, Message)
                    End If
                End If
            End If

            If OK Then
                ' From here on a contract-discount invoice is handled as standard, so both types
                ' share one follow-up record. The change is made after UpdateInvoice has already
                ' run.
                If mvarIType = EInvoiceType.EITContractDiscount Then
                    mvarIType = EInvoiceType.EITStandard
                End If
                ' Looks for the follow-up record of this customer and type, and creates one when
                ' none exists.
                Founded = GGlobal.GII.FindCCFollowup(mvarCompanyCode, mvarContractcustomer_CompanyCode, mvarContractcustomer_Code, mvarIType, CCF)
                If Not Founded Then

                    CCF.CompanyCode.Value = mvarCompanyCode.Value
                    CCF.ContractCustomerCode.Value = mvarContractcustomer_Code.Value
                    CCF.ContractCustomerCompanyCode.Value = mvarContractcustomer_CompanyCode.Value
                    CCF.IType = mvarIType
                    OK = CCF.AddNew(False)
                End If
                ' With a group, the follow-up is linked to the group at EndDate when no date
                ' exists for that group yet. It is moved forward when the stored date is earlier
                ' than EndDate, and a later or equal stored date is kept.
                If Group_Code.Value <> "" Then
                    OK = GDataGDGlobal_definst.GD.FindGroup(mvarCompanyCode, GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCInvoice), mvarGroup_Code, Group)
                    Founded = CCF.FindLastInvoiceDate(Group, LastDate)
                    If Not Founded Then
                        OK = CCF.LinkGroup(Group, mvarEndDate, False)
                    Else
                        If LastDate.Value < mvarEndDate.Value Then
                            OK = CCF.UpdateLinkGroup(Group, mvarEndDate, False)
                        End If
                    End If
                Else
                    ' Without a group, the follow-up's own LastInvoiceDate only moves forward. A
                    ' later EndDate replaces it, and an earlier one is ignored.
                    If CCF.LastInvoiceDate.Value < mvarEndDate.Value Then
                        CCF.LastInvoiceDate.Value = mvarEndDate.Value
                        OK = CCF.Update(False)
                        ' For a ride invoice whose customer has no standard invoice yet, the
                        ' standard follow-up is also created with, or set to, this EndDate.
                        If OK AndAlso mvarIType = EInvoiceType.EITRide Then
                            Dim InvoiceInd As New GInvoice
                            Founded = GGlobal.GII.FindInvoiceWithContractCustomer(mvarCompanyCode, mvarContractcustomer_Code, Nothing, EInvoiceType.EITStandard, InvoiceInd)
                            If Not Founded Then

                                Founded = GGlobal.GII.FindCCFollowup(mvarCompanyCode, mvarContractcustomer_CompanyCode, mvarContractcustomer_Code, EInvoiceType.EITStandard, CCF)
                                If Not Founded Then

                                    CCF.CompanyCode.Value = mvarCompanyCode.Value
                                    CCF.ContractCustomerCode.Value = mvarContractcustomer_Code.Value
                                    CCF.ContractCustomerCompanyCode.Value = mvarContractcustomer_CompanyCode.Value
                                    CCF.IType = EInvoiceType.EITStandard
                                    CCF.LastInvoiceDate.Value = mvarEndDate.Value
                                    OK = CCF.AddNew(False)

                                Else
                                    CCF.LastInvoiceDate.Value = mvarEndDate.Value
                                    OK = CCF.Update(False)
                                End If

                            End If
                        End If
                    End If
                End If

            End If

            ' Set Invoice as control if error happen
            If Not OK Then
                ' Putting the status back to EISControl lets the caller try Validate again,
                ' because Validate only accepts that status.
                mvarStatus = EInvoiceStatus.EISControl
                mvarValidationDate.SetDateNull()
            End If

            If GCommit Then
                ' The accounting transaction ends before the invoicing one, mirroring the order in
                ' which they were opened. Both receive the same OK.
                Call GAccountGAGlobal_definst.GA.EndTransaction(OK)
            End If
            If GCommit Then
                Call GGlobal.GII.EndTransaction(OK)
            End If
        Else
            ' invoice is not at 'control' status for validation
            OK = False
        End If

        Call Trace.WriteEnd(StepError)

        Validate = OK

    End Function
    Public Function UnValidate(ByRef GCommit As Boolean) As Boolean
        ' Reverses Validate for a valid invoice. It sets the status back to EISControl and clears
        ' the validation date. It undoes the accounting order, sale, adjustment and payment links,
        ' and the discount entries for contract-discount invoices. It steps the follow-up date
        ' back when this invoice set it, and saves the invoice through Update. Any other status
        ' returns False. The transaction here comes from GGlobal.MDB, together with the accounting
        ' one, and both end with the final OK.
        Dim Founded As Boolean
        Dim CCF As New GCCFollowUp
        Dim ContractCu As New GData.GContractCustomer
        Dim StepError As String
        Dim LastInvoiceCode As New GBasic.GBString
        Dim LastInvoiceDateBeforMe As New GBasic.GBDate
        Dim LastDate As New GBasic.GBDate
        Dim Group As New GData.GGroup
        Dim OK As Boolean
        Dim TypeInvoiceC As EInvoiceType
        Dim LastValidate As New GBasic.GBDate
        Dim LastValidation As New GBasic.GBDate

        OK = True

        StepError = "GInvoicing.GInvoice.UnValidate"
        Call Trace.WriteStart(StepError)

        If mvarStatus = EInvoiceStatus.EISValid Then
            mvarStatus = EInvoiceStatus.EISControl
            ' The old validation date is kept so it can be put back if any later step fails.
            LastValidation.Value = mvarValidationDate.Value
            mvarValidationDate.SetDateNull()
            If GCommit Then
                OK = GGlobal.MDB.BeginTransaction()
            End If
            If (GCommit And OK) Then
                OK = GAccountGAGlobal_definst.GA.BeginTransaction()
            End If
            If (OK And (mvarIType = EInvoiceType.EITStandard Or mvarIType = EInvoiceType.EITContractDiscount)) Then
                ' Both the order and the sale reversal run for every standard or discount invoice,
                ' whichever of the two Validate created.
                OK = GAccountGAGlobal_definst.GA.UnInvoicingOrderOperation(mvarCompanyCode, mvarCode, False)
                If OK Then
                    OK = GAccountGAGlobal_definst.GA.UnInvoicingSaleOperation(mvarCompanyCode, mvarCode, False)
                End If
                If OK Then
                    OK = GGlobal.MInvoice.UnInvoicingAdjustmentOperation(Me, False)
                End If
            End If
            If OK Then
                ' Payments are unlinked for every invoice type, not only for standard and discount
                ' invoices.
                OK = GGlobal.MPayment.UnInvoicingPayment(Me, False)
            End If
            If OK And mvarIType = EInvoiceType.EITContractDiscount Then
                OK = GAccountGAGlobal_definst.GA.UnInvoicingDiscountOrderOperation(mvarCompanyCode, mvarCode, False)
                If OK Then
                    OK = GAccountGAGlobal_definst.GA.UnInvoicingDiscountSaleOperation(mvarCompanyCode, mvarCode, False)
                End If
            End If
            If OK Then
                If mvarGroup_Code.Value <> "" Then
                    OK = GDataGDGlobal_definst.GD.FindGroup(mvarCompanyCode, GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCInvoice), mvarGroup_Code, Group)
                End If
                TypeInvoiceC = mvarIType
                ' Maps contract-discount to standard, so the follow-up searched below is the same
                ' record that Validate updated.
                If mvarIType = EInvoiceType.EITContractDiscount Then  ' EITContractDiscount
                    TypeInvoiceC = EInvoiceType.EITStandard
                End If
                If OK Then
                    OK = GGlobal.MInvoice.FindLastInvoiceDateBeforeMe(mvarContractcustomer_CompanyCode, mvarContractcustomer_Code, mvarCode, Group, mvarIType, LastInvoiceCode, LastInvoiceDateBeforMe)
                End If
                ' The follow-up is rolled back only when the lookup reports this invoice's own
                ' code. If the stored date is later than the returned date T, it becomes T minus
                ' one second, either on the group link or on the follow-up itself.
                If LastInvoiceCode.Value = mvarCode.Value Then
                    OK = GGlobal.MFollowUp.FindCCFollowup(mvarCompanyCode, mvarContractcustomer_CompanyCode, mvarContractcustomer_Code, TypeInvoiceC, CCF)
                    If mvarGroup_Code.Value <> "" Then
                        If OK Then
                            OK = CCF.FindLastInvoiceDate(Group, LastDate)
                        End If
                        ' Voir doublon
                        If LastDate.IsSupTo(LastInvoiceDateBeforMe) Then
                            LastInvoiceDateBeforMe.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Second, -1, LastInvoiceDateBeforMe.Value)
                            If OK Then
                                OK = CCF.UpdateLinkGroup(Group, LastInvoiceDateBeforMe, False)
                            End If
                        End If
                    Else
                        If CCF.LastInvoiceDate.IsSupTo(LastInvoiceDateBeforMe) Then
                            LastInvoiceDateBeforMe.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Second, -1, LastInvoiceDateBeforMe.Value)
                            CCF.LastInvoiceDate.Value = LastInvoiceDateBeforMe.Value
                            OK = CCF.Update(False)
                        End If
                    End If
                End If
            End If

            If OK Then
                ' Update runs Mandatory and saves the EISControl status and the null validation
                ' date.
                OK = Me.Update(False)
            End If
            ' Set Invoice as Valid if error happen
            If Not OK Then
                mvarStatus = EInvoiceStatus.EISValid
                mvarValidationDate.Value = LastValidation.Value
            End If

            If GCommit Then
                Call GAccountGAGlobal_definst.GA.EndTransaction(OK)
            End If
            If GCommit Then
                Call GGlobal.MDB.EndTransaction(OK)
            End If
        Else
            OK = False
        End If

        Call Trace.WriteEnd(StepError)
        UnValidate = OK
    End Function

    ' Update current GInvoice Document
    ' ------------------------------------
    ' Input   : GCommit       : If true Begin, Commit & End Transaction
    ' Return  : True : Invoice has been updated
    '           False: Invoice has not beeen updated
    '
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        ' Saves the invoice once Mandatory passes. Unlike the delete methods, it does not look at
        ' the status.
        Dim OK As Boolean

        OK = True
        OK = ValidateUpdate()
        If OK Then
            OK = GGlobal.MInvoice.UpdateInvoice(Me, GCommit)
        End If
        Update = OK

    End Function
    Public Function UpdateAdjustment(ByRef Adj As GBBoolean, ByRef GCommit As Boolean) As Boolean
        ' Passes the adjustment flag straight to MInvoice, without running Mandatory or checking
        ' the status.
        Dim OK As Boolean

        OK = True
        OK = GGlobal.MInvoice.UpdateInvoiceAdjustment(Me, Adj, GCommit)

        UpdateAdjustment = OK

    End Function
    ' DeleteAllInvoiceDetail
    ' --------------------
    '
    '
    ' Input   : GCommit       : If true Begin, Commit & End Transaction
    ' Return  : True : Invoice Detail Correctly deleted
    '           False: Invoice Detail not Deleted
    '
    Public Function DeleteAllInvoiceDetail(ByRef GCommit As Boolean) As Boolean
        ' Uses the same status check as Delete, so a valid invoice keeps its detail lines.
        Dim OK As Boolean

        OK = True
        OK = ValidateDelete()

        If OK Then
            OK = GGlobal.MInvoice.DeleteAllInvoiceDetail(Me, GCommit)
        End If

        DeleteAllInvoiceDetail = OK

    End Function
    ' DeleteAllPaymentDetail
    ' --------------------
    '
    '
    ' Input   : GCommit       : If true Begin, Commit & End Transaction
    ' Return  : True : Invoice Detail Correctly deleted
    '           False: Invoice Detail not Deleted
    '
    Public Function DeleteAllPaymentDetail(ByRef GCommit As Boolean) As Boolean
        ' Uses the same status check as Delete before MInvoice removes the payment lines.
        Dim OK As Boolean

        OK = True
        OK = ValidateDelete()

        If OK Then
            OK = GGlobal.MInvoice.DeleteAllPaymentDetail(Me, GCommit)
        End If

        DeleteAllPaymentDetail = OK

    End Function

    ' DeleteAllInvoiceRide
    ' --------------------
    '
    '
    ' Input   : GCommit       : If true Begin, Commit & End Transaction
    ' Return  : True : Invoices ride Correctly deleted
    '           False: Invoices ride not Deleted
    '
    Public Function DeleteAllInvoiceRide(ByRef GCommit As Boolean) As Boolean
        ' Uses the same status check as Delete before MInvoice removes the ride invoices.
        Dim OK As Boolean

        OK = True
        OK = ValidateDelete()

        If OK Then
            OK = GGlobal.MInvoice.DeleteAllInvoiceRide(Me, GCommit)
        End If

        DeleteAllInvoiceRide = OK

    End Function

    Public Function DeleteAllDetail(ByRef GCommit As Boolean) As Boolean
        ' Removes rides, detail lines, payment lines and information lines in that order, stopping
        ' at the first failure. The status check runs before any transaction is opened, so a valid
        ' invoice returns False without touching the database. With GCommit True, all four deletes
        ' share one transaction whose outcome follows OK.
        Dim OK As Boolean
        OK = True
        OK = Me.ValidateDelete()
        If Not OK Then
            Return OK
        End If
        If GCommit Then
            OK = GGlobal.GII.BeginTransaction()
        End If
        If OK Then
            OK = GGlobal.MInvoice.DeleteAllInvoiceRide(Me, False)
        End If

        If OK Then
            OK = GGlobal.MInvoice.DeleteAllInvoiceDetail(Me, False)
        End If

        If OK Then
            OK = GGlobal.MInvoice.DeleteAllPaymentDetail(Me, False)
        End If

        If OK Then
            OK = GGlobal.MInvoice.DeleteAllInformationDetail(Me, False)
        End If

        If GCommit Then
            Call GGlobal.GII.EndTransaction(OK)
        End If

        DeleteAllDetail = OK

    End Function
    ' Mandatory
    ' ---------
    '
    ' Return  : true        : All Mandatory is ok
    '           False       : Error detected in Mandatory Field
    '
    Private Function Mandatory() As Boolean
        ' Checks CompanyCode and then Code, and records an error for the first one that is empty.
        ' Because the second test requires OK, at most one error is raised per call. A value made
        ' only of spaces passes.
        Dim OK As Boolean

        OK = True
        If mvarCompanyCode.Value = "" Then
            ' The error object receives the message source, the invoicing domain, the enum code,
            ' and the class and method names. The remaining arguments are left empty or zero.
            GGlobal.GII.Error_Renamed.Init(GGlobal.MMessage, GDeclaration.EGIDomain.EGIDGInvoice, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GInvoice", "Mandatory", "", "", 0, "")
            OK = False
        End If

        If OK And mvarCode.Value = "" Then

            GGlobal.GII.Error_Renamed.Init(GGlobal.MMessage, GDeclaration.EGIDomain.EGIDGInvoice, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GInvoice", "Mandatory", "", "", 0, "")
            OK = False
        End If
        Mandatory = OK
    End Function

    ' ValidateDelete
    ' --------------
    '
    ' Return  : true        : Delete is valid
    '           False       : Delete is not valid
    '
    Private Function ValidateDelete() As Boolean
        ' Rejects a destructive operation on an EISValid invoice and records EValid. Every other
        ' status passes.
        Dim OK As Boolean

        OK = True

        ' Cannot delete an approved invoice
        If mvarStatus = EInvoiceStatus.EISValid Then
            GGlobal.GII.Error_Renamed.Init(GGlobal.MMessage, GDeclaration.EGIDomain.EGIDGInvoice, Error_Renamed.EValid, GBasic.GDeclaration.EErrorLevel.ELError, "GInvoice", "ValidateDelete", "", "", 0, "")
            OK = False
        End If
        ValidateDelete = OK
    End Function
    ' ValidateUpdate
    ' --------------
    '
    ' Return  : true        : Update is valid
    '           False       : Update is not valid
    '
    Private Function ValidateUpdate() As Boolean
        ' An update is accepted exactly when the mandatory fields are present.
        Dim OK As Boolean
        OK = True

        OK = Mandatory()

        ValidateUpdate = OK
    End Function
    ' ValidateAdd
    ' -----------
    '
    ' Return  : true        : Add is valid
    '           False       : Add is not valid
    '
    Private Function ValidateAddNew() As Boolean
        ' An insert is accepted exactly when the mandatory fields are present.
        Dim OK As Boolean

        OK = True

        OK = Mandatory()

        ValidateAddNew = OK
    End Function

    Public Sub SetSubjectAndBody(subject As String, body As String, CC As String, CCi As String, EFrom As String)
        ' Stores the mail fields for the next Edition call. They are used only when the company
        ' has a mail server name, and subject, body and copy lists are applied only when EFrom is
        ' not empty.
        _EmailBody = body
        _EmailSubject = subject
        _EmailCC = CC
        _EmailCCi = CCi
        _EmailFrom = EFrom
    End Sub

    Public Sub Edition(ByRef destination As GUI.GReportViewer.DestinationEnum, ByRef WithDuplicate As Boolean)

        ' Builds and launches the printed invoice with the shared CRP document. It fills
        ' main-report formulas with FindMessage(8, n) texts escaped by VBtoCR and with amounts
        ' formatted in the invoice currency. It then selects the layout by DetailPresentation and
        ' switches to each subreport to fill its formulas and connection. Finally it sets mail
        ' parameters when the company has a mail server, then sets Action. WithDuplicate adds the
        ' configured duplicate mark, and destination is passed to CRP unchanged.
        Dim FormatedBalance As String
        Dim FormatedAmount As String
        Dim OK As Boolean
        Dim EuroAmt As Double
        Dim DecimalPos As Integer
        Dim TrouveRow As New GData.GInfoListItem
        Dim NumberOfDate As Boolean
        Dim TotalAmount, SoldeA As Double
        Dim ConfigSection As String = ""
        Dim Precision As New GData.GContractCustomer
        Dim Currencie As New GData.GCurrency
        Dim Company As New GData.GCompany
        Dim PaymentType As New GData.GPaymentType
        Dim Account As New GData.GAccount
        Dim Exchange As New GBasic.GBDouble
        Dim SoldeC As New GBasic.GBDouble
        Dim MailName As String
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim Precis As Integer
        Dim ReportTableName As String = ""


        OK = True

        ' Recupere order de tri + recupere condition de selection

        OK = GDataGDGlobal_definst.GD.FindCompany(mvarCompanyCode, Company)

        ' Reset clears whatever an earlier call left in the shared document before new formulas
        ' are written.
        CRP.Reset()

        ' Precision holds the contract customer. It supplies the customer block, payment terms,
        ' tax ID, mail addresses and the discount heading below.
        OK = GDataGDGlobal_definst.GD.FindContractCustomer(mvarCompanyCode, mvarContractcustomer_Code, Precision)

        ' Formula that will be the same for standard / discount / Exceeding / Ride
        ' -------------------------------

        ' Some of these formulas will be in later changed (more info, tax ...)
        CRP.FFormulas(EEdition.EFdvoucher) = "FDVoucher='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 0)) & "'"
        CRP.FFormulas(EEdition.EFDAccDate) = "FDAccDate='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 1)) & "'"
        CRP.FFormulas(EEdition.EFDRef) = "FDRef='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 2)) & "'"
        CRP.FFormulas(EEdition.EFDLabel) = "FDLabel='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 3)) & "'"
        CRP.FFormulas(EEdition.EFDQty) = "FDQty='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 4)) & "'"

        ' With tax enabled, the unit price, tax and amount headings use one set of messages.
        ' Without tax, another set is used and the tax heading is not set.
        If Company.UseTax.Value Then
            CRP.FFormulas(EEdition.EFDPU) = "FDPU='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 5)) & "'"
        Else
            ' UnitPrice without tax
            CRP.FFormulas(EEdition.EFDPU) = "FDPU='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 51)) & "'"
        End If

        If Company.UseTax.Value Then
            CRP.FFormulas(EEdition.EFDTax) = "FDTax='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 6)) & "'"
        End If

        If Company.UseTax.Value Then
            CRP.FFormulas(EEdition.EFDAmount) = "FDAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 7)) & "'"
        Else
            CRP.FFormulas(EEdition.EFDAmount) = "FDAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 52)) & "'"
        End If

        CRP.FFormulas(EEdition.EFGDate) = "FGDate='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 8)) & "'"
        CRP.FFormulas(EEdition.EFGCust) = "FGCust='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 9)) & "'"
        CRP.FFormulas(EEdition.EFGPage) = "FGPage='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 10)) & "'"
        CRP.FFormulas(EEdition.EFNumFac) = "FNumFac='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 11)) & "'"

        ' If Tax doesn't appear, ge the total amount with tax...
        If Company.UseTax.Value Then
            ' From slot 12 on, main-report slots are addressed by literal numbers that do not
            ' follow EEdition's order. Each string still names its formula before the equals sign.
            CRP.FFormulas(12) = "FGAmountTTC='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 14)) & "'"
        Else
            CRP.FFormulas(12) = "FGAmountTTC='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 53)) & "'"
        End If

        CRP.FFormulas(13) = "FGTotal ='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 17)) & "'"
        CRP.FFormulas(14) = "FGPerDates1 ='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 18)) & "'"

        ' The period line is the message text followed by the formatted EndDate.
        CRP.FFormulas(15) = "FGPerDates2 ='" _
            & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 19)) & " " & Me.mvarEndDate.DateFormatString & "'"

        ' Name of Product (Tax, HT, TTC, ...)
        ' ------------------------------------
        If Company.UseTax.Value Then
            CRP.FFormulas(16) = "FDHT='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 50)) & "'"
        End If

        OK = GDataGDGlobal_definst.GD.FindCurrency(mvarCompanyCode, mvarCurrencyCode, Currencie)
        ' Adjustment lines appear only when the adjustment is nonzero and either negative amounts
        ' may be shown or the adjustment is positive. Example: DetailAmount 120 and
        ' AdjustmentAmount -20 show 140 as the sale amount and -20 under the negative-adjustment
        ' heading, provided ShowNegativeAmount is on.
        If Not (mvarAdjustmentAmount.Value = 0) Then
            If GGlobal.GII.IConfig.ShowNegativeAmount.Value Or (mvarAdjustmentAmount.Value >= 0) Then
                FormatedAmount = Currencie.FormatCurrency((mvarDetailAmount.Value - mvarAdjustmentAmount.Value), True)
                CRP.FFormulas(17) = "FGSaleDetailAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 38)) & "'"
                CRP.FFormulas(18) = "FGSaleDetailAmountV='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"
                FormatedAmount = Currencie.FormatCurrency(mvarAdjustmentAmount.Value, True)
                If mvarAdjustmentAmount.Value < 0 Then
                    CRP.FFormulas(19) = "FGAdjAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 39)) & "'"
                Else
                    CRP.FFormulas(19) = "FGAdjAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 40)) & "'"
                End If
                CRP.FFormulas(20) = "FGAdjAmountV='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"
            Else
                CRP.FFormulas(17) = "FGSaleDetailAmount=''"
                CRP.FFormulas(18) = "FGSaleDetailAmountV=''"
                CRP.FFormulas(19) = "FGAdjAmount=''"
                CRP.FFormulas(20) = "FGAdjAmountV=''"
            End If
        Else
            CRP.FFormulas(17) = "FGSaleDetailAmount=''"
            CRP.FFormulas(18) = "FGSaleDetailAmountV=''"
            CRP.FFormulas(19) = "FGAdjAmount=''"
            CRP.FFormulas(20) = "FGAdjAmountV=''"
        End If

        If Company.UseTax.Value Then
            ' These two tests read the configured totals flags, while the running-totals test
            ' below reads the invoice's own TotalsPresentation. HT is DetailAmount minus
            ' TaxAmount, so 120 - 20 prints 100.
            If ((GGlobal.GII.IConfig.ITotalsPresentation And EITotalsPresentation.eitpHT) = EITotalsPresentation.eitpHT) Then
                CRP.FFormulas(21) = "FGAmountHT='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 12)) & "'"
                FormatedAmount = Currencie.FormatCurrency(mvarDetailAmount.Value - mvarTaxAmount.Value, True)
                CRP.FFormulas(22) = "FGAmountHTV='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"
            Else
                CRP.FFormulas(21) = "FGAmountHT=''"
                CRP.FFormulas(22) = "FGAmountHTV=''"
            End If
        End If

        If Company.UseTax.Value Then
            If ((GGlobal.GII.IConfig.ITotalsPresentation And EITotalsPresentation.eitpTax) = EITotalsPresentation.eitpTax) Then
                CRP.FFormulas(23) = "FGTaxAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 13)) & "'"
                FormatedAmount = Currencie.FormatCurrency(mvarTaxAmount.Value, True)
                CRP.FFormulas(24) = "FGTaxAmountV='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"
            Else
                CRP.FFormulas(23) = "FGTaxAmount=''"
                CRP.FFormulas(24) = "FGTaxAmountV=''"
            End If
        End If

        FormatedAmount = Currencie.FormatCurrency(mvarDetailAmount.Value, True)
        CRP.FFormulas(25) = "FGAmountTTCV='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"

        ' The sale amount heading and value are both blank when the amount is zero.
        If mvarSaleAmount.Value <> 0 Then

            FormatedAmount = Currencie.FormatCurrency(mvarSaleAmount.Value, True)
            CRP.FFormulas(26) = "FGSaleAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 15)) & "'"
        Else
            FormatedAmount = ""
            CRP.FFormulas(26) = "FGSaleAmount=''"
        End If

        CRP.FFormulas(27) = "FGSaleAmountV='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"

        CRP.FFormulas(28) = "FGRef ='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 28)) & "'"
        CRP.FFormulas(29) = "FGRefV ='" & Me.mvarExternalRef.VBtoCR & "'"

        CRP.FFormulas(30) = "FGDateV ='" & Me.mvarInvoiceDate.DateFormatString & "'"

        ' Previous invoice and payment totals are printed only when the eitptotals bit is set on
        ' this invoice.
        If ((mvarTotalsPresentation And EITotalsPresentation.eitptotals) = EITotalsPresentation.eitptotals) Then
            CRP.FFormulas(31) = "FGInvoiceAmountTotal='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 31)) & "'"
            CRP.FFormulas(32) = "FGPaymentAmountTotal='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 32)) & "'"
            FormatedAmount = Currencie.FormatCurrency(mvarInvoiceAmountTotal.Value, True)
            CRP.FFormulas(33) = "FGInvoiceAmountTotalV='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"
            FormatedAmount = Currencie.FormatCurrency(mvarPaymentAmountTotal.Value, True)
            CRP.FFormulas(34) = "FGPaymentAmountTotalV='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"
        Else
            CRP.FFormulas(31) = "FGInvoiceAmountTotal=''"
            CRP.FFormulas(32) = "FGPaymentAmountTotal=''"
            CRP.FFormulas(33) = "FGInvoiceAmountTotalV=''"
            CRP.FFormulas(34) = "FGPaymentAmountTotalV=''"
        End If

        ' Totalderniere facture
        ' ---------------------

        ' Report AR solde from last month
        ' ----------------------------------
        ' Last balance take it from the invoice account because some Previous invoice are delete
        ' so if we want to manage "previous invoice balance" we must store the amount of last previous invoice
        If GGlobal.GII.IConfig.ITotalsCarryOver.Value Then
            ' The carried-over balance is InvoiceAmountTotal minus PaymentAmountTotal, for example
            ' 500 - 420 = 80. With carry-over off, it counts as 0 in the printed total below.
            SoldeC.Value = mvarInvoiceAmountTotal.Value - mvarPaymentAmountTotal.Value
            CRP.FFormulas(35) = "FGSolde='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 33)) & "'"
            FormatedBalance = Currencie.FormatCurrency(SoldeC.Value, True)
            CRP.FFormulas(36) = "FGSoldeV='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedBalance) & "'"
        Else
            SoldeC.Value = 0
            CRP.FFormulas(35) = "FGSolde=''"
            CRP.FFormulas(36) = "FGSoldeV=''"
        End If

        ' The extra discount block, with its comment, is printed only when the amount is neither
        ' zero nor null. Otherwise all three slots are blanked.
        If Not ((mvarExtraDiscount.Value = 0) Or mvarExtraDiscount.DoubleIsNull()) Then

            FormatedAmount = Currencie.FormatCurrency(mvarExtraDiscount.Value, True)
            CRP.FFormulas(37) = "FGExtraDiscount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 16)) & "'"
            CRP.FFormulas(38) = "FGExtraDiscountV='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"
            CRP.FFormulas(39) = "FGEDComment='" & mvarEDComment.VBtoCR() & "'"

        Else
            CRP.FFormulas(37) = "FGExtraDiscount=''"
            CRP.FFormulas(38) = "FGExtraDiscountV=''"
            CRP.FFormulas(39) = "FGEDComment=''"
        End If

        ' Partial payment
        ' ---------------------
        If Not ((mvarPartialPayment.Value = 0) Or mvarPartialPayment.DoubleIsNull()) Then

            FormatedAmount = Currencie.FormatCurrency(mvarPartialPayment.Value, True)
            CRP.FFormulas(40) = "FGPartialPay='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 34)) & "'"
            CRP.FFormulas(41) = "FGPartialPayV='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"
            CRP.FFormulas(42) = "FPPComment='" & mvarPPComment.VBtoCR() & "'"

        Else
            CRP.FFormulas(40) = "FGPartialPay=''"
            CRP.FFormulas(41) = "FGPartialPayV=''"
            CRP.FFormulas(42) = "FPPComment=''"

        End If

        ' The printed total is the invoice amount plus the carried-over balance. Example:
        ' InvoiceAmount 50 and balance -80 give -30. With negative amounts hidden, 30 is printed
        ' and the invoice-number and total headings switch to the message used for this case. The
        ' TTC line is also blanked when DetailAmount is not positive.
        TotalAmount = mvarInvoiceAmount.Value + SoldeC.Value

        If (TotalAmount < 0) And Not GGlobal.GII.IConfig.ShowNegativeAmount.Value Then
            SoldeA = -TotalAmount
            CRP.FFormulas(11) = "FNumFac='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 45)) & "'"
            CRP.FFormulas(13) = "FGTotal='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 45)) & "'"
            If mvarDetailAmount.Value <= 0 Then
                CRP.FFormulas(12) = "FGAmountTTC=''"
                CRP.FFormulas(25) = "FGAmountTTCV=''"
            End If
        Else
            SoldeA = TotalAmount
        End If

        FormatedAmount = Currencie.FormatCurrency(SoldeA, True)
        CRP.FFormulas(43) = "FGTotalV ='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"

        ' Applies only when a second currency is configured. The total is converted into that
        ' currency and printed, and a rate line is added when an exchange rate to the main
        ' currency is found. Only EuroAmt from Convert is used, because its returned string is
        ' overwritten on the next line.
        If GDataGDGlobal_definst.GD.SecondCurrency IsNot Nothing Then
            FormatedAmount = Currencie.Convert(SoldeA, GDataGDGlobal_definst.GD.SecondCurrency, EuroAmt)
            FormatedAmount = GDataGDGlobal_definst.GD.SecondCurrency.FormatCurrency(EuroAmt, True)
            CRP.FFormulas(44) = "FGTotalVEuro ='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"

            OK = GDataGDGlobal_definst.GD.SecondCurrency.FindExchangeRateIn(GDataGDGlobal_definst.GD.MainCurrency, Exchange)
            If OK Then
                CRP.FFormulas(45) = "FGEuro='" & "1 " & GDataGDGlobal_definst.GD.SecondCurrency.Label.VBtoCR() & " = " & CStr(Exchange.Value) & " " & GDataGDGlobal_definst.GD.MainCurrency.Label.Value & "'"
            End If
        End If

        CRP.FFormulas(46) = "FGComment ='" & Me.mvarComment.VBtoCR & "'"

        ' The configured invoice comment is printed only for a non-negative total.
        If TotalAmount >= 0 Then
            CRP.FFormulas(47) = "FGIComment ='" & GGlobal.GII.IConfig.IComment.VBtoCR() & "'"
        End If


        CRP.FFormulas(48) = "FFormat='" & GDataGDGlobal_definst.GD.MainCurrency.CFormat.Value & "'"

        '------------------
        ' Name of the view
        '------------------
        Select Case Me.mvarDetailPresentation

            ' Each layout reads its report file name from a config key, with a different key when
            ' tax is off. It also names the view used by the selection formula and the quantity
            ' query, and sets the sort order.
            Case GGlobal.GII.MInvoice1
                If Company.UseTax.Value Then
                    OK = GGlobal.GII.config.ReadString("Invoice1", "Report", "", ConfigSection)
                Else
                    OK = GGlobal.GII.config.ReadString("NoVATInvoice1", "Report", "", ConfigSection)
                End If
                ReportTableName = "Invoice1"
                CRP.SortFields(0) = "{Invoice1.AccountingDate}+"
                CRP.SortFields(1) = "{Invoice1.IDType}+"
                CRP.SortFields(2) = "{Invoice1.Voucher}+"
                CRP.SortFields(3) = "{Invoice1.Reference}+"

            Case GGlobal.GII.MInvoice2
                If Company.UseTax.Value Then
                    OK = GGlobal.GII.config.ReadString("Invoice2", "Report", "", ConfigSection)
                Else
                    OK = GGlobal.GII.config.ReadString("NoVATInvoice2", "Report", "", ConfigSection)
                End If
                ReportTableName = "Invoice2"
                CRP.SortFields(0) = "{Invoice1.AccountingDate}+"
                CRP.SortFields(1) = "{Invoice1.IDType}+"
                CRP.SortFields(2) = "{Invoice1.Reference}+"

            Case GGlobal.GII.MInvoice3
                If Company.UseTax.Value Then
                    OK = GGlobal.GII.config.ReadString("Invoice3", "Report", "", ConfigSection)
                Else
                    OK = GGlobal.GII.config.ReadString("NoVATInvoice3", "Report", "", ConfigSection)
                End If
                ReportTableName = "Invoice3"
                CRP.SortFields(0) = "{Invoice1.IDType}+"
                CRP.SortFields(1) = "{Invoice1.Reference}+"
        End Select

        'Selection formula
        CRP.SelectionFormula = "{" & ReportTableName & ".Invoice_Code}" & mvarCode.VBtoSQLEgal()

        ' Duplicata
        ' --------
        If WithDuplicate Then
            ' The duplicate mark comes from configuration and is left blank for an original print.
            CRP.FFormulas(49) = "FDuplicate='" & GGlobal.GII.IConfig.Duplicate.VBtoCR() & "'"
        Else
            CRP.FFormulas(49) = "FDuplicate=''"
        End If


        ' Contract Discount
        ' -----------------
        If mvarContractDiscount.Value <> 0 Then
            ' The pre-discount amount is DetailAmount - AdjustmentAmount + ContractDiscount, for
            ' example 100 - 0 + 15 = 115. Commission contracts get a different heading from plain
            ' discount contracts.
            FormatedAmount = Currencie.FormatCurrency(mvarDetailAmount.Value - mvarAdjustmentAmount.Value + mvarContractDiscount.Value, True)
            CRP.FFormulas(50) = "FGSaleDetailAmountD='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 38)) & "'"
            CRP.FFormulas(51) = "FGSaleDetailAmountDV='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"
            FormatedAmount = Currencie.FormatCurrency(mvarContractDiscount.Value, True)
            CRP.FFormulas(52) = "FGDiscountAmountV='" & GBasicGBGlobal_definst.GB.VBtoCR(FormatedAmount) & "'"

            If Precision.ContractType = EContractCUType.ECCUTCommContract Then
                CRP.FFormulas(53) = "FGDiscountAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 47)) & "'"
            Else
                CRP.FFormulas(53) = "FGDiscountAmount='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 41)) & "'"
            End If
        Else
            CRP.FFormulas(50) = "FGSaleDetailAmountD=''"
            CRP.FFormulas(51) = "FGSaleDetailAmountDV=''"
            CRP.FFormulas(52) = "FGDiscountAmountV=''"
            CRP.FFormulas(53) = "FGDiscountAmount=''"
        End If

        '''' quantity formatting 
        ''' GESTION DU FORMAT POUR LES CHAMPS QUANTITE
        '''' Si les qty de la facture ont une decimal la on recupere la taille du champ le plus grand
        ''' qui contient la valeur la plus grande pour connaitre le max de la precision que peut avoir le champ
        ''' qui contient les valeurs de la qty

        'Recuperation de la precision max des champs quand on a des decimales
        OK = Me.FindQuantityPrecision(ReportTableName, Me.mvarCode, Precis)

        ' The quantity mask gets as many decimals as FindQuantityPrecision found: 0 gives
        ' ###,###,##0 and 2 gives ###,###,##0.00.
        CRP.FFormulas(54) = "FQFormat='###,###,##0" _
                & IIf(Precis = 0, "", "." & New String("0"c, Precis)) _
                & "'"

        ' The report file lives in the G7Path folder, under the name read from configuration for
        ' the chosen layout.
        CRP.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & ConfigSection
        CRP.Destination = destination
        CRP.WindowState = System.Windows.Forms.FormWindowState.Maximized

        ' Connect is assigned again after every SubreportToChange below, so each report section
        ' gets the same DSN, user name and password.
        CRP.Connect = "DSN=" & GGlobal.GII.DSN _
            & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
            & ";PWD=" & GBasicGBGlobal_definst.GB.Password _
            & ";"

        ' ==============================================================
        ' SubReport ICompany only make if it's the good report
        ' ==============================================================
        CRP.SubreportToChange = "ICompany"

        ' Company subreport slots 0 to 12 are blanked first. Since EFCCapital is 23, EFCCapital -
        ' 23 through EFCCapital - 11 address those same slots 0 to 12.
        For DecimalPos = 0 To 12
            CRP.FFormulas(DecimalPos) = "''"
        Next DecimalPos

        ' Each company item is printed only when its flag is set in the company presentation
        ' option. Phone, fax, external reference, capital, activity code and legal status also
        ' need a non-empty value.
        If (GGlobal.GII.IConfig.ICompanyPresentation And EICompanyPresentation.eicpname) = EICompanyPresentation.eicpname Then
            CRP.FFormulas(EEdition.EFCCapital - 23) = "FCName='" & Company.Name.VBtoCR() & "'"
        Else
            CRP.FFormulas(EEdition.EFCCapital - 23) = "FCName=''"
        End If

        If (GGlobal.GII.IConfig.ICompanyPresentation And EICompanyPresentation.eicpadress) = EICompanyPresentation.eicpadress Then
            CRP.FFormulas(EEdition.EFCCapital - 22) = "FCAdress1='" & Company.Address1.VBtoCR() & "'"
            CRP.FFormulas(EEdition.EFCCapital - 21) = "FCAdress2='" & Company.Address2.VBtoCR() & "'"
            CRP.FFormulas(EEdition.EFCCapital - 20) = "FCAdress3='" & Company.Address3.VBtoCR() & "'"
            CRP.FFormulas(EEdition.EFCCapital - 19) = "FCPost='" & Company.PostCode.VBtoCR() & "'"
            CRP.FFormulas(EEdition.EFCCapital - 18) = "FCTown='" & Company.Town.VBtoCR() & "'"
            CRP.FFormulas(EEdition.EFCCapital - 17) = "FCCountry='" & Company.Country.VBtoCR() & "'"
            If (Company.TelephonNumber.Value <> "") Then
                CRP.FFormulas(EEdition.EFCCapital - 16) = "FCTel='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 35)) & " " & Company.TelephonNumber.VBtoCR & "'"
            Else
                CRP.FFormulas(EEdition.EFCCapital - 16) = "FCTel=''"
            End If
            If (Company.FaxNumber.Value <> "") Then
                CRP.FFormulas(EEdition.EFCCapital - 15) = "FCFax='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 36)) & " " & Company.FaxNumber.VBtoCR & "'"
            Else
                CRP.FFormulas(EEdition.EFCCapital - 15) = "FCFax=''"
            End If
        Else
            CRP.FFormulas(EEdition.EFCCapital - 22) = "FCAdress1=''"
            CRP.FFormulas(EEdition.EFCCapital - 21) = "FCAdress2=''"
            CRP.FFormulas(EEdition.EFCCapital - 20) = "FCAdress3=''"
            CRP.FFormulas(EEdition.EFCCapital - 19) = "FCPost=''"
            CRP.FFormulas(EEdition.EFCCapital - 18) = "FCTown=''"
            CRP.FFormulas(EEdition.EFCCapital - 17) = "FCCountry=''"
            CRP.FFormulas(EEdition.EFCCapital - 16) = "FCTel=''"
            CRP.FFormulas(EEdition.EFCCapital - 15) = "FCFax=''"
        End If


        If (GGlobal.GII.IConfig.ICompanyPresentation And EICompanyPresentation.eicpexternref) = EICompanyPresentation.eicpexternref _
            And (Company.ExternRef.Value <> "") Then
            CRP.FFormulas(EEdition.EFCCapital - 14) = "FCSiren='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 24)) & " " & Company.ExternRef.VBtoCR() & "'"
        Else
            CRP.FFormulas(EEdition.EFCCapital - 14) = "FCSiren=''"
        End If

        If (GGlobal.GII.IConfig.ICompanyPresentation And EICompanyPresentation.eicpcapital) = EICompanyPresentation.eicpcapital _
           And (Company.Capital.Value <> "") Then
            CRP.FFormulas(EEdition.EFCCapital - 13) = "FCCapital='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 23)) & " " & Company.Capital.VBtoCR() & "'"
        Else
            CRP.FFormulas(EEdition.EFCCapital - 13) = "FCCapital=''"
        End If

        If ((GGlobal.GII.IConfig.ICompanyPresentation And EICompanyPresentation.eicpactivitycode) _
            = EICompanyPresentation.eicpactivitycode) And (Company.ActivityCode.Value <> "") Then
            CRP.FFormulas(EEdition.EFCCapital - 12) = "FCActCode='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 25)) & " " & Company.ActivityCode.VBtoCR() & "'"
        Else
            CRP.FFormulas(EEdition.EFCCapital - 12) = "FCActCode=''"
        End If

        If ((GGlobal.GII.IConfig.ICompanyPresentation And EICompanyPresentation.eicplegalstatus) _
            = EICompanyPresentation.eicplegalstatus) And (Company.LegalStatus.Value <> "") Then
            CRP.FFormulas(EEdition.EFCCapital - 11) = "FCLegalStatus='" & Company.LegalStatus.VBtoCR() & "'"
        Else
            CRP.FFormulas(EEdition.EFCCapital - 11) = "FCLegalStatus=''"
        End If

        ' ==============================================================
        ' SubReport IContractCustomer only make if it's the good report
        ' ==============================================================
        CRP.Connect = "DSN=" & GGlobal.GII.DSN _
            & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
            & ";PWD=" & GBasicGBGlobal_definst.GB.Password _
            & ";"

        ' The customer subreport reuses slots 0 to 10: they are blanked first and then filled.
        CRP.SubreportToChange = "IContractCustomer"

        ' DecimalPos : must be equal to the EIContractCustomer except amount avance & methodecalculdate ...
        For DecimalPos = 0 To 10
            CRP.FFormulas(DecimalPos) = "''"
        Next DecimalPos

        CRP.FFormulas(0) = "FCCName='" & Precision.Name.VBtoCR() & "'"

        If (GGlobal.GII.IConfig.IContractCustomerPresentation And EIContractCustomerPresentation.eiccpactivitycode) = EIContractCustomerPresentation.eiccpactivitycode _
           And (Precision.ActivityCode.Value <> "") Then
            CRP.FFormulas(1) = "FCCActCode='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 25)) & " " & Precision.ActivityCode.VBtoCR() & "'"
        Else
            CRP.FFormulas(1) = "FCCActCode=''"
        End If

        If (GGlobal.GII.IConfig.IContractCustomerPresentation And EIContractCustomerPresentation.eiccplegalstatus) = EIContractCustomerPresentation.eiccplegalstatus _
           And Precision.LegalStatus.Value <> "" Then
            CRP.FFormulas(2) = "FCCLegalStatus='" & Precision.LegalStatus.VBtoCR() & "'"
        Else
            CRP.FFormulas(2) = "FCCLegalStatus=''"
        End If

        ' Si on a pas mis de CCAdresses secondaire (BAddress) on element la BContactName
        If Precision.BAddress1.Value = "" And Precision.BAddress2.Value = "" And
           Precision.BAddress3.Value = "" And Precision.BPostCode.Value = "" And
           Precision.BTown.Value = "" And Precision.BCountry.Value = "" And Precision.BContactName.Value = "" Then

            ' The main address and contact name are printed only when every billing field, billing
            ' contact included, is empty. A single filled billing field switches the whole block
            ' to the billing set.
            CRP.FFormulas(3) = "FCCContactName='" & Precision.ContactName.VBtoCR() & " " & Precision.ContactSurName.VBtoCR() & "'"
            CRP.FFormulas(4) = "FCCAdress1='" & Precision.Address1.VBtoCR() & "'"
            CRP.FFormulas(5) = "FCCAdress2='" & Precision.Address2.VBtoCR() & "'"
            CRP.FFormulas(6) = "FCCAdress3='" & Precision.Address3.VBtoCR() & "'"
            CRP.FFormulas(7) = "FCCPostal='" & Precision.PostCode.VBtoCR() & "'"
            CRP.FFormulas(8) = "FCCTown='" & Precision.Town.VBtoCR() & "'"
            CRP.FFormulas(9) = "FCCCountry='" & Precision.Country.VBtoCR() & "'"
        Else
            CRP.FFormulas(3) = "FCCContactName='" & Precision.BContactName.VBtoCR() & "'"
            CRP.FFormulas(4) = "FCCAdress1='" & Precision.BAddress1.VBtoCR() & "'"
            CRP.FFormulas(5) = "FCCAdress2='" & Precision.BAddress2.VBtoCR() & "'"
            CRP.FFormulas(6) = "FCCAdress3='" & Precision.BAddress3.VBtoCR() & "'"
            CRP.FFormulas(7) = "FCCPostal='" & Precision.BPostCode.VBtoCR() & "'"
            CRP.FFormulas(8) = "FCCTown='" & Precision.BTown.VBtoCR() & "'"
            CRP.FFormulas(9) = "FCCCountry='" & Precision.BCountry.VBtoCR() & "'"
        End If

        If ((GGlobal.GII.IConfig.IContractCustomerPresentation And EIContractCustomerPresentation.eiccpexternref) = EIContractCustomerPresentation.eiccpexternref _
           And Precision.ExternRef.Value <> "") Then
            CRP.FFormulas(10) = "FCCSiren='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 24)) & " " & Precision.ExternRef.VBtoCR() & "'"
        Else
            CRP.FFormulas(10) = "FCCSiren=''"
        End If


        ' ==============================================================
        ' SubReport IDateOfPayment only make if it's the good report
        ' ==============================================================

        CRP.Connect = "DSN=" & GGlobal.GII.DSN _
            & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
            & ";PWD=" & GBasicGBGlobal_definst.GB.Password _
            & ";"

        NumberOfDate = False
        CRP.SubreportToChange = "IDateOfPayment"

        ' The payment-terms, limit-date, payment-type and account subreports are filled only for a
        ' non-negative total.
        If TotalAmount >= 0 Then ' Eviter les montants négatifs


            If (GGlobal.GII.IConfig.IContractCustomerPresentation And EIContractCustomerPresentation.EICCPDateofpayment) _
                = EIContractCustomerPresentation.EICCPDateofpayment _
                And Precision.DateOfPayment.Value <> "" Then

                NumberOfDate = True

                OK = GDataGDGlobal_definst.GD.FindInfoListItem(mvarCompanyCode, New GBasic.GBString(GDataGDGlobal_definst.GD. _
                    GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysDateOfPayment).Code), _
                    Precision.DateOfPayment, TrouveRow)

                If OK Then
                    ' EFNumFac is 11, so EFNumFac - 11 and EFNumFac - 10 are slots 0 and 1. Each
                    ' term prints the info-list label when it is found and the raw code otherwise.
                    CRP.FFormulas(EEdition.EFNumFac - 11) = "FGDateOfPaymentV ='" & TrouveRow.Label.VBtoCR() & "'"
                Else
                    CRP.FFormulas(EEdition.EFNumFac - 11) = "FGDateOfPaymentV ='" & Precision.DateOfPayment.VBtoCR & "'"
                End If
            Else
                CRP.FFormulas(EEdition.EFNumFac - 11) = "FGDateOfPaymentV =''"
            End If

            If (GGlobal.GII.IConfig.IContractCustomerPresentation And EIContractCustomerPresentation.EICCPDateofpaymenttype) _
                = EIContractCustomerPresentation.EICCPDateofpaymenttype _
                And Precision.DateOfPaymentType.Value <> "" Then

                NumberOfDate = True

                OK = GDataGDGlobal_definst.GD.FindInfoListItem(mvarCompanyCode, New GBasic.GBString(GDataGDGlobal_definst.GD. _
                    GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysDateOfPaymentType).Code), _
                    Precision.DateOfPaymentType, TrouveRow)

                If OK Then
                    CRP.FFormulas(EEdition.EFNumFac - 10) = "FGDateOfPaymentTypeV ='" & TrouveRow.Label.VBtoCR() & "'"
                Else
                    CRP.FFormulas(EEdition.EFNumFac - 10) = "FGDateOfPaymentTypeV ='" & Precision.DateOfPaymentType.VBtoCR() & "'"
                End If
            Else
                CRP.FFormulas(EEdition.EFNumFac - 10) = "FGDateOfPaymentTypeV =''"
            End If

            If (GGlobal.GII.IConfig.IContractCustomerPresentation And EIContractCustomerPresentation.EICCPBillingperiod) _
                = EIContractCustomerPresentation.EICCPBillingperiod _
                And Precision.BillingPeriod.Value <> "" Then

                NumberOfDate = True

                OK = GDataGDGlobal_definst.GD.FindInfoListItem(mvarCompanyCode, New GBasic.GBString(GDataGDGlobal_definst.GD. _
                    GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysBillingPeriod).Code), _
                    Precision.BillingPeriod, TrouveRow)

                If OK Then
                    CRP.FFormulas(2) = "FGBillingPeriodV ='" & TrouveRow.Label.VBtoCR() & "'"

                Else
                    CRP.FFormulas(2) = "FGBillingPeriodV ='" & Precision.BillingPeriod.VBtoCR() & "'"
                End If
            Else
                CRP.FFormulas(2) = "FGBillingPeriodV =''"
            End If

            ' The payment heading appears when at least one of the three terms above was printed.
            If NumberOfDate Then
                CRP.FFormulas(3) = "FGDateOfPayment ='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 26)) & "'"
            Else
                CRP.FFormulas(3) = "FGDateOfPayment =''"
            End If

            CRP.Connect = "DSN=" & GGlobal.GII.DSN _
                & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                & ";PWD=" & GBasicGBGlobal_definst.GB.Password _
                & ";"

            CRP.SubreportToChange = "ILimitDateOfpayment"

            ' The limit date comes from PaymentDate. It is therefore empty when PaymentDate is
            ' null, as it is after construction or after a failed CalculatePaymentDate.
            If (GGlobal.GII.IConfig.IContractCustomerPresentation And EIContractCustomerPresentation.EICCPLimitdateofpayment) = EIContractCustomerPresentation.EICCPLimitdateofpayment _
               And Not mvarPaymentDate.DateIsNull Then

                CRP.FFormulas(0) = "FGLimitDateOfPayment ='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 27)) & "'"

                CRP.FFormulas(1) = "FGLimitDateOfPaymentV ='" & GBasicGBGlobal_definst.GB.VBtoCR(mvarPaymentDate.DateFormatString) & "'"
            Else
                CRP.FFormulas(0) = "FGLimitDateOfPayment =''"
                CRP.FFormulas(1) = "FGLimitDateOfPaymentV =''"
            End If


            CRP.Connect = "DSN=" & GGlobal.GII.DSN _
                & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                & ";PWD=" & GBasicGBGlobal_definst.GB.Password _
                & ";"

            ' ==============================================================
            ' SubReport IPaymentType only make if it's the good report
            ' ==============================================================
            CRP.SubreportToChange = "IPaymentType"

            For DecimalPos = 0 To 1
                CRP.FFormulas(DecimalPos) = "''"
            Next DecimalPos
            If (GGlobal.GII.IConfig.IContractCustomerPresentation And EIContractCustomerPresentation.EICCPPaymenttype) _
               = EIContractCustomerPresentation.EICCPPaymenttype _
               And Precision.DefaultPayment.Value <> "" Then

                CRP.FFormulas(0) = "FGPaymentType ='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 29)) & "'"

                ' The payment type is looked up with its own company code from the customer
                ' record. Its label is printed when found, otherwise the raw code.
                OK = GDataGDGlobal_definst.GD.FindPaymentType(Precision.DefaultPayment_CompanyCode, Precision.DefaultPayment, PaymentType)
                If OK Then
                    CRP.FFormulas(1) = "FGPaymentTypeV ='" & PaymentType.Label.VBtoCR() & "'"
                Else
                    CRP.FFormulas(1) = "FGPaymentTypeV ='" & Precision.DefaultPayment.VBtoCR() & "'"
                End If
            Else
                CRP.FFormulas(1) = "FGPaymentTypeV =''"
            End If

            CRP.Connect = "DSN=" & GGlobal.GII.DSN _
                & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                & ";PWD=" & GBasicGBGlobal_definst.GB.Password _
                & ";"

            ' ==============================================================
            ' SubReport IAccount only make if it's the good report
            ' ==============================================================
            CRP.SubreportToChange = "IAccount"
            ' The bank account comes from configuration, not from the customer. If it cannot be
            ' found, every account slot is blanked, heading included.
            If (GGlobal.GII.IConfig.ICompanyPresentation And EICompanyPresentation.EICPAccountnumber) = EICompanyPresentation.EICPAccountnumber _
            And GGlobal.GII.IConfig.IAccount_Code.Value <> "" Then

                CRP.FFormulas(0) = "FGAccount ='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 30)) & "'"
                OK = GDataGDGlobal_definst.GD.FindAccount(GGlobal.GII.IConfig.IAccount_CompanyCode, GGlobal.GII.IConfig.IAccount_Code, Account)

                If OK Then
                    CRP.FFormulas(1) = "FGAccountNum ='" & Account.Num.VBtoCR() & "'"
                    CRP.FFormulas(2) = "FGAccountLabel ='" & Account.Label.VBtoCR() & "'"
                    CRP.FFormulas(3) = "FGAccountBIC ='BIC: " & Account.BankBIC.VBtoCR() & "'"
                Else
                    CRP.FFormulas(0) = "FGAccount =''"
                    CRP.FFormulas(1) = "FGAccountNum =''"
                    CRP.FFormulas(2) = "FGAccountLabel =''"
                    CRP.FFormulas(3) = "FGAccountBIC =''"
                End If
            Else
                CRP.FFormulas(0) = "FGAccount =''"
                CRP.FFormulas(1) = "FGAccountNum =''"
                CRP.FFormulas(2) = "FGAccountLabel =''"
                CRP.FFormulas(3) = "FGAccountBIC =''"
            End If

            CRP.Connect = "DSN=" & GGlobal.GII.DSN _
                & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                & ";PWD=" & GBasicGBGlobal_definst.GB.Password _
                & ";"

        End If

        ' ==============================================================
        ' SubReport ISEInvoiceTax only make if VAT checked
        ' ==============================================================
        If Company.UseTax.Value Then
            ' The tax subreport is used only when tax is enabled. TaxCashing selects a different
            ' message for the tax total heading.
            CRP.SubreportToChange = "SEInvoiceTax"
            CRP.FFormulas(0) = "FGTotalHT ='" & GGlobal.MMessage.FindMessage(8, 22) & "'"
            If GGlobal.GII.IConfig.TaxCashing.Value Then
                CRP.FFormulas(1) = "FGTotalTax ='" & GGlobal.MMessage.FindMessage(8, 37) & "'"
            Else
                CRP.FFormulas(1) = "FGTotalTax ='" & GGlobal.MMessage.FindMessage(8, 21) & "'"
            End If
            CRP.FFormulas(2) = "FGTax ='" & GGlobal.MMessage.FindMessage(8, 20) & "'"

            CRP.Connect = "DSN=" & GGlobal.GII.DSN _
                & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
                & ";PWD=" & GBasicGBGlobal_definst.GB.Password _
                & ";"
        End If
        ' The photo subreports receive only the connection settings.
        CRP.SubreportToChange = "Photo"
        CRP.Connect = "DSN=" & GGlobal.GII.DSN _
            & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
            & ";PWD=" & GBasicGBGlobal_definst.GB.Password _
            & ";"

        CRP.SubreportToChange = "Photo1"
        CRP.Connect = "DSN=" & GGlobal.GII.DSN _
            & ";UID=" & GBasicGBGlobal_definst.GB.UserName _
            & ";PWD=" & GBasicGBGlobal_definst.GB.Password _
            & ";"

        ' An empty SubreportToChange returns to the main report for the last formulas.
        CRP.SubreportToChange = ""

        If mvarInformationAmount.Value = 0 Then
            CRP.FFormulas(55) = "ComExist=''"
        Else
            CRP.FFormulas(55) = "ComExist='Oui'"
        End If

        If Company.UseTax.Value Then
            If (GGlobal.GII.IConfig.ICompanyPresentation And EICompanyPresentation.EICPTaxID) = EICompanyPresentation.EICPTaxID Then
                CRP.FFormulas(56) = "FCTaxID='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 48)) & " " & Company.TaxID.VBtoCR() & "'"
            End If
            If (GGlobal.GII.IConfig.IContractCustomerPresentation And EIContractCustomerPresentation.EICCPTaxID) = EIContractCustomerPresentation.EICCPTaxID Then
                CRP.FFormulas(57) = "FCCTaxID='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 49)) & " " & Precision.TaxID.VBtoCR() & "'"
            End If
        End If

        ' FNullAmount is TRUE only when the invoice amount is exactly zero and the null-invoice
        ' option has its cancel bit set.
        CRP.FFormulas(58) = "FNullAmount=" & IIf((InvoiceAmount.Value = 0) And (GGlobal.GII.IConfig.NullInvoice And ENullInvoice.ENICancel) = ENullInvoice.ENICancel, "TRUE", "FALSE")

        ' The bottom margin grows by 50 units for each configured point above 40: 40 gives 1230
        ' and 46 gives 1530.
        CRP.MarginBottom = (GGlobal.GII.IConfig.BottomMargin - 40) * 50 + 1230


        ' Mail output needs a server name. The attachment path is G7Path, then the invoice-number
        ' message with spaces and colons removed, an underscore, the code and a .pdf extension.
        If Not String.IsNullOrEmpty(Company.MailServerName.Value) Then
            MailName = GGlobal.MMessage.FindMessage(8, 11)
            MailName = MailName.Replace(" ", String.Empty)
            MailName = MailName.Replace(":", String.Empty)

            CRP.SetMailParam(Company.MailServerName.Value, Company.MailServerPort, Me._EmailFrom, GBasicGBGlobal_definst.GB.G7Path & "\" & MailName & "_" & mvarCode.Value & ".pdf", Company.MailServerLogin.Value, Company.MailServerPwd.Value, Company.MailSSL.Value)


            ' The billing mail address is used instead of the main one whenever it is present.
            If String.IsNullOrEmpty(Precision.BMail.Value) Then
                CRP.MSMail_ToList = Precision.Mail.Value
            Else
                CRP.MSMail_ToList = Precision.BMail.Value
            End If

            If Not String.IsNullOrEmpty(Me._EmailFrom) Then
                CRP.MSMail_Message = Me._EmailBody
                CRP.MSMail_Subject = Me._EmailSubject
                CRP.MSMail_ccList = Me._EmailCC
                CRP.MSMail_bccList = Me._EmailCCi
            End If

        End If

        CRP.WindowTitle = GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(8, 11)) & "  " & Precision.Name.Value
        ' Action is set last, after every formula, connection and mail parameter above has been
        ' assigned.
        CRP.Action = 1

    End Sub

    ' This method round some invoice data (ex: amount...)
    ' These rounds, ensure the validate consistence
    Public Sub RoundAmount()

        ' Tax amounts are rounded to two decimals by formatting with "0.00", and Option Strict Off
        ' lets that string go back into a Double, so 12.3456 becomes 12.35. Every other amount
        ' goes through the main currency's FormatCurrWithPointDouble, so its decimals follow that
        ' currency. Validate calls this before saving.
        mvarTaxAmount.Value = VB6.Format(mvarTaxAmount.Value, "0.00")
        mvarTaxInformationAmount.Value = VB6.Format(mvarTaxInformationAmount.Value, "0.00")
        mvarInvoiceAmount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarInvoiceAmount.Value)
        mvarSaleAmount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarSaleAmount.Value)
        mvarAdjustmentAmount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarAdjustmentAmount.Value)
        mvarInvoiceAmountTotal.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarInvoiceAmountTotal.Value)
        mvarPaymentAmountTotal.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarPaymentAmountTotal.Value)
        mvarCreditAmount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarCreditAmount.Value)
        mvarCreditAmountRest.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarCreditAmountRest.Value)
        mvarPaymentAmountRest.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarPaymentAmountRest.Value)
        mvarContractDiscount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarContractDiscount.Value)
        mvarExtraDiscount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarExtraDiscount.Value)
        mvarPartialPayment.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarPartialPayment.Value)
        'Invoice
        mvarDetailAmount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarDetailAmount.Value)
        mvarSalePayDetailAmount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarSalePayDetailAmount.Value)
        mvarTermPayDetailAmount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarTermPayDetailAmount.Value)
        mvarInformationAmount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarInformationAmount.Value)
    End Sub

    Private Sub Class_Initialize_Renamed()

        ' Strings start empty, dates start null except CreationDate, amounts start at 0 and flags
        ' start False. Status is 0, the type is standard and the date mode is fixed.
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarComment.Value = ""
        mvarExternalRef.Value = ""
        ' Creation time is set at construction and replaced again by AddNew when the invoice is
        ' stored.
        mvarCreationDate.Value = DateAndTime.Now
        mvarStartDate.SetDateNull()
        mvarEndDate.SetDateNull()
        mvarInvoiceDate.SetDateNull()
        mvarValidationDate.SetDateNull()
        mvarPaymentDate.SetDateNull()
        mvarIrrecoverableDate.SetDateNull()
        mvarStatus = 0
        mvarCurrencyCode.Value = ""

        mvarInvoiceAmount.Value = 0
        mvarTaxAmount.Value = 0
        mvarSaleAmount.Value = 0
        mvarInvoiceAmountTotal.Value = 0
        mvarPaymentAmountTotal.Value = 0
        mvarCreditAmount.Value = 0
        mvarCreditAmountRest.Value = 0
        mvarPaymentAmountRest.Value = 0

        mvarContractDiscount.Value = 0
        mvarExtraDiscount.Value = 0
        mvarEDComment.Value = ""

        mvarPartialPayment.Value = 0
        mvarPPComment.Value = ""

        ' The default detail layout is the bitwise Or of seven column flags. The totals
        ' presentation starts with no flags set.
        mvarDetailPresentation = EIDetailPresentation.EIDPOperationDate Or _
            EIDetailPresentation.EIDPRef Or _
            EIDetailPresentation.EIDPLabel Or _
            EIDetailPresentation.EIDPQuantity Or _
            EIDetailPresentation.EIDPUnitPrice Or _
            EIDetailPresentation.EIDPTax Or _
            EIDetailPresentation.EIDPAmount

        mvarTotalsPresentation = 0
        mvarRollup = EIRollup.EIRNone

        mvarGroup_CompanyCode.Value = ""
        mvarGroup_Type.Value = ""
        mvarGroup_Code.Value = ""

        mvarContractcustomer_CompanyCode.Value = ""
        mvarContractcustomer_Code.Value = ""

        mvarEdit.Value = False
        mvarSaveSaleAmount.Value = False
        mvarIrrecoverable.Value = False

        mvarDetailAmount.Value = 0
        mvarSalePayDetailAmount.Value = 0
        mvarTermPayDetailAmount.Value = 0
        mvarInformationAmount.Value = 0
        mvarTaxInformationAmount.Value = 0

        mvarMoreInfo.Value = False

        mvarIType = EInvoiceType.EITStandard
        mvarAdjustmentAmount.Value = 0
        mvarPriceGroup.Value = False
        mvarAdjustment.Value = False
        mvarLimitVoucher.Value = False

        mvarIDateMode = EIDateMode.EIDMFixedDate

        mvarIsAlreadySent.Value = False

    End Sub
    Public Sub New()
        MyBase.New()
        ' Field initialisers have already created every wrapper object by the time this runs, so
        ' this call only assigns values.
        Call Class_Initialize_Renamed()
    End Sub

    Public Function AddAllInvoiceVouchers() As Boolean
        ' Fills InvoiceVouchers through MInvoice and returns its result.
        AddAllInvoiceVouchers = GGlobal.MInvoice.AddAllInvoiceVouchers(Me)
    End Function
    Public Function GetInvoiceVouchersString() As String
        ' Joins the vouchers in the form VBtoSQL renders, separated by commas with no spaces.
        ' Three vouchers give v1,v2,v3, each in that rendered form, and an empty collection gives
        ' an empty string.
        Dim VoucherString As String = ""
        Dim i As Integer
        For i = 1 To Me.InvoiceVouchers.Count
            If i > 1 Then
                VoucherString = VoucherString & ","
            End If
            VoucherString = VoucherString & Me.InvoiceVouchers.Item(i).VBtoSQL
        Next

        Return VoucherString
    End Function
    Public Function ChangeCode(ByRef NewCode As GBasic.GBString, ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean

        ' The code is changed only while the invoice is EISControl. For any other status nothing
        ' changes and the function still returns True.
        OK = True
        ' Cannot update an approved invoice
        If Me.Status = EInvoiceStatus.EISControl Then
            OK = GGlobal.MInvoice.ChangeInvoiceCode(Me, NewCode, GCommit)
        End If
        ChangeCode = OK
    End Function

    ''' <summary>
    ''' Donne la precision max de la quantite.
    ''' </summary>
    Private Function FindQuantityPrecision(ByRef ViewName As String, ByRef InvoiceCode As GBasic.GBString, ByRef P As Integer) As Boolean
        ' Finds the largest number of decimals among this invoice's quantities in the given view
        ' by SQL: it takes QTE minus GCFix(QTE), converts it to text, trims it and keeps the
        ' maximum length. A length of 1 means a bare "0", so P is 0. Otherwise the two leading
        ' characters are dropped: "0.25" has length 4 and gives P = 2. P stays 0 when the query
        ' fails or returns NULL.
        Dim OK As Boolean
        Dim Rs As GBasic.GMDBResultSet = Nothing
        Dim Qe As String
        P = 0
        OK = True

        ' The SQLConverter helpers adapt the expression to the database type held by MDB, so the
        ' same query text works for each supported base.
        Qe = "QTE-" & GBasicGBGlobal_definst.GB.SQLConverter.GCFix(GGlobal.MDB.BaseType, "QTE")
        Qe = "SELECT Max(Len(LTrim(RTrim(" & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GGlobal.MDB.BaseType, Qe) & ")))) as mx"
        Qe = Qe & " FROM " & ViewName
        Qe = Qe & " WHERE Invoice_code" & InvoiceCode.VBtoSQLEgal
        OK = GGlobal.MDB.ExecuteQueryWithResultNoNbr(Qe, Rs)
        If OK Then
            If Not IsDBNull(Rs.rdoColumns("mx").Value) Then
                P = CInt(Rs.rdoColumns("mx").Value)
                P = CInt(IIf(P = 1, 0, P - 2))
            End If
        End If

        FindQuantityPrecision = OK

    End Function
End Class
