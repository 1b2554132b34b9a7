' Holds one cash desk model record (company, code, label, password, calendar and account
' references, flags) and applies its business rules. Each write method first runs a private check
' and records any failure through GGlobal.GDI.Error.Init, using domain EGDDGCashDeskModel and an
' Error_Renamed number. Only when the check passes does it hand itself to GGlobal.MCashDesk,
' passing the caller's GCommit flag through unchanged, while unlink calls skip checks entirely.
' The constructor must allocate every wrapper field before the initializer assigns their values.
' Listing, limitation and display helpers read the same fields, and ToString formats the record
' from presentation settings stored for its company.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GSafe
Imports SelraLia
Imports GDevice

Public Class GCashDeskModel
    Private Const MyClassName As String = "GCashDeskModel"

    Private mvarUpdateDate As GBDate
    Private mvarInsertDate As GBDate


    ''' <summary>
    ''' Every text field is a GBString wrapper, and the checks below compare its Value with the
    ''' empty string.
    ''' </summary>
    Private mvarCompanyCode As GBString 'local copy
    Private mvarCode As GBString 'local copy
    Private mvarLabel As GBString 'local copy
    ''' <summary>
    ''' Status is a plain Byte, not a wrapper, and the initializer sets it to 1; no check in this
    ''' class reads it.
    ''' </summary>
    Private mvarStatus As Byte
    Private mvarPassword As GBString 'local copy
    Private mvarCalendar_Code As GBString 'local copy
    Private mvarCalendar_CompanyCode As GBString 'local copy
    Private mvarCalendar_Type As GBasic.GBEnum 'local copy
    Private mvarAccount_Code As GBString 'local copy
    Private mvarAccount_CompanyCode As GBString 'local copy
    Private mvarValid As GBBoolean 'local copy
    Private mvarGeographic As GBBoolean
    Private mvarLockContractCustomer As GBBoolean
    Private mvarExternalRef As GBString
    ''' <summary>
    ''' SortOrder is a plain Long that the initializer never assigns, so it starts at 0.
    ''' </summary>
    Private mvarSortOrder As Long

    ''' <summary>
    ''' These numbers are passed as the error code to GGlobal.GDI.Error.Init together with domain
    ''' EGDDGCashDeskModel; each failing check records exactly one of them.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode = 0
        EMandatoryCode = 1
        EMandatoryLabel = 2
        EValidateCalendar = 3
        EValidateAccount = 4
        EIsLinkAccountAutorisation = 5
        EIsLinkCompanyAutorisation = 6
        EIsLinkPriceGroupAutorisation = 7
        EIsLinkGroupAutorisation = 8
        EValidatePassword = 9
        EValidateActivity = 10
        EValidateFlag = 11
        EIsLinkContractCustomerAutorisation = 12
    End Enum

    ''' <summary>
    ''' Builds the SQL for a code/label list of models in the companies of Company's configuration.
    ''' The filter text from VBToSQLEgal is appended straight after the CompanyCode column, so it
    ''' must carry its own comparison operator. Rows are sorted by company, then code, and the
    ''' column names Code, CompanyCode and Label are handed to GGData.MakeItemList to map each item.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany) As GItemList
        Dim request As String

        request = "SELECT CompanyCode,Code,Label FROM CashDeskModel"
        request = request + " WHERE CompanyCode" + Company.ConfigCompanys.VBToSQLEgal()

        request = request + " ORDER BY CompanyCode,Code"
        MakeItemList = GGData.MakeItemList(True, Company.IsOtherConfigSuppliers(), (request), "Code", "CompanyCode", "Label")
    End Function

    ''' <summary>
    ''' Delegates to the shared default list builder for the CashDeskModel table, with its last
    ''' argument fixed to False.
    ''' </summary>
    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GItemList

        MakeItemListWithoutCode = GGData.MakeDefaultItemListWithoutCode("CashDeskModel", Company, False)
    End Function

    ''' <summary>
    ''' Fills the three ByRef collections with this model's privileges via GetPrivileges. The
    ''' company collection it also needs is a local one and is discarded afterwards, so callers
    ''' never see it. The return value is whatever GetPrivileges reports.
    ''' </summary>
    Public Function GetLimitations(ByRef contractCustomers As GCollectionGContractCustomer, ByRef priceGroups As GCollectionGPriceGroup, ByRef tickets As GCollectionGTicket) As Boolean
        Dim gcomcontainer As New GCollectionGCompany
        GetLimitations = GGlobal.MCashDesk.GetPrivileges(Me, gcomcontainer, contractCustomers, priceGroups, tickets, False, False, False)
    End Function

    ''' <summary>
    ''' Checks whether this model can be used now with the given password. The password check and
    ''' the Valid check both always run and may each record an error, so a wrong password on an
    ''' invalid model logs two errors. The calendar check runs only if both passed; e.g. correct
    ''' password, Valid True and Calendar_Code set, but no matching period found, returns False with
    ''' EValidateActivity.
    ''' </summary>
    Public Function Validate(ByRef Password As GBString) As Boolean
        Dim bvalid_local As Boolean
        Dim activity As New GBDate
        Dim periodType As GPeriodType
        periodType = New GPeriodType

        ' The reference time for the period lookup is taken once, at the start of the call.
        activity.Value = Now
        bvalid_local = True

        If mvarPassword.Value = Password.Value Then
            bvalid_local = True
        Else
            '//CASHDESK_PASSWORD_INVALID
            bvalid_local = False
            GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGCashDeskModel, Error_Renamed.EValidatePassword, GBasic.GDeclaration.EErrorLevel.ELError, MyClassName, "Validate", , , , "")
        End If

        If Not mvarValid.Value Then
            bvalid_local = False
            GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGCashDeskModel, Error_Renamed.EValidateFlag, GBasic.GDeclaration.EErrorLevel.ELError, MyClassName, "Validate", , , , "")
        End If

        ' With no calendar code set, the model is usable at any time, so no period lookup is made.
        If (bvalid_local) AndAlso (mvarCalendar_Code.Value <> "") Then
            bvalid_local = GGlobal.MCashDesk.FindPeriodType(Me, activity, periodType)
            If Not bvalid_local Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGCashDeskModel, Error_Renamed.EValidateActivity, GBasic.GDeclaration.EErrorLevel.ELError, "GCashDEskModel", "Validate", , , , "")
            End If
        End If

        Validate = bvalid_local
    End Function

    ''' <summary>
    ''' Runs the mandatory, calendar and account checks before inserting; if any of them fails,
    ''' nothing is written and False is returned.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = ValidateAddNew()
        If AddNew Then
            AddNew = GGlobal.MCashDesk.AddNewCashDeskModel(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Only the mandatory fields are checked before the paper range and quantity go to
    ''' LinkCashDeskModelPaper; the numbers themselves are not checked here.
    ''' </summary>
    Public Function LinkPaper(ByRef StockDate As GBDate, ByRef StartNum As Integer, ByRef EndNum As Integer, ByRef Quantity As Integer, ByRef Paper As GPaper, ByRef GCommit As Boolean) As Boolean
        LinkPaper = ValidateAddLinkPaper()
        If LinkPaper Then
            LinkPaper = GGlobal.MCashDesk.LinkCashDeskModelPaper(Me, StockDate, StartNum, EndNum, Quantity, Paper, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Removes the paper link without any prior check.
    ''' </summary>
    Public Function UnLinkPaper(ByRef GCommit As Boolean) As Boolean
        UnLinkPaper = GGlobal.MCashDesk.UnlinkCashDeskModelPaper(Me, GCommit)
    End Function

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GCashDeskModel)
        FindByExternalRef = GGlobal.MCashDesk.FindCashDeskModelByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so the outcome is decided by DeleteCashDeskModel alone.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = ValidateDelete()
        If Delete Then
            Delete = GGlobal.MCashDesk.DeleteCashDeskModel(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Runs the same checks as AddNew, but a passing check also stamps UpdateDate with the current
    ''' time before UpdateCashDeskModel receives the record.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = ValidateUpdate()
        If Update Then
            Update = GGlobal.MCashDesk.UpdateCashDeskModel(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' ValidateLinkCompany always returns True, so any company may be linked; SaleContractCustomer
    ''' is forwarded to the link call.
    ''' </summary>
    Public Function LinkCompany(ByRef Company As GCompany, ByRef SaleContractCustomer As GBBoolean, ByRef GCommit As Boolean) As Boolean
        LinkCompany = ValidateLinkCompany(Company)
        If LinkCompany Then
            LinkCompany = GGlobal.MCashDesk.LinkCompany(Me, Company, SaleContractCustomer, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Passes both this model and CashDeskModel to GGlobal.MCashDesk.CopyLink, with no check made
    ''' here.
    ''' </summary>
    Public Function CopyLink(ByRef CashDeskModel As GCashDeskModel, ByRef GCommit As Boolean) As Boolean
        CopyLink = GGlobal.MCashDesk.CopyLink(Me, CashDeskModel, GCommit)
    End Function

    ''' <summary>
    ''' Removes every link of this model in one call, with no check.
    ''' </summary>
    Public Function DeleteAllLink(ByRef GCommit As Boolean) As Boolean
        DeleteAllLink = GGlobal.MCashDesk.DeleteAllLink(Me, GCommit)
    End Function

    Public Function UnLinkCompany(ByRef Company As GCompany, ByRef GCommit As Boolean) As Boolean
        UnLinkCompany = GGlobal.MCashDesk.UnLinkCompany(Me, Company, GCommit)
    End Function

    ''' <summary>
    ''' A read-only query: unlike the Link methods, it takes no GCommit flag.
    ''' </summary>
    Public Function FindLinkCompany(ByRef Company As GCompany) As Boolean
        FindLinkCompany = GGlobal.MCashDesk.FindLinkCompany(Me, Company)
    End Function

    ''' <summary>
    ''' A price group can be linked only when its CompanyCode passes the IsLinkCompany check against
    ''' this model.
    ''' </summary>
    Public Function LinkPriceGroup(ByRef PriceGroup As GPriceGroup, ByRef GCommit As Boolean) As Boolean
        LinkPriceGroup = ValidateLinkPriceGroup(PriceGroup)
        If LinkPriceGroup Then
            LinkPriceGroup = GGlobal.MCashDesk.LinkPriceGroup(Me, PriceGroup, GCommit)
        End If
    End Function

    ''' <summary>
    ''' None of the unlink methods runs a check before delegating.
    ''' </summary>
    Public Function UnLinkPriceGroup(ByRef PriceGroup As GPriceGroup, ByRef GCommit As Boolean) As Boolean
        UnLinkPriceGroup = GGlobal.MCashDesk.UnLinkPriceGroup(Me, PriceGroup, GCommit)
    End Function

    ''' <summary>
    ''' Applies the same company-link rule as price groups, but reports its own error number.
    ''' </summary>
    Public Function LinkGroup(ByRef Group As GGroup, ByRef GCommit As Boolean) As Boolean
        LinkGroup = ValidateLinkGroup(Group)
        If LinkGroup Then
            LinkGroup = GGlobal.MCashDesk.LinkGroup(Me, Group, GCommit)
        End If
    End Function

    Public Function UnLinkGroup(ByRef Group As GGroup, ByRef GCommit As Boolean) As Boolean
        UnLinkGroup = GGlobal.MCashDesk.UnLinkGroup(Me, Group, GCommit)
    End Function

    ''' <summary>
    ''' Applies the same company-link rule to contract customers.
    ''' </summary>
    Public Function LinkContractCustomer(ByRef ContractCustomer As GContractCustomer, ByRef GCommit As Boolean) As Boolean
        LinkContractCustomer = ValidateLinkContractCustomer(ContractCustomer)
        If LinkContractCustomer Then
            LinkContractCustomer = GGlobal.MCashDesk.LinkContractCustomer(Me, ContractCustomer, GCommit)
        End If
    End Function

    Public Function UnLinkContractCustomer(ByRef ContractCustomer As GContractCustomer, ByRef GCommit As Boolean) As Boolean
        UnLinkContractCustomer = GGlobal.MCashDesk.UnLinkContractCustomer(Me, ContractCustomer, GCommit)
    End Function

    Public Property SortOrder() As Long
        Get
            SortOrder = mvarSortOrder
        End Get
        Set(ByVal value As Long)
            mvarSortOrder = value
        End Set
    End Property

    Public Property ExternalRef() As GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal value As GBString)
            mvarExternalRef = value
        End Set
    End Property

    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal value As Byte)
            mvarStatus = value
        End Set
    End Property


    Public Property Label() As GBString

        Get
            Label = mvarLabel
        End Get

        Set(ByVal value As GBString)
            mvarLabel = value
        End Set
    End Property

    Public Property Code() As GBString
        Get
            Code = mvarCode
        End Get

        Set(ByVal value As GBString)
            mvarCode = value
        End Set
    End Property

    Public Property CompanyCode() As GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get

        Set(ByVal value As GBString)
            mvarCompanyCode = value
        End Set
    End Property

    Public Property InsertDate() As GBDate
        Get
            InsertDate = mvarInsertDate
        End Get

        Set(ByVal value As GBDate)
            mvarInsertDate = value
        End Set
    End Property

    Public Property UpdateDate() As GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get

        Set(ByVal value As GBDate)
            mvarUpdateDate = value
        End Set
    End Property


    ''' <summary>
    ''' When False, Validate rejects the model whatever password is given.
    ''' </summary>
    Public Property Valid() As GBBoolean
        Get
            Valid = mvarValid
        End Get

        Set(ByVal value As GBBoolean)
            mvarValid = value
        End Set
    End Property

    Public Property Calendar_CompanyCode() As GBString
        Get
            Calendar_CompanyCode = mvarCalendar_CompanyCode
        End Get

        Set(ByVal value As GBString)
            mvarCalendar_CompanyCode = value
        End Set
    End Property

    Public Property Calendar_Code() As GBString

        Get
            Calendar_Code = mvarCalendar_Code
        End Get

        Set(ByVal value As GBString)
            mvarCalendar_Code = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as ECATNone; no check in this class reads it.
    ''' </summary>
    Public Property Calendar_Type() As GBasic.GBEnum

        Get
            Calendar_Type = mvarCalendar_Type
        End Get

        Set(ByVal value As GBasic.GBEnum)
            mvarCalendar_Type = value
        End Set
    End Property

    ''' <summary>
    ''' Validate compares this value for exact equality with the supplied password, so an empty
    ''' stored password matches only an empty one.
    ''' </summary>
    Public Property Password() As GBString


        Get
            Password = mvarPassword
        End Get

        Set(ByVal value As GBString)
            mvarPassword = value
        End Set
    End Property

    Public Property Account_Code() As GBString

        Get
            Account_Code = mvarAccount_Code
        End Get

        Set(ByVal value As GBString)
            mvarAccount_Code = value
        End Set
    End Property

    Public Property Account_CompanyCode() As GBString
        Get
            Account_CompanyCode = mvarAccount_CompanyCode
        End Get

        Set(ByVal value As GBString)
            mvarAccount_CompanyCode = value
        End Set
    End Property

    Public Property Geographic() As GBBoolean
        Get
            Geographic = mvarGeographic
        End Get
        Set(ByVal value As GBBoolean)
            mvarGeographic = value
        End Set
    End Property

    Public Property LockContractCustomer() As GBBoolean
        Get
            LockContractCustomer = mvarLockContractCustomer
        End Get
        Set(ByVal value As GBBoolean)
            mvarLockContractCustomer = value
        End Set
    End Property

    ''' <summary>
    ''' Checks company code, code and label in that order and stops at the first empty one, so each
    ''' call records at most one error. For example, with CompanyCode and Label both empty, only
    ''' EMandatoryCompanyCode is reported. The res = True guard produces this short-circuit even
    ''' though And evaluates both sides.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim res As Boolean
        res = True
        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGCashDeskModel, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, MyClassName, "Mandatory", , , , "")
            res = False
        End If
        If (res = True) And (mvarCode.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGCashDeskModel, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, MyClassName, "Mandatory", , , , "")
            res = False
        End If
        If (res = True) And (mvarLabel.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGCashDeskModel, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, MyClassName, "Mandatory", , , , "")
            res = False
        End If
        Mandatory = res
    End Function

    ''' <summary>
    ''' An empty calendar company passes; otherwise it must equal the model's own company. For
    ''' example, CompanyCode A with Calendar_CompanyCode B fails with EValidateCalendar.
    ''' </summary>
    Private Function ValidateCalendar() As Boolean
        Dim res As Boolean
        res = True
        If mvarCalendar_CompanyCode.Value <> "" Then
            If (mvarCompanyCode.Value <> mvarCalendar_CompanyCode.Value) Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGCashDeskModel, Error_Renamed.EValidateCalendar, GBasic.GDeclaration.EErrorLevel.ELError, MyClassName, "Mandatory", , , , "")
                res = False
            End If
        End If
        ValidateCalendar = res
    End Function

    ''' <summary>
    ''' Applies the same ownership rule to the account company; Account_Code itself is not checked.
    ''' </summary>
    Private Function ValidateAccount() As Boolean
        Dim res As Boolean
        res = True
        If mvarAccount_CompanyCode.Value <> "" Then
            If (mvarCompanyCode.Value <> mvarAccount_CompanyCode.Value) Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGCashDeskModel, Error_Renamed.EValidateAccount, GBasic.GDeclaration.EErrorLevel.ELError, MyClassName, "ValidateAccount", , , , "")
                res = False
            End If
        End If
        ValidateAccount = res
    End Function

    ''' <summary>
    ''' Always allows the link.
    ''' </summary>
    Private Function ValidateLinkCompany(ByRef DCompany As GCompany) As Boolean
        ValidateLinkCompany = True
    End Function

    ''' <summary>
    ''' output starts True, so if IsLinkCompany leaves it unchanged, the link is allowed. The
    ''' authorisation error is recorded only when the lookup itself succeeds and reports False. A
    ''' failed lookup returns False without adding an error here.
    ''' </summary>
    Private Function ValidateLinkPriceGroup(ByRef PriceGroup As GPriceGroup) As Boolean
        Dim output As Boolean '' true si on peut associer
        Dim btmp As Boolean '' true si association faisable
        output = True
        btmp = GGlobal.MCashDesk.IsLinkCompany(Me, PriceGroup.CompanyCode, output)
        If btmp And (Not output) Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGCashDeskModel, Error_Renamed.EIsLinkPriceGroupAutorisation, GBasic.GDeclaration.EErrorLevel.ELError, MyClassName, "ValidateLinkPriceGroup", , , , "")
            btmp = False
        End If
        ValidateLinkPriceGroup = btmp
    End Function

    Private Function ValidateLinkContractCustomer(ByRef ContractCustomer As GContractCustomer) As Boolean
        Dim output As Boolean '  ' true si on peut associer
        Dim btmp As Boolean
        output = True
        btmp = GGlobal.MCashDesk.IsLinkCompany(Me, ContractCustomer.CompanyCode, output)
        If btmp And (Not output) Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGCashDeskModel, Error_Renamed.EIsLinkContractCustomerAutorisation, GBasic.GDeclaration.EErrorLevel.ELError, MyClassName, "ValidateLinkContractCustomer", , , , "")
            btmp = False
        End If
        ValidateLinkContractCustomer = btmp
    End Function

    Private Function ValidateLinkGroup(ByRef Group As GGroup) As Boolean
        Dim output As Boolean ''' true si on peut associer
        Dim btmp As Boolean
        output = True
        btmp = GGlobal.MCashDesk.IsLinkCompany(Me, Group.CompanyCode, output)
        If btmp And (Not output) Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, EGDDomain.EGDDGCashDeskModel, Error_Renamed.EIsLinkGroupAutorisation, GBasic.GDeclaration.EErrorLevel.ELError, MyClassName, "ValidateLinkPriceGroup", , , , "")
            btmp = False
        End If
        ValidateLinkGroup = btmp
    End Function

    ''' <summary>
    ''' No delete rule exists here, so this always returns True.
    ''' </summary>
    Private Function ValidateDelete() As Boolean

        ValidateDelete = True
    End Function

    ''' <summary>
    ''' Runs the same checks as ValidateAddNew in the same order, each only if the previous one
    ''' passed. The UpdateDate stamp is set only after all three pass, so a rejected update leaves
    ''' the date unchanged.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()

        If ValidateUpdate Then
            ValidateUpdate = ValidateCalendar()
        End If

        If ValidateUpdate Then
            ValidateUpdate = ValidateAccount()
        End If

        If ValidateUpdate Then
            UpdateDate.Value = Now()
        End If
    End Function

    ''' <summary>
    ''' InsertDate is not touched here; it keeps the time set when the object was constructed.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()

        If ValidateAddNew Then
            ValidateAddNew = ValidateCalendar()
        End If

        If ValidateAddNew Then
            ValidateAddNew = ValidateAccount()
        End If
    End Function

    ''' <summary>
    ''' Only the three mandatory fields matter for linking paper; calendar and account ownership are
    ''' not rechecked.
    ''' </summary>
    Private Function ValidateAddLinkPaper() As Boolean
        ValidateAddLinkPaper = Mandatory()
    End Function

    ''' <summary>
    ''' Sets defaults on the wrappers allocated in New, and must run after them because each line
    ''' writes through .Value. Account_Code and ExternalRef are not assigned here.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarPassword.Value = ""
        mvarValid.Value = True
        ' Both dates start at construction time, and Update later moves only UpdateDate forward.
        mvarInsertDate.Value = Now()
        mvarUpdateDate.Value = Now()
        mvarStatus = 1
        mvarCalendar_CompanyCode.Value = ""
        mvarCalendar_Code.Value = ""
        mvarCalendar_Type.Value = GDeclaration.ECalendarType.ECATNone
        mvarAccount_CompanyCode.Value = ""
        mvarGeographic.Value = False
        mvarLockContractCustomer.Value = False

    End Sub
    ''' <summary>
    ''' Allocates every wrapper field first and only then calls Class_Initialize_Renamed; reversing
    ''' the order would make the initializer dereference Nothing.
    ''' </summary>
    Public Sub New()
        mvarUpdateDate = New GBDate
        mvarInsertDate = New GBDate
        mvarCompanyCode = New GBString
        mvarCode = New GBString
        mvarLabel = New GBString
        mvarPassword = New GBString
        mvarCalendar_Code = New GBString
        mvarCalendar_CompanyCode = New GBString
        mvarCalendar_Type = New GBasic.GBEnum
        mvarAccount_Code = New GBString
        mvarAccount_CompanyCode = New GBString
        mvarValid = New GBBoolean
        mvarGeographic = New GBBoolean
        mvarLockContractCustomer = New GBBoolean
        mvarExternalRef = New GBString
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' This method and the next two fill the caller's collection through the price group, contract
    ''' customer and ticket group managers, keyed on this model, and return their success flag.
    ''' </summary>
    Public Function GetAllowedPGList(ByRef pgList As GCollectionGCodeAndCompany) As Boolean
        GetAllowedPGList = GGlobal.MPriceGroup.GetCDMAllowedPGList(Me, pgList)
    End Function

    Public Function GetAllowedCCList(ByRef ccList As GCollectionGCodeAndCompany) As Boolean
        GetAllowedCCList = GGlobal.MContractCustomer.GetAllowedCCListFromCashDeskModel(Me, ccList)
    End Function

    Public Function GetGroupTicketList(ByRef grpList As GCollectionGCodeAndCompany) As Boolean
        GetGroupTicketList = GGlobal.MTicketGroup.GetGroupTicketListFromCashDeskModel(Me, grpList)
    End Function

    ''' <summary>
    ''' The format depends on the presentation setting stored for this model's company under the
    ''' sale-profile data type. For example, Code C1 and Label Front give Front, C1 Front or Front
    ''' (C1). With no setting, or any other representation, it falls back to Object.ToString, which
    ''' gives the type name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim pr As GDataPresentation
        pr = GData.GDataProxy.GetDataPresentation(CompanyCode.Value, GData.GDeclaration.EDataType.EDTSaleProfile)
        If Not pr Is Nothing Then
            Select Case pr.Representation
                Case GData.GDeclaration.ERepresentation.ERName
                    ToString = mvarLabel.Value
                Case GData.GDeclaration.ERepresentation.ERCodeName
                    ToString = mvarCode.Value & " " & mvarLabel.Value
                Case GData.GDeclaration.ERepresentation.ERNameCode
                    ToString = mvarLabel.Value & " (" & mvarCode.Value & ")"
                Case Else
                    Return MyBase.ToString
            End Select
        Else
            Return MyBase.ToString
        End If

    End Function


End Class
