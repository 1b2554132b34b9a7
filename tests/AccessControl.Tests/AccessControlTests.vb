''' <summary>
''' The Handshake-2 driver (012) joined as the programs join it: GData initialised, then GSDControl,
''' whose GSDControl.ini ([Param] AccessControl=HSH2) makes GACHSH2's driver the current access
''' control. The HS2 stand-in listens on the [HS2-1] port of that ini. The tickets that a test sells
''' are added in a GData transaction that the test rolls back.
''' </summary>
Public Class HS2ServerFixture
    Implements IDisposable

    Public ReadOnly Server As New HS2Server.Server("1")

    Public Sub New()
        Server.Start("127.0.0.1", 5200)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
    End Sub
End Class

Public Class AccessControlTests
    Implements IClassFixture(Of HS2ServerFixture), IDisposable

    ''' <summary>Stands for the coder: keeps the carrier that it is asked to write.</summary>
    Private Class Coder
        Implements GKDLibCS.IDataCarrierUpdater
        Public Written As GKDLibCS.RFDataCarrier
        Public Fails As Boolean

        Public Function ReadDataCarrier(ByVal readingUnit As GKDLibCS.ReadingUnit, Optional ByVal flags As GKDLibCS.ReadFlags = GKDLibCS.ReadFlags.None) As GKDLibCS.RFDataCarrier Implements GKDLibCS.IDataCarrierUpdater.ReadDataCarrier
            Return Written
        End Function

        Public Sub UpdateDataCarrier(ByVal dataCarrier As GKDLibCS.RFDataCarrier) Implements GKDLibCS.IDataCarrierUpdater.UpdateDataCarrier
            If Fails Then Throw New InvalidOperationException("The card was taken off the coder")
            Written = dataCarrier
        End Sub
    End Class

    Private ReadOnly GD As GData.GGData = (New GData.GDGlobal).GD
    Private ReadOnly AC As GSDControl.GAccessControl

    Public Sub New(ByVal Fixture As HS2ServerFixture)
        Assert.True(GD.Init(), "GGData.Init: run db/setup, G7PATH=g7")
        Assert.True(GD.BeginTransaction())
        Dim GGSDC As GSDControl.GGSDControl = (New GSDControl.GSDGlobal).GGSDC
        Assert.True(GGSDC.Init(), GGSDC.Error.ToString())
        AC = GSDControl.GAccessControl.CurrentAccessControl
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        GD.EndTransaction(False)
    End Sub

    ''' <summary>A ticket of company 1 for 1 to 10 days, with the given HS2 permission type.</summary>
    Private Sub AddTicket(ByVal Code As String, ByVal PermissionType As GData.GDeclaration.ETicketPermissionType, ByVal Units As Integer)
        Dim Ticket As New GData.GTicket
        Ticket.CompanyCode.Value = "1"
        Ticket.Code.Value = Code
        Ticket.Label.Value = "Pass " & Code
        Ticket.MinUnit = 1
        Ticket.MaxUnit = 10
        Ticket.TType = GData.GDeclaration.ETicketType.ETTSimpleTicket
        Ticket.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMAutomaticPrice
        Ticket.ProductType_CompanyCode.Value = "1"
        Ticket.ProductType_Code.Value = "P"
        Ticket.CustomerType_CompanyCode.Value = "1"
        Ticket.CustomerType_Code.Value = "C"
        Ticket.Unit_CompanyCode.Value = "1"
        Ticket.Unit_Code.Value = "U"
        Ticket.PermissionType = PermissionType
        Ticket.PermissionNumberOfUnits.Value = Units
        Assert.True(Ticket.AddNew(False), GD.Error.ToString())
    End Sub

    ''' <summary>Sells TicketCode (code and usage, e.g. "HA102") at cash desk 3 for today and tomorrow
    ''' and encodes it on the keycard SerialNumber ("chip-serial-check").</summary>
    Private Function Encode(ByVal SerialNumber As String, ByVal TicketCode As String, ByVal ControlNumber As Integer, ByRef Request As GDevice.GRequest) As GKDLibCS.RFDataCarrier
        Request = New GDevice.GRequest
        Request.CompanyCode.Value = "1"
        Request.CashDeskCode.Value = "3"
        Request.Code.Value = "01-3-" & ControlNumber
        Request.SerialNumber.Value = SerialNumber
        Request.TicketCode.Value = TicketCode
        Request.RTicketsCodes.Add(New GDevice.GRTicketCode With {.TicketCode = TicketCode, .StartValidity = Date.Today, .EndValidity = Date.Today.AddDays(1), .PermissionUPID = ""})
        Dim card As New GSDControl.DataCarrierIdView(SerialNumber)
        Dim dc As New GKDLibCS.RFDataCarrier With {.Descriptor = New GKDLibCS.RFDataCarrierDescriptor With {.ChipId = CInt(card.ChipType), .SerialNumber = CULng(card.SerialNumber)}}
        Dim coder As New Coder
        Assert.True(AC.EncodeKeycard(coder, dc, Request, False, False, False).Value)
        Return coder.Written
    End Function

    Private Function ReadPermissions(ByVal SerialNumber As String) As GSDControl.GPermissionCollection
        Dim response As GSDControl.PermissionResponseView = AC.GetPermissions("1", SerialNumber)
        Assert.True(response.RequestStatus.Value, response.RequestStatus.ErrorMessage)
        Return response.Permissions
    End Function

    <Fact>
    Public Sub SoldTicketIsEncodedAndReadBackAsAValidPermission()
        Assert.Equal("GACHSH2.GAccessControlHSH2", AC.GetType().FullName)
        AddTicket("HA1", GData.GDeclaration.ETicketPermissionType.ETPTDays, 2)
        Dim Request As GDevice.GRequest = Nothing
        Dim Written As GKDLibCS.RFDataCarrier = Encode("9-4455001-3", "HA102", 1005, Request)

        ' The card gets the HS2 layer (application 30) of the [HS2-1] company.
        Assert.Equal(30, Written.Layers(0).ApplicationNumber)
        Dim Permissions As GSDControl.GPermissionCollection = ReadPermissions("9-4455001-3")
        Assert.Equal(1, Permissions.Count)
        Dim Permission As GSDControl.PermissionView = Permissions(1)
        Assert.Equal(Request.RTicketsCodes(1).PermissionUPID, Permission.Id)
        Assert.Equal("HA12 Pass HA1", Permission.Label)
        Assert.Equal(1005, Permission.TicketNumber)
        Assert.Equal(2, Permission.RemainingCredit)
        Assert.True(Permission.IsValid(Date.Today.AddHours(12)))
        Assert.False(Permission.IsAlreadyUsed)
        Assert.False(Permission.IsValid(Date.Today.AddDays(3)))
    End Sub

    <Fact>
    Public Sub PointsPermissionWithoutCreditIsNotValid()
        AddTicket("HA2", GData.GDeclaration.ETicketPermissionType.ETPTPoints, 0)
        Dim Request As GDevice.GRequest = Nothing
        Encode("9-4455002-3", "HA201", 1006, Request)

        Dim Permission As GSDControl.PermissionView = ReadPermissions("9-4455002-3")(1)
        Assert.Equal(0, Permission.RemainingCredit)
        Assert.False(Permission.IsValid(Now))
        Assert.False(Permission.IsRefundable())
    End Sub

    <Fact>
    Public Sub BlockedCarrierTakesNoNewPermission()
        AddTicket("HA3", GData.GDeclaration.ETicketPermissionType.ETPTDays, 1)
        Dim Request As GDevice.GRequest = Nothing
        Encode("9-4455003-3", "HA301", 1007, Request)
        Dim Card As New GSDControl.DataCarrierIdView("9-4455003-3")
        Assert.True(AC.BlockDataCarrier("1", Card, Date.Today, Date.Today.AddDays(1), "lost").Value)
        Assert.Equal(GSDControl.DataCarrierStatusEnum.Blocked, AC.IsDataCarrierBlocked("1", Card))

        Request = New GDevice.GRequest
        Request.CompanyCode.Value = "1"
        Request.CashDeskCode.Value = "3"
        Request.Code.Value = "01-3-1008"
        Request.SerialNumber.Value = "9-4455003-3"
        Request.TicketCode.Value = "HA301"
        Request.RTicketsCodes.Add(New GDevice.GRTicketCode With {.TicketCode = "HA301", .StartValidity = Date.Today, .EndValidity = Date.Today, .PermissionUPID = ""})
        Dim dc As New GKDLibCS.RFDataCarrier With {.Descriptor = New GKDLibCS.RFDataCarrierDescriptor With {.ChipId = 9, .SerialNumber = 4455003UL}}
        Assert.False(AC.EncodeKeycard(New Coder, dc, Request, False, False, False).Value)
        Assert.Equal(GDevice.GDeclaration.ERequestStatus.HS2_CONTROL_DEVICE__ERROR, Request.Status)
    End Sub

    <Fact>
    Public Sub FailedCardWriteIsNoSuccess()
        AddTicket("HA6", GData.GDeclaration.ETicketPermissionType.ETPTDays, 1)
        Dim Request As New GDevice.GRequest
        Request.CompanyCode.Value = "1"
        Request.CashDeskCode.Value = "3"
        Request.Code.Value = "01-3-1011"
        Request.SerialNumber.Value = "9-4455007-3"
        Request.TicketCode.Value = "HA601"
        Request.RTicketsCodes.Add(New GDevice.GRTicketCode With {.TicketCode = "HA601", .StartValidity = Date.Today, .EndValidity = Date.Today, .PermissionUPID = ""})
        Dim dc As New GKDLibCS.RFDataCarrier With {.Descriptor = New GKDLibCS.RFDataCarrierDescriptor With {.ChipId = 9, .SerialNumber = 4455007UL}}
        Assert.False(AC.EncodeKeycard(New Coder With {.Fails = True}, dc, Request, False, False, False).Value)
        Assert.Equal(GDevice.GDeclaration.ERequestStatus.HS2_CONTROL_DEVICE__ERROR, Request.Status)
    End Sub

    <Fact>
    Public Sub BlockedPermissionIsUnblockedAgainById()
        AddTicket("HA4", GData.GDeclaration.ETicketPermissionType.ETPTDays, 1)
        Dim Request As GDevice.GRequest = Nothing
        Encode("9-4455004-3", "HA401", 1009, Request)
        Dim Permissions As GSDControl.GPermissionCollection = ReadPermissions("9-4455004-3")

        Assert.True(AC.BlockPermissions("1", Permissions, Date.Today, Date.Today.AddDays(1), "fraud").Value)
        Assert.True(AC.UnblockPermission("1", New GSDControl.DataCarrierIdView("9-4455004-3"), Permissions(1).Id).Value)
        ' An id that the carrier does not hold is refused.
        Assert.False(AC.UnblockPermission("1", New GSDControl.DataCarrierIdView("9-4455004-3"), "0-01-3-1-1").Value)
    End Sub

    <Fact>
    Public Sub PermissionCancelledByIdEndsAtTheGivenDate()
        AddTicket("HA5", GData.GDeclaration.ETicketPermissionType.ETPTDays, 1)
        Dim Request As GDevice.GRequest = Nothing
        Encode("9-4455005-3", "HA501", 1010, Request)
        Dim Card As New GSDControl.DataCarrierIdView("9-4455005-3")
        Dim Permission As GSDControl.PermissionView = ReadPermissions("9-4455005-3")(1)
        Assert.True(Permission.IsCancelable())

        Dim EndDate As Date = Date.Today.AddHours(-1)
        Assert.True(AC.CancelPermissionById("1", Card, Permission.Id, EndDate).Value)
        Dim Cancelled As GSDControl.PermissionView = ReadPermissions("9-4455005-3")(1)
        Assert.Equal(EndDate, Cancelled.EndValidityDate)
        Assert.False(Cancelled.IsValid(Now))
    End Sub

    <Fact>
    Public Sub CompanyWithoutHS2SettingsIsRefused()
        Dim response As GSDControl.PermissionResponseView = AC.GetPermissions("02", "9-4455006-3")
        Assert.False(response.RequestStatus.Value)
        Assert.Equal("No HS2 configuration for company 02", response.RequestStatus.ErrorMessage)
    End Sub
End Class
