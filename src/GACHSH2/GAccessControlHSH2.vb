' Adapts the generic GSDControl access-control contract to the HandShake2 system. Each override
' does one of three things: it forwards to a helper object (rides, permissions, inventory,
' encoding), it calls the shared GGSDHS2 and GGSDC handles from GGlobal, or it returns a fixed
' answer. The three helpers stored in fields live as long as the instance and receive Me, while
' encoding helpers are built per call. Init must succeed first, because it loads the message store
' and the SkipGetCounters setting that GetCounters reads. Results mostly travel back as
' ValidationView objects carrying a success flag and, where set, an error text.
Imports GSDControl.GAccessControl

Public Class GAccessControlHSH2
    Inherits [GSDControl].GAccessControl

    ''' <summary>
    ''' The ride, permission and inventory helpers are created once per instance, during
    ''' construction, and each receives this object. Every ride, permission and product call below
    ''' goes through these same three instances.
    ''' </summary>
    Private MRide As New GMRide(Me)
    Private MPermission As New GMPermission(Me)
    Private MInventory As New GMInventory(Me)

    Sub New()
        ' Records in the inherited field that this instance is the HandShake2 variant of access
        ' control.
        m_AccessControlType = [GSDControl].GAccessControl.AccessControlTypeEnum.HandShake2
    End Sub

    'Init the Global Component
    Public Overrides Function Init() As Boolean
        ' Forwards to the module-level Init, which returns True at once after its first success,
        ' so repeated calls do not reload the configuration.
        Return GGlobal.Init
    End Function

    'Connect the Data Base
    Public Overrides Function ConnectDB() As Boolean
        Return True
    End Function

    'DisConnect the Data Base
    Public Overrides Sub DisconnectDB()
    End Sub

    Public Overrides Function GetRideForInvoicing(ByVal CompanyCode As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Mode As [GSDControl].IRide.RideForInvoicingModeEnum, ByVal RideFilters As [GSDControl].GCollectionGRideFilter) As GSDControl.GCollectionGRideView
        Return MRide.GetRideForInvoicing(CompanyCode, StartDate, EndDate, Mode, RideFilters)
    End Function

    Public Overloads Overrides Function GetKeycardPermissions(ByVal CompanyCode As String, ByVal DataCarrier As GKDLibCS.RFDataCarrier) As GSDControl.PermissionResponseView
        Return MPermission.ReadPermissionKC(CompanyCode, DataCarrier)
    End Function

    Public Overloads Overrides Function GetBarCodePermissions(ByVal CompanyCode As String, ByVal BarCodeData As String, ByRef SerialNumber As GSDControl.DataCarrierIdView) As GSDControl.PermissionResponseView
        Return MPermission.ReadPermissionBarCode(CompanyCode, BarCodeData, SerialNumber)
    End Function
    Public Overloads Overrides Function GetPermissions(ByVal CompanyCode As String, ByVal DatacarrierId As String) As GSDControl.PermissionResponseView
        Return MPermission.GetPermissions(CompanyCode, DatacarrierId)
    End Function

    Public Overrides Function BlockDataCarrier(ByVal CompanyCode As String, ByVal SerialNumber As GSDControl.DataCarrierIdView, ByVal StartDate As Date, ByVal EndDate As Date, ByVal message As String) As GSDControl.ValidationView
        Return MPermission.BlockDataCarrier(CompanyCode, SerialNumber, StartDate, EndDate, message)
    End Function

    Public Overrides Function BlockPermissions(ByVal CompanyCode As String, ByVal Permissions As GSDControl.GPermissionCollection, ByVal StartDate As Date, ByVal EndDate As Date, ByVal message As String) As GSDControl.ValidationView
        Return MPermission.BlockPermissions(CompanyCode, Permissions, StartDate, EndDate, message)
    End Function

    Public Overrides Function IsDataCarrierBlocked(ByVal CompanyCode As String, ByVal DatacarrierId As GSDControl.DataCarrierIdView) As GSDControl.DataCarrierStatusEnum
        ' Blocking status is read straight from the shared GGSDHS2 handle rather than through the
        ' permission helper.
        Return GGSDHS2.IsDataCarrierBlocked(CompanyCode, DatacarrierId)
    End Function

    Public Overrides Function GetBlockingMessage(ByVal CompanyCode As String, ByVal DatacarrierId As GSDControl.DataCarrierIdView) As String
        Return String.Empty
    End Function

    Public Overrides Function UnblockDataCarrier(ByVal CompanyCode As String, ByVal DatacarrierId As GSDControl.DataCarrierIdView) As [GSDControl].ValidationView
        Return MPermission.UnBlockDataCarrier(CompanyCode, DatacarrierId)
    End Function

    Public Overrides Function UnblockPermission(ByVal CompanyCode As String, ByVal DatacarrierId As GSDControl.DataCarrierIdView, ByVal PermissionId As String) As [GSDControl].ValidationView
        Return MPermission.UnBlockPermission(CompanyCode, DatacarrierId, PermissionId)
    End Function

    Public Overrides Function DeletePermissionOnDataCarrier(ByVal companyCode As String, ByVal bllDevice As GKDLibCS.BLLDevice, ByVal directory As GKDLibCS.Directory, ByVal permission As GSDControl.PermissionView) As GSDControl.ValidationView
        Return New [GSDControl].ValidationView(False, "DeletePermissionOnDataCarrier not implemented!")
    End Function

    Public Overrides Function RecycleDataCarrier(ByVal companyCode As String, ByVal bllDevice As GKDLibCS.BLLDevice, ByVal directory As GKDLibCS.Directory) As GSDControl.ValidationView
        ' The directory's chip id is cast to the device chip-type enum and its serial number is
        ' passed as text. If recycling fails, the last message held by GGSDC becomes the error
        ' text.
        If Not GGSDHS2.Recycle(companyCode, CType(directory.ChipId, GDevice.GDeclaration.EChipType), directory.SerialNumber.ToString) Then
            Return New [GSDControl].ValidationView(False, GGSDC.Error.message.Message)
        Else
            ' After a successful recycle, an id built from the directory descriptor is checked and
            ' unblocked if it is still blocked. In that case the caller gets the unblock result,
            ' so a failed unblock reports failure even though recycling succeeded.
            Dim DataCarrierId As New GSDControl.DataCarrierIdView(directory.Descriptor)
            If Me.IsDataCarrierBlocked(companyCode, DataCarrierId) = GSDControl.DataCarrierStatusEnum.Blocked Then
                Return Me.UnblockDataCarrier(companyCode, DataCarrierId)
            End If
            Return New [GSDControl].ValidationView(True)
        End If
    End Function

    Public Overrides Function CancelPermission(ByVal CompanyCode As String, ByVal Permission As GSDControl.PermissionView) As GSDControl.ValidationView
        ' Only permissions of type GPermissionHSH2 carry the coding and UTID that cancellation
        ' needs. Any other type yields Value False with no error text.
        Dim GPerm As GPermissionHSH2 = TryCast(Permission, GPermissionHSH2)
        Dim Retour As New GSDControl.ValidationView
        If GPerm Is Nothing Then
            Retour.Value = False
            Return Retour
        End If

        Retour.Value = GGSDHS2.CancelPermission(CompanyCode, GPerm.coding, GPerm.UTID, GPerm.Id, GPerm.EndValidityDate)
        Return Retour

    End Function

    Public Overloads Overrides Function CancelPermissionById(ByVal CompanyCode As String, ByVal DataCarrier As [GSDControl].DataCarrierIdView, ByVal PermissionId As String, ByVal EndDate As Date) As GSDControl.ValidationView
        ' With no permission object available, the coding is derived from the carrier's chip type
        ' and the UTID from the carrier id. The same GGSDHS2 cancellation as in CancelPermission
        ' is then used.
        Dim Coding As GHandShake.GGlobal.EACHS2Coding = GHandShake.GGlobal.MakeCoding(DataCarrier.ChipType)
        Dim Retour As New GSDControl.ValidationView
        Retour.Value = GGSDHS2.CancelPermission(CompanyCode, Coding, DataCarrier.ToHandshakeUTID(), PermissionId, EndDate)
        ' The GGSDC error text is copied whatever Value holds, so callers should read it only when
        ' Value is False.
        Retour.ErrorMessage = GGSDC.Error.message.Message
        Return Retour
    End Function

#Region "Product Control"

    'Get Access Control Product
    Public Overrides Function GetAccessControlProduct(ByVal Filter As [GSDControl].GProductFilter) As GSDControl.GProductView
        Return MInventory.GetProductView(Filter)
    End Function

    Public Overrides Function IsProductDeposit(ByVal Filter As GSDControl.GProductFilter) As Boolean
        Return MInventory.IsProductDeposit(Filter)
    End Function


    Public Overrides Function IsProductControlled(ByVal Filter As [GSDControl].GProductFilter) As Boolean
        Return MInventory.IsProductControlled(Filter)
    End Function

    Public Overrides Function GetProductDTAProperties(ByVal Filter As GSDControl.GProductFilter) As GSDControl.GCollectionDTAProperty
        Dim DTAProperties As New [GSDControl].GCollectionDTAProperty
        ' The inventory helper fills the collection and reports success. On failure Nothing is
        ' returned instead of the collection, so callers can tell a failed lookup from an empty
        ' result.
        If Me.MInventory.GetDTAProductProperties(Filter, DTAProperties) Then
            Return DTAProperties
        End If
        Return Nothing
    End Function

#End Region

    Public Overrides Function GetRideHistory(ByVal CompanyCode As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal RideFilter As [GSDControl].GRideFilter, ByVal IncludeErroneous As Boolean) As GSDControl.GCollectionGRideView
        Return MRide.GetRideHistory(CompanyCode, StartDate, EndDate, RideFilter, IncludeErroneous)
    End Function

    'DTA
    Public Overrides Function GetDTALocations(ByVal CompanyCode As String) As [GSDControl].GCollectionLocationView
        Return New [GSDControl].GCollectionLocationView
    End Function

    Public Overrides Function CheckDTAProductConfiguration(ByVal CompanyCode As String, ByVal ProductFilter As GSDControl.GProductFilter, ByVal ClientId As Integer) As GSDControl.ValidationView
        ' Every product configuration is accepted: Value True and error code "0" are returned
        ' without looking at the arguments.
        Dim retour As New GSDControl.ValidationView
        retour.Value = True
        retour.ErrorCode = "0"
        Return retour
    End Function

    ''' <summary>
    ''' The catalog id is the caller's default unchanged; likewise, the contractor id below is
    ''' simply the company code.
    ''' </summary>
    Public Overrides Function GetDTACatalogId(ByVal DefaultValue As String) As String
        Return DefaultValue
    End Function

    Public Overrides Function GetDTAContractorId(ByVal CompanyCode As String) As String
        Return CompanyCode
    End Function

    Protected Overrides Function GetAccessControlFeatures() As Integer
        ' A fixed feature value is reported for this variant, whatever the company or state.
        Return 383
    End Function

    Public Overrides Function Connect(ByVal CompanyCode As String) As GSDControl.ValidationView
        ' No connection is made here and success is reported at once; Disconnect below does the
        ' same.
        Dim retour As New GSDControl.ValidationView
        retour.Value = True
        Return retour
    End Function

    Public Overrides Function Disconnect(ByVal CompanyCode As String) As GSDControl.ValidationView
        Dim retour As New GSDControl.ValidationView
        retour.Value = True
        Return retour
    End Function

    Public Overrides Function CheckOnlineServer(ByVal CompanyCode As String) As [GSDControl].ValidationView
        Return GGSDHS2.NewCheckOnlineServer(CompanyCode)
    End Function

    Public Overrides Function GetG7PermissionId(ByVal DTAReservationId As GSDControl.DTAReservationIdView, ByVal AccessControlReservationId As String) As GSDControl.G7PermissionIdView
        Dim retour As New GSDControl.G7PermissionIdView
        ' The cash desk code is the DTA client id. An empty reservation id maps to serial 0; any
        ' other text is converted with CInt, so "42" gives 42.
        retour.CashDeskCode = DTAReservationId.ClientId
        If AccessControlReservationId <> "" Then
            retour.SerialNumber = CInt(AccessControlReservationId)
        Else
            retour.SerialNumber = 0
        End If
        Return retour
    End Function

    Public Overloads Overrides Function GetDTACashDeskId(ByVal DTAClientId As String, ByRef EmitterId As String, ByRef CashDeskId As Integer) As GSDControl.ValidationView
        Return New GSDControl.ValidationView(False, "GetDTACashDeskId not implemented")
    End Function

    Public Overrides Function GetWebCashDeskConfig(ByVal EmitterId As String, ByVal ClienId As String, ByVal TicketSellerId As String, ByRef TicketSellerName As String) As GSDControl.ValidationView
        Return New GSDControl.ValidationView(False, "GetWebCashDeskConfig not implemented")
    End Function

    Public Overrides Sub DecodePermissionId(ByVal PermissionId As String, ByRef CashDeskCode As Integer, ByRef TicketNumber As Integer)
        ' The id must split on dashes into exactly five fields, of which the third is the cash
        ' desk code and the fourth the ticket number, so "A-B-12-345-C" gives 12 and 345. Any
        ' other shape throws ArgumentException. Because TryParse writes its output even when it
        ' fails, the ByRef values may already be changed, to a parsed number or 0, when the
        ' exception is thrown.
        Dim Datas As String() = PermissionId.Split(New Char() {"-"c})
        If Datas.Length <> 5 OrElse Integer.TryParse(Datas(2), CashDeskCode) = False OrElse Integer.TryParse(Datas(3), TicketNumber) = False Then
            Throw New ArgumentException("Invalid permissionId format", "PermissionId")
        End If
    End Sub

    Public Overrides Function CountPendingPermissions(ByVal CompanyCode As String) As Integer
        ' The pending count comes from GHS2TaskRequest for the company, not from the
        ' access-control helpers.
        Return GSDControl.GHS2TaskRequest.GetNumberOfRequestPending(CompanyCode)
    End Function

#Region "Cardman"

    Public Overrides Function EncodeKeycard(ByVal BLLDevice As GKDLibCS.IDataCarrierUpdater, ByVal dc As GKDLibCS.RFDataCarrier, ByVal request As GDevice.GRequest, ByVal AutoRecycle As Boolean, ByVal DeleteExpiredLevels As Boolean, ByVal IsBatch As Boolean) As [GSDControl].EncodeKeycardResponseView
        ' Each encoding call builds a fresh GMEncodeCancel bound to this object. Unlike the
        ' helpers kept in fields, nothing held by that helper carries over from one call to the
        ' next.
        Dim MEncodeCancel As New GMEncodeCancel(Me)
        Return MEncodeCancel.EncodeKeycard(BLLDevice, dc, request, AutoRecycle, DeleteExpiredLevels, IsBatch)
    End Function

    Public Overrides Function CancelKeycard(ByVal BLLDevice As GKDLibCS.BLLDevice, ByVal dc As GKDLibCS.RFDataCarrier, ByVal request As GDevice.GRequest) As Boolean
        Dim MEncodeCancel As New GMEncodeCancel(Me)
        Return MEncodeCancel.CancelKeycard(BLLDevice, dc, request)
    End Function

    Public Overrides Function CreateBarcodePermissions(ByVal request As GDevice.GRequest) As GSDControl.CreateBarcodePermissionsView
        Dim MEncodeCancel As New GMEncodeCancel(Me)
        Return MEncodeCancel.CreateBarcodePermissions(request)
    End Function

    Public Overrides Function AddBarcodePermissions(ByVal request As GDevice.GRequest, ByVal barcodeData As String) As GSDControl.CreateBarcodePermissionsStatusEnum
        Dim MEncodeCancel As New GMEncodeCancel(Me)
        Return MEncodeCancel.AddBarcodePermissions(request, barcodeData)
    End Function

    Public Overrides Function EncodingMode() As [GSDControl].GAccessControl.EncodingModeEnum
        ' Encoding is always reported as automatic loading.
        Return GSDControl.GAccessControl.EncodingModeEnum.AutomaticLoading
    End Function

#End Region


#Region "Status"
    Public Overrides Function GetCounters(ByVal CompanyCode As String, ByVal flags As [GSDControl].CounterTypeEnum) As GSDControl.CounterView()
        ' When the ini setting SkipGetCounters is True, Nothing is returned instead of an array,
        ' so callers must handle a missing result.
        If GGlobal.SkipGetCounters Then
            Return Nothing
        Else
            Return MRide.GetCounters(CompanyCode, flags)
        End If
    End Function
#End Region

    Public Overrides Function RevokePermission(ByVal PermissionId As String, ByVal Reason As String) As GSDControl.ValidationView
        Return New GSDControl.ValidationView(False, "Revoke permission not implemented")
    End Function

    ''' <summary>
    ''' Returns a fixed False, so this variant offers no on-card compatibility.
    ''' </summary>
    Public Overrides Function AllowOnCardCompatibility() As Boolean
        Return False
    End Function
End Class
