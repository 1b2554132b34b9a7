''' <summary>
''' The DTA sales channel against the stand-in of the Torvozo DTA services (stubs/TorvozoDTAServices,
''' started here on 127.0.0.1:8090 unless it runs already): the import of a small catalogue of
''' contractor T9 into a company 9 that the tests write and remove (the import writes its company
''' back, which puts company codes in integer form), the pricing and closing of a sale of its
''' product (036), and the sale of a reservation of it through the DTA driver (the kiosk's part).
''' </summary>
Public Class GACDTATests
    Implements IDisposable, IClassFixture(Of GACDTATests.DTAServer)

    ''' <summary>The stand-in of the DTA services, started for the tests unless it runs already, and stopped after them.</summary>
    Public Class DTAServer
        Implements IDisposable

        Private ReadOnly Server As Diagnostics.Process

        Public Sub New()
            Using c As New Net.Sockets.TcpClient
                Try
                    c.Connect("127.0.0.1", 8090)
                    Return
                Catch ex As Net.Sockets.SocketException
                End Try
            End Using
            Dim info As New Diagnostics.ProcessStartInfo("mono", "bin/xsp4.exe --address 127.0.0.1 --port 8090 --root stubs/TorvozoDTAServices/web --nonstop")
            info.WorkingDirectory = IO.Path.GetDirectoryName(IO.Path.GetFullPath(Environment.GetEnvironmentVariable("G7PATH")))
            info.UseShellExecute = False
            info.RedirectStandardOutput = True
            info.RedirectStandardError = True
            Server = Diagnostics.Process.Start(info)
            Server.StandardOutput.ReadLine()
            Server.BeginErrorReadLine()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Server IsNot Nothing AndAlso Not Server.HasExited Then Server.Kill()
        End Sub
    End Class

    Private Const CatalogId As String = "T9CAT"
    Private Const Company As String = "9"
    Private ReadOnly Data As New GMDB

    Public Sub New(ByVal Server As DTAServer)
        Assert.True(Data.Init("GData"), "DSN GData: run db/setup")
        CleanUp()
        Exec("INSERT INTO Company (Code, Name, Valid) VALUES ('9', 'Test company', 1)")
        ' The data presentations of the installation's company (company 1, as the program made them:
        ' GCompany.Init makes them for the first company only), whose sort orders the import keeps.
        Exec("INSERT INTO DataPresentation (CompanyCode, DataType, Representation, SortOrder) SELECT '9', DataType, Representation, SortOrder FROM DataPresentation WHERE CompanyCode='1'")
        TorvozoDTAServices.Store.SaveCatalog(SmallCatalog())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CleanUp()
        Data.Dispose()
    End Sub

    ''' <summary>Every row of company 9 in GData's tables (not its views), GSale and GACDTA, and the catalogue's ticket attributes.</summary>
    Private Sub CleanUp()
        Dim rs As GMDBResultSet = Nothing
        Assert.True(Data.ExecuteQueryWithResult("SELECT table_name, column_name FROM information_schema.columns WHERE table_schema='public' AND (column_name LIKE '%companycode' OR column_name='company_code') AND table_name IN (SELECT table_name FROM information_schema.tables WHERE table_type='BASE TABLE')", rs, 0))
        Dim deletes As New List(Of String)
        Do While Not rs.EOF
            deletes.Add("DELETE FROM " & CStr(rs.rdoColumns("table_name").Value) & " WHERE " & CStr(rs.rdoColumns("column_name").Value) & "='9'")
            rs.MoveNext()
        Loop
        deletes.ForEach(AddressOf Exec)
        Exec("DELETE FROM Company WHERE Code='9'")
        Using sale As New GMDB
            Assert.True(sale.Init("GSale"), "DSN GSale: run db/setup")
            Const Shifts As String = " WHERE SCashState_InternalRef IN (SELECT InternalRef FROM SCashState WHERE CompanyCode='9')"
            For Each t As String In New String() {"SSaleMoreInfo" & Shifts, "SPaymentMoreInfo" & Shifts, "SSaleSupport" & Shifts, "SError" & Shifts, "SOperation" & Shifts, "SCashState WHERE CompanyCode='9'"}
                Assert.True(sale.ExecuteQuery("DELETE FROM " & t), t)
            Next
        End Using
        Using acdta As New GMDB
            Assert.True(acdta.Init("GACDTA"), "DSN GACDTA: run db/setup")
            Assert.True(acdta.ExecuteQuery("DELETE FROM ContractorCatalogue WHERE CompanyCode='9'"))
            Assert.True(acdta.ExecuteQuery("DELETE FROM TicketAttributes WHERE CatalogId=?", CatalogId))
        End Using
    End Sub

    Private Sub Exec(ByVal Sql As String)
        Assert.True(Data.ExecuteQuery(Sql), Sql)
    End Sub

    Private Shared Function Text(ByVal s As String) As LocalizedText()
        Return New LocalizedText() {New LocalizedText With {.LanguageCode = LanguageCodeEnum.EN_US, .Text = s}}
    End Function

    ''' <summary>One day pass for adults on a key card at 30 EUR in price category STD, 10% tax.</summary>
    Private Shared Function SmallCatalog() As TorvozoDTAServices.StoredCatalog
        Dim cat As New Catalog With {.CatalogId = CatalogId}
        cat.ProductCategories = New Category() {New Category With {.Id = "DAY", .Name = Text("Day pass")}}
        cat.ConsumerCategories = New Category() {New Category With {.Id = "ADULT", .Name = Text("Adult")}}
        cat.PriceCategories = New Category() {New Category With {.Id = "STD", .Name = Text("Standard")}}
        cat.ValidityCategories = New ValidityCategory() {New ValidityCategory With {.Id = "1D", .Name = Text("One day"), .ValidityValue = 1, .ValueUnit = ValueUnitEnum.Day}}
        cat.TaxRates = New TaxRate() {New TaxRate With {.Id = "VAT10", .Description = Text("VAT 10%"), .TaxRateItems = New TaxRateItem() {New TaxRateItem With {.TaxRatePercentage = 10, .ValidFrom = #1/1/2000#}}}}
        cat.AttributeTypes = New AttributeType() {New StringAttributeType With {.Id = "AT1", .Tag = "DTA_String_Attribute_Type"}}
        Dim item As New PriceListItem With {.UnitPrice = New Money With {.Amount = 30, .CurrencyCode = CurrencyCodeEnum.EUR}}
        item.Attributes = New GWSDTACommon.Attribute() {New GWSDTACommon.Attribute With {.Key = "SEASON", .AttributeTypeId = "AT1", .Value = New StringAttributeValue With {.Value = "Winter"}}}
        cat.PriceLists = New PriceList() {New PriceList With {.Id = "PL1", .Name = Text("Season"), .PriceListItem = New PriceListItem() {item}}}
        Dim p As New TicketProduct With {.Id = "P1", .Name = Text("Adult day pass"), .ProductCategoryId = "DAY", .ValidityCategoryId = "1D", .TaxRateId = "VAT10", .Coding = True, .Printing = True, .Active = True}
        p.ConsumerCategoryIds = New String() {"ADULT"}
        p.PriceCategoryIds = New String() {"STD"}
        p.PriceMaps = New PriceMap() {New PriceMap With {.ConsumerCategoryId = "ADULT", .PriceCategoryId = "STD", .PriceListId = New String() {"PL1"}}}
        cat.Products = New Product() {p}
        Dim contractor As New Contractor With {.ContractorId = "T9", .ContractorName = Text("Test contractor"), .DefaultLanguage = LanguageCodeEnum.EN_US}
        contractor.DefaultCurrency = New Currency With {.CurrencyCode = CurrencyCodeEnum.EUR, .RoundingPrecision = 0.01D, .DigitsAfterDecimalPoint = 2, .DigitsAfterDecimalPointSpecified = True}
        contractor.SupportedCurrencySet = New Currency() {contractor.DefaultCurrency}
        Return New TorvozoDTAServices.StoredCatalog With {.Version = 1, .Contractor = contractor, .Catalog = cat}
    End Function

    ''' <summary>Imports the small catalogue into company 9 as the import job does.</summary>
    Private Function Import() As GDTAImport.GGDTAImport
        Dim imp As GDTAImport.GGDTAImport = New GDTAImport.GDTGlobal().GDTAImp
        imp.Company.Code.Value = Company
        Assert.True(imp.Init(), "Init")
        Assert.True(New GData.GDGlobal().GD.FindCompany(imp.Company.Code, imp.Company))
        Assert.True(imp.ConnectInventory(), "ConnectInventory")
        Dim nothingToDo As Boolean
        Assert.True(imp.Importer.CheckContractors(False, nothingToDo), "CheckContractors")
        Assert.True(imp.Importer.ImportContractors(False), "ImportContractors")
        Return imp
    End Function

    <Fact>
    Public Sub ImportsASmallCatalogue()
        Dim imp As GDTAImport.GGDTAImport = Import()
        Assert.Contains(imp.Importer.GetCatalogInfos(), Function(c) c.CatalogId = CatalogId AndAlso c.ContractorId = "T9")
        Dim tickets = GData.GTicket.FindByExternalRef(New GBString(GGBasic.FormatId(CatalogId, "P1")))
        Assert.NotEmpty(tickets)
        Assert.Equal(GACDTA.GAccessControlDTA.ProductObjectTypeEnum.Controlled, GACDTA.GDataProxy.GetProductObjectType(tickets.Item(1)))
        Assert.Equal("1", GACDTA.GContractorCatalogue.GetContractor(imp.Company.Code, New GBString(CatalogId)).CatalogVersion.Value)
    End Sub

    ''' <summary>
    ''' A sale of the imported day pass on a key card in a shift of company 9: 036 prices it through
    ''' the inventory service and closes the transaction with the card issuer, which creates the
    ''' order with the price attribute on its item and the card issuer on the order.
    ''' </summary>
    <Fact>
    Public Sub PricesAndClosesATransactionWithAttributes()
        Import()
        Dim ticket As GData.GTicket = GData.GTicket.FindByExternalRef(New GBString(GGBasic.FormatId(CatalogId, "P1"))).Item(1)
        Dim pg As GData.GPriceGroup = GData.GPriceGroup.FindByExternalRef(New GBString(GGBasic.FormatId(CatalogId, "STD"))).Item(1)
        Assert.True(GDTAServices.GGDTAServices.MyInstance.Init(), "GDTAServices.Init")
        Dim GSL As GSale.GGSale = (New GSale.GSLGlobal).GSL
        GSL.DisconnectSCashState()
        Assert.True(GSL.CreateCurrentSCashState(New GBString(Company), New GBString("U9"), New GBString("M9"), New GBString("D9")))
        Dim login As New Torvozo.CashDeskServices.LoginView With {.CompanyId = Company}
        Dim shift As New Torvozo.CashDeskServices.ShiftView With {.Id = GSL.SCashState.GetFileName()}
        Dim transaction As New Torvozo.CashDeskServices.TransactionView With {.Id = "1"}

        Dim pov As New Torvozo.CashDeskServices.ProductOperationView
        With pov
            .Id = Guid.NewGuid().ToString()
            .PriceCategoryId = GGBasic.FormatId(pg.CompanyCode, pg.Code)
            .ProductId = GGBasic.FormatId(ticket.CompanyCode, ticket.Code, ticket.MinUnit)
            .ProductCategoryId = GGBasic.FormatId(ticket.ProductType_CompanyCode, ticket.ProductType_Code)
            .ConsumerCategoryId = GGBasic.FormatId(ticket.CustomerType_CompanyCode, ticket.CustomerType_Code)
            .ValidityCategoryId = GGBasic.FormatId(ticket.Unit_CompanyCode, ticket.Unit_Code, ticket.MinUnit)
            .CurrencyId = GGBasic.FormatId(New GData.GDGlobal().GD.MainCurrency.CompanyCode, New GData.GDGlobal().GD.MainCurrency.Code)
            .Quantity = 1
            .ValidityStartDate = Today
        End With
        Assert.True(GDTAServices.GProductOperationService.MyInstance.SetProductUnitPrice(login, shift, transaction, pov).Value, "SetProductUnitPrice")
        Assert.Equal(30D, pov.UnitPrice)

        Dim op As New GSale.GSOperation
        With op
            .OperationType = GSale.GDeclaration.EOperation.TICKET_SALE
            .InternalRef = 1
            .TransactionCode = 1
            .Quantity = 1
            .CompanyCode.Value = Company
            .TicketCompanyCode.Value = ticket.CompanyCode.Value
            .TicketCode.Value = ticket.Code.Value
            .TicketMinUnit = ticket.MinUnit
            .Usage = ticket.MinUnit
            .PriceGroupCode.Value = pg.Code.Value
            .TicketPrice.Value = 30
            .Amount.Value = 30
            .CurrencyCode.Value = "EUR"
            .CurrencyAmount.Value = 30
            .StartValidityDate.Value = pov.ValidityStartDate
        End With
        Assert.True(GSL.AddNewUpdateSOperation(op))
        ' The key card the cash desk encoded the ticket on.
        Exec("INSERT INTO MoreInfo (CompanyCode, Code, Label) VALUES ('9', 'CTNUM', 'Key card')")
        Dim card As New GSale.GSSaleMoreInfo
        card.CompanyCode.Value = Company
        card.Code.Value = "CTNUM"
        card.Info.Value = "12-34567"
        card.NumOrder = 1
        card.Store.Value = True
        card.Quantity = 1
        Assert.True(op.AddNewSSaleMoreInfo(card, True))
        Dim closed = GDTAServices.GTransactionService.MyInstance.CloseTransactionWithAttributes(login, shift, transaction, "VISA")
        Assert.True(closed.Value, closed.Message)

        Dim infos As List(Of GSale.GSSaleMoreInfo) = Nothing
        Assert.True(op.FindAllSSaleMoreInfos(infos, False, New GBString("ORDID"), 0))
        Dim order As Order = TorvozoDTAServices.Store.Load(Of Order)("orders", infos(0).Info.Value)
        Assert.True(op.FindAllSSaleMoreInfos(infos, False, New GBString("CNFNR"), 0))
        Assert.Equal(order.ConfirmationNumber, infos(0).Info.Value)
        Assert.Equal("VISA", CType(order.Attributes.Single(Function(a) a.Key = "ETC_CARDISSUER").Value, StringAttributeValue).Value)
        Assert.Equal("Winter", CType(order.OrderItems(0).Attributes.Single(Function(a) a.Key = "SEASON").Value, StringAttributeValue).Value)
        Dim carrier = CType(CType(order.OrderItems(0), TicketOrderItem).TicketItems(0).Identifications(0), DataCarrierDescriptor)
        Assert.Equal("34567", carrier.SerialNumber)
    End Sub

    ''' <summary>
    ''' The day pass sold at a cash desk of company 9 whose access control is the DTA sales channel,
    ''' through the managers as the cash desk joins them, with a ticket of the company that no
    ''' catalogue holds: 036 prices the day pass, sold on the key card read at the desk, the cash desk
    ''' the other ticket; paid and closed, both are in the shift and 036 has booked the day pass alone,
    ''' with the card, at the stand-in, whose card now holds the product.
    ''' </summary>
    <Fact>
    Public Sub ACashDeskSaleIsBookedAtTheSalesService()
        Import()
        Dim ticket As GData.GTicket = GData.GTicket.FindByExternalRef(New GBString(GGBasic.FormatId(CatalogId, "P1"))).Item(1)
        Dim pg As GData.GPriceGroup = GData.GPriceGroup.FindByExternalRef(New GBString(GGBasic.FormatId(CatalogId, "STD"))).Item(1)
        Dim currency As GData.GCurrency = New GData.GDGlobal().GD.MainCurrency
        Exec("INSERT INTO MoreInfo (CompanyCode, Code, Label) VALUES ('9', 'CTNUM', 'Key card')")
        Exec("INSERT INTO PaymentType (CompanyCode, Code, Label, Sale) VALUES ('9', 'CASH', 'Cash', 1)")
        ' A ticket at 10 in price group "Standard".
        Exec("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label) VALUES ('9', 'PLN', 1, 1, 'Parking')")
        Exec("INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid) VALUES ('9', '9', 'GESKI', '9', 'PLN', 1, 1, 1), ('9', '9', 'CDS', '9', 'PLN', 1, 1, 1)")
        Exec("INSERT INTO Calendar (CompanyCode, Code, Label, Type, PeriodType_Code) VALUES ('9', 'CDC', 'Season', 0, 'CDP')")
        Exec("INSERT INTO PeriodType (CompanyCode, Calendar_Code, Calendar_Type, Code, Label) VALUES ('9', 'CDC', 0, 'CDP', 'High')")
        Exec("INSERT INTO PriceGroup (CompanyCode, Code, Label, type, Sale, Calendar_CompanyCode, Calendar_Code, Calendar_Type) VALUES ('9', 'CDS', 'Standard', 1, 1, '9', 'CDC', 0)")
        Exec("INSERT INTO Price (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PeriodType_CompanyCode, PeriodType_Cal, PeriodType_CalType, PeriodType_Code, TCurrency_CompanyCode, TCurrency_Code, Price) " &
             "VALUES ('9', '9', 'CDS', '9', 'PLN', 1, '9', 'CDC', 0, 'CDP', '" & currency.CompanyCode.Value & "', '" & currency.Code.Value & "', 10)")
        ' The installation's access control is the DTA sales channel (GSDControl.ini AccessControl=DTA).
        Assert.True(GDTAServices.GGDTAServices.MyInstance.Init(), "GDTAServices.Init")
        GSDControl.GAccessControl.CurrentAccessControl = New GACDTA.GAccessControlDTA()
        Dim started = GCashDeskService.GGCashDeskService.MyInstance.InitBeforeLogin()
        Assert.True(started.Value, started.Message)
        ' Behind the lock key: the cashier's new shift.
        Dim login As New Torvozo.CashDeskServices.LoginView With {.CompanyId = Company}
        Torvozo.CashDeskServices.LoginServiceManager.MyInstance.SetLoginAttribute(login, New Torvozo.Services.AttributeView With {.AttributeTypeId = "UserAttributeType", .Value = "DTA"})
        Torvozo.CashDeskServices.LoginServiceManager.MyInstance.ValidateLogin(login)
        Dim shift = Torvozo.CashDeskServices.ShiftServiceManager.MyInstance.CreateShift(login)
        Assert.True(Torvozo.CashDeskServices.ShiftServiceManager.MyInstance.OpenShift(login, shift).Value)
        Dim sales = Torvozo.CashDeskServices.TransactionServiceManager.MyInstance
        Dim transaction = sales.CreateTransaction(login, shift)

        Dim pass As New Torvozo.CashDeskServices.ProductOperationView With {.ProductId = GGBasic.FormatId(ticket.CompanyCode, ticket.Code, ticket.MinUnit),
            .PriceCategoryId = GGBasic.FormatId(pg.CompanyCode, pg.Code), .DataCarrierId = "12-34567-4"}
        Dim parking As New Torvozo.CashDeskServices.ProductOperationView With {.ProductId = "9|PLN|1", .PriceCategoryId = "9|CDS"}
        For Each line In {pass, parking}
            line.Quantity = 1
            line.ValidityStartDate = Today
            line.NoValidityEndDate = True
            line.CurrencyId = GGBasic.FormatId(currency.CompanyCode, currency.Code)
            Dim priced = Torvozo.CashDeskServices.ProductOperationServiceManager.MyInstance.SetProductUnitPrice(login, shift, transaction, line)
            Assert.True(priced.Value, priced.Message)
            Assert.True(sales.AddProductOperation(login, shift, transaction, line).Value)
        Next
        Assert.Equal(30D, pass.UnitPrice)
        Assert.Equal(10D, parking.UnitPrice)
        sales.AddPaymentOperation(login, shift, transaction, New Torvozo.CashDeskServices.PaymentOperationView(Guid.NewGuid().ToString(), "9|CASH", "Cash", 40D, Nothing, False))
        Dim closed = sales.CloseTransaction(login, shift, transaction)
        Assert.True(closed.Value, closed.Message)

        Dim sold As New List(Of GSale.GSOperation)
        Assert.True((New GSale.GSLGlobal).GSL.SCashState.FindAllSOperationsFromTransactionEx(CInt(transaction.TransactionNumber), GSale.GDeclaration.FindFirstSOperationFromTransactionModeEnum.Ticket, sold))
        Assert.Equal({ticket.Code.Value, "PLN"}, sold.Select(Function(o) o.TicketCode.Value))
        Dim infos As List(Of GSale.GSSaleMoreInfo) = Nothing
        Assert.True(sold(0).FindAllSSaleMoreInfos(infos, False, New GBString("ORDID"), 0))
        Dim order As Order = TorvozoDTAServices.Store.Load(Of Order)("orders", Assert.Single(infos).Info.Value)
        Dim item = CType(Assert.Single(order.OrderItems), TicketOrderItem)
        Assert.Equal("P1", item.ProductId)
        Assert.Equal(30D, order.TotalPrice.Amount)
        Assert.Equal("34567", CType(Assert.Single(item.TicketItems).Identifications(0), DataCarrierDescriptor).SerialNumber)
        Dim card As New GKDLibCS.RFDataCarrier With {.Descriptor = New GKDLibCS.RFDataCarrierDescriptor With {.ChipId = 12, .SerialNumber = 34567}}
        Dim status As GACDTA.SalesService.IdentificationValidationEnum
        Assert.True(New GACDTA.GAccessControlDTA().ValidateDataCarrier(Company, card, ticket, pg, True, status).Value)
        Assert.Equal(GACDTA.SalesService.IdentificationValidationEnum.AlreadyIssuedProductOnMedia, status)
    End Sub

    ''' <summary>
    ''' A reservation of the imported day pass on key card 12-34567 (made in the sales service as a
    ''' web shop does): the kiosk driver finds it by its confirmation number on the imported ticket,
    ''' refuses the key card for the product it holds already, and once the order is committed the
    ''' reservation can't be sold again.
    ''' </summary>
    <Fact>
    Public Sub SellsAReservedOrderOnce()
        Dim imp As GDTAImport.GGDTAImport = Import()
        Dim item As New TicketOrderItem With {.ProductId = "P1", .PriceCategoryId = "STD", .ConsumerCategoryId = "ADULT", .Quantity = 1}
        item.UnitPrice = New Money With {.Amount = 30, .CurrencyCode = CurrencyCodeEnum.EUR}
        item.TicketItems = New TicketItem() {New TicketItem With {.Identifications = New Identification() {New DataCarrierDescriptor With {.ChipId = "12", .SerialNumber = "34567", .LuhnNumber = 4}}}}
        Dim created = GACDTA.GAccessControlDTA.GetSalesService().CreateOrder(New GACDTA.SalesService.CreateOrderRequest With {.Order = New Order With {.OrderItems = New OrderItem() {item}}})
        Dim driver As New GACDTA.GAccessControlDTA

        Dim reserved As GACDTA.GOrder = driver.GetReservation(Company, created.ConfirmationNumber, False)
        Assert.Equal(GACDTA.GetOrderError.Success, reserved.ErrorCode)
        Dim sold As GACDTA.GOrderItem = Assert.Single(reserved.OrderItems)
        Assert.Equal(GGBasic.FormatId(CatalogId, "P1"), sold.Ticket.ExternalRef.Value)
        Assert.Equal(GGBasic.FormatId(CatalogId, "STD"), sold.PriceGroup.ExternalRef.Value)
        Assert.Equal(30.0, sold.Operation.TicketPrice.Value)

        Dim card As New GKDLibCS.RFDataCarrier With {.Descriptor = New GKDLibCS.RFDataCarrierDescriptor With {.ChipId = 12, .SerialNumber = 34567}}
        Dim status As GACDTA.SalesService.IdentificationValidationEnum
        Assert.True(driver.ValidateDataCarrier(Company, card, sold.Ticket, sold.PriceGroup, True, status).Value)
        Assert.Equal(GACDTA.SalesService.IdentificationValidationEnum.AlreadyIssuedProductOnMedia, status)

        Assert.True(driver.CommitReservedOrder(reserved).Value)
        Assert.Equal(GACDTA.GetOrderError.AlreadyProduced, driver.GetReservation(Company, created.ConfirmationNumber, False).ErrorCode)
        Assert.Equal(GACDTA.GetOrderError.NoExist, driver.GetReservation(Company, "999999999", False).ErrorCode)
    End Sub
End Class
