' Holds the status enumerations, shared library accessors and three result and configuration
' classes used when reading a keycard or barcode and selling on top of it. ReadKCView is the core:
' each constructor asks the current access control for the carrier's permissions and wraps each
' one in a GPermission through LoadPermissions. It then runs Init, which decides reload, extension
' and pay-later eligibility depending on the GGlobal flags. Loading must come before Init, because
' CheckPermissions and CheckPayLater read the permission list and the layer-validity flag that
' loading fills. Callers then read the outcome through read-only properties and price-category
' factories, while SaleChannelConfig builds service addresses from one base URL.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GBasic.GBasicToolbox
Imports SelraLia.SelraLiaToolbox
Imports GData
Imports GCard
Imports GDevice
Imports GGCardSystem
Imports GSale
Imports GTransmission

#Region "Enumérations, Types et Constantes"

''' <summary>
''' Result codes for a keycard read. Only Success makes the keycard constructor of ReadKCView load
''' permissions, and InvalidBarcode is set by the barcode constructor when the permission request
''' fails.
''' </summary>
Public Enum CheckKCStatus
    Success
    NoKeycard
    UnreadableKeycard
    DeviceNotReady
    KeyDetectorNotFound
    InvalidOperation
    CommunicationDeviceError
    InvalidBarcode
End Enum

'-------------------------------------------------------------------------
' Gestion d'une carte
'-------------------------------------------------------------------------

Public Enum PayLaterStatusEnum
    ''' <summary>
    ''' Pay-later outcome computed by ReadKCView. NotApplicable is the starting value and stays when
    ''' nothing applies, ErrorB2B comes from a contract-customer conflict, and NeedToBeExtended is
    ''' the only value for which the pay-later credit and price category are produced.
    ''' </summary>
    NotApplicable
    RemoteDatabaseDisconnected
    FailedToRetrievePermissionDataFromRemoteDatabase
    StillValid
    ErrorB2B
    NeedToBeExtended
End Enum

''' <summary>
''' Reload outcome computed by CheckPermissions. NotApplicable remains when the read failed or
''' reload is disabled, and only ReloadOK makes CanReload true.
''' </summary>
Public Enum ReloadStatusEnum
    ReloadOK
    AlreadyValidPermission
    NotReusable
    DataCarrierFull
    NotApplicable
    ChipID_not_supported
End Enum

''' <summary>
''' Per-permission state held in GPermission.PReloadStatus. CheckPermissions may turn CanExtend into
''' CannotExtend but never the reverse, and NumberOfExtendablePermissions counts the CanExtend ones.
''' </summary>
Friend Enum PReloadStatusEnum
    NoLongerValid
    CannotExtend
    CanExtend
End Enum

'-------------------------------------------------------------------------
' Gestion des notifications
'-------------------------------------------------------------------------

