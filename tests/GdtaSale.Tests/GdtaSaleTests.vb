''' <summary>
''' The sale integration on the databases GDta, GData, GSale and DallaBex (db/*.sql), with company
''' 1's partner booking settings as examples/GDTAPublish/Partner.sql seeds them (HS2 access control,
''' the bank card CB as the payment of partner sales) and the partners that the tests write and
''' remove (the euro, the season and CB are company 1's, shipped).
''' </summary>
Public Class GdtaSaleTests
    Implements IDisposable

    Private ReadOnly Dta As New GMDB
    Private ReadOnly Data As New GMDB
    Private ReadOnly Sale As New GMDB
    Private ReadOnly Crm As New GMDB

    Public Sub New()
        Assert.True(Dta.Init("GDta"), "DSN GDta: run db/setup")
        Assert.True(Data.Init("GData"), "DSN GData: run db/setup")
        Assert.True(Sale.Init("GSale"), "DSN GSale: run db/setup")
        Assert.True(Crm.Init("DallaBex"), "DSN DallaBex: run db/setup")
        CleanUp()
        For Each Sql As String In IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "examples", "GDTAPublish", "Partner.sql")).Split(";"c)
            If Sql.Contains("DELETE") Then Exec(Dta, Sql.Substring(Sql.IndexOf("DELETE")))
            If Sql.Contains("INSERT") Then Exec(Dta, Sql.Substring(Sql.IndexOf("INSERT")))
        Next
        Exec(Data, "INSERT INTO PriceGroup (CompanyCode, Code, Label, Sale) VALUES ('1', 'T8', 'Web', 1)")
        Exec(Data, "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label) VALUES ('1', 'T8', 1, 1, 'Day pass')")
        Exec(Data, "INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, ValidityDateType, Duration, DurationUnit, Printable, Valid, Tax_CompanyCode, TaxCode) " & _
                   "VALUES ('1', '1', 'T8', '1', 'T8', 1, 2, 1, 5, 1, 1, '1', 'T8')")
        Exec(Data, "INSERT INTO TaxPeriod (CompanyCode, InternalRef, Tax_Code, StartDate, Rate) VALUES ('1', 8, 'T8', '2000-01-01', 8)")
        Exec(Dta, "INSERT INTO Partner (CompanyCode, Code, Label, Type, CashDeskCode, UserCode) VALUES ('1', 'T8', 'Test partner', 2, 'T8', 'T8')")
        Exec(Dta, "INSERT INTO Contract (CompanyCode, Code, Label, CashDeskModelCompanyCode, CashDeskModelCode) VALUES ('1', 'T8', 'Test contract', '1', 'T8')")
        Exec(Dta, "INSERT INTO PartnerContract (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code) VALUES ('1', 'T8', '1', 'T8')")
        Exec(Dta, "INSERT INTO Contact (CompanyCode, ContactID, ContactType, DTAContactID, FirstName, LastName, BirthDate, ClientCode) VALUES ('1', 'T80000001', 1, 'T8X1', 'Ann', 'Test', NULL, '')")
        Exec(Dta, "INSERT INTO PublishedTicket (CompanyCode, InternalRef, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ProductID, ConsumerCategoryID, PriceCategoryID, " & _
                  "TicketCompanyCode, TicketCode, TicketMinUnit, TicketUsage, PriceGroupCompanyCode, PriceGroupCode) VALUES ('1', 'T8PT', '1', 'T8', '1', 'T8', 'DAY', 'ADULT', 'STD', '1', 'T8', 1, 1, '1', 'T8')")
        ' T8O1 posts; the second item of T8O2 is in a currency that GData lacks.
        Order("T8O1", "EUR")
        Order("T8O2", "EUR", "XTS")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CleanUp()
        Dta.Dispose()
        Data.Dispose()
        Sale.Dispose()
        Crm.Dispose()
    End Sub

    Private Sub CleanUp()
        Const Shifts As String = " WHERE SCashState_InternalRef IN (SELECT InternalRef FROM SCashState WHERE UserCode='T8')"
        For Each t As String In New String() {"SSaleMoreInfo" & Shifts, "SPaymentMoreInfo" & Shifts, "SSaleSupport" & Shifts, "SError" & Shifts, "SOperation" & Shifts, "SCashState WHERE UserCode='T8'"}
            Exec(Sale, "DELETE FROM " & t)
        Next
        Const WebShifts As String = " WHERE SCashState_InternalRef IN (SELECT InternalRef FROM SCashState WHERE CashDeskCode='T9')"
        For Each t As String In New String() {"SSaleMoreInfo" & WebShifts, "SPaymentMoreInfo" & WebShifts, "SSaleSupport" & WebShifts, "SError" & WebShifts, "SOperation" & WebShifts, "SCashState WHERE CashDeskCode='T9'"}
            Exec(Sale, "DELETE FROM " & t)
        Next
        For Each t As String In New String() {"PriceGroup WHERE Code='T8'", "Ticket WHERE Code='T8'", "ParamTicket WHERE Ticket_Code='T8'", "TaxPeriod WHERE Tax_Code='T8'", "MoreInfo WHERE Code='T8M'", "PriceGroupTicketMoreInfo WHERE MoreInfo_Code='T8M'"}
            Exec(Data, "DELETE FROM " & t)
        Next
        For Each t As String In New String() {"ProductType WHERE Code='T9K'", "CustomerType WHERE Code='T9A'", "Ticket WHERE Code='T9W'", "Calendar WHERE Code='T9C'", "PeriodType WHERE Calendar_Code='T9C'",
                                              "Period WHERE Calendar_Code='T9C'", "PriceGroup WHERE Code='T9S'", "ParamTicket WHERE Ticket_Code='T9W'", "Price WHERE Ticket_Code='T9W'",
                                              "CashDeskModel WHERE Code='T9'", "CashDeskModelCompany WHERE CashDeskModel_Code='T9'", "CashDeskModelPriceGroup WHERE CashDeskModel_Code='T9'",
                                              "CashDeskModelGroup WHERE CashDeskModel_Code='T9'", "GroupTicket WHERE Group_Code='T9G'"}
            Exec(Data, "DELETE FROM " & t)
        Next
        ' The CRM order of T8O3.
        For Each t As String In New String() {"SMICurrentOrder WHERE Order_Code IN (SELECT Code FROM CurrentOrder WHERE ExternalRef='CONFT8O3')", "SOCurrentOrder WHERE ExternalRef='CONFT8O3'", "CurrentOrder WHERE ExternalRef='CONFT8O3'", "CurrentPaymentOrder WHERE ExternalRef='CONFT8O3'"}
            Exec(Crm, "DELETE FROM " & t)
        Next
        ' The CRM clients of the contacts posted: T8's, and those the web service made for T9 (contacts of its cash desk T9).
        Exec(Crm, "DELETE FROM Client WHERE CExternalRef='T8X1' OR Code LIKE 'T9%'")
        For Each t As String In New String() {"TicketItem WHERE Order_Id IN (SELECT Id FROM [Order] WHERE Partner_Code='T9')", "OrderItem WHERE Order_Id IN (SELECT Id FROM [Order] WHERE Partner_Code='T9')",
                                              "[Order] WHERE Partner_Code='T9'", "PublishedProperty WHERE PublishedTicket_InternalRef IN (SELECT InternalRef FROM PublishedTicket WHERE Partner_Code='T9')",
                                              "PublishedTicket WHERE Partner_Code='T9'", "TicketCatalogue WHERE Partner_Code='T9'", "Contractor WHERE Partner_Code='T9'", "AuditLog WHERE Partner_Code='T9'",
                                              "Contact WHERE ContactID LIKE 'T9%'", "Counter WHERE CKey LIKE 'HS2-SerialNumber-%T8' OR CKey LIKE 'HS2-SerialNumber-%T9'",
                                              "PartnerContract WHERE Partner_Code='T9'", "Contract WHERE Code='T9'", "Partner WHERE Code='T9'"}
            Exec(Dta, "DELETE FROM " & t)
        Next
        For Each t As String In New String() {"OrderAttribute WHERE Owner_Id LIKE 'T8%'", "TicketItem WHERE Order_Id LIKE 'T8%'", "OrderItem WHERE Order_Id LIKE 'T8%'", "[Order] WHERE Id LIKE 'T8%'", "PublishedTicket WHERE Partner_Code='T8'", _
                                              "Contact WHERE ContactID LIKE 'T8%'", "PartnerContract WHERE Partner_Code='T8'", "Contract WHERE Code='T8'", "Partner WHERE Code='T8'"}
            Exec(Dta, "DELETE FROM " & t)
        Next
    End Sub

    Private Sub Exec(ByVal DB As GMDB, ByVal Sql As String)
        Assert.True(DB.ExecuteQuery(Sql), Sql)
    End Sub

    ''' <summary>An order of the contact with one ticket of 25 of the published product DAY per currency, booked (operation 0, as the web service books).</summary>
    Private Sub Order(ByVal Id As String, ByVal ParamArray Currencies As String())
        Exec(Dta, "INSERT INTO [Order] (Id, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ConfirmationNumber, OrderDate, ContactId) " & _
                  "VALUES ('" & Id & "', '1', 'T8', '1', 'T8', 'CONF" & Id & "', now(), 'T80000001')")
        For i As Integer = 1 To Currencies.Length
            Exec(Dta, "INSERT INTO OrderItem (Id, Order_Id, IsTicket, ProductId, ContactId, ConsumerCategoryId, PriceCategoryId, Quantity, TicketPrice, CurrencyCode, OrderType, OperationType, ValidFrom) " & _
                      "VALUES ('" & Id & "I" & i & "', '" & Id & "', true, 'DAY', 'T80000001', 'ADULT', 'STD', 1, 25, '" & Currencies(i - 1) & "', 0, 0, now())")
            Exec(Dta, "INSERT INTO TicketItem (Id, Order_Id, OrderItem_Id, ContactId) VALUES ('" & Id & "T" & i & "', '" & Id & "', '" & Id & "I" & i & "', 'T80000001')")
        Next
    End Sub

    Private Function Value(ByVal DB As GMDB, ByVal Sql As String) As Object
        Dim rs As GMDBResultSet = Nothing
        Assert.True(DB.ExecuteQueryWithResult(Sql, rs, 0), Sql)
        If rs.EOF Then Return Nothing
        Return rs.rdoColumns(0).Value
    End Function

    ''' <summary>
    ''' The first order posts into a shift of the partner's cash desk: its ticket and its payment
    ''' appear in GSale, its ticket is marked integrated and the order gets the accounting date.
    ''' The second fails on its second item after its first was written: that sale is rolled back,
    ''' the order stays unposted for a later run, and Generate reports the failure.
    ''' </summary>
    <Fact>
    Public Sub GeneratePostsAnOrderAndRollsBackTheFailingOne()
        Assert.True(GGDtaSale.Init(), New GBGlobal().GB.Error.message.Message)
        Dim pc As New GDta.GPartnerContract
        Assert.True(pc.Find(New GBString("1"), New GBString("T8"), New GBString("1"), New GBString("T8")))
        Dim errors As New List(Of String)
        Dim progress As Integer = 0
        Dim generator As New GSaleGenerator(New GBString("1"), True)
        AddHandler generator.ErrorEvent, Sub(e) errors.Add(e.message.Message & " " & e.Info)
        AddHandler generator.ProgressEvent, Sub(total, current) progress = total

        Assert.False(generator.Generate(New GBDate(Date.Today), pc))

        Assert.Equal(2, progress)
        Assert.True(errors.Count = 1, String.Join(" | ", errors))
        Assert.Equal(Date.Today, CDate(Value(Dta, "SELECT AccountingDate FROM [Order] WHERE Id='T8O1'")))
        Assert.Equal(1, CInt(Value(Dta, "SELECT IntegrationStatus FROM TicketItem WHERE Id='T8O1T1'")))
        Assert.Equal("T8", Value(Sale, "SELECT TicketCode FROM SOperation WHERE ExternalRef='CONFT8O1' AND OperationType=0"))
        Assert.Equal(25.0, CDbl(Value(Sale, "SELECT Amount FROM SOperation WHERE ExternalRef='CONFT8O1' AND PaymentTypeCode='CB'")))
        Assert.True(IsDBNull(Value(Dta, "SELECT AccountingDate FROM [Order] WHERE Id='T8O2'")))
        Assert.Equal(0, CInt(Value(Dta, "SELECT COUNT(*) FROM TicketItem WHERE Order_Id='T8O2' AND IntegrationStatus<>0")))
        Assert.Equal(0, CInt(Value(Sale, "SELECT COUNT(*) FROM SOperation WHERE ExternalRef='CONFT8O2'")))
    End Sub

    ''' <summary>
    ''' An order booked on a key card as the README's chain books it, under company 1's settings of
    ''' Partner.sql: partner T9, a customer with its contract, cash desk and web service login as
    ''' Partner.sql seeds P1, sells a day pass of 30 in its own price group on a cash desk model that
    ''' sells its sector (as GuiData makes them); the publishing example publishes it, the web service
    ''' (001's ContractorService, as the DTA virtual printer books a ticket of the print queue) books it
    ''' on the card at the HS2 stand-in of the settings. It is posted into a shift of the partner's
    ''' cash desk: the ticket and its payment by the partner sales' payment type, the ticket
    ''' integrated, the order dated.
    ''' </summary>
    <Fact>
    Public Sub AnOrderBookedOnAKeyCardIsPostedIntoAShift()
        For Each Row As String In New String() {"ProductType (CompanyCode, Code, Label) VALUES ('1', 'T9K', 'Day tickets')",
                "CustomerType (CompanyCode, Code, Label) VALUES ('1', 'T9A', 'Adult')",
                "Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, ProductType_CompanyCode, ProductType_Code, CustomerType_CompanyCode, CustomerType_Code) VALUES ('1', 'T9W', 1, 1, 'Day pass', '1', 'T9K', '1', 'T9A')",
                "Calendar (CompanyCode, Code, Label, Type, PeriodType_Code) VALUES ('1', 'T9C', 'Season', 3, 'T9P')",
                "PeriodType (CompanyCode, Calendar_Code, Calendar_Type, Code, Label) VALUES ('1', 'T9C', 3, 'T9P', 'High')",
                "Period (CompanyCode, Calendar_Type, Calendar_Code, InternalRef, Startdate, EndDate, PeriodType_Code) VALUES ('1', 3, 'T9C', 880101, '2020-01-01', '2099-12-31', 'T9P')",
                "PriceGroup (CompanyCode, Code, Label, type, Sale, Exclusive, Calendar_CompanyCode, Calendar_Code, Calendar_Type) VALUES ('1', 'T9S', 'Web', 1, 1, 1, '1', 'T9C', 3)",
                "ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid, Tax_CompanyCode, TaxCode, ValidityDateType, Duration, DurationUnit) VALUES ('1', '1', 'T9S', '1', 'T9W', 1, 1, 1, '1', 'EXO', 2, 1, 5)",
                "Price (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PeriodType_CompanyCode, PeriodType_Cal, PeriodType_CalType, PeriodType_Code, TCurrency_CompanyCode, TCurrency_Code, Price) VALUES ('1', '1', 'T9S', '1', 'T9W', 1, '1', 'T9C', 3, 'T9P', '1', '978', 30)",
                "CashDeskModel (CompanyCode, Code, Label, Valid) VALUES ('1', 'T9', 'Web', 1)",
                "CashDeskModelCompany (CashDeskModel_CompanyCode, CashDeskModel_Code, Company_Code) VALUES ('1', 'T9', '1')",
                "CashDeskModelPriceGroup (CashDeskModel_CompanyCode, CashDeskModel_Code, PriceGroup_CompanyCode, PriceGroup_Code) VALUES ('1', 'T9', '1', 'T9S')",
                "CashDeskModelGroup (CashDeskModel_CompanyCode, CashDeskModel_Code, Group_CompanyCode, Group_Type, Group_Code) VALUES ('1', 'T9', '1', 'GEO', 'T9G')",
                "GroupTicket (CompanyCode, Group_CompanyCode, Group_Type, Group_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit) VALUES ('1', '1', 'GEO', 'T9G', '1', 'T9W', 1)"}
            Exec(Data, "INSERT INTO " & Row)
        Next
        Exec(Dta, "INSERT INTO Partner (CompanyCode, Code, Label, Type, CashDeskCode, CashDeskCompanyCode) VALUES ('1', 'T9', 'Web partner', 0, 'T9', '1')")
        Exec(Dta, "INSERT INTO Contract (CompanyCode, Code, Label, CashDeskModelCompanyCode, CashDeskModelCode) VALUES ('1', 'T9', 'Web contract', '1', 'T9')")
        Exec(Dta, "INSERT INTO PartnerContract (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ClientId, UserName, Password, PublishType) VALUES ('1', 'T9', '1', 'T9', 'cl9', 'dta9', 'pw9', 1)")
        Dim Publish As Process = Process.Start(New ProcessStartInfo("mono", "bin/GDTAPublishExample.exe 1 T9") With {.WorkingDirectory = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."), .UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Published As String = Publish.StandardOutput.ReadToEnd()
        Publish.WaitForExit()
        Assert.True(Publish.ExitCode = 0, Published)
        Dim Hs2 As New HS2Server.Server("1")
        Hs2.Start("127.0.0.1", 0)
        Exec(Dta, "UPDATE ConfigHS2 SET PortNumber=" & Hs2.Port & " WHERE CompanyCode='1'")
        Try
            Dim Id As String = "T9W" & Now.Ticks
            GWSDTA.GGlobal.Application_Start()
            Dim Ws As New GWSDTA.GWSDTA.ContractorService
            Ws.AuthenticationHeaderValue = New GWSDTACommon.AuthenticationHeader With {.ContractorId = "1", .ClientId = "cl9", .UserName = "dta9", .Password = "pw9"}
            Dim Ticket As New GWSDTACommon.TicketOrderItem With {.Id = Id & "-T", .ProductId = "1-T9W1", .ConsumerCategoryId = "1-T9A", .PriceCategoryId = "1-T9S", .Quantity = 1,
                .OrderType = GWSDTACommon.OrderTypeCode.TICKET_PRODUCTION, .UnitPrice = New GWSDTACommon.Money(30D, GWSDTACommon.CurrencyCodeEnum.EUR),
                .TicketItems = {New GWSDTACommon.TicketItem With {.Id = Id & "-T1", .Identifications = {New GWSDTACommon.DataCarrierDescriptor("1", "99" & Id.Substring(Id.Length - 6), 3)}}}}
            Dim Booked As GWSDTACommon.OrderConfirmation = Assert.Single(Ws.BookOrders({New GWSDTACommon.OrderInformation With {.Order = New GWSDTACommon.Order With {.Id = Id, .ConfirmationNumber = "CN-" & Id, .Date = Now, .OrderItems = {Ticket}}}}))
            Dim Confirmed = Assert.IsType(Of GWSDTACommon.TicketOrderItemConfirmation)(Booked.OrderItemConfirmations(0)).TicketItemConfirmations(0).OrderError
            Assert.True(Confirmed.SuccessfulFlag, Confirmed.ErrorMessage)

            Assert.True(GGDtaSale.Init(), New GBGlobal().GB.Error.message.Message)
            Dim pc As New GDta.GPartnerContract
            Assert.True(pc.Find(New GBString("1"), New GBString("T9"), New GBString("1"), New GBString("T9")))
            Dim Errors As New List(Of String)
            Dim Generator As New GSaleGenerator(New GBString("1"), True)
            AddHandler Generator.ErrorEvent, Sub(e) Errors.Add(e.message.Message & " " & e.Info)
            Assert.True(Generator.Generate(New GBDate(Date.Today), pc), String.Join(" | ", Errors))

            Const Shift As String = "SELECT {0} FROM SOperation JOIN SCashState ON SCashState.InternalRef=SOperation.SCashState_InternalRef WHERE CashDeskCode='T9' AND CashDeskModelCode='T9' AND ExternalRef=?"
            Dim Sold As GMDBResultSet = Nothing
            Assert.True(Sale.ExecuteQueryWithResult(String.Format(Shift, "TicketCode, Quantity, Amount") & " AND SOperation.OperationType=0", Sold, 0, "CN-" & Id))
            Assert.Equal("T9W 1 30", Sold.rdoColumns(0).Value & " " & CInt(Sold.rdoColumns(1).Value) & " " & CDbl(Sold.rdoColumns(2).Value))
            Assert.True(Sale.ExecuteQueryWithResult(String.Format(Shift, "PaymentTypeCode, Amount") & " AND SOperation.OperationType=3", Sold, 0, "CN-" & Id))
            Assert.Equal("CB 30", Sold.rdoColumns(0).Value & " " & CDbl(Sold.rdoColumns(1).Value))
            Assert.Equal(1, CInt(Value(Dta, "SELECT IntegrationStatus FROM TicketItem WHERE Id='" & Id & "-T1'")))
            Assert.Equal(Date.Today, CDate(Value(Dta, "SELECT AccountingDate FROM [Order] WHERE Id='" & Id & "'")))
        Finally
            Hs2.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' A manual order (order type 5) of the day pass booked without a card, whose item carries the
    ''' partner's answer to a more-info question that the price group asks for the ticket at order
    ''' level (GuiData's price group, more-info tab, Store), is posted as a CRM order: the answer is
    ''' kept with its line.
    ''' </summary>
    <Fact>
    Public Sub ACRMOrderKeepsThePartnersMoreInfo()
        Exec(Data, "INSERT INTO MoreInfo (CompanyCode, Code, Label) VALUES ('1', 'T8M', 'Colour')")
        Exec(Data, "INSERT INTO PriceGroupTicketMoreInfo (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, MoreInfo_CompanyCode, MoreInfo_Code, Store) " & _
                   "VALUES ('1', '1', 'T8', '1', 'T8', 1, '1', 'T8M', 1)")
        Order("T8O3", "EUR")
        Exec(Dta, "UPDATE OrderItem SET OrderType=5 WHERE Id='T8O3I1'")
        Exec(Dta, "UPDATE TicketItem SET IdentificationType=3 WHERE Id='T8O3T1'")
        Exec(Dta, "INSERT INTO OrderAttribute (Owner_Id, AKey, AValue) VALUES ('T8O3I1', '1-T8M', 'Blue')")
        Assert.True(GGDtaSale.Init(), New GBGlobal().GB.Error.message.Message)
        Dim pc As New GDta.GPartnerContract
        Assert.True(pc.Find(New GBString("1"), New GBString("T8"), New GBString("1"), New GBString("T8")))

        Dim generator As New GSaleGenerator(New GBString("1"), True)
        generator.Generate(New GBDate(Date.Today), pc)

        Assert.Equal("Blue", Value(Crm, "SELECT Info FROM SMICurrentOrder WHERE MoreInfoCode='T8M' AND Order_Code IN (SELECT Code FROM CurrentOrder WHERE ExternalRef='CONFT8O3')"))
    End Sub
End Class
