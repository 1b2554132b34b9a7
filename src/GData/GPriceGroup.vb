' Holds the fields of one price group and hands every lookup, write and price query to the shared
' GGlobal.MPriceGroup or GGlobal.GDI objects, passing itself as the record argument. AddNew,
' Update, Delete and CopyPrices first run a private Validate method and reach the store only when
' it returns True. Failures are reported through GGlobal.GDI.Error.Init with the EError numbers.
' Shared helpers build pick lists by SQL and resolve display labels, trying localized labels
' before the record's own Label.
#If Not GW Then


Imports GBasic.GBasicString
Imports GBasic.GDeclaration
Imports GBasic
<Serializable()> Public Class GPriceGroup

    ''' <summary>
    ''' Domain passed with each error number to GGlobal.GDI.Error.Init in this class.
    ''' </summary>
    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGPriceGroup
    ''' <summary>
    ''' List for one company; codes are displayed because MakeItemList_ defaults displayCode to
    ''' True.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GItemList
        Return MakeItemList_(Company, WithSuppliers)
    End Function
    ''' <summary>
    ''' Same list as MakeItemList, but passes False so codes are not displayed.
    ''' </summary>
    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GItemList
        Return MakeItemList_(Company, WithSuppliers, False)
    End Function
    ''' <summary>
    ''' Builds the SQL for MakeListCodeAndCompany. CompanyCode is filtered by the clause that
    ''' Company.ConfigCodeToSQLEgal returns for WithSuppliers. Code is filtered with VBtoSQLDiff
    ''' against the reserved price group, which leaves that group out. Rows are ordered by Code,
    ''' then CompanyCode. The column names "Code", "CompanyCode" and "Label" given afterwards must
    ''' match the selected columns.
    ''' </summary>
    Private Shared Function MakeItemList_(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, Optional ByVal displayCode As Boolean = True) As GItemList
        Return GBasic.GItemList.MakeListCodeAndCompany(GGlobal.MDB, True, Company.IsOtherConfigSuppliers, "Select Code, CompanyCode, Label FROM PriceGroup WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers) & " AND Code" & GGlobal.GDI.ReservedPriceGroup.VBtoSQLDiff & " ORDER BY Code, CompanyCode", "Code", "CompanyCode", "Label", displayCode)
    End Function
    Public Shared Function MakeItemListAllCompanies() As GBasic.GItemList
        ' Same query without a company filter, so every company's groups except the reserved one
        ' are listed; the third argument is True only when more than one company exists.
        Return GBasic.GItemList.MakeListCodeAndCompany(GGlobal.MDB, True, GGlobal.GDI.NumberOfCompany > 1, "Select Code, CompanyCode, Label FROM PriceGroup WHERE Code" & GGlobal.GDI.ReservedPriceGroup.VBtoSQLDiff & " ORDER BY Code, CompanyCode", "Code", "CompanyCode", "Label", True)
    End Function

    ''' <summary>
    ''' Builds a new key from the current Code and CompanyCode values on every read.
    ''' </summary>
    Public ReadOnly Property PriceGroupCodeAndCompany() As GBasic.GCodeAndCompany
        Get
            Return New GBasic.GCodeAndCompany(Code.Value, CompanyCode.Value)
        End Get
    End Property

    Public Property SortOrder() As Long
        Get
            Return mvarSortOrder
        End Get
        Set(ByVal Value As Long)
            mvarSortOrder = Value
        End Set
    End Property


    Public Property ExternalRef() As GBasic.GBString
        Get
            Return mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    Public Property Exclusive() As GBasic.GBBoolean
        Get
            Return mvarExclusive
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarExclusive = Value
        End Set
    End Property

    Public Property Calendar_Code() As GBasic.GBString
        Get
            Return mvarCalendar_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_Code = Value
        End Set
    End Property


    Public Property Calendar_CompanyCode() As GBasic.GBString
        Get
            Return mvarCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_CompanyCode = Value
        End Set
    End Property


    Public Property Sale() As GBasic.GBBoolean
        Get
            Return mvarSale
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarSale = Value
        End Set
    End Property


    Public Property Calendar_Type() As ECalendarType
        Get
            Return mvarCalendar_Type
        End Get
        Set(ByVal Value As ECalendarType)
            mvarCalendar_Type = Value
        End Set
    End Property


    Public Property BPriceGroup_Code() As GBasic.GBString
        Get
            Return mvarBPriceGroup_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarBPriceGroup_Code = Value
        End Set
    End Property


    Public Property BPriceGroup_CompanyCode() As GBasic.GBString
        Get
            Return mvarBPriceGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarBPriceGroup_CompanyCode = Value
        End Set
    End Property


    Public Property Group_Code() As GBasic.GBString
        Get
            Return mvarGroup_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarGroup_Code = Value
        End Set
    End Property


    Public Property Group_Type() As GBasic.GBString
        Get
            Return mvarGroup_Type
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarGroup_Type = Value
        End Set
    End Property


    Public Property Group_CompanyCode() As GBasic.GBString
        Get
            Return mvarGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarGroup_CompanyCode = Value
        End Set
    End Property


    Public Property PGType() As EPriceGroupType
        Get
            Return mvarPGType
        End Get
        Set(ByVal Value As EPriceGroupType)
            mvarPGType = Value
        End Set
    End Property


    Public Property Loyalty() As GBasic.GBBoolean
        Get
            Return mvarLoyalty
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarLoyalty = Value
        End Set
    End Property


    Public Property Status() As Byte
        Get
            Return mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property


    Public Property Label() As GBasic.GBString
        Get
            Return mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property


    Public Property Code() As GBasic.GBString
        Get
            Return mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property


    Public Property CompanyCode() As GBasic.GBString
        Get
            Return mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property


    Public Property InsertDate() As GBasic.GBDate
        Get
            Return mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property


    Public Property UpdateDate() As GBasic.GBDate
        Get
            Return mvarUpdateDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Numbers line up with the literals given to Error.Init. The first seven count from 0,
    ''' EMandatoryCompanyCode 0 to EStandardPriceGroup 6. EValidateTicketGroup restarts at 9, which
    ''' gives 12 for EValidateCopyPricesCalendar, 14 to 16 for the three ELinkPeriodType entries and
    ''' 17 for EValidateCopyPricesType.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
        EMandatoryType
        EMandatoryCalendar
        EMandatoryBPriceGroup
        EStandardPriceGroup
        EValidateTicketGroup = 9
        EValidateBPriceGroup
        EValidateCalendar
        EValidateCopyPricesCalendar
        EValidateCopyPricesCompanycode
        ELinkPeriodTypeBadType
        ELinkPeriodTypeBadCompany
        ELinkPeriodTypeBadCal
        EValidateCopyPricesType
        EValidateCopyDiscountCompanycode
        EValidateCopyDiscountCalendar
        EValidateCopyDiscountType
    End Enum

    ''' <summary>
    ''' Delegates to MPriceGroup.FindPriceGroup with this instance as the record argument; the ByRef
    ''' keys let the callee change the caller's variables.
    ''' </summary>
    Public Function Find(ByRef CompanyCode As GBasic.GBString, ByRef Code As GBasic.GBString) As Boolean
        Return GGlobal.MPriceGroup.FindPriceGroup(CompanyCode, Code, Me)
    End Function

    ''' <summary>
    ''' Behaves as the overload below with WithCompanySuppliers set to True.
    ''' </summary>
    <Obsolete()> _
    Public Function FindFirst(ByVal CompanyCode As GBasic.GBString) As Boolean
        Return GGlobal.GDI.FindFirstPriceGroup(CompanyCode, True, Me)
    End Function
    Public Function FindFirst(ByVal CompanyCode As GBasic.GBString, ByVal WithCompanySuppliers As Boolean) As Boolean
        Return GGlobal.GDI.FindFirstPriceGroup(CompanyCode, WithCompanySuppliers, Me)
    End Function
    ''' <summary>
    ''' Unlike the GBString overloads, this overload goes through MPriceGroup rather than GDI.
    ''' </summary>
    Public Function FindFirst(ByVal Company As GCompany, ByVal WithCompanySuppliers As Boolean) As Boolean
        Return GGlobal.MPriceGroup.FindFirst(Company, WithCompanySuppliers, Me)
    End Function
    Public Function FindNext() As Boolean
        Return GGlobal.MPriceGroup.FindNext(Me)
    End Function
    Public Shared Function FindByPriceCategoryExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPriceGroup)
        Return GGlobal.MPriceGroup.FindPriceGroupByPriceCategoryExternalRef(ExternalRef)
    End Function
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPriceGroup)
        Return GGlobal.MPriceGroup.FindPriceGroupByExternalRef(ExternalRef)
    End Function
    ''' <summary>
    ''' Returns False without touching the store when ValidateAddNew fails; the error detail is then
    ''' held in GGlobal.GDI.Error.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        If ValidateAddNew() Then
            Return GGlobal.MPriceGroup.AddNewPriceGroup(Me, GCommit)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' All and GCommit are handed unchanged to DeletePriceGroup. A refusal comes from
    ''' ValidateDelete, which blocks deletion of the company's own price group.
    ''' </summary>
    Public Function Delete(ByRef All As Boolean, ByRef GCommit As Boolean) As Boolean
        If ValidateDelete() Then
            Return GGlobal.MPriceGroup.DeletePriceGroup(Me, All, GCommit)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The Codes collection is handed by reference to MPriceGroup.ControlLink along with this group
    ''' and WithPriceGroup.
    ''' </summary>
    Public Function ControlLink(ByRef WithPriceGroup As Boolean, ByRef Codes As GBasic.GCollectionString) As Boolean
        Return GGlobal.MPriceGroup.ControlLink(Me, WithPriceGroup, Codes)
    End Function
    Public Function DeleteAllPrices(ByRef GCommit As Boolean) As Boolean
        Return GGlobal.MPriceGroup.DeleteAllPricesInPriceGroup(Me, GCommit)
    End Function
    ''' <summary>
    ''' ValidateUpdate also stamps UpdateDate, so a successful validation changes this object before
    ''' the store call.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        If ValidateUpdate() Then
            Return GGlobal.MPriceGroup.UpdatePriceGroup(Me, GCommit)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Copying requires the source group to have this group's calendar code; otherwise error 12 is
    ''' raised and nothing reaches the store.
    ''' </summary>
    Public Function CopyPrices(ByRef CopyPriceGroup As GPriceGroup, ByRef GCommit As Boolean) As Boolean
        If ValidateCopyPrices(CopyPriceGroup) Then
            Return GGlobal.MPriceGroup.CopyPrices(Me, CopyPriceGroup, GCommit)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The period type matching DateValidity is returned through the ByRef PeriodType argument.
    ''' </summary>
    Public Function FindPeriodType(ByRef DateValidity As GBasic.GBDate, ByRef PeriodType As GPeriodType) As Boolean
        Return GGlobal.MPriceGroup.FindPeriodType(Me, DateValidity, PeriodType)
    End Function
    ''' <summary>
    ''' Both prices come back through the ByRef P and PWithLinkTicket arguments; the Boolean reports
    ''' success.
    ''' </summary>
    Public Function FindPriceWithDateWithLinkTicket(ByVal Ticket As GTicket, ByVal Usage As Short, ByVal TCurrency_Code As GBasic.GBString, ByVal DateValidity As GBasic.GBDate, ByRef P As GBasic.GBDouble, ByRef PWithLinkTicket As GBasic.GBDouble) As Boolean
        Return GGlobal.MPriceGroup.FindPriceWithDateWithLinkTicket(Me, Ticket, Usage, TCurrency_Code, DateValidity, P, PWithLinkTicket)
    End Function
    ''' <summary>
    ''' Same call as above, but every argument is ByRef, so the callee may replace the caller's
    ''' Ticket, Usage, currency or date variables.
    ''' </summary>
    Public Function FindPriceWithDateWithLinkTicketWithoutDiscount(ByRef Ticket As GTicket, ByRef Usage As Short, ByRef TCurrency_Code As GBasic.GBString, ByRef DateValidity As GBasic.GBDate, ByRef P As GBasic.GBDouble, ByRef PWithLinkTicket As GBasic.GBDouble) As Boolean
        Return GGlobal.MPriceGroup.FindPriceWithDateWithLinkTicketWithoutDiscount(Me, Ticket, Usage, TCurrency_Code, DateValidity, P, PWithLinkTicket)
    End Function
    Public Function FindPriceWithDate(ByVal Ticket As GTicket, ByVal Usage As Short, ByVal TCurrency_Code As GBasic.GBString, ByVal DateValidity As GBasic.GBDate, ByRef P As GBasic.GBDouble, ByVal ParamPriceGroup As Boolean) As Boolean
        Return GGlobal.MPriceGroup.FindPriceWithDate(Me, Ticket, Usage, TCurrency_Code, DateValidity, P, ParamPriceGroup)
    End Function
    ''' <summary>
    ''' Checks required fields in a fixed order and stops at the first failure, because each later
    ''' test is guarded by the running result. At most one error number, 0 to 5, is raised per call.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Mandatory = True
        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 0, , "GPriceGroup", "Mandatory")
            Mandatory = False
        End If
        If Mandatory And mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 1, , "GPriceGroup", "Mandatory")
            Mandatory = False
        End If
        If Mandatory And mvarLabel.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 2, , "GPriceGroup", "Mandatory")
            Mandatory = False
        End If
        ' A type is required for every group except the reserved one; EPGTNone, the constructor
        ' default, counts as missing.
        If Mandatory And (mvarCode.Value <> GGlobal.GDI.ReservedPriceGroup.Value And (mvarPGType = EPriceGroupType.EPGTNone)) Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 3, , "GPriceGroup", "Mandatory")
            Mandatory = False
        End If

        ' The reserved price group is exempt from the calendar and base price group checks below.
        If mvarCode.Value <> GGlobal.GDI.ReservedPriceGroup.Value Then

            If Mandatory And mvarCode.Value <> GGlobal.GDI.ReservedPriceGroup.Value And (mvarCalendar_CompanyCode.Value = "" Or mvarCalendar_Code.Value = "") Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 4, , "GPriceGroup", "Mandatory")
                Mandatory = False
            End If

            ' Only discount groups need a base price group, and both its company code and code
            ' must be filled. For example, a discount group with BPriceGroup_Code "X" and an empty
            ' BPriceGroup_CompanyCode fails with error 5.
            If Mandatory And mvarCode.Value <> GGlobal.GDI.ReservedPriceGroup.Value And (mvarPGType = EPriceGroupType.EPGDiscount And (mvarBPriceGroup_CompanyCode.Value = "" Or mvarBPriceGroup_Code.Value = "")) Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 5, , "GPriceGroup", "Mandatory")
                Mandatory = False
            End If

        End If
    End Function

    ''' <summary>
    ''' Refuses to delete the price group that its company record names as PriceGroup_Code, raising
    ''' error 6. When FindCompany returns False, b is already False, so deletion is refused as well,
    ''' with no error initialised here.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        Dim Company As New GCompany
        Dim b As Boolean = GGlobal.GDI.FindCompany(mvarCompanyCode, Company)
        If b And Company.PriceGroup_Code.Value = mvarCode.Value Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 6, , "GPriceGroup", "ValidateDelete")
            b = False
        End If
        ValidateDelete = b
    End Function
    Private Function ValidateLinkPeriodType(ByRef PeriodType As GPeriodType) As Boolean
        Dim DBPriceGroup As New GPriceGroup
        ValidateLinkPeriodType = True
        If mvarPGType <> EPriceGroupType.EPGDiscount Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 14, , "GPriceGroup", "ValidateLinkPeriodType")
            ValidateLinkPeriodType = False
        ElseIf mvarCompanyCode.Value <> PeriodType.CompanyCode.Value Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 15, , "GPriceGroup", "ValidateLinkPeriodType")
            ValidateLinkPeriodType = False
        Else
            ValidateLinkPeriodType = GGlobal.GDI.FindPriceGroup(mvarCompanyCode, mvarBPriceGroup_Code, DBPriceGroup)
            If ValidateLinkPeriodType AndAlso DBPriceGroup.Calendar_Code.Value <> PeriodType.Calendar_Code.Value Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 16, , "GPriceGroup", "ValidateLinkPeriodType")
                ValidateLinkPeriodType = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Stamps UpdateDate with Now only after the checks pass, so a rejected update leaves the date
    ''' unchanged.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
        If ValidateUpdate Then
            ValidateUpdate = ValidateBPriceGroup()
        End If
        If ValidateUpdate Then
            UpdateDate.Value = Now
        End If
    End Function


    ''' <summary>
    ''' Each step runs only if every earlier step returned True.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
        If ValidateAddNew Then
            ValidateAddNew = ValidateTicketGroup()
        End If
        If ValidateAddNew Then
            ValidateAddNew = ValidateCalendar()
        End If
        If ValidateAddNew Then
            ValidateAddNew = ValidateBPriceGroup()
        End If
    End Function


    Private Function ValidateTicketGroup() As Boolean
        ValidateTicketGroup = True
    End Function

    Private Function ValidateBPriceGroup() As Boolean
        ValidateBPriceGroup = True
    End Function

    Public Function FindProductTypes(ByRef ProductTypes As GCollectionGProductType) As Boolean
        Return GGlobal.MPriceGroup.FindProductTypes(Me, ProductTypes)
    End Function

    ''' <summary>
    ''' Narrows customer types to one product type, unit and usage, with the product type and unit
    ''' each given as company code plus code.
    ''' </summary>
    Public Function FindCustomerTypes(ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByVal Unit_CompanyCode As GBasic.GBString, ByVal Unit_Code As GBasic.GBString, ByVal Usage As Short, ByRef CustomerTypes As GCollectionGCustomerType) As Boolean
        Return GGlobal.MPriceGroup.FindCustomerTypes(Me, ProductType_CompanyCode, ProductType_Code, Unit_CompanyCode, Unit_Code, Usage, CustomerTypes)
    End Function
    Public Function FindUnits(ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByRef Units As GCollectionGUnit) As Boolean
        Return GGlobal.MPriceGroup.FindUnits(Me, ProductType_CompanyCode, ProductType_Code, Units)
    End Function
    ''' <summary>
    ''' Validities come back as integers in the ByRef collection.
    ''' </summary>
    Public Function FindValidities(ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByVal Unit_CompanyCode As GBasic.GBString, ByVal Unit_Code As GBasic.GBString, ByRef Validities As GBasic.GCollectionInteger) As Boolean
        Return GGlobal.MPriceGroup.FindValidities(Me, ProductType_CompanyCode, ProductType_Code, Unit_CompanyCode, Unit_Code, Validities)
    End Function
    Public Function FindProducts(ByRef Products As GCollectionGTicket) As Boolean
        Return GGlobal.MPriceGroup.FindProducts(Me, Products)
    End Function
    Public Function FindFirstTicket(ByRef Ticket As GTicket) As Boolean
        Return GGlobal.MPriceGroup.FindFirstTicket(Me, Ticket)
    End Function
    Public Function FindNextTicket(ByRef Ticket As GTicket) As Boolean
        Return GGlobal.MPriceGroup.FindNextTicket(Me, Ticket)
    End Function

    Private Function ValidateCopyPrices(ByRef CopyPriceGroup As GPriceGroup) As Boolean
        ValidateCopyPrices = True
        If ValidateCopyPrices Then
            ' Error 12 carries this group's calendar code as its message argument. For example,
            ' copying from a group whose Calendar_Code differs fails before MPriceGroup.CopyPrices
            ' is called.
            If mvarCalendar_Code.Value <> CopyPriceGroup.Calendar_Code.Value Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 12, , "GPriceGroup", "ValidateCopyPrices", mvarCalendar_Code.Value)
                ValidateCopyPrices = False
            End If
        Else
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 17, , "GPriceGroup", "ValidateCopyPrices", mvarCode.Value)
            ValidateCopyPrices = False
        End If
    End Function

    Private Function ValidateCalendar() As Boolean
        ValidateCalendar = True
    End Function
    ''' <summary>
    ''' TCode and TU are passed ByRef, together with this group, to MPriceGroup.IsLinkTicketGroup.
    ''' </summary>
    Public Function IsLinkTicketGroup(ByRef TCode As GBasic.GBString, ByRef TU As Short) As Boolean
        Return GGlobal.MPriceGroup.IsLinkTicketGroup(Me, TCode, TU)
    End Function

    ''' <summary>
    ''' Sets defaults on the field objects, which already exist because VB runs field initializers
    ''' before the constructor body calls this method. Status starts at 1 and the type at EPGTNone.
    ''' Sale starts True, Exclusive and Loyalty False, and both dates at the creation time. The
    ''' empty codes and label make Mandatory fail until they are set.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarUpdateDate.Value = Now
        mvarInsertDate.Value = Now
        mvarCompanyCode.Value = ""

        mvarCode.Value = ""

        mvarLabel.Value = ""

        mvarStatus = 1

        mvarPGType = EPriceGroupType.EPGTNone

        mvarGroup_CompanyCode.Value = ""

        mvarGroup_Type.Value = ""

        mvarGroup_Code.Value = ""

        mvarBPriceGroup_CompanyCode.Value = ""

        mvarBPriceGroup_Code.Value = ""

        mvarCalendar_CompanyCode.Value = ""

        mvarCalendar_Code.Value = ""
        mvarExclusive.Value = False
        mvarSale.Value = True
        mvarLoyalty.Value = False
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub


    ''' <summary>
    ''' The As New fields are created before the constructor body runs, so getters return an
    ''' instance unless a setter has stored Nothing.
    ''' </summary>
    Private mvarUpdateDate As New GBasic.GBDate
    Private mvarInsertDate As New GBasic.GBDate
    Private mvarCompanyCode As New GBasic.GBString
    Private mvarCode As New GBasic.GBString
    Private mvarLabel As New GBasic.GBString
    Private mvarStatus As Byte
    Private mvarExclusive As New GBasic.GBBoolean
    Private mvarPGType As EPriceGroupType
    Private mvarGroup_CompanyCode As New GBasic.GBString
    Private mvarGroup_Type As New GBasic.GBString
    Private mvarGroup_Code As New GBasic.GBString
    Private mvarBPriceGroup_CompanyCode As New GBasic.GBString
    Private mvarBPriceGroup_Code As New GBasic.GBString
    Private mvarCalendar_CompanyCode As New GBasic.GBString
    Private mvarCalendar_Code As New GBasic.GBString
    Private mvarCalendar_Type As ECalendarType
    Private mvarSale As New GBasic.GBBoolean
    Private mvarLoyalty As New GBasic.GBBoolean
    Private mvarExternalRef As New GBasic.GBString
    Private mvarSortOrder As Long

    ''' <summary>
    ''' Localized labels are keyed by this group's CompanyCode and Code with object type
    ''' EPriceGroup; this call removes every language.
    ''' </summary>
    Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.DeleteAll(Me.CompanyCode, Me.Code, 0, ELocalizationObjectType.EPriceGroup, GCommit)
    End Function
    ''' <summary>
    ''' Removes only the label for the given language.
    ''' </summary>
    Public Function DeleteLocalizedLabel(ByVal Language As GDeclaration.EListLanguage, ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.DeleteAll(Me.CompanyCode, Me.Code, 0, ELocalizationObjectType.EPriceGroup, Language, GCommit)
    End Function
    Public Function AddNewLocalizedLabel(ByVal LabelView As GLabelView, ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.AddNew(Me.CompanyCode, Me.Code, 0, LabelView, ELocalizationObjectType.EPriceGroup, GCommit)
    End Function
    ''' <summary>
    ''' Tries a localized label in ExpectedLanguage, then one in the default language, then the
    ''' Label of the group read from the database, reported as the default language. Returns False
    ''' only when none of these exist. Label must already be an instance, because the last step
    ''' assigns its members directly.
    ''' </summary>
    Public Shared Shadows Function FindBestLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As EListLanguage, ByRef Label As GLabelView) As Boolean
        Dim DBPriceGroup As New GPriceGroup

        '1. Exact Language
        If FindBestLocalizedLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            Return True
        ElseIf GGlobal.GDI.FindPriceGroup(CompanyCode, Code, DBPriceGroup) Then
            Label.Label = DBPriceGroup.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Always returns a label. Without a localized one, it uses the given object's Label field
    ''' directly, with no database read, tagged with the default language.
    ''' </summary>
    Public Shared Shadows Function FindBestLabel(ByVal PriceGroup As GPriceGroup, ByVal ExpectedLanguage As EListLanguage) As GLabelView
        Dim Label As New GLabelView
        If FindBestLocalizedLabel(PriceGroup.CompanyCode, PriceGroup.Code, ExpectedLanguage, Label) Then
            '1. Exact Language
        Else
            '2. Default Language'
            Label.Label = PriceGroup.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
        End If
        Return Label
    End Function
    ''' <summary>
    ''' The second lookup is skipped when ExpectedLanguage already is the default language, since it
    ''' would repeat the first query.
    ''' </summary>
    Private Shared Function FindBestLocalizedLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As EListLanguage, ByRef Label As GLabelView) As Boolean
        '1. Exact Language
        If FindPriceGroupLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            Return True
        ElseIf ExpectedLanguage <> GGlobal.GDI.DefaultLanguage AndAlso FindPriceGroupLabel(CompanyCode, Code, GGlobal.GDI.DefaultLanguage, Label) Then
            '2. Default Language'
            Return True
        End If
        Return False
    End Function

    Public Shared Function FindPriceGroupLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Language As EListLanguage, ByRef label As GLabelView) As Boolean
        Return MLocalizedLabel.Find(CompanyCode, Code, 0, Language, ELocalizationObjectType.EPriceGroup, label)
    End Function

    Public Shared Shadows Function FindAllLabels(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GLabelView()
        Return MLocalizedLabel.FindAll(CompanyCode, Code, 0, ELocalizationObjectType.EPriceGroup)
    End Function

    ''' <summary>
    ''' Formats by the company's presentation setting for price categories. For Code "A1" and Label
    ''' "Adult", ERName gives "Adult", ERCodeName "A1 Adult" and ERNameCode "Adult (A1)". With no
    ''' setting, or any other representation, it falls back to the base ToString.
    ''' </summary>
    Public Overrides Function toString() As String
        Dim DataPresentation As GDataPresentation = GDataProxy.GetDataPresentation(Me.CompanyCode.Value, EDataType.EDTPriceCategory)
        If DataPresentation IsNot Nothing Then
            Select Case DataPresentation.Representation
                Case ERepresentation.ERName
                    Return mvarLabel.Value
                Case ERepresentation.ERCodeName
                    Return mvarCode.Value + " " + mvarLabel.Value
                Case ERepresentation.ERNameCode
                    Return mvarLabel.Value + " (" + mvarCode.Value + ")"
            End Select
        End If
        Return MyBase.toString()
    End Function


End Class
#End If
