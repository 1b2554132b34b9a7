' GParamTicket holds the settings of one ticket inside one price group, such as price group,
' ticket, tax, calendar, support, refund, reload, pay-later and printing-format references, along
' with flags and enum modes. Every property reads or writes its backing field directly, with no
' checks. AddNew and Update run Mandatory first and call MTicket only when it passes. Delete skips
' field checks. The link, copy, find and delete-all methods add no validation of their own except
' LinkTicket and UpdateLinkTicket, and pass this object, or keys built from its price group and
' ticket fields, to MTicket or MMoreInfo. Those key fields must therefore be filled before any of
' these calls.
Imports GBasic.GDeclaration
Public Class GParamTicket

    ''' <summary>
    ''' Domain passed with every error code that Mandatory raises, so that the codes below are read
    ''' within this class's domain and not as another domain's numbering.
    ''' </summary>
    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGParamTicket

    ''' <summary>
    ''' Error codes raised by Mandatory. They have no explicit values, so they number 0 to 3 in
    ''' declaration order, and reordering them changes the codes reported. Their order differs from
    ''' the order of the checks in Mandatory, which tests price mode before ticket code.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryPriceGroupCode
        EMandatoryTicketCode
        EMandatoryPriceMode
    End Enum

    ''' <summary>
    ''' The constructor sets this to 1. Nothing in this class reads it.
    ''' </summary>
    Private mvarStatus As Byte 'status du GParamTicket

    ''' <summary>
    ''' The first field Mandatory checks. An empty Value stops AddNew and Update before anything
    ''' else is tested.
    ''' </summary>
    Private mvarCompanyCode As New GBasic.GBString
    ''' <summary>
    ''' Together with mvarPriceGroup_Code, this is the price group key. Mandatory requires both to
    ''' be non-empty, and the FindTicket and Find link calls pass both.
    ''' </summary>
    Private mvarPriceGroup_CompanyCode As New GBasic.GBString
    Private mvarPriceGroup_Code As New GBasic.GBString
    ''' <summary>
    ''' Ticket key fields. Company, code and minimum unit together identify this ticket for
    ''' MTicket.FindTicket and for the GTicketCodeUsage built in FindLinkMoreInfo and
    ''' FindLinkTicket.
    ''' </summary>
    Private mvarTicket_CompanyCode As New GBasic.GBString
    Private mvarTicket_Code As New GBasic.GBString
    ''' <summary>
    ''' A plain Short, not a GBasic wrapper, so it starts at 0 and is never assigned in
    ''' Class_Initialize_Renamed.
    ''' </summary>
    Private mvarTicket_MinUnit As Short
    Private mvarValidityDateType As GDeclaration.EValidityDateMode
    ''' <summary>
    ''' Class_Initialize_Renamed gives this no value, so it keeps whatever state a new GBDouble has.
    ''' </summary>
    Private mvarDuration As New GBasic.GBDouble
    Private mvarDurationUnit As GDeclaration.ERefUnit

    Private mvarWithoutUsage As New GBasic.GBBoolean

    Private mvarValidityDate As New GBasic.GBDate
    Private mvarEndSeason As New GBasic.GBBoolean
    Private mvarPrintable As New GBasic.GBBoolean
    Private mvarOnePrinting As New GBasic.GBBoolean
    Private mvarDuplicate As New GBasic.GBBoolean
    ''' <summary>
    ''' The constructor sets automatic price, and Mandatory rejects ETPMNone.
    ''' </summary>
    Private mvarPriceMode As GDeclaration.ETicketPriceMode

    Private mvarTax_CompanyCode As New GBasic.GBString
    Private mvarTaxCode As New GBasic.GBString
    Private mvarDefaultPrice As New GBasic.GBBoolean
    Private mvarProrataPrice As New GBasic.GBBoolean
    Private mvarDiscount As New GBasic.GBBoolean
    Private mvarValid As New GBasic.GBBoolean
    Private mvarVariableSupport As New GBasic.GBBoolean
    Private mvarCalendar_CompanyCode As New GBasic.GBString
    ''' <summary>
    ''' Stored as a GBEnum whose Value the constructor sets to 0, not as a typed enum like the other
    ''' mode fields.
    ''' </summary>
    Private mvarCalendar_Type As New GBasic.GBEnum
    Private mvarCalendar_Code As New GBasic.GBString
    ''' <summary>
    ''' Held as Integer although the SaleValidityRule property exposes ESaleValidityRule. The getter
    ''' and setter convert between the two, and the constructor stores 0.
    ''' </summary>
    Private mvarSaleValidityRule As Integer
    Private mvarSupport_CompanyCode As New GBasic.GBString
    Private mvarSupport_Code As New GBasic.GBString

    ''' <summary>
    ''' Refund ticket reference. None of these three fields is assigned in Class_Initialize_Renamed.
    ''' </summary>
    Private mvarRefundTicket_CompanyCode As New GBasic.GBString
    Private mvarRefundTicket_Code As New GBasic.GBString
    Private mvarRefundTicket_MinUnit As New GBasic.GBInteger

    ''' <summary>
    ''' The C-prefixed fields mirror Duplicate, Support_* and VariableSupport as a separate set. The
    ''' constructor gives them false, empty, and ERTTicket for the retraining type.
    ''' </summary>
    Private mvarCRetraining As New GBasic.GBBoolean
    Private mvarCDuplicate As New GBasic.GBBoolean
    Private mvarCSupport_CompanyCode As New GBasic.GBString
    Private mvarCSupport_Code As New GBasic.GBString
    Private mvarCVariableSupport As New GBasic.GBBoolean

    Private mvarCRetrainingType As GDeclaration.ERetrainingType

    Private mvarReloadGroupTicket_CompanyCode As New GBasic.GBString
    Private mvarReloadGroupTicket_Code As New GBasic.GBString

    ''' <summary>
    ''' The constructor starts these at ETPTNone and 0 units.
    ''' </summary>
    Private mvarPermissionType As GDeclaration.ETicketPermissionType
    Private mvarPermissionNumberOfUnits As New GBasic.GBLong

    ''' <summary>
    ''' Each pay-later contract reference pairs a code and company with a type. The constructor
    ''' empties both pairs and sets both types to ETPCTNone.
    ''' </summary>
    Private mvarPaylaterContractOver_CompanyCode As New GBasic.GBString
    Private mvarPaylaterContractOver_Code As New GBasic.GBString
    Private mvarPaylaterContractOver_Type As GDeclaration.ETicketPaylaterContractType

    Private mvarPaylaterContractRefund_CompanyCode As New GBasic.GBString
    Private mvarPaylaterContractRefund_Code As New GBasic.GBString
    Private mvarPaylaterContractRefund_Type As GDeclaration.ETicketPaylaterContractType

    ''' <summary>
    ''' Not assigned in Class_Initialize_Renamed, like ExternalRef and the EndValidityReference
    ''' pair.
    ''' </summary>
    Private mvarDuplicatePrintingFormat_Code As New GBasic.GBString
    Private mvarDuplicatePrintingFormat_CompanyCode As New GBasic.GBString

    Private mvarDepositAllowed As New GBasic.GBBoolean

    Private mvarB2CRequired As New GBasic.GBBoolean

    ''' <summary>
    ''' FindByExternalRef searches on a value of this kind, passed as a plain string together with a
    ''' price group code.
    ''' </summary>
    Private mvarExternalRef As New GBasic.GBString

    Private mvarLinkedCancelable As New GBasic.GBBoolean
    Private mvarTomorrowSaleAllowed As New GBasic.GBBoolean
    Private mvarDepositRequired As New GBasic.GBBoolean
    ''' <summary>
    ''' Neither half of this reference is given a value by the constructor.
    ''' </summary>
    Private mvarEndValidityReference_Code As New GBasic.GBString
    Private mvarEndValidityReference_CompanyCode As New GBasic.GBString


    Public Property EndValidityReference_Code() As GBasic.GBString
        Get
            EndValidityReference_Code = mvarEndValidityReference_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarEndValidityReference_Code = Value
        End Set
    End Property
    Public Property EndValidityReference_CompanyCode() As GBasic.GBString
        Get
            EndValidityReference_CompanyCode = mvarEndValidityReference_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarEndValidityReference_CompanyCode = Value
        End Set
    End Property
    Public Property DepositRequired() As GBasic.GBBoolean
        Get
            DepositRequired = mvarDepositRequired
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDepositRequired = Value
        End Set
    End Property
    Public Property LinkedCancelable() As GBasic.GBBoolean
        Get
            LinkedCancelable = mvarLinkedCancelable
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarLinkedCancelable = Value
        End Set
    End Property
    Public Property TomorrowSaleAllowed() As GBasic.GBBoolean
        Get
            TomorrowSaleAllowed = mvarTomorrowSaleAllowed
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarTomorrowSaleAllowed = Value
        End Set
    End Property

    Public Property B2CRequired() As GBasic.GBBoolean
        Get
            B2CRequired = mvarB2CRequired
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarB2CRequired = Value
        End Set
    End Property

    Public Property DepositAllowed() As GBasic.GBBoolean
        Get
            DepositAllowed = mvarDepositAllowed
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDepositAllowed = Value
        End Set
    End Property

    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter turns the stored Integer back into ESaleValidityRule, and the setter stores the
    ''' enum's numeric value. The constructor's 0 therefore reads back as the enum member whose
    ''' value is 0.
    ''' </summary>
    Public Property SaleValidityRule() As GDeclaration.ESaleValidityRule
        Get
            SaleValidityRule = mvarSaleValidityRule
        End Get
        Set(ByVal Value As GDeclaration.ESaleValidityRule)
            mvarSaleValidityRule = Value
        End Set
    End Property
    ''' <summary>
    ''' A Byte. The constructor sets it to 1, and no method in this class changes or tests it.
    ''' </summary>
    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property
    ''' <summary>
    ''' Mandatory requires this to be non-empty before AddNew or Update may reach MTicket.
    ''' </summary>
    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Both price group properties are part of every key this class builds or passes to
    ''' MTicket.FindTicket.
    ''' </summary>
    Public Property PriceGroup_CompanyCode() As GBasic.GBString
        Get
            PriceGroup_CompanyCode = mvarPriceGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_CompanyCode = Value
        End Set
    End Property
    Public Property PriceGroup_Code() As GBasic.GBString
        Get
            PriceGroup_Code = mvarPriceGroup_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_Code = Value
        End Set
    End Property
    ''' <summary>
    ''' The company part of the ticket key. The existence check in LinkTicket and UpdateLinkTicket,
    ''' and the GTicketCodeUsage in the Find link methods, all use this rather than CompanyCode.
    ''' </summary>
    Public Property Ticket_CompanyCode() As GBasic.GBString
        Get
            Ticket_CompanyCode = mvarTicket_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTicket_CompanyCode = Value
        End Set
    End Property
    Public Property Ticket_Code() As GBasic.GBString
        Get
            Ticket_Code = mvarTicket_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTicket_Code = Value
        End Set
    End Property
    ''' <summary>
    ''' Third part of the ticket key, after company and code, in the GTicketCodeUsage built by
    ''' FindLinkMoreInfo and FindLinkTicket.
    ''' </summary>
    Public Property Ticket_MinUnit() As Short
        Get
            Ticket_MinUnit = mvarTicket_MinUnit
        End Get
        Set(ByVal Value As Short)
            mvarTicket_MinUnit = Value
        End Set
    End Property
    Public Property ValidityDateType() As EValidityDateMode
        Get
            ValidityDateType = mvarValidityDateType
        End Get
        Set(ByVal Value As EValidityDateMode)
            mvarValidityDateType = Value
        End Set
    End Property

    Public Property Duration() As GBasic.GBDouble
        Get
            Duration = mvarDuration
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarDuration = Value
        End Set
    End Property
    Public Property DurationUnit() As ERefUnit
        Get
            DurationUnit = mvarDurationUnit
        End Get
        Set(ByVal Value As ERefUnit)
            mvarDurationUnit = Value
        End Set
    End Property

    Public Property WithoutUsage() As GBasic.GBBoolean
        Get
            WithoutUsage = mvarWithoutUsage
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarWithoutUsage = Value
        End Set
    End Property

    ''' <summary>
    ''' The constructor leaves this date null through SetDateNull rather than giving it a date.
    ''' </summary>
    Public Property ValidityDate() As GBasic.GBDate
        Get
            ValidityDate = mvarValidityDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarValidityDate = Value
        End Set
    End Property
    Public Property EndSeason() As GBasic.GBBoolean
        Get
            EndSeason = mvarEndSeason
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarEndSeason = Value
        End Set
    End Property
    Public Property Printable() As GBasic.GBBoolean
        Get
            Printable = mvarPrintable
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarPrintable = Value
        End Set
    End Property
    Public Property OnePrinting() As GBasic.GBBoolean
        Get
            OnePrinting = mvarOnePrinting
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarOnePrinting = Value
        End Set
    End Property
    Public Property Duplicate() As GBasic.GBBoolean
        Get
            Duplicate = mvarDuplicate
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDuplicate = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting this to ETPMNone makes Mandatory fail with EMandatoryPriceMode, as long as company
    ''' and price group are already filled.
    ''' </summary>
    Public Property PriceMode() As ETicketPriceMode
        Get
            PriceMode = mvarPriceMode
        End Get
        Set(ByVal Value As ETicketPriceMode)
            mvarPriceMode = Value
        End Set
    End Property

    Public Property Tax_CompanyCode() As GBasic.GBString
        Get
            Tax_CompanyCode = mvarTax_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTax_CompanyCode = Value
        End Set
    End Property
    Public Property TaxCode() As GBasic.GBString
        Get
            TaxCode = mvarTaxCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTaxCode = Value
        End Set
    End Property
    Public Property DefaultPrice() As GBasic.GBBoolean
        Get
            DefaultPrice = mvarDefaultPrice
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDefaultPrice = Value
        End Set
    End Property
    Public Property ProrataPrice() As GBasic.GBBoolean
        Get
            ProrataPrice = mvarProrataPrice
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarProrataPrice = Value
        End Set
    End Property
    Public Property Discount() As GBasic.GBBoolean
        Get
            Discount = mvarDiscount
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDiscount = Value
        End Set
    End Property
    Public Property Valid() As GBasic.GBBoolean
        Get
            Valid = mvarValid
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarValid = Value
        End Set
    End Property
    Public Property VariableSupport() As GBasic.GBBoolean
        Get
            VariableSupport = mvarVariableSupport
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarVariableSupport = Value
        End Set
    End Property
    Public Property Calendar_CompanyCode() As GBasic.GBString
        Get
            Calendar_CompanyCode = mvarCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_CompanyCode = Value
        End Set
    End Property
    ''' <summary>
    ''' A GBasic.GBEnum rather than a typed enum, so any numeric value is accepted. The constructor
    ''' sets 0.
    ''' </summary>
    Public Property Calendar_Type() As GBasic.GBEnum
        Get
            Calendar_Type = mvarCalendar_Type
        End Get
        Set(ByVal Value As GBasic.GBEnum)
            mvarCalendar_Type = Value
        End Set
    End Property
    Public Property Calendar_Code() As GBasic.GBString
        Get
            Calendar_Code = mvarCalendar_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_Code = Value
        End Set
    End Property
    Public Property Support_CompanyCode() As GBasic.GBString
        Get
            Support_CompanyCode = mvarSupport_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarSupport_CompanyCode = Value
        End Set
    End Property

    Public Property Support_Code() As GBasic.GBString
        Get
            Support_Code = mvarSupport_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarSupport_Code = Value
        End Set
    End Property
    Public Property CRetraining() As GBasic.GBBoolean
        Get
            CRetraining = mvarCRetraining
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCRetraining = Value
        End Set
    End Property
    Public Property CDuplicate() As GBasic.GBBoolean
        Get
            CDuplicate = mvarCDuplicate
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCDuplicate = Value
        End Set
    End Property
    Public Property CSupport_CompanyCode() As GBasic.GBString
        Get
            CSupport_CompanyCode = mvarCSupport_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCSupport_CompanyCode = Value
        End Set
    End Property

    Public Property CSupport_Code() As GBasic.GBString
        Get
            CSupport_Code = mvarCSupport_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCSupport_Code = Value
        End Set
    End Property

    Public Property CVariableSupport() As GBasic.GBBoolean
        Get
            CVariableSupport = mvarCVariableSupport
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCVariableSupport = Value
        End Set
    End Property

    ''' <summary>
    ''' The constructor sets ERTTicket.
    ''' </summary>
    Public Property CRetrainingType() As ERetrainingType
        Get
            CRetrainingType = mvarCRetrainingType
        End Get
        Set(ByVal Value As ERetrainingType)
            mvarCRetrainingType = Value
        End Set
    End Property

    Public Property RefundTicket_CompanyCode() As GBasic.GBString
        Get
            RefundTicket_CompanyCode = mvarRefundTicket_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarRefundTicket_CompanyCode = Value
        End Set
    End Property
    Public Property RefundTicket_Code() As GBasic.GBString
        Get
            RefundTicket_Code = mvarRefundTicket_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarRefundTicket_Code = Value
        End Set
    End Property
    ''' <summary>
    ''' A GBInteger wrapper, unlike Ticket_MinUnit, which is a plain Short.
    ''' </summary>
    Public Property RefundTicket_MinUnit() As GBasic.GBInteger
        Get
            RefundTicket_MinUnit = mvarRefundTicket_MinUnit
        End Get
        Set(ByVal Value As GBasic.GBInteger)
            mvarRefundTicket_MinUnit = Value
        End Set
    End Property

    Public Property ReloadGroupTicket_CompanyCode() As GBasic.GBString
        Get
            ReloadGroupTicket_CompanyCode = mvarReloadGroupTicket_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarReloadGroupTicket_CompanyCode = Value
        End Set
    End Property
    Public Property ReloadGroupTicket_Code() As GBasic.GBString
        Get
            ReloadGroupTicket_Code = mvarReloadGroupTicket_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarReloadGroupTicket_Code = Value
        End Set
    End Property

    Public Property PermissionType() As ETicketPermissionType
        Get
            PermissionType = mvarPermissionType
        End Get
        Set(ByVal Value As ETicketPermissionType)
            mvarPermissionType = Value
        End Set
    End Property
    Public Property PermissionNumberOfUnits() As GBasic.GBLong
        Get
            PermissionNumberOfUnits = mvarPermissionNumberOfUnits
        End Get
        Set(ByVal Value As GBasic.GBLong)
            mvarPermissionNumberOfUnits = Value
        End Set
    End Property

    Public Property PaylaterContractOver_Code() As GBasic.GBString
        Get
            PaylaterContractOver_Code = mvarPaylaterContractOver_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractOver_Code = Value
        End Set
    End Property
    Public Property PaylaterContractOver_CompanyCode() As GBasic.GBString
        Get
            PaylaterContractOver_CompanyCode = mvarPaylaterContractOver_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractOver_CompanyCode = Value
        End Set
    End Property
    Public Property PaylaterContractOver_Type() As ETicketPaylaterContractType
        Get
            PaylaterContractOver_Type = mvarPaylaterContractOver_Type
        End Get
        Set(ByVal Value As ETicketPaylaterContractType)
            mvarPaylaterContractOver_Type = Value
        End Set
    End Property
    Public Property PaylaterContractRefund_Code() As GBasic.GBString
        Get
            PaylaterContractRefund_Code = mvarPaylaterContractRefund_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractRefund_Code = Value
        End Set
    End Property
    Public Property PaylaterContractRefund_CompanyCode() As GBasic.GBString
        Get
            PaylaterContractRefund_CompanyCode = mvarPaylaterContractRefund_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractRefund_CompanyCode = Value
        End Set
    End Property
    Public Property PaylaterContractRefund_Type() As ETicketPaylaterContractType
        Get
            PaylaterContractRefund_Type = mvarPaylaterContractRefund_Type
        End Get
        Set(ByVal Value As ETicketPaylaterContractType)
            mvarPaylaterContractRefund_Type = Value
        End Set
    End Property
    Public Property DuplicatePrintingFormat_Code() As GBasic.GBString
        Get
            DuplicatePrintingFormat_Code = mvarDuplicatePrintingFormat_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarDuplicatePrintingFormat_Code = Value
        End Set
    End Property
    Public Property DuplicatePrintingFormat_CompanyCode() As GBasic.GBString
        Get
            DuplicatePrintingFormat_CompanyCode = mvarDuplicatePrintingFormat_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarDuplicatePrintingFormat_CompanyCode = Value
        End Set
    End Property

    'Declaration de fonction-----------------------------------------------------
    '-----------------------------------------------------------
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        ' Returns False without touching MTicket when Mandatory fails, after Mandatory has
        ' recorded the error through GGlobal.GDI.Error.Init. GCommit reaches MTicket unchanged.
        Dim bResult As Boolean

        bResult = ValidateAddNew()
        If bResult Then
            bResult = MTicket.AddNewParamTicket(Me, GCommit)
        End If
        AddNew = bResult
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        ' ValidateDelete always returns True, so Delete always calls MTicket.DeleteParamTicket,
        ' and its result is what the caller receives.
        Dim bResult As Boolean

        bResult = ValidateDelete()
        If bResult Then
            bResult = MTicket.DeleteParamTicket(Me, GCommit)
        End If
        Delete = bResult
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        ' Uses the same Mandatory checks as AddNew. An object that fails them is never passed to
        ' MTicket.UpdateParamTicket.
        Dim bResult As Boolean

        bResult = ValidateUpdate()
        If bResult Then
            bResult = MTicket.UpdateParamTicket(Me, GCommit)
        End If
        Update = bResult
    End Function

    ''' <summary>
    ''' Shared and independent of any instance. It takes plain strings, and the collection is
    ''' whatever MTicket.FindParamTicketByExternalRef returns.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As String, ByVal priceGroupCode As String) As GBasic.GGenericCollection(Of GParamTicket)
        FindByExternalRef = MTicket.FindParamTicketByExternalRef(ExternalRef, priceGroupCode)
    End Function

    ''' <summary>
    ''' This object goes first and CopyParamTicket second, so the argument order decides the copy
    ''' direction inside MTicket. No validation runs here.
    ''' </summary>
    Public Function CopyLinkTickets(ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean
        CopyLinkTickets = MTicket.CopyLinkTickets(Me, CopyParamTicket, GCommit)
    End Function

    ''' <summary>
    ''' Forwards this object to MTicket with no local checks. The Boolean result is MTicket's.
    ''' </summary>
    Public Function DeleteAllMoreInfos(ByVal GCommit As Boolean) As Boolean

        DeleteAllMoreInfos = MTicket.DeleteAllMoreInfos(Me, GCommit)
    End Function

    ''' <summary>
    ''' Forwards with no local checks, unlike LinkTicket, which first confirms this ticket exists.
    ''' </summary>
    Public Function DeleteAllLinkTickets(ByVal GCommit As Boolean) As Boolean

        DeleteAllLinkTickets = MTicket.DeleteAllLinkTickets(Me, GCommit)
    End Function

    ''' <summary>
    ''' Same argument order as CopyLinkTickets: this object first, CopyParamTicket second.
    ''' </summary>
    Public Function CopyMoreInfos(ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean
        CopyMoreInfos = MTicket.CopyMoreInfos(Me, CopyParamTicket, GCommit)
    End Function

    ''' <summary>
    ''' ticketKey names the ticket to be linked, while the existence check below concerns this
    ''' object's own ticket. All link attributes and GCommit are passed through unchanged.
    ''' </summary>
    Public Function LinkTicket(ByVal ticketKey As GBasic.GTicketCodeUsage, ByVal LinkTicketType As ELinkTicketType, ByVal OnePrinting As GBasic.GBBoolean, ByVal FreeLink As GBasic.GBBoolean, ByVal QuantityDeducted As GBasic.GBBoolean, ByVal Quantity As Short, ByVal MoreInfoLink As GBasic.GBBoolean, ByVal SupportUsed As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean
        Dim UTicket As New GTicket
        Dim bResult As Boolean

        ' The existence check keys on the price group, Ticket_CompanyCode as the ticket's company,
        ' Ticket_Code and Ticket_MinUnit. The ticket it finds in UTicket is not used afterwards;
        ' only the success flag decides whether the link is written. When no ticket matches, the
        ' method returns False without calling MTicket.LinkTicket.
        bResult = MTicket.FindTicket(mvarPriceGroup_CompanyCode, mvarPriceGroup_Code, mvarTicket_CompanyCode, mvarTicket_Code, mvarTicket_MinUnit, UTicket)
        If bResult Then
            bResult = MTicket.LinkTicket(Me, ticketKey, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed, GCommit)
        End If
        LinkTicket = bResult
    End Function

    ''' <summary>
    ''' Takes the linked ticket as a GTicket object rather than a GTicketCodeUsage key. Apart from
    ''' that it mirrors LinkTicket's flow.
    ''' </summary>
    Public Function UpdateLinkTicket(ByVal LTicket As GTicket, ByVal LinkTicketType As ELinkTicketType, ByVal OnePrinting As GBasic.GBBoolean, ByVal FreeLink As GBasic.GBBoolean, ByVal QuantityDeducted As GBasic.GBBoolean, ByVal Quantity As Short, ByVal MoreInfoLink As GBasic.GBBoolean, ByVal SupportUsed As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean
        Dim UTicket As New GTicket
        Dim bResult As Boolean

        ' The same existence check as LinkTicket, keyed on Ticket_CompanyCode. It must succeed
        ' before MTicket.UpdateLinkTicket runs.
        bResult = MTicket.FindTicket(mvarPriceGroup_CompanyCode, mvarPriceGroup_Code, mvarTicket_CompanyCode, mvarTicket_Code, mvarTicket_MinUnit, UTicket)
        If bResult Then
            bResult = MTicket.UpdateLinkTicket(Me, LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed, GCommit)
        End If
        UpdateLinkTicket = bResult
    End Function

    ''' <summary>
    ''' No existence check runs before removal, unlike LinkTicket. The result comes straight from
    ''' MTicket.UnLinkTicket.
    ''' </summary>
    Public Function UnLinkTicket(ByVal ticketKey As GBasic.GTicketCodeUsage, ByVal GCommit As Boolean) As Boolean

        UnLinkTicket = MTicket.UnLinkTicket(Me, ticketKey, GCommit)
    End Function

    ''' <summary>
    ''' No local validation. The dates, Use, Order and ApplyForAll values go to MTicket.LinkMoreInfo
    ''' unchanged.
    ''' </summary>
    Public Function LinkMoreInfo(ByVal MoreInfoKey As GBasic.GCodeAndCompany, ByVal Store As GBasic.GBBoolean, ByVal Obligatory As GBasic.GBBoolean, ByVal StartDate As GBasic.GBDate, ByVal EndDate As GBasic.GBDate, ByVal Use As Short, ByVal Order As Short, ByVal ApplyForAll As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean

        LinkMoreInfo = MTicket.LinkMoreInfo(Me, MoreInfoKey, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll, GCommit)
    End Function

    ''' <summary>
    ''' Takes the linked item as a GMoreInfo object rather than the GCodeAndCompany key used by
    ''' LinkMoreInfo and UnLinkMoreInfo.
    ''' </summary>
    Public Function UpdateLinkMoreInfo(ByVal MoreInfo As GMoreInfo, ByVal Store As GBasic.GBBoolean, ByVal Obligatory As GBasic.GBBoolean, ByVal StartDate As GBasic.GBDate, ByVal EndDate As GBasic.GBDate, ByVal Use As Short, ByVal Order As Short, ByVal ApplyForAll As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean

        UpdateLinkMoreInfo = MTicket.UpdateLinkMoreInfo(Me, MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll, GCommit)
    End Function
    ''' <summary>
    ''' Every ByRef argument after MoreInfoKey is an output slot, filled by
    ''' MMoreInfo.FindTicketLinkMoreInfo. The Boolean result is returned as is.
    ''' </summary>
    Public Function FindLinkMoreInfo(ByVal MoreInfoKey As GBasic.GCodeAndCompany, ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        ' The ticket key here is built from Ticket_CompanyCode, as in LinkTicket's existence
        ' check. GTicketCodeUsage takes company, code and minimum unit, in that
        ' order.
        Dim ticketCodeUsage As New GBasic.GTicketCodeUsage(Me.Ticket_CompanyCode.Value, Me.Ticket_Code.Value, Me.Ticket_MinUnit)
        ' GCodeAndCompany takes code first and company second, the reverse of GTicketCodeUsage.
        ' For example, a price group with code "PG" and company "C1" is built as ("PG", "C1").
        Dim codeandcompany As New GBasic.GCodeAndCompany(Me.PriceGroup_Code.Value, Me.PriceGroup_CompanyCode.Value)
        Return MMoreInfo.FindTicketLinkMoreInfo(codeandcompany, ticketCodeUsage, MoreInfoKey, MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
    End Function

    Public Function FindLinkTicket(ByVal LinkKey As GBasic.GTicketCodeUsage, ByRef LinkTicketType As ELinkTicketType, ByRef OnePrinting As GBasic.GBBoolean, ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean
        ' Builds this ticket's key exactly as FindLinkMoreInfo does. LinkKey identifies the linked
        ' ticket, and the ByRef arguments receive that link's attributes.
        Dim ticketCodeUsage As New GBasic.GTicketCodeUsage(Me.Ticket_CompanyCode.Value, Me.Ticket_Code.Value, Me.Ticket_MinUnit)
        Dim codeandcompany As New GBasic.GCodeAndCompany(Me.PriceGroup_Code.Value, Me.PriceGroup_CompanyCode.Value)
        Return MTicket.FindLinkTicket(codeandcompany, ticketCodeUsage, LinkKey, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
    End Function


    Public Function UnLinkMoreInfo(ByVal MoreInfoKey As GBasic.GCodeAndCompany, ByVal GCommit As Boolean) As Boolean
        ' Forwards with no local checks. Only the link named by MoreInfoKey is passed.
        UnLinkMoreInfo = MTicket.UnLinkMoreInfo(Me, MoreInfoKey, GCommit)
    End Function

    ''' <summary>
    ''' PFType limits the deletion to one printing-format type.
    ''' </summary>
    Public Function DeleteAllPrintingFormats(ByVal PFType As EPFType, ByVal GCommit As Boolean) As Boolean

        DeleteAllPrintingFormats = MTicket.DeleteAllPrintingFormats(Me, PFType, GCommit)
    End Function

    ''' <summary>
    ''' The copy direction follows the same argument order as the other Copy methods.
    ''' </summary>
    Public Function CopyPrintingFormats(ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean
        CopyPrintingFormats = MTicket.CopyPrintingFormats(Me, CopyParamTicket, GCommit)
    End Function
    ''' <summary>
    ''' The format is named by a separate company and code pair. The call adds no checks before
    ''' MTicket.
    ''' </summary>
    Public Function LinkPrintingFormat(ByVal PFType As EPFType, ByVal PFCompanyCode As GBasic.GBString, ByVal PFCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Return MTicket.LinkPrintingFormat(Me, PFType, PFCompanyCode, PFCode, GCommit)
    End Function

    ''' <summary>
    ''' Returns only whether the link exists. None of the arguments are ByRef.
    ''' </summary>
    Public Function FindLinkPrintingFormat(ByVal PFType As EPFType, ByVal PFCompanyCode As GBasic.GBString, ByVal PFCode As GBasic.GBString) As Boolean
        Return MTicket.FindLinkPrintingFormat(Me, PFType, PFCompanyCode, PFCode)
    End Function

    ''' <summary>
    ''' SupportType limits the removal to one kind of support.
    ''' </summary>
    Public Function DeleteAllSupports(ByVal SupportType As ETicketSupportType, ByVal GCommit As Boolean) As Boolean
        Return MTicket.DeleteAllSupports(Me, SupportType, GCommit)
    End Function

    ''' <summary>
    ''' This object goes first and CopyParamTicket second, as in the other Copy methods.
    ''' </summary>
    Public Function CopySupports(ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean
        CopySupports = MTicket.CopySupports(Me, CopyParamTicket, GCommit)
    End Function

    ''' <summary>
    ''' The support is named by a company and code pair, forwarded unchanged.
    ''' </summary>
    Public Function LinkSupport(ByVal SupportType As ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Return MTicket.LinkSupport(Me, SupportType, SupportCompanyCode, SupportCode, GCommit)
    End Function

    ''' <summary>
    ''' Supports is ByRef and receives the list that MTicket.FindAllSupports produces.
    ''' </summary>
    Public Function FindAllSupports(ByVal SupportType As ETicketSupportType, ByRef Supports As List(Of GSupport)) As Boolean
        Return MTicket.FindAllSupports(Me, SupportType, Supports)
    End Function

    ''' <summary>
    ''' Returns only the found flag. None of the arguments are filled.
    ''' </summary>
    Public Function FindLinkSupport(ByVal SupportType As ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString) As Boolean
        FindLinkSupport = MTicket.FindLinkSupport(Me, SupportType, SupportCompanyCode, SupportCode)
    End Function

    ''' <summary>
    ''' AddNew and Update share the same rule, Mandatory.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function

    ''' <summary>
    ''' Deletion needs no field checks, so this always answers True.
    ''' </summary>
    Private Function ValidateDelete() As Boolean

        ValidateDelete = True
    End Function

    Private Function ValidateUpdate() As Boolean

        ValidateUpdate = Mandatory()
    End Function

    ''' <summary>
    ''' Checks company, then both halves of the price group, then price mode, then both halves of
    ''' the ticket key. Each later test is guarded by bResult, so only the first failure is
    ''' reported. For example, empty CompanyCode and PriceMode ETPMNone together raise only
    ''' EMandatoryCompanyCode.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim bResult As Boolean

        bResult = True
        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCompanyCode, EErrorLevel.ELError, "GTicket", "Mandatory", "", "", 0, "")
            bResult = False
        End If

        ' With And, the right-hand comparisons are still evaluated when bResult is False, but they
        ' have no side effects. Either an empty code or an empty company fails this check.
        If bResult And (mvarPriceGroup_Code.Value = "" Or mvarPriceGroup_CompanyCode.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryPriceGroupCode, EErrorLevel.ELError, "GTicket", "Mandatory", "", "", 0, "")
            bResult = False
        End If

        ' A fresh object passes here because the constructor sets ETPMAutomaticPrice. Only an
        ' explicit ETPMNone fails.
        If bResult And mvarPriceMode = ETicketPriceMode.ETPMNone Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryPriceMode, EErrorLevel.ELError, "GTicket", "Mandatory", "", "", 0, "")
            bResult = False
        End If

        ' Checks Ticket_CompanyCode, not CompanyCode. Both halves of the ticket key must be
        ' non-empty.
        If bResult And (mvarTicket_Code.Value = "" Or mvarTicket_CompanyCode.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryTicketCode, EErrorLevel.ELError, "GTicket", "Mandatory", "", "", 0, "")
            bResult = False
        End If

        Mandatory = bResult
    End Function

    ''' <summary>
    ''' All defaults are set in Class_Initialize_Renamed, so every new object starts in the same
    ''' state before its properties are set.
    ''' </summary>
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Assigns Value on the wrapper objects created by the field declarations rather than replacing
    ''' them. Fields not named here keep their declared initial state.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarPriceGroup_CompanyCode.Value = ""
        mvarPriceGroup_Code.Value = ""
        mvarTicket_CompanyCode.Value = ""
        mvarTicket_Code.Value = ""
        mvarValidityDateType = EValidityDateMode.EVDMNone
        mvarDurationUnit = ERefUnit.ERUNone
        mvarWithoutUsage.Value = False

        mvarEndSeason.Value = False
        mvarPriceMode = ETicketPriceMode.ETPMAutomaticPrice
        mvarTax_CompanyCode.Value = ""
        mvarTaxCode.Value = ""

        ' Status starts at 1, not 0.
        mvarStatus = 1
        mvarCalendar_CompanyCode.Value = ""
        mvarCalendar_Code.Value = ""
        mvarSupport_CompanyCode.Value = ""
        mvarSupport_Code.Value = ""
        ' Printing defaults: printable and printed once, with duplicates off.
        mvarPrintable.Value = True
        mvarOnePrinting.Value = True
        mvarDuplicate.Value = False
        ' DefaultPrice, ProrataPrice and Valid start True, while Discount starts False.
        mvarDefaultPrice.Value = True
        mvarProrataPrice.Value = True
        mvarDiscount.Value = False
        mvarValid.Value = True
        mvarVariableSupport.Value = False
        mvarCalendar_Type.Value = 0
        ' The validity date starts null rather than being given any date.
        mvarValidityDate.SetDateNull()
        mvarCRetraining.Value = False
        mvarCDuplicate.Value = False
        mvarCSupport_CompanyCode.Value = ""
        mvarCSupport_Code.Value = ""
        mvarCVariableSupport.Value = False
        ' The retraining type starts at ERTTicket, while the other retraining flags start False.
        mvarCRetrainingType = ERetrainingType.ERTTicket
        ' Stored as Integer 0, read back as ESaleValidityRule through the property.
        mvarSaleValidityRule = 0
        mvarReloadGroupTicket_CompanyCode.Value = ""
        mvarReloadGroupTicket_Code.Value = ""
        ' Permission starts as ETPTNone with 0 units.
        mvarPermissionType = ETicketPermissionType.ETPTNone
        mvarPermissionNumberOfUnits.Value = 0
        mvarPaylaterContractOver_Code.Value = ""
        mvarPaylaterContractOver_CompanyCode.Value = ""
        mvarPaylaterContractOver_Type = ETicketPaylaterContractType.ETPCTNone
        mvarPaylaterContractRefund_Code.Value = ""
        mvarPaylaterContractRefund_CompanyCode.Value = ""
        mvarPaylaterContractRefund_Type = ETicketPaylaterContractType.ETPCTNone
        mvarB2CRequired.Value = False
        mvarDepositAllowed.Value = False
        mvarLinkedCancelable.Value = False
        ' Of the later flags, TomorrowSaleAllowed is the only one that starts True.
        mvarTomorrowSaleAllowed.Value = True
        mvarDepositRequired.Value = False
    End Sub

End Class
