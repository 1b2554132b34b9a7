''' <summary>
''' The install root of the kiosk tests: a copy of g7/Ini, g7/LocalIni and g7/LocalDB whose
''' GDevice.ini has a KD Duo on COM1 (the key detector that reads and codes the kiosk's key cards,
''' served by the KDReader stand-in, card 12-34567) printing the key cards as GuiDevice's support list
''' sets it, the HS2 stand-in as access control, and in GData (company 1) the rows that GuiData's
''' windows make: the kiosk cash desk 93 (two-digit code, an automat of the shipped cashier AA on the
''' cash desk model KIOSQ, which sells the price group KQS of the shipped price calendar STAND), the
''' ordinary cash desk 94, and a day pass KWV on the key card support KQ (printed with KQF) whose
''' reserved price group GESKI gives 1 day and whose parameters in KQS give 3 days, at 30; removed again
''' at the end with the shifts of 93.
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
            "[Company1]" & vbLf & "Company=1" & vbLf & "KQ=1," & CInt(GDevice.GDeclaration.EPaperSource.EPSOnitContactLess) & vbLf &
            "[Printer1]" & vbLf & "Type=" & CInt(GDevice.GDeclaration.EPrinterType.EPTKeyDuo) & vbLf & "Name=KeyDuo" & vbLf & "Param=COM1,19200,N,8,1" & vbLf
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
        ' The cash desk editor: code and label, type, lock key, automat, and on its automat tab the
        ' cashier, the cash desk model and the card and cash payment types (all other automat
        ' settings as a new desk has them).
        Exec("INSERT INTO CashDesk (CompanyCode, Code, Label, Sale, LockKey, CashDeskType_Code, AutomatType, AutomatUserCode, AutomatCaskDeskModelCode, AutomatPaymentType, AutomatCashPaymentType, " &
             "AutomatLanguage1, AutomatLanguage2, AutomatLanguage3, AutomatLanguage4, AutomatLanguage5, AutomatLanguage6) VALUES ('1', '93', 'Kiosk', 0, 'LK93', '5-SMC', 2, 'AA', 'KIOSQ', 'CB', 'ESP', 0, -1, -1, -1, -1, -1)")
        Exec("INSERT INTO CashDesk (CompanyCode, Code, Label, Sale, LockKey, CashDeskType_Code, AutomatType) VALUES ('1', '94', 'Desk', 0, 'LK94', '4-CDK', 0)")
        Exec("INSERT INTO CashDeskModel (CompanyCode, Code, Label, Valid) VALUES ('1', 'KIOSQ', 'Kiosk', 1)")
        Exec("INSERT INTO CashDeskModelCompany (CashDeskModel_CompanyCode, CashDeskModel_Code, Company_Code, SaleContractCustomer) VALUES ('1', 'KIOSQ', '1', 1)")
        Exec("INSERT INTO CashDeskModelPriceGroup (CashDeskModel_CompanyCode, CashDeskModel_Code, PriceGroup_CompanyCode, PriceGroup_Code) VALUES ('1', 'KIOSQ', '1', 'KQS')")
        Exec("INSERT INTO PriceGroup (CompanyCode, Code, Label, Type, Exclusive, Sale, Loyalty, Calendar_CompanyCode, Calendar_Code, Calendar_Type) VALUES ('1', 'KQS', 'Kiosk', " &
             CInt(GData.GDeclaration.EPriceGroupType.EPGDescribed) & ", 0, 1, 0, '1', 'STAND', " & CInt(GData.GDeclaration.ECalendarType.ECATPrice) & ")")
        ' The support type (kind key card) and support, the layout of the KD Duo on that support.
        Exec("INSERT INTO SupportType (CompanyCode, Code, Label, Kind) VALUES ('1', 'KQ', 'Key card', " & CInt(GDevice.GDeclaration.MediaKindEnum.Keycard) & ")")
        Exec("INSERT INTO Support (CompanyCode, Code, Label, SupportType_CompanyCode, SupportType_Code) VALUES ('1', 'KQ', 'Key card', '1', 'KQ')")
        Exec("INSERT INTO PrintingFormat (CompanyCode, Code, Label, PrinterType_Code, Support_CompanyCode, Support_Code) VALUES ('1', 'KQF', 'Day pass', " & CInt(GDevice.GDeclaration.EPrinterType.EPTKeyDuo) & ", '1', 'KQ')")
        ' The day pass: its product type, customer type and unit, the new-ticket dialog's ticket (their
        ' codes) with its reserved price group's parameters from the ticket editor (1 day on the key
        ' card), and its own parameters in KQS from the ticket parameter editor (3 days); its price in
        ' the period of KQS's calendar from the price editor.
        Exec("INSERT INTO ProductType (CompanyCode, Code, Label) VALUES ('1', 'K', 'Day pass')")
        Exec("INSERT INTO CustomerType (CompanyCode, Code, Label) VALUES ('1', 'W', 'Adult')")
        Exec("INSERT INTO Unit (CompanyCode, Code, Label) VALUES ('1', 'V', 'Day')")
        Exec("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, Type, ProductType_CompanyCode, ProductType_Code, CustomerType_CompanyCode, CustomerType_Code, Unit_CompanyCode, Unit_Code) VALUES ('1', 'KWV', 1, 1, 'Day pass Adult Day', 1, '1', 'K', '1', 'W', '1', 'V')")
        For Each p As String() In New String()() {New String() {"GESKI", "1", "0", "0", "2", "1"}, New String() {"KQS", "0", "1", "1", "0", "3"}}
            Exec("INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, ValidityDateType, Printable, OnePrinting, PriceMode, Tax_CompanyCode, TaxCode, DefaultPrice, ProrataPrice, Valid, " &
                 "Support_CompanyCode, Support_Code, CRetrainingType, PermissionType, PermissionNumberOfUnits, TomorrowSaleAllowed) VALUES ('1', '1', '" & p(0) & "', '1', 'KWV', 1, " & p(1) & ", 1, " & p(2) & ", " & CInt(GData.GDeclaration.ETicketPriceMode.ETPMAutomaticPrice) &
                 ", '1', 'EXO', 1, " & p(3) & ", 1, '1', 'KQ', " & p(4) & ", " & CInt(GData.GDeclaration.ETicketPermissionType.ETPTDays) & ", " & p(5) & ", 1)")
            Exec("INSERT INTO PriceGroupTicketPrintFormat (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PFType, PrintingFormat_CompanyCode, PrintingFormat_Code) VALUES ('1', '1', '" & p(0) & "', '1', 'KWV', 1, 1, '1', 'KQF')")
        Next
        Exec("INSERT INTO Price (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PeriodType_CompanyCode, PeriodType_Cal, PeriodType_CalType, PeriodType_Code, TCurrency_CompanyCode, TCurrency_Code, Price) " &
            "VALUES ('1', '1', 'KQS', '1', 'KWV', 1, '1', 'STAND', 3, 'STAND', '1', '978', 30)")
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
        For Each t As String In New String() {"CashDesk WHERE Code IN ('93', '94')", "CashDeskModel WHERE Code='KIOSQ'", "CashDeskModelCompany WHERE CashDeskModel_Code='KIOSQ'",
                "CashDeskModelPriceGroup WHERE CashDeskModel_Code='KIOSQ'", "PriceGroup WHERE Code='KQS'", "SupportType WHERE Code='KQ'", "Support WHERE Code='KQ'", "PrintingFormat WHERE Code='KQF'",
                "ProductType WHERE Code='K'", "CustomerType WHERE Code='W'", "Unit WHERE Code='V'", "Ticket WHERE Code='KWV'", "ParamTicket WHERE Ticket_Code='KWV'",
                "PriceGroupTicketPrintFormat WHERE Ticket_Code='KWV'", "Price WHERE Ticket_Code='KWV'"}
            Exec("DELETE FROM " & t)
        Next
        Const Shifts As String = " WHERE SCashState_InternalRef IN (SELECT InternalRef FROM SCashState WHERE CashDeskCode='93')"
        For Each t As String In New String() {"SSaleMoreInfo" & Shifts, "SSaleSupport" & Shifts, "SOperation" & Shifts, "SCashState WHERE CashDeskCode='93'"}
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
    ''' The sale starts with Init: it takes the kiosk cash desk 93 and its settings, opens the
    ''' local sale database, and stops at the cashier's login, which needs the lock key.
    ''' </summary>
    <Fact>
    Public Sub TheSaleStopsAtTheLockKey()
        Aut.SetSpecialFlags("93", False, False, False)

        Assert.False(Aut.Init(False, True, New GConfigAutomat))

        Assert.Contains("Lock key", Aut.GetLastError())
        Assert.Equal("93", Aut.GetCashDeskCode())
    End Sub

    ''' <summary>
    ''' Behind the lock key, a kiosk sale as the front end runs it: the card on the key detector is
    ''' read, the desk model's price category (KQS) offers the day pass at 30 for today, the sale is
    ''' prepared and validated, the day pass is coded on that card through the print queue (KD Duo
    ''' driver and 005 GSDKeyD, HS2 coding of 012), the transaction is written to GSale and the shift
    ''' closed. Read back, the card holds the permission that the HS2 stand-in keeps for it, with the
    ''' 3 days of KQS's parameters.
    ''' </summary>
    <Fact>
    Public Sub ACardHolderBuysADayPassBehindTheLockKey()
        Aut.SetSpecialFlags("93", False, False, False)
        Assert.False(Aut.Init(False, True, New GConfigAutomat))
        ' Just behind the lock key: the cashier's login passed, and the shift is his at the kiosk,
        ' as ConnectSale then sets it.
        With New GSale.GSLGlobal().GSL.SCashState
            .CompanyCode.Value = "1"
            .UserCode.Value = "AA"
            .CashDeskModelCode.Value = "KIOSQ"
            .CashDeskCode.Value = "93"
        End With

        Assert.True(Aut.InitSale(), Aut.GetLastError())
        Assert.True(Aut.OpenCashDesk(), Aut.GetLastError())
        Assert.Equal(CheckKCStatus.Success, Aut.ReadKC(GDeclaration.ELanguageAutomat.en).ReadStatus.Status)
        Dim category As GPriceCategory = Assert.Single(Aut.GetPriceCategoriesFromContext(GDeclaration.EContext.EContextCB))
        Dim ticket As GTicketInfo = Nothing
        For i As Integer = 0 To category.GetProductsCount() - 1
            If category.GetProduct(i) IsNot Nothing AndAlso category.GetProduct(i).TicketCode = "KWV" Then ticket = category.GetProduct(i)
        Next
        Assert.NotNull(ticket)
        Dim price, ticketPrice As Decimal
        Assert.True(ticket.GetPriceWithLinkTickets(Today, 1, price, ticketPrice), Aut.GetLastError())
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

        Dim permission As GPermission = Assert.Single(Aut.ReadKC(GDeclaration.ELanguageAutomat.en).Permissions)
        Assert.Equal("KWV", permission.TicketCode)
        Assert.Equal("3 / 3", Assert.Single(permission.GetDisplayProperties()).Value)

        Dim shift As String = " FROM SOperation WHERE TransactionCode=" & transactionCode & " AND SCashState_InternalRef=(SELECT MAX(InternalRef) FROM SCashState WHERE CashDeskCode='93' AND UserCode='AA')"
        Assert.Equal("KWV 1 30", F.Scalar("SELECT TicketCode || ' ' || Quantity || ' ' || Amount" & shift & " AND OperationType=0"))
        Assert.Equal("ESP 30", F.Scalar("SELECT PaymentTypeCode || ' ' || Amount" & shift & " AND OperationType=3"))
        ' The day pass sold is the key card it was coded on.
        Assert.Equal("12-34567", F.Scalar("SELECT Info FROM SSaleMoreInfo WHERE Code='CTNUM' AND SOperation_InternalRef=(SELECT InternalRef" & shift & " AND OperationType=0)"))
    End Sub

    <Fact>
    Public Sub ACashDeskThatIsNoKioskIsRefused()
        Aut.SetSpecialFlags("94", False, False, False)

        Assert.False(Aut.Init(False, True, New GConfigAutomat))

        Assert.Contains("not a Vending Machine", Aut.GetLastError())
    End Sub

    ''' <summary>
    ''' A barcode that the access control (Handshake-2, Ini\GSDControl.ini) can't take is refused:
    ''' no permission is loaded and nothing is offered for reload or pay later.
    ''' </summary>
    <Fact>
    Public Sub ARefusedBarcodeOffersNothing()
        Aut.SetSpecialFlags("93", False, False, False)
        Aut.Init(False, True, New GConfigAutomat)

        Dim card As ReadKCView = Aut.ReadBarcode("12345", GDeclaration.ELanguageAutomat.en)

        Assert.Equal(CheckKCStatus.InvalidBarcode, card.ReadStatus.Status)
        Assert.Empty(card.Permissions)
        Assert.Equal(ReloadStatusEnum.NotApplicable, card.ReloadStatus)
        Assert.Equal(PayLaterStatusEnum.NotApplicable, card.PaylaterStatus)
    End Sub

    ''' <summary>
    ''' The kiosk's supervision file: the feeder states written through GStateInfo are those it
    ''' reads back (near-empty with empty gives near-empty).
    ''' </summary>
    <Fact>
    Public Sub TheFeederStatesWrittenAreReadBack()
        IO.Directory.CreateDirectory(IO.Path.Combine(F.Root, "SupervisionAutomat"))
        Dim state As New GStateInfo
        Assert.True(state.Init("93"))

        state.Write_FeederState1(GDeclaration.EFeederState.EFS_NEAR_EMPTY)
        state.Write_FeederState2(GDeclaration.EFeederState.EFS_EMPTY)

        Assert.Equal(GDeclaration.EFeederState.EFS_NEAR_EMPTY, state.Read_FeederState())
    End Sub

End Class
