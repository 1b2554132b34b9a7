''' <summary>
''' The base of the access-control drivers. GGSDControl.Init sets CurrentAccessControl to the driver
''' that GSDControl.ini names. A member that a driver does not override answers that the driver
''' does not support it (a failed ValidationView, Nothing, False or 0).
''' </summary>
Public Class GAccessControl

    Public Enum AccessControlTypeEnum
        None = 0
        KeyDetector = 1
        AccessControlTicket = 2
        CentralizedAccessControl = 3
        DTA = 4
        DTAMode = DTA
        SaleChannel = 5
        HandShake2 = 6
        EHSH2PERMISSION_CONTROL = HandShake2
    End Enum

    Public Enum EncodingModeEnum
        ManualLoading = 0
        AutomaticLoading = 1
        Barcode = 2
    End Enum

    ''' <summary>Bits of GetAccessControlFeatures.</summary>
    <Flags()> Public Enum AccessControlFeaturesEnum
        CheckOnlineServer = &H1
        BlockDataCarrier = &H2
        BlockPermission = &H4
        CancelPermission = &H8
        RideHistory = &H10
        RideForInvoicing = &H20
        Counters = &H40
        BarcodePermission = &H80
        DTA = &H100
        SupportsOpos = &H200
    End Enum

    Public Shared CurrentAccessControl As GAccessControl

    Protected m_AccessControlType As AccessControlTypeEnum = AccessControlTypeEnum.None

    Public ReadOnly Property AccessControlType() As AccessControlTypeEnum
        Get
            Return m_AccessControlType
        End Get
    End Property

    Public Shared ReadOnly Property CurrentAccessControlType() As AccessControlTypeEnum
        Get
            If CurrentAccessControl Is Nothing Then Return AccessControlTypeEnum.None
            Return CurrentAccessControl.AccessControlType
        End Get
    End Property

    ''' <summary>A ticket whose product the current access control controls.</summary>
    Public Shared Function IsTicketControlled(ByVal TicketCodeUsage As GBasic.GTicketCodeUsage) As Boolean
        If CurrentAccessControl Is Nothing Then Return False
        Dim filter As New GProductFilter
        filter.Ticket = GData.GDataProxy.GetTicket(TicketCodeUsage)
        If filter.Ticket Is Nothing Then Return False
        filter.TicketUsage = TicketCodeUsage.Usage
        Return CurrentAccessControl.IsProductControlled(filter)
    End Function

    ''' <summary>Cards are read with their checksum checked.</summary>
    Public Shared Function GetBllReadFlags() As GKDLibCS.ReadFlags
        Return GKDLibCS.ReadFlags.IsChecksumValid
    End Function

    Public Function IsAccessControlFeatureSupported(ByVal Feature As AccessControlFeaturesEnum) As Boolean
        Return (GetAccessControlFeatures() And Feature) = Feature
    End Function

    Protected Shared Function NotSupported(ByVal Member As String) As ValidationView
        Return New ValidationView(False, Member & " not supported")
    End Function

    Protected Overridable Function GetAccessControlFeatures() As Integer
        Return 0
    End Function

    Public Overridable Function Init() As Boolean
        Return True
    End Function

    Public Overridable Function ConnectDB() As Boolean
        Return True
    End Function

    Public Overridable Sub DisconnectDB()
    End Sub

    Public Overridable Function Connect(ByVal CompanyCode As String) As ValidationView
        Return New ValidationView(True)
    End Function

    Public Overridable Function Disconnect(ByVal CompanyCode As String) As ValidationView
        Return New ValidationView(True)
    End Function

    Public Overridable Function CheckOnlineServer(ByVal CompanyCode As String) As ValidationView
        Return NotSupported("CheckOnlineServer")
    End Function

    Public Overridable Function GetKeycardPermissions(ByVal CompanyCode As String, ByVal DataCarrier As GKDLibCS.RFDataCarrier) As PermissionResponseView
        Return New PermissionResponseView With {.RequestStatus = NotSupported("GetKeycardPermissions")}
    End Function

    Public Overridable Function GetBarCodePermissions(ByVal CompanyCode As String, ByVal BarCodeData As String, ByRef SerialNumber As DataCarrierIdView) As PermissionResponseView
        Return New PermissionResponseView With {.RequestStatus = NotSupported("GetBarCodePermissions")}
    End Function

    Public Overridable Function GetPermissions(ByVal CompanyCode As String, ByVal DatacarrierId As String) As PermissionResponseView
        Return New PermissionResponseView With {.RequestStatus = NotSupported("GetPermissions")}
    End Function

    Public Overridable Function BlockDataCarrier(ByVal CompanyCode As String, ByVal SerialNumber As DataCarrierIdView, ByVal StartDate As Date, ByVal EndDate As Date, ByVal message As String) As ValidationView
        Return NotSupported("BlockDataCarrier")
    End Function

    Public Overridable Function BlockPermissions(ByVal CompanyCode As String, ByVal Permissions As GPermissionCollection, ByVal StartDate As Date, ByVal EndDate As Date, ByVal message As String) As ValidationView
        Return NotSupported("BlockPermissions")
    End Function

    Public Overridable Function IsDataCarrierBlocked(ByVal CompanyCode As String, ByVal DatacarrierId As DataCarrierIdView) As DataCarrierStatusEnum
        Return DataCarrierStatusEnum.Unknown
    End Function

    Public Overridable Function GetBlockingMessage(ByVal CompanyCode As String, ByVal DatacarrierId As DataCarrierIdView) As String
        Return String.Empty
    End Function

    Public Overridable Function UnblockDataCarrier(ByVal CompanyCode As String, ByVal DatacarrierId As DataCarrierIdView) As ValidationView
        Return NotSupported("UnblockDataCarrier")
    End Function

    Public Overridable Function UnblockPermission(ByVal CompanyCode As String, ByVal DatacarrierId As DataCarrierIdView, ByVal PermissionId As String) As ValidationView
        Return NotSupported("UnblockPermission")
    End Function

    Public Overridable Function DeletePermissionOnDataCarrier(ByVal companyCode As String, ByVal bllDevice As GKDLibCS.BLLDevice, ByVal directory As GKDLibCS.Directory, ByVal permission As PermissionView) As ValidationView
        Return NotSupported("DeletePermissionOnDataCarrier")
    End Function

    Public Overridable Function RecycleDataCarrier(ByVal companyCode As String, ByVal bllDevice As GKDLibCS.BLLDevice, ByVal directory As GKDLibCS.Directory) As ValidationView
        Return New ValidationView(True)
    End Function

    Public Overridable Function CancelPermission(ByVal CompanyCode As String, ByVal Permission As PermissionView) As ValidationView
        Return NotSupported("CancelPermission")
    End Function

    Public Overridable Function CancelPermissionById(ByVal CompanyCode As String, ByVal DataCarrier As DataCarrierIdView, ByVal PermissionId As String, ByVal EndDate As Date) As ValidationView
        Return NotSupported("CancelPermissionById")
    End Function

    Public Overridable Function RevokePermission(ByVal PermissionId As String, ByVal Reason As String) As ValidationView
        Return NotSupported("RevokePermission")
    End Function

    Public Overridable Function GetAccessControlProduct(ByVal Filter As GProductFilter) As GProductView
        Return Nothing
    End Function

    Public Overridable Function IsProductDeposit(ByVal Filter As GProductFilter) As Boolean
        Return False
    End Function

    Public Overridable Function IsProductControlled(ByVal Filter As GProductFilter) As Boolean
        Return False
    End Function

    Public Overridable Function GetProductDTAProperties(ByVal Filter As GProductFilter) As GCollectionDTAProperty
        Return Nothing
    End Function

    Public Overridable Function GetRideHistory(ByVal CompanyCode As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal RideFilter As GRideFilter, ByVal IncludeErroneous As Boolean) As GCollectionGRideView
        Return Nothing
    End Function

    Public Overridable Function GetRideForInvoicing(ByVal CompanyCode As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Mode As IRide.RideForInvoicingModeEnum, ByVal RideFilters As GCollectionGRideFilter) As GCollectionGRideView
        Return Nothing
    End Function

    Public Overridable Function GetCounters(ByVal CompanyCode As String, ByVal flags As CounterTypeEnum) As CounterView()
        Return Nothing
    End Function

    ''' <summary>
    ''' The permission properties that encoding the product on these chip types gives. A driver
    ''' that controls products and gives none of its own (HS2) publishes them without any: an
    ''' empty list, as GetDTALocations gives no locations.
    ''' </summary>
    Public Overridable Function GetEncodingProductProperties(ByVal ChipTypes As Integer(), ByVal Filter As GProductFilter) As GCollectionDTAProperty
        Return New GCollectionDTAProperty
    End Function

    Public Overridable Function GetDTALocations(ByVal CompanyCode As String) As GCollectionLocationView
        Return New GCollectionLocationView
    End Function

    Public Overridable Function CheckDTAProductConfiguration(ByVal CompanyCode As String, ByVal ProductFilter As GProductFilter, ByVal ClientId As Integer) As ValidationView
        Return NotSupported("CheckDTAProductConfiguration")
    End Function

    Public Overridable Function GetDTACatalogId(ByVal DefaultValue As String) As String
        Return DefaultValue
    End Function

    Public Overridable Function GetDTAContractorId(ByVal CompanyCode As String) As String
        Return CompanyCode
    End Function

    Public Overridable Function GetDTACashDeskId(ByVal DTAClientId As String, ByRef EmitterId As String, ByRef CashDeskId As Integer) As ValidationView
        Return NotSupported("GetDTACashDeskId")
    End Function

    Public Overridable Function GetWebCashDeskConfig(ByVal EmitterId As String, ByVal ClienId As String, ByVal TicketSellerId As String, ByRef TicketSellerName As String) As ValidationView
        Return NotSupported("GetWebCashDeskConfig")
    End Function

    Public Overridable Function GetG7PermissionId(ByVal DTAReservationId As DTAReservationIdView, ByVal AccessControlReservationId As String) As G7PermissionIdView
        Return Nothing
    End Function

    Public Overridable Sub DecodePermissionId(ByVal PermissionId As String, ByRef CashDeskCode As Integer, ByRef TicketNumber As Integer)
        Throw New NotSupportedException("DecodePermissionId")
    End Sub

    Public Overridable Function CountPendingPermissions(ByVal CompanyCode As String) As Integer
        Return 0
    End Function

    Public Overridable Function EncodeKeycard(ByVal BLLDevice As GKDLibCS.IDataCarrierUpdater, ByVal dc As GKDLibCS.RFDataCarrier, ByVal request As GDevice.GRequest, ByVal AutoRecycle As Boolean, ByVal DeleteExpiredLevels As Boolean, ByVal IsBatch As Boolean) As EncodeKeycardResponseView
        Return New EncodeKeycardResponseView(False)
    End Function

    Public Overridable Function CancelKeycard(ByVal BLLDevice As GKDLibCS.BLLDevice, ByVal dc As GKDLibCS.RFDataCarrier, ByVal request As GDevice.GRequest) As Boolean
        Return False
    End Function

    Public Overridable Function CreateBarcodePermissions(ByVal request As GDevice.GRequest) As CreateBarcodePermissionsView
        Return New CreateBarcodePermissionsView(CreateBarcodePermissionsStatusEnum.NOT_PERFORMED)
    End Function

    Public Overridable Function AddBarcodePermissions(ByVal request As GDevice.GRequest, ByVal barcodeData As String) As CreateBarcodePermissionsStatusEnum
        Return CreateBarcodePermissionsStatusEnum.NOT_PERFORMED
    End Function

    Public Overridable Function EncodingMode() As EncodingModeEnum
        Return EncodingModeEnum.ManualLoading
    End Function

    Public Overridable Function AllowOnCardCompatibility() As Boolean
        Return True
    End Function
End Class
