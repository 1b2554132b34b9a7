' Represents one price row tied to a price group, a ticket, a period-type calendar and a currency,
' each identified by a code plus a company code, and saves it through MPriceGroup. Private fields
' are exposed one-to-one through properties. AddNew, Update and Delete each run a validation
' method first and call MPriceGroup only when it returns True. Adding is the strictest path:
' required fields, then the owning price group is looked up, then its calendar must match this
' price's period-type calendar. FindByExternalRef is a shared lookup that needs no instance.
Imports GBasic.GDeclaration
<System.Runtime.InteropServices.ProgId("GPrice_NET.GPrice")> Public Class GPrice
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryPriceGroupCode
        EMandatoryTicketCode
        EMandatoryPeriodTypeCal
        EMandatoryTCurrencyCode
        EValidateCalendar
        EValidateTicket
    End Enum
    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGPrice
    Private mvarUpdateDate As New GBasic.GBDate
    Private mvarInsertDate As New GBasic.GBDate
    Private mvarCompanyCode As New GBasic.GBString
    ''' <summary>
    ''' Starts at 1 from the constructor; this class only stores it and never reads it.
    ''' </summary>
    Private mvarStatus As Byte
    Private mvarPriceGroup_Code As New GBasic.GBString
    Private mvarPriceGroup_CompanyCode As New GBasic.GBString
    Private mvarTicket_Code As New GBasic.GBString
    Private mvarTicket_CompanyCode As New GBasic.GBString
    Private mvarPeriodType_Cal As New GBasic.GBString
    ''' <summary>
    ''' Not set by the constructor, so it keeps the enum's default zero value until assigned.
    ''' </summary>
    Private mvarPeriodType_CalType As ECalendarType
    Private mvarPeriodType_Code As New GBasic.GBString
    Private mvarPeriodType_CompanyCode As New GBasic.GBString
    Private mvarTCurrency_Code As New GBasic.GBString
    Private mvarTCurrency_CompanyCode As New GBasic.GBString
    ''' <summary>
    ''' The four price fields start null via SetNull in the constructor rather than at a number.
    ''' </summary>
    Private mvarPrice As New GBasic.GBDouble
    Private mvarMoreUnitPrice As New GBasic.GBDouble
    Private mvarDiscountPrice As New GBasic.GBDouble
    Private mvarDiscountMoreUnitPrice As New GBasic.GBDouble
    ''' <summary>
    ''' Stored only; no validation in this class reads it, and it starts at 0.
    ''' </summary>
    Private mvarTicket_MinUnit As Short
    Private mvarExternalRef As New GBasic.GBString

    ''' <summary>
    ''' Not given a value by the constructor and not checked by any validation here.
    ''' </summary>
    Public Property [ExternalRef]() As GBasic.GBString
        Get
            [ExternalRef] = mvarExternalRef
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarExternalRef = value
        End Set
    End Property

    Public Property Ticket_CompanyCode() As GBasic.GBString
        Get
            Ticket_CompanyCode = mvarTicket_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTicket_CompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Paired with PeriodType_cal in ValidateCalendar; Mandatory does not require it, so an empty
    ''' value passes only when the group's Calendar_CompanyCode is also empty.
    ''' </summary>
    Public Property PeriodType_CompanyCode() As GBasic.GBString
        Get
            PeriodType_CompanyCode = mvarPeriodType_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPeriodType_CompanyCode = Value
        End Set
    End Property

    Public Property TCurrency_CompanyCode() As GBasic.GBString
        Get
            TCurrency_CompanyCode = mvarTCurrency_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTCurrency_CompanyCode = Value
        End Set
    End Property

    Public Property PriceGroup_CompanyCode() As GBasic.GBString
        Get
            PriceGroup_CompanyCode = mvarPriceGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_CompanyCode = Value
        End Set
    End Property

    Public Property Ticket_MinUnit() As Short
        Get
            Ticket_MinUnit = mvarTicket_MinUnit
        End Get
        Set(ByVal Value As Short)
            mvarTicket_MinUnit = Value
        End Set
    End Property

    Public Property MoreUnitPrice() As GBasic.GBDouble
        Get
            MoreUnitPrice = mvarMoreUnitPrice
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarMoreUnitPrice = Value
        End Set
    End Property

    Public Property Price() As GBasic.GBDouble
        Get
            Price = mvarPrice
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarPrice = Value
        End Set
    End Property

    Public Property DiscountMoreUnitPrice() As GBasic.GBDouble
        Get
            DiscountMoreUnitPrice = mvarDiscountMoreUnitPrice
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarDiscountMoreUnitPrice = Value
        End Set
    End Property

    Public Property DiscountPrice() As GBasic.GBDouble
        Get
            DiscountPrice = mvarDiscountPrice
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarDiscountPrice = Value
        End Set
    End Property

    ''' <summary>
    ''' Currency code; neither it nor TCurrency_CompanyCode is required by Mandatory.
    ''' </summary>
    Public Property TCurrency_Code() As GBasic.GBString
        Get
            TCurrency_Code = mvarTCurrency_Code
        End Get

        Set(ByVal Value As GBasic.GBString)
            mvarTCurrency_Code = Value
        End Set
    End Property

    Public Property PeriodType_Code() As GBasic.GBString
        Get
            PeriodType_Code = mvarPeriodType_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPeriodType_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' Period-type calendar code; Mandatory requires it, and on add ValidateCalendar compares it
    ''' with the price group's Calendar_Code.
    ''' </summary>
    Public Property PeriodType_cal() As GBasic.GBString
        Get
            PeriodType_cal = mvarPeriodType_Cal
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPeriodType_Cal = Value
        End Set
    End Property

    Public Property PeriodType_CalType() As ECalendarType
        Get
            PeriodType_CalType = mvarPeriodType_CalType
        End Get
        Set(ByVal Value As ECalendarType)
            mvarPeriodType_CalType = Value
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

    Public Property PriceGroup_Code() As GBasic.GBString
        Get
            PriceGroup_Code = mvarPriceGroup_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_Code = Value
        End Set
    End Property

    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property InsertDate() As GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    Public Property UpdateDate() As GBasic.GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs the full add validation, including the price-group lookup, before
    ''' MPriceGroup.AddNewPrice; GCommit is passed through untouched by this class.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Result As Boolean

        Result = ValidateAddNew()
        If Result Then Result = MPriceGroup.AddNewPrice(Me, GCommit)
        AddNew = Result
    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so MPriceGroup.DeletePrice is always reached.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim Result As Boolean

        Result = ValidateDelete()
        If Result Then Result = MPriceGroup.DeletePrice(Me, GCommit)
        Delete = Result
    End Function

    ''' <summary>
    ''' Update only re-checks required fields; unlike AddNew it does not look up the price group or
    ''' compare calendars.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim Result As Boolean

        Result = ValidateUpdate()
        If Result Then Result = MPriceGroup.UpdatePrice(Me, GCommit)
        Update = Result
    End Function
    ''' <summary>
    ''' Shared so callers can search without building a GPrice; the collection comes straight from
    ''' MPriceGroup.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GData.GPrice)
        FindByExternalRef = MPriceGroup.FindPriceByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' Checks in this order: CompanyCode, price-group company and code, ticket company and code,
    ''' then PeriodType_Cal. Each later test is guarded by Result, so the first empty field stops
    ''' further checks and is the only error recorded. Both price-group fields raise the same error
    ''' code, as do both ticket fields, so the error alone does not tell which half was empty.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim Result As Boolean

        Result = True
        If mvarCompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryCompanyCode, EErrorLevel.ELError, "GPrice", "Mandatory", "", "", 0, "")
            Result = False
        End If

        If Result And mvarPriceGroup_CompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryPriceGroupCode, EErrorLevel.ELError, "GPrice", "Mandatory", "", "", 0, "")
            Result = False
        End If

        If Result And mvarPriceGroup_Code.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryPriceGroupCode, EErrorLevel.ELError, "GPrice", "Mandatory", "", "", 0, "")
            Result = False
        End If

        If Result And mvarTicket_CompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryTicketCode, EErrorLevel.ELError, "GPrice", "Mandatory", "", "", 0, "")
            Result = False
        End If

        If Result And mvarTicket_Code.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryTicketCode, EErrorLevel.ELError, "GPrice", "Mandatory", "", "", 0, "")
            Result = False
        End If

        If Result And mvarPeriodType_Cal.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryPeriodTypeCal, EErrorLevel.ELError, "GPrice", "Mandatory", "", "", 0, "")
            Result = False
        End If

        Mandatory = Result
    End Function

    Private Function ValidateDelete() As Boolean
        Dim Result As Boolean

        Result = True
        ValidateDelete = Result
    End Function

    ''' <summary>
    ''' UpdateDate is stamped here, before MPriceGroup.UpdatePrice runs, so it changes in memory
    ''' even if that call then returns False.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        Dim Result As Boolean

        Result = Mandatory()
        If Result Then
            ' Now we say that when we validate updating data then we will update the
            ' field updating date
            UpdateDate.Value = Now
        End If
        ValidateUpdate = Result
    End Function

    ''' <summary>
    ''' Each step runs only if the previous one passed: Mandatory, then MPriceGroup.FindPriceGroup
    ''' with the group's company and code and the PriceGroup object, whose Boolean gates the rest,
    ''' then the calendar and ticket checks on that group. If FindPriceGroup returns False, neither
    ''' later check runs and AddNew never reaches MPriceGroup.AddNewPrice.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        Dim Result As Boolean
        Dim PriceGroup As GPriceGroup

        PriceGroup = New GPriceGroup
        Result = Mandatory()
        If Result Then Result = MPriceGroup.FindPriceGroup(mvarPriceGroup_CompanyCode, mvarPriceGroup_Code, PriceGroup)
        If Result Then Result = ValidateCalendar(PriceGroup)
        If Result Then Result = ValidateTicket(PriceGroup)

        ' Drops the local reference to the group; it is not kept on this price.
        PriceGroup = Nothing

        ValidateAddNew = Result
    End Function

    ''' <summary>
    ''' Fails if either the calendar code or its company code differs from the group's. Example:
    ''' PeriodType_cal "C1" with company "A" against a group calendar "C1" with company "B" fails,
    ''' and the error carries "C1" as its detail. Or is used, so both comparisons always run.
    ''' </summary>
    Private Function ValidateCalendar(ByRef PG As GPriceGroup) As Boolean
        Dim Result As Boolean

        Result = True
        If PG.Calendar_Code.Value <> mvarPeriodType_Cal.Value Or PG.Calendar_CompanyCode.Value <> mvarPeriodType_CompanyCode.Value Then
            GDI.Error.Init(MMessage, MyDomain, EError.EValidateCalendar, EErrorLevel.ELError, "GPrice", "ValidateCalendar", mvarPeriodType_Cal.Value, "", 0, "")
            Result = False
        End If
        ValidateCalendar = Result
    End Function

    Private Function ValidateTicket(ByRef PG As GPriceGroup) As Boolean
        Dim Result As Boolean

        Result = True
        ValidateTicket = Result
    End Function

    ''' <summary>
    ''' Defaults for a new price: all code fields empty, prices null, both dates the current time,
    ''' Status 1. ExternalRef's value, PeriodType_CalType and Ticket_MinUnit are left at their
    ''' defaults.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarPriceGroup_CompanyCode.Value = ""
        mvarPriceGroup_Code.Value = ""
        mvarTicket_CompanyCode.Value = ""
        mvarTicket_Code.Value = ""
        mvarPeriodType_Cal.Value = ""
        mvarPeriodType_CompanyCode.Value = ""
        mvarPeriodType_Code.Value = ""
        mvarTCurrency_CompanyCode.Value = ""
        mvarTCurrency_Code.Value = ""
        mvarPrice.SetNull()
        mvarMoreUnitPrice.SetNull()
        mvarDiscountPrice.SetNull()
        mvarDiscountMoreUnitPrice.SetNull()
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
        mvarStatus = 1
    End Sub


    ''' <summary>
    ''' No explicit MyBase.New call is needed; VB inserts the base constructor call before the
    ''' defaults are set.
    ''' </summary>
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
