''' <summary>
''' The kiosk's card-to-screen path: a reader whose antenna holds a card, the SD370 access control
''' (stubs/GACSD370, its permissions in g7/Ini/GACSD370.ini), the web-shop orders of GDta and the
''' produced permissions of SD370 (db/*.sql), and frmShow's timer step (DoTimer) that reads the card
''' and picks what the screen shows. Needs G7PATH=g7, db/setup and a display (xvfb-run).
''' </summary>
Public Class KioskTests
    Implements IDisposable

    ''' <summary>A reader with one card on its antenna.</summary>
    Private Class CardOnReader
        Inherits GKDLibCS.BLLDevice
        Public Serial As String
        Protected Overrides Function Transceive(ByVal telegram As String) As String
            Return "OK 12 " & Serial & " 0 0"
        End Function
    End Class

    Private ReadOnly Dta As New GBasic.GMDB
    Private ReadOnly Data As New GBasic.GMDB
    Private ReadOnly SD370 As New GBasic.GMDB

    Public Sub New()
        Assert.True(New GData.GDGlobal().GD.Init(), "GData: run db/setup with G7PATH=g7")
        Assert.True(Dta.Init("GDta") AndAlso Data.Init("GData") AndAlso SD370.Init("SD370"), "run db/setup")
        ' The sales of GSale, which the kiosk reads for the tickets linked to a card's (UPID) order.
        Assert.True(New GSale.GSLGlobal().GSL.Init(), "GSale: run db/setup")
        CleanUp()
        GuiKDReader.GGlobal.MMessage.Init("Message\GMGUIKDReader.mdb")
        GSDControl.GAccessControl.CurrentAccessControl = New GACSD370.GAccessControlSD370
        GetType(GuiKDReader.GGlobal).GetMethod("ConnectGDtaAnd370", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CleanUp()
    End Sub

    Private Sub CleanUp()
        Dta.ExecuteQuery("DELETE FROM TicketItem WHERE Order_Id='KRO'")
        Dta.ExecuteQuery("DELETE FROM OrderItem WHERE Order_Id='KRO'")
        SD370.ExecuteQuery("DELETE FROM WDL WHERE kcnr=34567")
        Data.ExecuteQuery("DELETE FROM ParamTicket WHERE CompanyCode='1' AND Ticket_Code='KR'")
        Data.ExecuteQuery("DELETE FROM Ticket WHERE CompanyCode='1' AND Code='KR'")
    End Sub

    ''' <summary>A depot ticket of the web shop booked for card 12-34567 under permission serial Psnr.</summary>
    Private Sub Order(ByVal Id As String, ByVal Psnr As String)
        Assert.True(Dta.ExecuteQuery("INSERT INTO OrderItem (Id, Order_Id, ProductId, PriceCategoryId, IsDepotTicket) VALUES ('" & Id & "', 'KRO', '1-KR1', '1-WEB', true)"))
        Assert.True(Dta.ExecuteQuery("INSERT INTO TicketItem (Id, Order_Id, OrderItem_Id, IdentificationType, ChipId, SerialNumber, LuhnNumber, ACPermissionSerialNumber) " &
                                     "VALUES ('" & Id & "T', 'KRO', '" & Id & "', 1, '12', '34567', " & GBasic.GGBasic.LuhnCheck("12", "34567") & ", '" & Psnr & "')"))
    End Sub

    Private Shared Function ShowCard(ByVal serial As String) As GuiKDReader.frmShow
        GuiKDReader.GGlobal.bllkd = New CardOnReader With {.Serial = serial}
        Dim f As New GuiKDReader.frmShow
        GetType(GuiKDReader.frmShow).GetMethod("DoTimer", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
        Return f
    End Function

    Private Shared Function Field(ByVal f As GuiKDReader.frmShow, ByVal name As String) As Object
        Return GetType(GuiKDReader.frmShow).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    <Fact>
    Public Sub KnownCardShowsItsPermissionAndTheOrdersNotYetOnIt()
        Assert.True(Data.ExecuteQuery("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label) VALUES ('1', 'KR', 1, 1, 'Web day pass')"))
        Assert.True(Data.ExecuteQuery("INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit) VALUES ('1', '1', 'GESKI', '1', 'KR', 1)"))
        Order("KR1", "12-9-1-0")
        ' Already on the card as its permission 5_2_0, and already produced in SD370.
        Order("KR2", "12-5-2-0")
        Order("KR3", "12-9-3-0")
        Assert.True(SD370.ExecuteQuery("INSERT INTO WDL (kcnr, psnr, ktja, prdt) VALUES (34567, '12-9-3-0', 1, now())"))

        Dim f = ShowCard("34567")

        Assert.Equal(GuiKDReader.frmShow.ShowState.Permission, Field(f, "_showState"))
        Dim shown = DirectCast(Field(f, "_permissions"), List(Of GuiKDReader.PermissionData))
        Assert.Equal({"Season pass", "Web day pass"}, shown.Select(Function(p) p.strSkipass))
        Assert.Equal(GuiKDReader.GGlobal.MMessage.FindMessage(GuiKDReader.GGlobal.EUIDomain.EDomMain, GuiKDReader.GGlobal.EMsgMain.msgReservationPending), shown(1).strValidity)
    End Sub

    <Fact>
    Public Sub UnreadableCardShowsNoSkipassMessage()
        Dim f = ShowCard("99999")

        Assert.Equal(GuiKDReader.frmShow.ShowState.Message, Field(f, "_showState"))
        Assert.Equal(GuiKDReader.GGlobal.MMessage.FindMessage(0, 1), Field(f, "_messageValue"))
    End Sub
End Class
