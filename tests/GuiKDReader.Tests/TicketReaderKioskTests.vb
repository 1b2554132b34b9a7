''' <summary>
''' The kiosk on a ticket reader (printer type 57, the key-detector gate family), connected as
''' GGlobal's Main connects it, at stubs/TicketReader: each card laid on it is read by frmShow's
''' timer step and its permissions of the SD370 stand-in (g7/Ini/GACSD370.ini) shown.
''' </summary>
Partial Public Class KioskTests

    <Fact>
    Public Sub TicketReaderShowsThePermissionsOfEachCardLaidOnIt()
        Dim chip As New Bll4StandIn.Bll4Module With {.ChipId = 12, .SerialNumber = 34567}
        Dim reader As Net.Sockets.TcpListener = TicketReader.Program.Listen(0, "TRwaldsk", chip)
        Dim device = GKDLibCS.BLLSIO.CreateTicketReaderFamilyDevice("127.0.0.1:" & CType(reader.LocalEndpoint, Net.IPEndPoint).Port, GKDLibCS.TicketReaderFamilyEnum.KDLibro)
        device.Connect()
        GuiKDReader.GGlobal.bllkd = New GKDLibCS.BLLSIO(device.Communication)
        Try
            GuiKDReader.GGlobal.bllkd.EnableChips()
            GuiKDReader.GGlobal.bllkd.SendAllAuthorizations()
            Dim f As New GuiKDReader.frmShow
            Dim doTimer As MethodInfo = GetType(GuiKDReader.frmShow).GetMethod("DoTimer", BindingFlags.NonPublic Or BindingFlags.Instance)

            doTimer.Invoke(f, Nothing)
            Assert.Equal(GuiKDReader.frmShow.ShowState.Permission, Field(f, "_showState"))
            Assert.Equal({"Season pass"}, DirectCast(Field(f, "_permissions"), List(Of GuiKDReader.PermissionData)).Select(Function(p) p.strSkipass))

            ' Another card on the reader.
            chip.LayCard(12, 34568)
            doTimer.Invoke(f, Nothing)
            Assert.Equal(GuiKDReader.frmShow.ShowState.Permission, Field(f, "_showState"))
            Assert.Equal({"Child season pass"}, DirectCast(Field(f, "_permissions"), List(Of GuiKDReader.PermissionData)).Select(Function(p) p.strSkipass))
        Finally
            GuiKDReader.GGlobal.bllkd.Dispose()
            device.Dispose()
            reader.Stop()
        End Try
    End Sub
End Class
