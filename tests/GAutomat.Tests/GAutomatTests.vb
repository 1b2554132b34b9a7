''' <summary>
''' The install root of the kiosk tests: a copy of g7/Ini, g7/LocalIni and g7/LocalDB whose
''' GDevice.ini has a KD Duo on COM1 (the key detector that reads and codes the kiosk's key cards,
''' served by the KDReader stand-in, card 12-34567), the HS2 stand-in as access control, and in
''' GData (company 1) the kiosk cash desk K1 with its model, cashier and profile, the ordinary cash
''' desk K2, and a day pass K1T at 30 on key card in the model's price group, removed again at the
''' end with the shifts of K1.
''' </summary>
Public Class KioskFixture
    Implements IDisposable

    Public ReadOnly Root As String = IO.Path.Combine(IO.Path.GetTempPath(), "GAutomatTests" & Process.GetCurrentProcess().Id)
    Private ReadOnly Data As New GMDB
    Private ReadOnly Sale As New GMDB
    Private ReadOnly Server As New HS2Server.Server("1")
    Private ReadOnly Coder As Process

    Public Sub New()
        Dim g7 As String = Environment.GetEnvironmentVariable("G7PATH")
        For Each folder As String In New String() {"Ini", "LocalIni", "LocalDB"}
            Copy(IO.Path.Combine(g7, folder), IO.Path.Combine(Root, folder))
        Next
        Dim device As String = "[Ixnorel]" & vbLf & "Version=7" & vbLf & "[Database]" & vbLf & "GDevice=GDevice" & vbLf & "Message=Message\GMGDevice.mdb" & vbLf &
            "[Device]" & vbLf & "NumberOfCompany=1" & vbLf & "NumberOfPrinter=1" & vbLf & "NumberOfReader=0" & vbLf &
            "[Company1]" & vbLf & "Code=1" & vbLf & "K1Q=1," & CInt(GDevice.GDeclaration.EPaperSource.EPSKeyCardStack) & vbLf &
            "[Printer1]" & vbLf & "Type=" & CInt(GDevice.GDeclaration.EPrinterType.EPTKeyDuo) & vbLf & "Name=KD Duo" & vbLf & "Param=COM1,19200" & vbLf
        IO.File.WriteAllText(IO.Path.Combine(Root, "LocalIni", "GDevice.ini"), device)
        IO.Directory.CreateDirectory(IO.Path.Combine(Root, "LocalIni", "S1"))
        IO.File.WriteAllText(IO.Path.Combine(Root, "LocalIni", "S1", "GDevice.ini"), device)
        Environment.SetEnvironmentVariable("G7PATH", Root)

        ' The HS2 stand-in on a free port, and the KD Duo (KDReader stand-in) as COM1 on another.
        Server.Start("127.0.0.1", 0)
        Dim sd As String = IO.File.ReadAllText(IO.Path.Combine(Root, "Ini", "GSDControl.ini"))
        IO.File.WriteAllText(IO.Path.Combine(Root, "Ini", "GSDControl.ini"), sd.Replace("ServerPort=5200", "ServerPort=" & Server.Port))
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim basePort As Integer = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        IO.File.WriteAllText(IO.Path.Combine(Root, "Ini", "GKDLibCS.ini"), "[Reader]" & vbLf & "Host=127.0.0.1" & vbLf & "BasePort=" & basePort & vbLf)
        Dim start As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "KDReader.exe") & """ 0") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        start.EnvironmentVariables("G7PATH") = Root
        Coder = Process.Start(start)
        Coder.StandardOutput.ReadLine()

        Assert.True(Data.Init("GData") AndAlso Sale.Init("GSale"), "DSN GData, GSale: run db/setup")
        CleanUp()
        Exec("INSERT INTO CashDesk (CompanyCode, Code, Label, Sale, AutomatType, AutomatUserCode, AutomatCaskDeskModelCode, APaymentType_CompanyCode, AutomatPaymentType, ACashPaymentType_CompanyCode, AutomatCashPaymentType) VALUES ('1', 'K1', 'Kiosk', 1, 1, 'K1', 'K1', '1', 'CB', '1', 'ESP')")
        Exec("INSERT INTO CashDesk (CompanyCode, Code, Label, Sale, AutomatType) VALUES ('1', 'K2', 'Desk', 1, 0)")
        Exec("INSERT INTO CashDeskModel (CompanyCode, Code, Label, Valid) VALUES ('1', 'K1', 'Kiosk', 1)")
        Exec("INSERT INTO CashDeskModelCompany (CashDeskModel_CompanyCode, CashDeskModel_Code, Company_Code) VALUES ('1', 'K1', '1')")
        Exec("INSERT INTO CashDeskModelPriceGroup (CashDeskModel_CompanyCode, CashDeskModel_Code, PriceGroup_CompanyCode, PriceGroup_Code) VALUES ('1', 'K1', '1', 'K1S')")
        Exec("INSERT INTO Cashier (CompanyCode, Code, Name, Valid, Password, Profile_CompanyCode, Profile_Code) VALUES ('1', 'K1', 'Kiosk', 1, 'secret', '1', 'K1')")
        Exec("INSERT INTO Profile (CompanyCode, Code, Label) VALUES ('1', 'K1', 'Kiosk')")
        ' The day pass, coded on a key card (support K1Q) with the printing format K1F.
        Exec("INSERT INTO ProductType (CompanyCode, Code, Label) VALUES ('1', 'K1K', 'Day tickets')")
        Exec("INSERT INTO CustomerType (CompanyCode, Code, Label) VALUES ('1', 'K1A', 'Adult')")
        Exec("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, ProductType_CompanyCode, ProductType_Code, CustomerType_CompanyCode, CustomerType_Code) VALUES ('1', 'K1T', 1, 1, 'Day pass', '1', 'K1K', '1', 'K1A')")
        Exec("INSERT INTO SupportType (CompanyCode, Code, Label, Kind) VALUES ('1', 'K1Q', 'Key card', " & CInt(GDevice.GDeclaration.MediaKindEnum.Keycard) & ")")
        Exec("INSERT INTO Support (CompanyCode, Code, Label, SupportType_CompanyCode, SupportType_Code) VALUES ('1', 'K1Q', 'Key card', '1', 'K1Q')")
        Exec("INSERT INTO PrintingFormat (CompanyCode, Code, Label, PrinterType_Code, Support_CompanyCode, Support_Code) VALUES ('1', 'K1F', 'Day pass', " & CInt(GDevice.GDeclaration.EPrinterType.EPTKeyDuo) & ", '1', 'K1Q')")
        Exec("INSERT INTO PriceGroupTicketPrintFormat (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PFType, PrintingFormat_CompanyCode, PrintingFormat_Code) VALUES ('1', '1', 'K1S', '1', 'K1T', 1, 1, '1', 'K1F')")
        Exec("INSERT INTO Calendar (CompanyCode, Code, Label, Type, PeriodType_Code) VALUES ('1', 'K1C', 'Season', 0, 'K1D')")
        Exec("INSERT INTO PeriodType (CompanyCode, Calendar_Code, Calendar_Type, Code, Label) VALUES ('1', 'K1C', 0, 'K1D', 'High')")
        Exec("INSERT INTO PriceGroup (CompanyCode, Code, Label, type, Sale, Calendar_CompanyCode, Calendar_Code, Calendar_Type) VALUES ('1', 'K1S', 'Standard', 1, 1, '1', 'K1C', 0)")
        Exec("INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid, PriceMode, Support_CompanyCode, Support_Code) VALUES ('1', '1', 'K1S', '1', 'K1T', 1, 1, 1, " & CInt(GData.GDeclaration.ETicketPriceMode.ETPMAutomaticPrice) & ", '1', 'K1Q')")
        Exec("INSERT INTO Price (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PeriodType_CompanyCode, PeriodType_Cal, PeriodType_CalType, PeriodType_Code, TCurrency_CompanyCode, TCurrency_Code, Price) " &
            "VALUES ('1', '1', 'K1S', '1', 'K1T', 1, '1', 'K1C', 0, 'K1D', '1', '978', 30)")
    End Sub

    Private Shared Sub Copy(ByVal from As String, ByVal [to] As String)
        IO.Directory.CreateDirectory([to])
        For Each file As String In IO.Directory.GetFiles(from)
            IO.File.Copy(file, IO.Path.Combine([to], IO.Path.GetFileName(file)), True)
        Next
        For Each dir As String In IO.Directory.GetDirectories(from)
            Copy(dir, IO.Path.Combine([to], IO.Path.GetFileName(dir)))
        Next
    End Sub

    Private Sub CleanUp()
        For Each t As String In New String() {"CashDesk WHERE Code IN ('K1', 'K2')", "CashDeskModel WHERE Code='K1'", "CashDeskModelCompany WHERE CashDeskModel_Code='K1'",
                "CashDeskModelPriceGroup WHERE CashDeskModel_Code='K1'", "Cashier WHERE Code='K1'", "Profile WHERE Code='K1'",
                "ProductType WHERE Code='K1K'", "CustomerType WHERE Code='K1A'",
                "Ticket WHERE Code='K1T'", "SupportType WHERE Code='K1Q'", "Support WHERE Code='K1Q'", "PrintingFormat WHERE Code='K1F'",
                "PriceGroupTicketPrintFormat WHERE Ticket_Code='K1T'", "Calendar WHERE Code='K1C'", "PeriodType WHERE Calendar_Code='K1C'",
                "PriceGroup WHERE Code='K1S'", "ParamTicket WHERE Ticket_Code='K1T'", "Price WHERE Ticket_Code='K1T'"}
            Exec("DELETE FROM " & t)
        Next
        Const Shifts As String = " WHERE SCashState_InternalRef IN (SELECT InternalRef FROM SCashState WHERE CashDeskCode='K1')"
        For Each t As String In New String() {"SSaleMoreInfo" & Shifts, "SSaleSupport" & Shifts, "SOperation" & Shifts, "SCashState WHERE CashDeskCode='K1'"}
            Assert.True(Sale.ExecuteQuery("DELETE FROM " & t), t)
        Next
    End Sub

    Private Sub Exec(ByVal Sql As String)
        Assert.True(Data.ExecuteQuery(Sql), Sql)
    End Sub

    ''' <summary>The first column of the first row of a GSale query, as text.</summary>
    Public Function Scalar(ByVal Sql As String) As String
        Dim rs As GMDBResultSet = Nothing
        Dim n As Integer
        Assert.True(Sale.ExecuteQueryWithResult(Sql, rs, n) AndAlso n > 0, Sql)
        Scalar = CStr(rs.rdoColumns(0).Value)
        rs.Close()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The print task that InitSale started ends at the stop file of its install root.
        IO.File.Create(IO.Path.Combine(Root, "PRINT", "Stop")).Close()
        Threading.Thread.Sleep(1000)
        CleanUp()
        Data.Dispose()
        Sale.Dispose()
        Server.Stop()
        Coder.Kill()
        IO.Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' The kiosk engine through its facade GAut, on the databases made by db/setup (company 1 of
''' GData). The kiosk's cash desk is named by SetSpecialFlags, as the front end does on a test
''' machine; the login of its cashier still needs the dongle's lock key, which no machine here has.
''' </summary>
Public Class GAutomatTests
    Implements IClassFixture(Of KioskFixture)

    Private ReadOnly F As KioskFixture
    Private ReadOnly Aut As New GAut

    Public Sub New(ByVal fixture As KioskFixture)
        F = fixture
    End Sub

    ''' <summary>
    ''' The sale starts with Init: it takes the kiosk cash desk K1 and its settings, opens the
    ''' local sale database, and stops at the cashier's login, which needs the lock key.
    ''' </summary>
    <Fact>
    Public Sub TheSaleStopsAtTheLockKey()
        Aut.SetSpecialFlags("K1", False, False, False)

        Assert.False(Aut.Init(False, True, New GConfigAutomat))

        Assert.Contains("Lock key", Aut.GetLastError())
        Assert.Equal("K1", Aut.GetCashDeskCode())
    End Sub

    ''' <summary>
    ''' Behind the lock key, a kiosk sale as the front end runs it: the card on the key detector is
    ''' read, the desk model's price category offers the day pass at 30, the sale is prepared and
    ''' validated, the day pass is coded on that card through the print queue (KD Duo driver and
    ''' 005 GSDKeyD), the transaction is written to GSale and the shift closed.
    ''' </summary>
    <Fact>
    Public Sub ACardHolderBuysADayPassBehindTheLockKey()
        Aut.SetSpecialFlags("K1", False, False, False)
        Assert.False(Aut.Init(False, True, New GConfigAutomat))
        ' Just behind the lock key: the cashier's login passed, and the shift is his at the kiosk,
        ' as ConnectSale then sets it.
        With New GSale.GSLGlobal().GSL.SCashState
            .CompanyCode.Value = "1"
            .UserCode.Value = "K1"
            .CashDeskModelCode.Value = "K1"
            .CashDeskCode.Value = "K1"
        End With

        Assert.True(Aut.InitSale(), Aut.GetLastError())
        Assert.True(Aut.OpenCashDesk(), Aut.GetLastError())
        Assert.Equal(CheckKCStatus.Success, Aut.ReadKC(GDeclaration.ELanguageAutomat.en).ReadStatus.Status)
        Dim ticket As GTicketInfo = Assert.Single(Aut.GetPriceCategoriesFromContext(GDeclaration.EContext.EContextCB)).GetProduct(0)
        Assert.Equal("K1T", ticket.TicketCode)
        Dim price, ticketPrice As Decimal
        Assert.True(ticket.GetPriceWithLinkTickets(Now, 1, price, ticketPrice), Aut.GetLastError())
        Assert.Equal(30D, price)
        Dim sale As GSaleInfo = ticket.PrepareSale()
        Assert.True(sale IsNot Nothing AndAlso sale.ValidateSale(1, ""), Aut.GetLastError())

        Dim state As GDeclaration.EStatePrintTicket = sale.StartIssuing()
        Dim timeout As Date = Now.AddSeconds(30)
        Do While state = GDeclaration.EStatePrintTicket.EPrintingInProgress AndAlso Now < timeout
            Threading.Thread.Sleep(200)
            state = sale.UpdateIssuing()
        Loop
        Assert.True(state = GDeclaration.EStatePrintTicket.EPrintingOK, state.ToString() & " " & Aut.GetLastError())
        Dim transactionCode As Integer
        Assert.True(Aut.WriteTransactionEx(GDeclaration.EWriteTransactionMode.EWTM_Cash, "", transactionCode), Aut.GetLastError())
        Assert.True(Aut.CreateOrder(transactionCode), Aut.GetLastError())
        Assert.True(Aut.StopCashDesk(), Aut.GetLastError())

        Dim shift As String = " FROM SOperation WHERE TransactionCode=" & transactionCode & " AND SCashState_InternalRef=(SELECT MAX(InternalRef) FROM SCashState WHERE CashDeskCode='K1' AND UserCode='K1')"
        Assert.Equal("K1T 1 30", F.Scalar("SELECT TicketCode || ' ' || Quantity || ' ' || Amount" & shift & " AND OperationType=0"))
        Assert.Equal("ESP 30", F.Scalar("SELECT PaymentTypeCode || ' ' || Amount" & shift & " AND OperationType=3"))
        ' The day pass sold is the key card it was coded on.
        Assert.Equal("12-34567", F.Scalar("SELECT Info FROM SSaleMoreInfo WHERE Code='CTNUM' AND SOperation_InternalRef=(SELECT InternalRef" & shift & " AND OperationType=0)"))
    End Sub

    <Fact>
    Public Sub ACashDeskThatIsNoKioskIsRefused()
        Aut.SetSpecialFlags("K2", False, False, False)

        Assert.False(Aut.Init(False, True, New GConfigAutomat))

        Assert.Contains("not a Vending Machine", Aut.GetLastError())
    End Sub

    ''' <summary>
    ''' A barcode that the access control (Handshake-2, Ini\GSDControl.ini) can't take is refused:
    ''' no permission is loaded and nothing is offered for reload or pay later.
    ''' </summary>
    <Fact>
    Public Sub ARefusedBarcodeOffersNothing()
        Aut.SetSpecialFlags("K1", False, False, False)
        Aut.Init(False, True, New GConfigAutomat)

        Dim card As ReadKCView = Aut.ReadBarcode("12345", GDeclaration.ELanguageAutomat.en)

        Assert.Equal(CheckKCStatus.InvalidBarcode, card.ReadStatus.Status)
        Assert.Empty(card.Permissions)
        Assert.Equal(ReloadStatusEnum.NotApplicable, card.ReloadStatus)
        Assert.Equal(PayLaterStatusEnum.NotApplicable, card.PaylaterStatus)
    End Sub

End Class
