' Holds one cash desk record as a set of wrapped field values, and hands every lookup, link and
' persistence call to GGlobal.MCashDesk, passing itself as the record. AddNew and Update first run
' local validation and reach the store only if it passes. Validation checks the required fields
' first, then the sale and order checks that depend on the company, and records each failure
' through GGlobal.GDI.Error. The sale profile list is loaded lazily once per instance and reused
' by GetCashDeskModels, which turns it into an ordered model list with duplicates removed.
' GetCurrentCashDesk resolves the desk for the current lock key once and returns that same result
' on every later call.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GDevice


''' <summary>
''' Persistence methods return False without calling the store when local validation fails, so
''' callers should read the recorded error rather than assume a store failure.
''' </summary>
Public Class GCashDesk
    Private mvarUpdateDate As New GBasic.GBDate
    Private mvarInsertDate As New GBasic.GBDate
    Private mvarCompanyCode As New GBasic.GBString
    Private mvarSale As New GBasic.GBBoolean
    Private mvarTicketMachine As New GBasic.GBBoolean
    Private mvarLockKey As New GBasic.GBString
    Private mvarCode As New GBasic.GBString
    Private mvarLabel As New GBasic.GBString
    ''' <summary>
    ''' Plain Byte rather than a wrapped value; the constructor sets it to 1 and no validation or
    ''' store call in this class reads it.
    ''' </summary>
    Private mvarStatus As Byte
    Private mvarCalendar_Code As New GBasic.GBString
    Private mvarCalendar_CompanyCode As New GBasic.GBString
    Private mvarCalendar_Type As New GBasic.GBEnum
    Private mvarCashDeskModel_CompanyCode As New GBasic.GBString
    Private mvarCashDeskModel_Code As New GBasic.GBString
    Private mvarCashDeskType_Code As New GBasic.GBString
    Private mvarOrder As New GBasic.GBBoolean
    Private mvarExternalRef As New GBasic.GBString
    Private mvarNetworkPath As New GBasic.GBString
    Private mvarSiteProfileCode As New GBasic.GBString
    Private _AutoReceiveInventory As Boolean
    Private _AutoSendShift As Boolean
    Private _UseFtp As Boolean

    ''' <summary>
    ''' Public fields with no accessor logic; apart from the defaults set in the initializer, this
    ''' class never reads or checks them, so any rules on their values live outside this class.
    ''' </summary>
    Public AutomatUserCode As New GBasic.GBString
    Public AutomatCaskDeskModelCode As New GBasic.GBString
    Public APaymentType_CompanyCode As New GBasic.GBString
    Public AutomatPaymentType As New GBasic.GBString
    Public ACashPaymentType_CompanyCode As New GBasic.GBString
    Public AutomatCashPaymentType As New GBasic.GBString
    Public AutomatStopCashDeskHour As New GBasic.GBDate
    Public AutomatChangeValidityHour As New GBasic.GBDate
    Public AutomatSendTransactionsHour As New GBasic.GBDate
    Public AutomatMaxAmountPayment As New GBasic.GBDouble
    Public AutomatLanguage1 As Integer
    Public AutomatLanguage2 As Integer
    Public AutomatLanguage3 As Integer
    Public AutomatLanguage4 As Integer
    Public AutomatLanguage5 As Integer
    Public AutomatLanguage6 As Integer
    Public AutomatType As New GBasic.GBEnum
    Public AutomatReceiptRequired As New GBasic.GBBoolean
    Public AutomatForceDeposit As New GBasic.GBBoolean
    Public AutomatDisplayMode As GDeclaration.EAutomatDisplayMode
    Public AutomatRestartHour As New GBasic.GBDate
    Public AutomatDisplayTermAmount As New GBasic.GBBoolean
    Public AutomatSendOnDisk As New GBasic.GBBoolean
    Public AutomatStartHour As New GBasic.GBDate
    Public AReloadPGroup_CompanyCode As New GBasic.GBString
    Public AutomatReloadPriceGroupCode As New GBasic.GBString
    Public AExtensionPGroup_CompanyCode As New GBasic.GBString
    Public AutomatExtensionPriceGroupCode As New GBasic.GBString
    Public AReloadEnabled As New GBasic.GBBoolean
    Public AExtensionEnabled As New GBasic.GBBoolean
    Public APayLaterEnabled As New GBasic.GBBoolean
    Public APayLaterFilter_CompanyCode As New GBasic.GBString
    Public APayLaterFilter_GroupType As New GBasic.GBString
    Public APayLaterFilter_Code As New GBasic.GBString
    Public KeepPermissionData As New GBasic.GBBoolean

    ''' <summary>
    ''' The position of each member, starting at 0, is the code passed to Error.Init alongside
    ''' message set 29, so reordering members changes the reported codes.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
        EMandatoryLockKey
        ESaleCashDeskOK
        EOrderCashDeskOK
    End Enum

    Public Shared Function MakeItemList(Company As GCompany) As GItemList
        ' Builds the default pick list for the "CashDesk" entity through GGData, with the same
        ' fixed arguments as the variant without a code.
        Return GGData.MakeDefaultItemList("CashDesk", Company, False, 2)
    End Function

    Public Shared Function MakeItemListWithoutCode(Company As GCompany, WithSuppliers As Boolean) As GItemList
        Return GGData.MakeDefaultItemListWithoutCode("CashDesk", Company, False, 2)
    End Function

    Public Property AutoReceiveInventory As Boolean
        Get
            Return _AutoReceiveInventory
        End Get
        Set(value As Boolean)
            _AutoReceiveInventory = value
        End Set
    End Property

    Public Property AutoSendShift As Boolean
        Get
            Return _AutoSendShift
        End Get
        Set(value As Boolean)
            _AutoSendShift = value
        End Set
    End Property


    Public Property UseFtp As Boolean
        Get
            Return _UseFtp
        End Get
        Set(value As Boolean)
            _UseFtp = value
        End Set
    End Property

    ''' <summary>
    ''' Lookup and link methods below are thin wrappers that pass Me as the subject record to
    ''' GGlobal.MCashDesk and return its result unchanged.
    ''' </summary>
    Public Function FindMaster(MasterCashDesk As GCashDesk, TFunction As GDeclaration.ETransmissionDirection) As Boolean
        FindMaster = GGlobal.MCashDesk.FindMaster(Me, MasterCashDesk, TFunction)
    End Function

    Public Function FindSlaves(TFunction As GDeclaration.ETransmissionDirection, ByRef slaves As GCollectionGCashDesk) As Boolean
        FindSlaves = GGlobal.MCashDesk.FindSlaves(Me, TFunction, slaves)
    End Function

    Public Function FindWithLockKey(ByRef CompanyCode As GBasic.GBString, ByRef lockKey As GBasic.GBString) As Boolean
        ' The lookup fills Me from the record whose lock key matches, so this instance's fields
        ' are overwritten when a match is found.
        FindWithLockKey = GGlobal.MCashDesk.FindCashDeskWithLockKey(lockKey.Value, Me)
    End Function

    Public Shared Function GetCurrentCashDesk() As GCashDesk
        ' Static locals keep their values across calls for the whole program, shared by every
        ' caller, so the lookup below runs at most once.
        Static GFound As Boolean = False
        Static GCurrentCashDesk As GCashDesk

        If GFound = False Then
            ' The flag is set before the lookup, so a failed lookup is not retried: every later
            ' call also returns Nothing.
            GFound = True
            GCurrentCashDesk = New GCashDesk
            ' The lock key comes from GB.GetLockKey, not from any instance field, so the result
            ' does not depend on which GCashDesk the caller holds.
            If GGlobal.MCashDesk.FindCashDeskWithLockKey(UpgradeSupport.GBasicGBGlobal_definst.GB.GetLockKey(), GCurrentCashDesk) = False Then
                GCurrentCashDesk = Nothing
            End If
        End If

        GetCurrentCashDesk = GCurrentCashDesk
    End Function

    Public Function LinkMaster(ByRef MasterCashDesk As GCashDesk, ByRef TFunction As GDeclaration.ETransmissionDirection, ByRef GCommit As Boolean) As Boolean
        LinkMaster = GGlobal.MCashDesk.LinkMaster(Me, MasterCashDesk, TFunction, GCommit)
    End Function

    Public Function DeleteAllMasters(ByRef GCommit As Boolean) As Boolean
        DeleteAllMasters = GGlobal.MCashDesk.DeleteAllMasters(Me, GCommit)
    End Function

    Shared Function FindByExternalRef(ExternalRef As GBString) As GGenericCollection(Of GCashDesk)
        Return GGlobal.MCashDesk.FindCashDeskByExternalRef(ExternalRef)
    End Function
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        ' When validation fails, AddNew is never assigned and returns the default False.
        If ValidateAddNew() Then
            AddNew = GGlobal.MCashDesk.AddNewCashDesk(Me, GCommit)
        End If
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        ' ValidateDelete always returns True, so Delete always reaches the store.
        If ValidateDelete() Then
            Delete = GGlobal.MCashDesk.DeleteCashDesk(Me, GCommit)
        End If
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        ' Validation also stamps UpdateDate, so the stored record carries the time of this call.
        If ValidateUpdate() Then
            Update = GGlobal.MCashDesk.UpdateCashDesk(Me, GCommit)
        End If
    End Function

    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)

            mvarExternalRef = Value
        End Set
    End Property

    Public Property NetworkPath() As GBasic.GBString
        Get
            NetworkPath = mvarNetworkPath
        End Get
        Set(ByVal Value As GBasic.GBString)

            mvarNetworkPath = Value
        End Set
    End Property

    Public Property SiteProfileCode() As GBasic.GBString
        Get
            SiteProfileCode = mvarSiteProfileCode
        End Get
        Set(ByVal Value As GBasic.GBString)

            mvarSiteProfileCode = Value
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

    '10/05/06 field Status no longer exist but accept this property to be compatible with GCentral V2.07

    Public Property Sale() As GBasic.GBBoolean
        Get
            Sale = mvarSale
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarSale = Value
        End Set
    End Property

    Public Property Order() As GBasic.GBBoolean
        Get
            Order = mvarOrder
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarOrder = Value
        End Set
    End Property

    Public Property TicketMachine() As GBasic.GBBoolean
        Get
            TicketMachine = mvarTicketMachine
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarTicketMachine = Value
        End Set
    End Property

    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property

    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property

    Public Property lockKey() As GBasic.GBString
        Get
            lockKey = mvarLockKey
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLockKey = Value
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

    Public Property Calendar_CompanyCode() As GBasic.GBString
        Get
            Calendar_CompanyCode = mvarCalendar_CompanyCode
        End Get
        Set(value As GBasic.GBString)
            mvarCalendar_CompanyCode = value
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

    Public Property Calendar_Type() As GBasic.GBEnum
        Get
            Calendar_Type = mvarCalendar_Type
        End Get
        Set(ByVal Value As GBasic.GBEnum)
            mvarCalendar_Type = Value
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


    Public Property CashDeskModel_CompanyCode() As GBasic.GBString
        Get
            CashDeskModel_CompanyCode = mvarCashDeskModel_CompanyCode
        End Get
        Set(value As GBasic.GBString)
            mvarCashDeskModel_CompanyCode = value
        End Set
    End Property

    Public Property CashDeskModel_Code() As GBasic.GBString
        Get
            CashDeskModel_Code = mvarCashDeskModel_Code
        End Get
        Set(value As GBasic.GBString)
            mvarCashDeskModel_Code = value
        End Set
    End Property

    Public Property CashDeskType_Code() As GBasic.GBString
        Get
            CashDeskType_Code = mvarCashDeskType_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCashDeskType_Code = Value
        End Set
    End Property

    Private Function Mandatory() As Boolean
        Mandatory = True

        ' Each later check is guarded by "Mandatory And", so only the first missing field is
        ' reported. Example: with an empty company code and an empty label, only
        ' EMandatoryCompanyCode is recorded and the function returns False.
        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 29, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCashDesk", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        If Mandatory And mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 29, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCashDesk", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        If Mandatory And mvarLabel.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 29, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GCashDesk", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        ' The lock key is required because GetCurrentCashDesk and FindWithLockKey locate desks by
        ' it.
        If Mandatory And mvarLockKey.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 29, Error_Renamed.EMandatoryLockKey, GBasic.GDeclaration.EErrorLevel.ELError, "GCashDesk", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function
    Private Function ValidateUpdate() As Boolean
        ' AndAlso skips the company lookup in IsSaleCashDeskOk when a required field is missing,
        ' so at most one error is recorded per attempt.
        ValidateUpdate = Mandatory() AndAlso IsSaleCashDeskOk()

        If ValidateUpdate Then
            ' Stamped only after both checks pass, so a rejected update leaves UpdateDate as it
            ' was.
            UpdateDate.Value = Now()
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the company is found and every check that applies passes. An early
    ''' Exit Function leaves the return value at its default False.
    ''' </summary>
    Private Function IsSaleCashDeskOk() As Boolean

        Dim Company As New GCompany
        Dim gDongleAndFunctionOk As Boolean

        ' If the company cannot be found, the result is False and no error is recorded here.
        If GGlobal.GDI.FindCompany(CompanyCode, Company) Then

            If Sale.Value Then
                ' The sale desk check through SaleCashDeskIsOk runs only for sale desks of
                ' companies without a dongle.
                If Not Company.WithDongle.Value Then    'sale & no dongle
                    If GGlobal.MCashDesk.SaleCashDeskIsOk(Me, Company) = False Then
                        GGlobal.GDI.Error.Init(GGlobal.MMessage, 29, Error_Renamed.ESaleCashDeskOK, GBasic.GDeclaration.EErrorLevel.ELError, "GCashDesk", "ESaleCashDeskOK", "", "", 0, "")
                        Exit Function
                    End If
                End If

                ' A CDKOrderLimit of zero or less turns the order check off entirely.
                If Company.CDKOrderLimit > 0 Then
                    If GGlobal.MCashDesk.OrderCashDeskIsOk(Me, Company) = False Then
                        GGlobal.GDI.Error.Init(GGlobal.MMessage, 29, Error_Renamed.EOrderCashDeskOK, GBasic.GDeclaration.EErrorLevel.ELError, "GCashDesk", "ESaleCashDeskOK", "", "", 0, "")
                        Exit Function
                    End If
                End If
            End If

            ' For a company with a dongle this check runs whether or not Sale is set. Example:
            ' WithDongle True, CDKOrderLimit 5 and Sale True run OrderCashDeskIsOk twice, once in
            ' each block; with Sale False it runs only here.
            If Company.WithDongle.Value Then
                If Company.CDKOrderLimit > 0 Then
                    If GGlobal.MCashDesk.OrderCashDeskIsOk(Me, Company) = False Then
                        GGlobal.GDI.Error.Init(GGlobal.MMessage, 29, Error_Renamed.EOrderCashDeskOK, GBasic.GDeclaration.EErrorLevel.ELError, "GCashDesk", "ESaleCashDeskOK", "", "", 0, "")
                        Exit Function
                    End If
                End If
            End If
            ' Reached only when no check above exited early.
            gDongleAndFunctionOk = True
        End If
        IsSaleCashDeskOk = gDongleAndFunctionOk

    End Function

    Public Function GetAuthorization() As Short
        Return GGlobal.MCashDesk.GetAuthorization(Me)
    End Function

    Public Function IsOkToCopyGDFrom(ByRef CompanyCode As GBasic.GBString, ByRef CashdeskCode As GBasic.GBString) As Boolean
        Return GGlobal.MCashDesk.IsOkToCopyGDFrom(Me, CompanyCode, CashdeskCode)
    End Function

    Public Function IsOkToCopyCashStateFrom(ByRef CompanyCode As GBasic.GBString, ByRef CashdeskCode As GBasic.GBString) As Boolean
        Return GGlobal.MCashDesk.IsOkToCopyCashStateFrom(Me, CompanyCode, CashdeskCode)
    End Function

    Public Function IsMasterCashDeskForAccounting() As Boolean
        Return GGlobal.MCashDesk.IsMasterCashDeskForAccounting(Me)
    End Function

    Public Function IsCentral() As Boolean
        ' The function's own return variable is passed as the second argument instead of being
        ' assigned from a returned value.
        GGlobal.MCashDesk.IsCentral(Me, IsCentral)
    End Function

    Public Function TypeCodeIs(ByRef pi_types As Short) As Boolean
        TypeCodeIs = GGlobal.MCashDesk.TypeCodeIs(Me, pi_types)
    End Function


    Public Function Connect(ByRef CashDeskModel As GCashDeskModel, ByRef UserCode As GBasic.GBString, ByRef Mode As Byte) As Boolean
        Connect = GGlobal.MCashDesk.ConnectCashDesk(Me, CashDeskModel, UserCode, Mode)
    End Function

    Public Function Disconnect(ByRef Mode As Byte) As Boolean
        Disconnect = GGlobal.MCashDesk.DisconnectCashDesk(Me, Mode)
    End Function

    Private Function ValidateAddNew() As Boolean
        ' Unlike ValidateUpdate, this stamps no dates; InsertDate and UpdateDate keep the values
        ' set at construction unless the caller changed them.
        ValidateAddNew = Mandatory() AndAlso IsSaleCashDeskOk()
    End Function

    Public Function IsCashDeskModelsLinked() As Boolean
        ' The cache is filled here as well as in GetSaleProfiles, so whichever method runs first
        ' does the load.
        If SaleProfiles Is Nothing Then
            SaleProfiles = GetSaleProfiles()
        End If
        ' The Nothing test is needed because the store may return Nothing; in that case the next
        ' call tries the load again.
        Return SaleProfiles IsNot Nothing AndAlso SaleProfiles.Count > 0
    End Function


    Public Function GetCashDeskModels() As List(Of GCashDeskModel)
        If SaleProfiles Is Nothing Then
            SaleProfiles = GetSaleProfiles()
        End If
        ' Returns Nothing, not an empty list, when no profile list could be loaded. An empty
        ' profile list gives an empty result.
        If Not SaleProfiles Is Nothing Then
            Dim fCDKModels As New SortedList(Of String, GCashDeskModel)
            Dim res As New List(Of GCashDeskModel)
            For Each cdk In SaleProfiles
                Dim cdkModel As New GCashDeskModel
                ' Profiles whose model cannot be found are skipped silently, so the result can be
                ' shorter than the profile list.
                If GGlobal.MCashDesk.FindCashDeskModel(New GBasic.GBString(cdk.CompanyCode), New GBasic.GBString(cdk.Code), cdkModel) Then
                    ' The key pads SortOrder to four digits so string order matches numeric order.
                    ' Example: SortOrder 7 and code "B2" give a key starting "0007B2", which sorts
                    ' before "0012A1".
                    Dim sOrder As String = cdkModel.SortOrder.ToString("0000") & cdkModel.Code.Value & "|" & cdk.CompanyCode
                    ' Assigning by key means a model reached through two profiles with the same
                    ' company, order and code appears once.
                    fCDKModels(sOrder) = cdkModel
                End If
            Next
            ' SortedList yields its values in key order, so the result follows SortOrder, then
            ' model code, then company code.
            res.AddRange(fCDKModels.Values)
            Return res
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Nothing means "not loaded yet". Once a list is loaded it is never cleared by this class, so
    ''' later changes made through LinkSaleProfiles or UnlinkSaleProfiles are not reflected on this
    ''' instance.
    ''' </summary>
    Private SaleProfiles As List(Of GBasic.GCodeAndCompany)
    Public Function GetSaleProfiles() As List(Of GBasic.GCodeAndCompany)
        If SaleProfiles Is Nothing Then
            SaleProfiles = GGlobal.MCashDesk.GetCashDeskSaleProfiles(Me)
        End If
        Return SaleProfiles
    End Function
    ''' <summary>
    ''' Inside this method the parameter hides the SaleProfiles field, so the list passed in goes to
    ''' the store and the cached list is left unchanged.
    ''' </summary>
    Public Function LinkSaleProfiles(SaleProfiles As List(Of GBasic.GCodeAndCompany), GCommit As Boolean) As Boolean
        Return GGlobal.MCashDesk.LinkSaleProfiles(Me, SaleProfiles, GCommit)
    End Function
    Public Function UnlinkSaleProfiles(GCommit As Boolean) As Boolean
        Return GGlobal.MCashDesk.UnlinkSaleProfiles(Me, GCommit)
    End Function

    ''' <summary>
    ''' Sets the starting state of a new record. The field initializers have already created every
    ''' wrapper, so this only assigns their values.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        ' Both timestamps start at the construction time; only UpdateDate is refreshed later, by
        ' ValidateUpdate.
        mvarInsertDate.Value = Now()
        mvarUpdateDate.Value = Now()

        mvarSale.Value = False
        mvarOrder.Value = False
        mvarTicketMachine.Value = False
        mvarLockKey.Value = ""

        mvarCalendar_CompanyCode.Value = ""
        mvarCalendar_Code.Value = ""
        mvarCalendar_Type.Value = 0
        ' Status starts at 1 even though nothing in this class reads it.
        mvarStatus = 1

        mvarCashDeskModel_Code.Value = ""
        mvarCashDeskModel_CompanyCode.Value = ""

        AutomatDisplayTermAmount.Value = True
        AutomatReceiptRequired.Value = False
        AutomatDisplayMode = GDeclaration.EAutomatDisplayMode.SingleScreen
        AutomatSendOnDisk.Value = False
        AutomatStopCashDeskHour.Value = Nothing
        AutomatChangeValidityHour.Value = Nothing
        AutomatSendTransactionsHour.Value = Nothing
        AutomatRestartHour.Value = Nothing
        AutomatStartHour.Value = Nothing
        AutomatMaxAmountPayment.Value = 0
        ' The first language slot starts at 0 and the other five at -1; only these initial values
        ' are set here.
        AutomatLanguage1 = 0
        AutomatLanguage2 = -1
        AutomatLanguage3 = -1
        AutomatLanguage4 = -1
        AutomatLanguage5 = -1
        AutomatLanguage6 = -1
        AutomatType.Value = 0
        mvarCashDeskType_Code.Value = ""

        ' Sets the cache to its "not loaded" state, so the first call to GetSaleProfiles,
        ' IsCashDeskModelsLinked or GetCashDeskModels queries the store.
        SaleProfiles = Nothing

    End Sub

    Public Sub New()
        MyBase.New()
        ' Must run after MyBase.New so that the field initializers have already created the
        ' wrapper objects this method assigns.
        Class_Initialize_Renamed()
    End Sub
End Class