Public Enum SeverityLevel
    Info
    Warn
    ''' <summary>
    ''' Brackets are required because Error is a reserved word in Visual Basic.
    ''' </summary>
    [Error]
End Enum

Public Enum GetNotificationsResult
    ErrorOccured
    NotConfigured
    NoneFound
    OK
End Enum

Public Enum EvoKDModel
    KDDuo
    KDGate
End Enum

Public Enum MediaType
    Contactless
    Paper
End Enum

#End Region

#Region "classes"

''' <summary>
''' Creates one instance of each library's global object when the module is first used and exposes
''' its root object through a short Friend field, such as GD or GSL, for the rest of the assembly.
''' Module fields initialize in declaration order, so each private instance exists before the Friend
''' field that reads from it.
''' </summary>
Friend Module UpgradeSupport
    Private GBasicGBGlobal_definst As New GBasic.GBGlobal()
    Friend GB As GBasic.GGBasic = GBasicGBGlobal_definst.GB
    Private DallaBexGGCGlobal_definst As New DallaBex.GGCGlobal()
    Friend GGC As DallaBex.GDallaBex = DallaBexGGCGlobal_definst.GGC
    Private GTransmissionGTGlobal_definst As New GTransmission.GTGlobal()
    Friend GT As GTransmission.GGTransmission = GTransmissionGTGlobal_definst.GT
    Private GUIGUIGlobal_definst As New GUI.GUIGlobal()
    Friend GU As GUI.GGUI = GUIGUIGlobal_definst.GU
    Private GGCardSystemGCSGlobal_definst As New GGCardSystem.GCSGlobal()
    Friend GGCS As GGCardSystem.GGGCardSystem = GGCardSystemGCSGlobal_definst.GGCS
    Private GCardGCGlobal_definst As New GCard.GCGlobal()
    Friend GC As GCard.GGCard = GCardGCGlobal_definst.GC
    Private GSaleGSLGlobal_definst As New GSale.GSLGlobal()
    Friend GSL As GSale.GGSale = GSaleGSLGlobal_definst.GSL
    Private GSDControlGSDGlobal_definst As New GSDControl.GSDGlobal()
    Friend GGSDC As GSDControl.GGSDControl = GSDControlGSDGlobal_definst.GGSDC
    Private GDeviceGDevGlobal_definst As New GDevice.GDevGlobal()
    Friend GDev As GDevice.GGDevice = GDeviceGDevGlobal_definst.GDev
    Private GDataGDGlobal_definst As New GData.GDGlobal()
    Friend GD As GData.GGData = GDataGDGlobal_definst.GD
    '-End of UpgradeSupport
End Module

''' <summary>
''' Immutable record of one print failure: its error code, the serial number concerned and the
''' serial numbers reported as blocked. The constructor is Friend, so only this assembly creates
''' instances.
''' </summary>
Public Class PrintErrorDetail

    Private _code As GDeclaration.EPrintError
    Private _blockedSerialNumbers As List(Of String)
    Private _serialNumber As String

    Friend Sub New(code As GDeclaration.EPrintError, serialNumber As String, blockedSerialNumbers As List(Of String))
        _code = code
        _serialNumber = serialNumber
        _blockedSerialNumbers = blockedSerialNumbers
    End Sub

    Public ReadOnly Property ErrorCode As GDeclaration.EPrintError
        Get
            Return _code
        End Get
    End Property

    Public ReadOnly Property SerialNumber As String
        Get
            Return _serialNumber
        End Get
    End Property

    ''' <summary>
    ''' Returns a new array on each call, so callers cannot change the stored list. Returns Nothing
    ''' rather than an empty array when the list was given as Nothing.
    ''' </summary>
    Public ReadOnly Property BlockedSerialNumbers As String()
        Get
            If _blockedSerialNumbers Is Nothing Then
                Return Nothing
            End If
            Return _blockedSerialNumbers.ToArray()
        End Get
    End Property
End Class

''' <summary>
''' Result of reading one data carrier, either a keycard or a barcode. All decisions are made once
''' in the constructor, and the members afterwards only report them or build price categories from
''' them.
''' </summary>
Public Class ReadKCView

    Private _permissions As List(Of GPermission)
    Private _kcview As CheckKCView
    Private _reloadStatus As ReloadStatusEnum
    ''' <summary>
    ''' True only when CheckPermissions finds every loaded permission NoLongerValid, which also
    ''' holds when the list is empty. It stays False if CheckPermissions never runs or stops early
    ''' on an unsupported chip.
    ''' </summary>
    Private _isNoLongerValid As Boolean
    ''' <summary>
    ''' Raised by CheckExistingLayers or LoadPermissions and never cleared. CheckPermissions uses it
    ''' to treat a single-layer carrier as full.
    ''' </summary>
    Private _isAtLeastOneLayerValid As Boolean
    Private _payLaterStatus As PayLaterStatusEnum
    Private _payLaterRemainingCredit As Integer
    Private _payLaterPriceGroup As GData.GPriceGroup
    ''' <summary>
    ''' Read by GetExtensionPriceCategories for its extension ticket codes, so it must be set
    ''' whenever a permission is extendable.
    ''' </summary>
    Friend PermissionToBeExtended As GPermission
    ''' <summary>
    ''' These three are filled by CheckPayLater when pay-later data is found, even if the status
    ''' then ends as ErrorB2B.
    ''' </summary>
    Friend PayLaterPermission As GPermission
    Friend PayLaterData As GSDControl.PaylaterView
    Friend PayLaterContractCustomer As GData.GContractCustomer

    ''' <summary>
    ''' Keycard path. When the read did not succeed, nothing is loaded and Init is skipped, so every
    ''' status stays NotApplicable. In DTA mode, a carrier with no layers skips the permission
    ''' lookup and the layer check, but Init still runs on an empty list.
    ''' </summary>
    Friend Sub New(kcview As CheckKCView, datetimeCheckValid As DateTime)
        _kcview = kcview
        _permissions = New List(Of GPermission)()
        _payLaterStatus = PayLaterStatusEnum.NotApplicable
        _reloadStatus = ReloadStatusEnum.NotApplicable
        If kcview.Status = CheckKCStatus.Success Then
            ' Both operands of And are evaluated, so the carrier and its Layers collection are
            ' read even when the access control type is not DTA.
            If Not (GSDControl.GAccessControl.CurrentAccessControlType = GSDControl.GAccessControl.AccessControlTypeEnum.DTA And _kcview.DataCarrier.Layers.Count = 0) Then
                Dim response As GSDControl.PermissionResponseView = GSDControl.GAccessControl.CurrentAccessControl.GetKeycardPermissions(GGlobal.UI.CompanyCode.Value, _kcview.DataCarrier)
                LoadPermissions(response, datetimeCheckValid)
                CheckExistingLayers()
            End If
            Init()
        End If
    End Sub

    ''' <summary>
    ''' Barcode path. dataCarrierId is handed to GetBarCodePermissions and then used to build the
    ''' success view. A failed request keeps the error message in an InvalidBarcode view and skips
    ''' loading and Init. CheckExistingLayers is not called here, so only LoadPermissions can raise
    ''' the layer-validity flag.
    ''' </summary>
    Friend Sub New(barcode As String, datetimeCheckValid As DateTime)
        _permissions = New List(Of GPermission)()
        _payLaterStatus = PayLaterStatusEnum.NotApplicable
        _reloadStatus = ReloadStatusEnum.NotApplicable
        Dim response As GSDControl.PermissionResponseView
        Dim dataCarrierId As GSDControl.DataCarrierIdView = Nothing
        response = GSDControl.GAccessControl.CurrentAccessControl.GetBarCodePermissions(GGlobal.UI.CompanyCode.Value, barcode, dataCarrierId)
        If Not response.RequestStatus.Value Then
            _kcview = New CheckKCView(CheckKCStatus.InvalidBarcode, response.RequestStatus.ErrorMessage)
        Else
            _kcview = New CheckKCView(dataCarrierId)
            LoadPermissions(response, datetimeCheckValid)
            Init()
        End If
    End Sub

    ''' <summary>
    ''' Sets the layer-validity flag when any layer's application number is not one that
    ''' KDHelper.IsApplicationSki accepts. It does nothing when there is no carrier or no layer
    ''' list.
    ''' </summary>
    Private Sub CheckExistingLayers()
        Dim dataCarrier As GKDLibCS.RFDataCarrier = _kcview.DataCarrier
        If dataCarrier IsNot Nothing Then
            If dataCarrier.Layers Is Nothing Then
                Return
            End If
            For Each layer As GKDLibCS.RFLayer In dataCarrier.Layers
                If Not GKDLibCS.KDHelper.IsApplicationSki(layer.ApplicationNumber) Then
                    _isAtLeastOneLayerValid = True
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' A global contract customer makes pay-later ErrorB2B and skips both checks, so the reload
    ''' status stays NotApplicable. Otherwise CheckPermissions runs before CheckPayLater, and either
    ''' one runs only when its flags allow it.
    ''' </summary>
    Private Sub Init()
        If GGlobal.ContractCustomer IsNot Nothing Then
            _payLaterStatus = PayLaterStatusEnum.ErrorB2B
        Else
            If GGlobal.bUseReload Or GGlobal.bUseExtension Then
                CheckPermissions()
            End If
            If GGlobal.bUsePayLater Then
                CheckPayLater()
            End If
        End If
    End Sub

    Public ReadOnly Property ReadStatus As CheckKCView
        Get
            Return _kcview
        End Get
    End Property

    Public ReadOnly Property CanReload As Boolean
        Get
            Return _reloadStatus = ReloadStatusEnum.ReloadOK
        End Get
    End Property

    Public ReadOnly Property IsNonLongerValid As Boolean
        Get
            Return _isNoLongerValid
        End Get
    End Property

    Public ReadOnly Property ReloadStatus As ReloadStatusEnum
        Get
            Return _reloadStatus
        End Get
    End Property

    Public ReadOnly Property PaylaterStatus As PayLaterStatusEnum
        Get
            Return _payLaterStatus
        End Get
    End Property

    Public ReadOnly Property PayLaterCurrentCredit As Integer
        Get
            Return _payLaterRemainingCredit
        End Get
    End Property

    ''' <summary>
    ''' PayLaterData is set whenever the status is NeedToBeExtended, because CheckPayLater only
    ''' picks that status after finding the data. Any other status gives 0.
    ''' </summary>
    Public ReadOnly Property PayLaterCreditToBeReloaded As Integer
        Get
            Select Case _payLaterStatus
                Case PayLaterStatusEnum.NeedToBeExtended
                    Return PayLaterData.PermissionNumberOfUnits
            End Select
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Counted on each access. After CheckPermissions, only permissions that passed CheckExtension
    ''' can still be CanExtend.
    ''' </summary>
    Public ReadOnly Property NumberOfExtendablePermissions As Integer
        Get
            Dim count As Integer = 0
            Dim permission As GPermission
            For Each permission In _permissions
                If permission.PReloadStatus = PReloadStatusEnum.CanExtend Then
                    count += 1
                End If
            Next
            Return count
        End Get
    End Property

    Public ReadOnly Property Permissions As GPermission()
        Get
            Return _permissions.ToArray()
        End Get
    End Property

    ''' <summary>
    ''' `categories(0)` declares an array with upper bound 0, that is, one element. Only the ticket
    ''' codes of PermissionToBeExtended are offered, even if several permissions are extendable.
    ''' Returns Nothing, not an empty array, when none are extendable.
    ''' </summary>
    Public Function GetExtensionPriceCategories() As GPriceCategory()
        If NumberOfExtendablePermissions > 0 Then
            Dim categories(0) As GPriceCategory
            categories(0) = New GPriceCategory(GDeclaration.EContext.EContextExtension, Me, GGlobal.ExtensionPriceGroup, PermissionToBeExtended.collExtTicketCodes)
            Return categories
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The single ticket code is the ticket code joined directly to the text of its usage, with no
    ''' separator. The price group is the one CheckPayLater stored when it chose NeedToBeExtended.
    ''' Any other status gives Nothing.
    ''' </summary>
    Public Function GetPayLaterPriceCategory() As GPriceCategory
        Dim ticketCodes As GBasic.GCollectionString
        Select Case _payLaterStatus
            Case PayLaterStatusEnum.NeedToBeExtended
                ticketCodes = New GBasic.GCollectionString()
                ticketCodes.Add(PayLaterData.TicketCodeUsage.Code & PayLaterData.TicketCodeUsage.Usage.ToString(), Nothing, Nothing, Nothing)
                Return New GPriceCategory(GDeclaration.EContext.EContextPayLater, Me, _payLaterPriceGroup, ticketCodes)
        End Select
        Return Nothing
    End Function

    Public Function DTAValidateDataCarrier() As GDeclaration.DTAValidateDataCarrierStatus
        Return GDTA.ValidateDataCarrier(_kcview.DataCarrier)
    End Function

    ''' <summary>
    ''' Checks the main ticket first, then each linked ticket against the main ticket's price group.
    ''' The first status that is not OK is returned, so OK means every ticket passed.
    ''' </summary>
    Public Function DTAValidateDataCarrier(ticketInfo As GTicketInfo) As GDeclaration.DTAValidateDataCarrierStatus
        Dim status As GDeclaration.DTAValidateDataCarrierStatus = GDTA.ValidateDataCarrierWithTicketAndPriceGroup(_kcview.DataCarrier, ticketInfo._Ticket, ticketInfo._PriceGroup)
        If status <> GDeclaration.DTAValidateDataCarrierStatus.OK Then
            Return status
        End If
        For Each linkTicket As GLinkTicketInfo In ticketInfo._LinkTickets
            Dim linkStatus As GDeclaration.DTAValidateDataCarrierStatus = GDTA.ValidateDataCarrierWithTicketAndPriceGroup(_kcview.DataCarrier, linkTicket._Ticket, ticketInfo._PriceGroup)
            If linkStatus <> GDeclaration.DTAValidateDataCarrierStatus.OK Then
                Return linkStatus
            End If
        Next
        Return GDeclaration.DTAValidateDataCarrierStatus.OK
    End Function

    ''' <summary>
    ''' Skips silently when the response or its permission list is Nothing.
    ''' </summary>
    Private Sub LoadPermissions(resp As GSDControl.PermissionResponseView, datetimeCheckValid As DateTime)
        If resp IsNot Nothing AndAlso resp.Permissions IsNot Nothing Then
            LoadPermissions(resp.Permissions.ToArray(), datetimeCheckValid)
        End If
    End Sub

    ''' <summary>
    ''' In KeyDetector mode, a permission from ReloadNoCheckCompany counts as a valid layer but is
    ''' not kept. A permission valid at the check time also raises the flag, and one with domain
    ''' number 0 is dropped only after that check, so it can still count as valid. In other modes
    ''' every permission is kept.
    ''' </summary>
    Private Sub LoadPermissions(permissions As GSDControl.PermissionView(), datetimeCheckValid As DateTime)
        If permissions Is Nothing Then
            Return
        End If
        Dim permission As GPermission
        For Each permissionView As GSDControl.PermissionView In permissions
            If GSDControl.GAccessControl.CurrentAccessControlType = GSDControl.GAccessControl.AccessControlTypeEnum.KeyDetector Then
                If permissionView.IssuerControlId = GGlobal.ReloadNoCheckCompany Then
                    _isAtLeastOneLayerValid = True
                    GGlobal.Trace(SelraLia.TraceLevel.Info, "LoadPermissions: Skip permission -ReloadNoCheckCompany- IssuerControlId=" & CStr(permissionView.IssuerControlId))
                    Continue For
                End If
                If permissionView.IsValid(datetimeCheckValid) Then
                    _isAtLeastOneLayerValid = True
                End If
                If permissionView.DomainNumber = 0 Then
                    GGlobal.Trace(SelraLia.TraceLevel.Info, "LoadPermissions: Skip permission -Unknown Domain- IssuerControlId=" & CStr(permissionView.IssuerControlId))
                    Continue For
                End If
            End If
            ' In Visual Basic, comparing Nothing with "" using = gives True, so this requires a
            ' non-empty ticket code or a TicketCodes list. The remote update runs only in account
            ' mode and only for permissions issued by this company.
            If Not GGlobal.bNoAccount AndAlso permissionView.IssuerG7CompanyCode = GGlobal.UI.CompanyCode.Value AndAlso (Not (permissionView.TicketCode = "") Or permissionView.TicketCodes IsNot Nothing) Then
                GACPermission.GGACPermission.UpdatePermissionWithRemoteDatabase(permissionView, _kcview.MyDataCarrierId)
            End If
            permission = New GPermission(permissionView, Me, datetimeCheckValid)
            _permissions.Add(permission)
        Next
        GGlobal.TraceRemoteDBConnectionStatus()
    End Sub

    ''' <summary>
    ''' Scans permissions for pay-later data. The first permission whose data is found ends the scan
    ''' with NeedToBeExtended or ErrorB2B. A permission without data but with non-negative credit
    ''' sets StillValid, and the loop continues, so a later permission can still override it.
    ''' _payLaterPriceGroup is replaced on every lookup.
    ''' </summary>
    Private Sub CheckPayLater()
        Dim permissionDataMissing As Boolean = False
        Dim priceGroupKey As GBasic.GCodeAndCompany
        Dim permissionView As GSDControl.PermissionView
        Dim ticket As GData.GTicket
        For Each permission As GPermission In Permissions
            permissionView = permission.PermissionView
            If permissionView.TicketCode = "" Or permissionView.IssuerG7CompanyCode = "" Then
                Continue For
            End If
            If Not permissionView.IsPaylaterAble() Then
                Continue For
            End If
            ' A missing price group code only marks the data as missing. This matters only if no
            ' other permission produces a status.
            If String.IsNullOrEmpty(permissionView.PriceGroupCode) Then
                permissionDataMissing = True
            Else
                priceGroupKey = New GBasic.GCodeAndCompany(permissionView.PriceGroupCode, permissionView.PriceGroupCompanyCode)
                _payLaterPriceGroup = GData.GDataProxy.GetPriceGroup(priceGroupKey)
                If _payLaterPriceGroup Is Nothing Then
                    Continue For
                End If
                ticket = GData.GDataProxy.GetTicket(priceGroupKey, New GBasic.GTicketCodeUsage(permissionView.IssuerG7CompanyCode, permissionView.TicketCode, permissionView.TicketUsage))
                If ticket.PaylaterContractOver_Type <> GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone Then
                    If GGlobal.PayLaterFilter IsNot Nothing AndAlso Not GGlobal.PayLaterFilter.FindLinkTicket(ticket) Then
                        Continue For
                    End If
                    PayLaterData = permissionView.FindPaylaterData(ticket, _payLaterPriceGroup)
                    If PayLaterData IsNot Nothing Then
                        PayLaterPermission = permission
                        _payLaterRemainingCredit = permissionView.RemainingCredit
                        PayLaterContractCustomer = Nothing
                        ' When the sale already has lines, the permission's B2B customer must
                        ' agree with the current contract customer. A permission without a code
                        ' conflicts with any set customer, and a permission with a code needs an
                        ' equal code and company. With an empty sale, the permission's customer is
                        ' loaded instead so it can be applied.
                        If permissionView.IsKnownB2BCustomer Then
                            If GGlobal.SaleInfos.Count > 0 Then
                                If String.IsNullOrEmpty(permissionView.B2BCustomerCode) Then
                                    If GGlobal.ContractCustomer IsNot Nothing Then
                                        _payLaterStatus = PayLaterStatusEnum.ErrorB2B
                                        Return
                                    End If
                                Else
                                    If GGlobal.ContractCustomer Is Nothing OrElse GGlobal.ContractCustomer.Code.Value <> permissionView.B2BCustomerCode OrElse GGlobal.ContractCustomer.CompanyCode.Value <> permissionView.B2BCustomerCompanyCode Then
                                        _payLaterStatus = PayLaterStatusEnum.ErrorB2B
                                        Return
                                    End If
                                End If
                            ElseIf Not String.IsNullOrEmpty(permissionView.B2BCustomerCode) Then
                                PayLaterContractCustomer = GData.GDataProxy.GetContractCustomer(New GBasic.GCodeAndCompany(permissionView.B2BCustomerCode, permissionView.B2BCustomerCompanyCode))
                            End If
                        End If
                        _payLaterStatus = PayLaterStatusEnum.NeedToBeExtended
                        Return
                    End If
                    If permissionView.RemainingCredit >= 0 Then
                        _payLaterStatus = PayLaterStatusEnum.StillValid
                        _payLaterRemainingCredit = permissionView.RemainingCredit
                    End If
                End If
            End If
        Next
        ' Used only when no permission produced a status. A disconnected sale link takes
        ' precedence over missing permission data.
        If _payLaterStatus = PayLaterStatusEnum.NotApplicable Then
            If Not GSL.IsConnected Then
                _payLaterStatus = PayLaterStatusEnum.RemoteDatabaseDisconnected
            ElseIf permissionDataMissing Then
                _payLaterStatus = PayLaterStatusEnum.FailedToRetrievePermissionDataFromRemoteDatabase
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides which permissions can be extended and whether the carrier can be reloaded. On an
    ''' unsupported chip, it only disables extension and returns, leaving _isNoLongerValid False.
    ''' </summary>
    Private Sub CheckPermissions()
        Dim extendableCount As Integer = 0
        ' The chip id is converted to EChipType so it can be searched in the supported list.
        ' Array.IndexOf gives -1 when the chip id is absent.
        If GSDControl.GAccessControl.CurrentAccessControl.AccessControlType = GSDControl.GAccessControl.AccessControlTypeEnum.KeyDetector AndAlso _kcview.DataCarrier IsNot Nothing AndAlso Array.IndexOf(GGlobal.SupportedChipTypes, CType(CInt(_kcview.DataCarrier.Descriptor.ChipId), GDevice.GDeclaration.EChipType)) < 0 Then
            _reloadStatus = ReloadStatusEnum.ChipID_not_supported
            For Each permission As GPermission In Permissions
                If permission.PReloadStatus = PReloadStatusEnum.CanExtend Then
                    permission.PReloadStatus = PReloadStatusEnum.CannotExtend
                End If
            Next
            Return
        End If
        _isNoLongerValid = True
        For Each permission As GPermission In Permissions
            If permission.PReloadStatus <> PReloadStatusEnum.NoLongerValid Then
                _isNoLongerValid = False
            End If
            ' When this runs only because reload is enabled, bUseExtension is False and every
            ' CanExtend becomes CannotExtend. Only the first permission that passes is selected
            ' for extension, while the count keeps increasing.
            If permission.PReloadStatus = PReloadStatusEnum.CanExtend Then
                If GGlobal.bUseExtension AndAlso CheckExtension(permission) Then
                    If extendableCount = 0 Then
                        permission.SelectToBeExtended()
                    End If
                    extendableCount += 1
                Else
                    permission.PReloadStatus = PReloadStatusEnum.CannotExtend
                End If
            End If
        Next
        ' The reload checks apply in order: single use, then full, then all expired or always
        ' reloadable, then already valid. For example, under KeyDetector a reusable single-layer
        ' carrier with a layer marked valid gives DataCarrierFull even if every permission has
        ' expired. For SaleChannel or DTA, anything that is not single use gives ReloadOK.
        Dim alwaysReloadable, isFull, isSingleUse As Boolean
        Dim dataCarrier As GKDLibCS.RFDataCarrier
        If GGlobal.bUseReload Then
            isSingleUse = False
            isFull = False
            dataCarrier = _kcview.DataCarrier
            ' A carrier with no layers is treated as neither single use nor full.
            If dataCarrier IsNot Nothing AndAlso dataCarrier.Layers.Count > 0 Then
                If GGlobal.bDTAMode Then
                    isSingleUse = dataCarrier.Descriptor.IsSingleUse
                Else
                    isSingleUse = dataCarrier.Descriptor.ChipId = 26
                End If
                ' Not applies before And, so this reads as not single use, single layer and at
                ' least one valid layer. Full is only possible under KeyDetector.
                If GSDControl.GAccessControl.CurrentAccessControl.AccessControlType = GSDControl.GAccessControl.AccessControlTypeEnum.KeyDetector AndAlso (Not isSingleUse And dataCarrier.Descriptor.IsSingleLayer And _isAtLeastOneLayerValid) Then
                    isFull = True
                End If
            End If
            Select Case GSDControl.GAccessControl.CurrentAccessControl.AccessControlType
                Case GSDControl.GAccessControl.AccessControlTypeEnum.SaleChannel
                    alwaysReloadable = True
                Case GSDControl.GAccessControl.AccessControlTypeEnum.DTA
                    alwaysReloadable = True
                Case Else
                    alwaysReloadable = False
            End Select
            If isSingleUse Then
                _reloadStatus = ReloadStatusEnum.NotReusable
            ElseIf isFull Then
                _reloadStatus = ReloadStatusEnum.DataCarrierFull
            ElseIf _isNoLongerValid Or alwaysReloadable Then
                _reloadStatus = ReloadStatusEnum.ReloadOK
            Else
                _reloadStatus = ReloadStatusEnum.AlreadyValidPermission
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks up the permission's ticket in the extension price group for this company and returns
    ''' False if it is missing. Otherwise it asks the permission for reload tickets for this company
    ''' and cash desk model. Their codes are stored in collExtTicketCodes, which
    ''' GetExtensionPriceCategories later offers. The stored codes are replaced only once reload
    ''' tickets are found.
    ''' </summary>
    Private Function CheckExtension(permission As GPermission) As Boolean
        Dim ticket As New GData.GTicket()
        If Not GD.FindTicketWithoutKeyInPG(GGlobal.ExtensionPriceGroup.CompanyCode, GGlobal.ExtensionPriceGroup.Code, GGlobal.UI.CompanyCode, New GBasic.GBString(permission.PermissionView.TicketCode), permission.PermissionView.TicketUsage, ticket) Then
            Return False
        End If
        Dim reloadTickets As GBasic.GItemList = permission.PermissionView.FindReloadTickets(GGlobal.UI.CompanyCode.Value, GGlobal.UI.CashDeskModel.Code.Value, ticket, GGlobal.ExtensionPriceGroup, Nothing)
        If reloadTickets Is Nothing OrElse reloadTickets.Count = 0 Then
            Return False
        End If
        permission.collExtTicketCodes = New GBasic.GCollectionString()
        Dim item As GBasic.GItem
        For Each item In reloadTickets
            permission.collExtTicketCodes.Add(item.Code, Nothing, Nothing, Nothing)
        Next
        Return permission.collExtTicketCodes.Count > 0
    End Function
End Class

''' <summary>
''' Immutable settings for a sale-channel connection. Service addresses are derived on each access
''' from BaseURL.
''' </summary>
Public Class SaleChannelConfig

    Private _shortName As String
    Private _userName As String
    Private _password As String
    Private _baseURL As String
    Private _encodeAtReader As Boolean
    Private _readSerialNumberOnly As Boolean
    Private _pointOfSaleName As String
    Private _workingClient As String

    Public Sub New(
        shortName As String,
        userName As String,
        password As String,
        baseURL As String,
        encodeAtReader As Boolean,
        pointOfSaleName As String,
        workingClient As String,
        readSerialNumberOnly As Boolean)

        _shortName = shortName
        _userName = userName
        _password = password
        _baseURL = baseURL
        _encodeAtReader = encodeAtReader
        _readSerialNumberOnly = readSerialNumberOnly

        ' Nothing becomes an empty string, so callers and ToExtendedString never get Nothing for
        ' these two values.
        If pointOfSaleName Is Nothing Then
            _pointOfSaleName = String.Empty
        Else
            _pointOfSaleName = pointOfSaleName
        End If

        If workingClient Is Nothing Then
            _workingClient = String.Empty
        Else
            _workingClient = workingClient
        End If
    End Sub

    Public ReadOnly Property ShortName As String
        Get
            Return _shortName
        End Get
    End Property

    Public ReadOnly Property UserName As String
        Get
            Return _userName
        End Get
    End Property

    Public ReadOnly Property PointOfSaleName As String
        Get
            Return _pointOfSaleName
        End Get
    End Property

    Public ReadOnly Property Password As String
        Get
            Return _password
        End Get
    End Property

    Public ReadOnly Property WorkingClient As String
        Get
            Return _workingClient
        End Get
    End Property

    Public ReadOnly Property BaseURL As String
        Get
            Return _baseURL
        End Get
    End Property

    Public ReadOnly Property InventoryServiceURL As String
        Get
            Return MakeURL("Inventory")
        End Get
    End Property

    Public ReadOnly Property PermissionServiceURL As String
        Get
            Return MakeURL("Permission")
        End Get
    End Property

    Public ReadOnly Property SalesServiceURL As String
        Get
            Return MakeURL("Sales")
        End Get
    End Property

    Public ReadOnly Property ContactServiceURL As String
        Get
            Return MakeURL("Contact")
        End Get
    End Property

    ''' <summary>
    ''' All trailing slashes are trimmed, and any "/sc/" inside the path becomes "/mgmt/". For
    ''' example, ".../sc/api/" gives ".../mgmt/api/DTAConfigurationServicePort".
    ''' </summary>
    Public ReadOnly Property ConfigurationServiceURL As String
        Get
            Dim url = BaseURL.TrimEnd("/"c)
            url = url.Replace("/sc/", "/mgmt/")
            Return url & "/DTAConfigurationServicePort"
        End Get
    End Property

    Public ReadOnly Property EncodeAtReader As Boolean
        Get
            Return _encodeAtReader
        End Get
    End Property

    Public ReadOnly Property ReadSerialNumberOnly As Boolean
        Get
            Return _readSerialNumberOnly
        End Get
    End Property

    ''' <summary>
    ''' EncodeAtReader True maps to AutomaticLoading, and False maps to ManualLoading.
    ''' </summary>
    Friend ReadOnly Property EncodingMode As GSDControl.GAccessControl.EncodingModeEnum
        Get
            If EncodeAtReader Then
                Return GSDControl.GAccessControl.EncodingModeEnum.AutomaticLoading
            End If

            Return GSDControl.GAccessControl.EncodingModeEnum.ManualLoading
        End Get
    End Property

    ''' <summary>
    ''' All trailing slashes are trimmed before joining, so ".../sc/" and ".../sc" both give
    ''' ".../sc/DTAInventoryServiceInterfacePort" for "Inventory".
    ''' </summary>
    Private Function MakeURL(servicename As String) As String
        Return BaseURL.TrimEnd("/"c) & "/DTA" & servicename & "ServiceInterfacePort"
    End Function

    ''' <summary>
    ''' Lists every setting except Password.
    ''' </summary>
    Public Function ToExtendedString() As String
        Return String.Format("BaseURL:{0} ShortName:{1} UserName:{2} WorkingClient:{3} PointOfSaleName:{4} EncodeAtReader:{5} ReadSerialNumberOnly:{6}", BaseURL, ShortName, UserName, WorkingClient, PointOfSaleName, EncodeAtReader, ReadSerialNumberOnly)
    End Function
End Class

#End Region
'-End of Namespace GAutomat
