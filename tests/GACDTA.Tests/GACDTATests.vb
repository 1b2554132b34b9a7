''' <summary>
''' The DTA sales channel against the stand-in of the Torvozo DTA services (stubs/TorvozoDTAServices,
''' started here on 127.0.0.1:8090 unless it runs already): the import of a small catalogue of
''' contractor T9 into the installation's company 1 as it ships (the tests remove the rows they make
''' and put back the shipped rows that the import writes), the pricing and closing of a sale of its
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
    ''' <summary>The installation's company, which the README's import imports into.</summary>
    Private Const Company As String = "1"
    ''' <summary>The external references that the import gives the catalogue's rows (CatalogId|id) and the company's DTA groups, sale profile and medium.</summary>
    Private Const Imported As String = "^(T9CAT\||1\|DTA_|1\|Artificial )"
    Private ReadOnly Data As New GMDB
    ''' <summary>The shipped rows that the import writes (the company takes the contractor's name, the euro its rounding and external reference, the configuration its start day), each as the UPDATE that puts it back and its values.</summary>
    Private ReadOnly Shipped As New List(Of KeyValuePair(Of String, Object()))

    Public Sub New(ByVal Server As DTAServer)
        Assert.True(Data.Init("GData"), "DSN GData: run db/setup")
        CleanUp()
        For Each row As String() In {New String() {"Company", "Code=?", Company}, New String() {"Config", "MainCurrency_CompanyCode=?", Company}, New String() {"TCurrency", "CompanyCode=? AND CodeISO=?", Company, "EUR"}}
            Dim columns As DataTable = Nothing
            Assert.True(Data.ExecuteQueryWithResultNoNbr("SELECT * FROM " & row(0) & " WHERE 1=0", columns))
            Dim names As String() = columns.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray()
            Dim rs As GMDBResultSet = Nothing
            Dim key As Object() = row.Skip(2).ToArray()
            Assert.True(Data.ExecuteQueryWithResult("SELECT * FROM " & row(0) & " WHERE " & row(1), rs, 0, key))
            Assert.Equal(1, rs.RowCount)
            Shipped.Add(New KeyValuePair(Of String, Object())("UPDATE " & row(0) & " SET " & String.Join(", ", names.Select(Function(n) n & "=?")) & " WHERE " & row(1),
                                                              names.Select(Function(n, i) rs.rdoColumns(i).Value).Concat(key).ToArray()))
        Next
        TorvozoDTAServices.Store.SaveCatalog(SmallCatalog())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CleanUp()
        Shipped.ForEach(Sub(r) Exec(r.Key, r.Value))
        ' The catalogue file the test gave the stand-in, which a later import would offer.
        IO.File.Delete(IO.Path.Combine(IO.Path.Combine(TorvozoDTAServices.Store.Root, "catalogs"), CatalogId & ".xml"))
        Data.Dispose()
    End Sub

    ''' <summary>
    ''' The rows that the tests made: in GData, the rows on the codes of company 1's rows whose
    ''' external reference the import gave them (the tickets with their prices, groups, print formats
    ''' and labels, the labels of the categories and price groups, the tax's periods, the print
    ''' mask's fields, the sale profile's companies and price groups), then those rows; the cash
    ''' desk's ticket PLN with its price group, calendar and price, and the photo information that
    ''' the import adds where the company has none (none ships); in GSale the shifts of users U9
    ''' and DTA; in GACDTA the catalogue's rows.
    ''' </summary>
    Private Sub CleanUp()
        Const Made As String = " WHERE CompanyCode=? AND ExternalRef ~ ?"
        For Each t As String() In {({"GroupTicket WHERE CompanyCode=? AND Ticket_Code", "Ticket_Code FROM ParamTicket"}), ({"Price WHERE CompanyCode=? AND Ticket_Code", "Ticket_Code FROM ParamTicket"}),
                                   ({"PriceGroupTicketPrintFormat WHERE CompanyCode=? AND Ticket_Code", "Ticket_Code FROM ParamTicket"}), ({"Ticket WHERE CompanyCode=? AND Code", "Ticket_Code FROM ParamTicket"}),
                                   ({"LocalizedLabel WHERE Type=0 AND CompanyCode=? AND Code", "Ticket_Code FROM ParamTicket"}), ({"LocalizedLabel WHERE Type=7 AND CompanyCode=? AND Code", "Code FROM Validity"}),
                                   ({"LocalizedLabel WHERE Type=3 AND CompanyCode=? AND Code", "Code FROM CustomerType"}), ({"LocalizedLabel WHERE Type=5 AND CompanyCode=? AND Code", "Code FROM PriceGroup"}),
                                   ({"LocalizedLabel WHERE Type=6 AND CompanyCode=? AND Code", "Code FROM ProductType"}), ({"TaxPeriod WHERE CompanyCode=? AND Tax_Code", "Code FROM Tax"}),
                                   ({"TextField WHERE CompanyCode=? AND PrintingFormat_Code", "Code FROM PrintingFormat"}), ({"CashDeskModelCompany WHERE CashDeskModel_CompanyCode=? AND CashDeskModel_Code", "Code FROM CashDeskModel"}),
                                   ({"CashDeskModelPriceGroup WHERE CashDeskModel_CompanyCode=? AND CashDeskModel_Code", "Code FROM CashDeskModel"}), ({"CashDeskModelPriceGroup WHERE PriceGroup_CompanyCode=? AND PriceGroup_Code", "Code FROM PriceGroup"}),
                                   ({"Period WHERE CompanyCode=? AND Calendar_Code", "Code FROM Calendar"}), ({"PeriodType WHERE CompanyCode=? AND Calendar_Code", "Code FROM Calendar"})}
            Exec("DELETE FROM " & t(0) & " IN (SELECT " & t(1) & Made & ")", Company, Company, Imported)
        Next
        For Each t As String In {"ParamTicket", "Validity", "CustomerType", "ProductType", "Unit", "Tax", "TGroup", "PriceGroup", "PrintingFormat", "CashDeskModel", "Support", "Calendar"}
            Exec("DELETE FROM " & t & Made, Company, Imported)
        Next
        For Each t As String() In {({"Ticket WHERE CompanyCode=? AND Code=?", "PLN"}), ({"ParamTicket WHERE CompanyCode=? AND Ticket_Code=?", "PLN"}), ({"Price WHERE CompanyCode=? AND Ticket_Code=?", "PLN"}),
                                   ({"PriceGroup WHERE CompanyCode=? AND Code=?", "CDS"}), ({"Calendar WHERE CompanyCode=? AND Code=?", "CDC"}), ({"PeriodType WHERE CompanyCode=? AND Calendar_Code=?", "CDC"}), ({"MoreInfo WHERE CompanyCode=? AND Code=?", "PHOTO"})}
            Exec("DELETE FROM " & t(0), Company, t(1))
        Next
        Using sale As New GMDB
            Assert.True(sale.Init("GSale"), "DSN GSale: run db/setup")
            Const Shifts As String = " WHERE SCashState_InternalRef IN (SELECT InternalRef FROM SCashState WHERE CompanyCode=? AND UserCode IN (?, ?))"
            For Each t As String In New String() {"SSaleMoreInfo" & Shifts, "SPaymentMoreInfo" & Shifts, "SSaleSupport" & Shifts, "SError" & Shifts, "SOperation" & Shifts, "SCashState WHERE CompanyCode=? AND UserCode IN (?, ?)"}
                Assert.True(sale.ExecuteQuery("DELETE FROM " & t, Company, "U9", "DTA"), t)
            Next
        End Using
        Using acdta As New GMDB
            Assert.True(acdta.Init("GACDTA"), "DSN GACDTA: run db/setup")
            Assert.True(acdta.ExecuteQuery("DELETE FROM ContractorCatalogue WHERE CompanyCode=? AND CatalogId=?", Company, CatalogId))
            Assert.True(acdta.ExecuteQuery("DELETE FROM TicketAttributes WHERE CatalogId=?", CatalogId))
        End Using
    End Sub

    Private Sub Exec(ByVal Sql As String, ByVal ParamArray Values() As Object)
        Assert.True(Data.ExecuteQuery(Sql, Values), Sql)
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

    ''' <summary>Imports the small catalogue into company 1 as the import job does.</summary>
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
    ''' The day pass sold on the catalogue's key card and renewed on the company's own key-card support
    ''' (a support of the key-card support type, made as GuiData's supports window makes it), key card
    ''' being its default medium type: the own support is the renewal support of the imported ticket
    ''' in the company's price group.
    ''' </summary>
    <Fact>
    Public Sub RenewsOnTheOwnSupportOfTheDefaultMediumType()
        Dim stored As TorvozoDTAServices.StoredCatalog = SmallCatalog()
        Dim cat As Catalog = stored.Catalog
        cat.TicketMedias = {New TicketMedia With {.Id = "KC", .Name = Text("Key card"), .TicketMediaType = TicketMediaTypeEnum.Keycard, .Erasable = True}}
        cat.PrintMasks = {New PrintMask With {.Id = "PM1", .Name = Text("Day pass"), .Width = 54, .Height = 86}}
        Dim p As TicketProduct = cat.Products(0)
        p.PrintMaskMap = {New PrintMaskMapItem With {.Key = New PrintMaskMapItemKey With {.PrintMaskUsage = PrintMaskUsageEnum.Default}, .Value = New PrintMaskMapItemValue With {.PrintMaskId = "PM1", .TicketMediaId = "KC"}},
                          New PrintMaskMapItem With {.Key = New PrintMaskMapItemKey With {.PrintMaskUsage = PrintMaskUsageEnum.Renewal}, .Value = New PrintMaskMapItemValue With {.PrintMaskId = "PM1", .TicketMediaId = "ZZKC"}}}
        p.Attributes = {New AttributeMapItem With {.Key = New AttributeMapItemKey, .Value = New AttributeMapItemValue With {.Attribute = New GWSDTACommon.Attribute With {.Key = "DefaultTicketMediaType", .AttributeTypeId = "AT1", .Value = New StringAttributeValue With {.Value = "keycard"}}}}}
        TorvozoDTAServices.Store.SaveCatalog(stored)
        Assert.True(New GData.GDGlobal().GD.Init())
        Dim keyCard As New GData.GSupportType With {.CompanyCode = Company, .Code = "ZZKT", .Label = "Own key cards", .Kind = New GDevice.MediaKind(GDevice.GDeclaration.MediaKindEnum.Keycard)}
        Assert.True(keyCard.AddNew(Nothing, True))
        Dim own As New GData.GSupport
        own.CompanyCode.Value = Company
        own.Code.Value = "ZZKC"
        own.Label.Value = "Own key card"
        own.SupportType_CompanyCode.Value = Company
        own.SupportType_Code.Value = "ZZKT"
        Try
            Assert.True(own.AddNew(True))
            ' The importer of a new process: the shared one lists the own supports of its first import.
            Dim importer As GDTAImport.GGDTAImport = New GDTAImport.GDTGlobal().GDTAImp
            importer.Importer = New GDTAImport.GImporter
            Import()
            Dim rs As GMDBResultSet = Nothing
            Assert.True(Data.ExecuteQueryWithResult("SELECT CSupport_Code FROM ParamTicket WHERE CompanyCode=? AND ExternalRef=? AND CSupport_Code IS NOT NULL", rs, 0, Company, GGBasic.FormatId(CatalogId, "P1")))
            Assert.Equal(1, rs.RowCount)
            Assert.Equal("ZZKC", Trim(rs.rdoColumns("CSupport_Code").Value))
        Finally
            Exec("DELETE FROM Support WHERE CompanyCode=? AND Code=?", Company, "ZZKC")
            Exec("DELETE FROM SupportType WHERE CompanyCode=? AND Code=?", Company, "ZZKT")
        End Try
    End Sub

    ''' <summary>
    ''' The day pass in two price categories, Standard and Reduced, imported, then imported again
    ''' from the catalogue's next version: each time one ticket of its code, one link of each group
    ''' to it, and in each category's price group its one entry and a price (the import's, 20, in the
    ''' company's price group, which a price group of no price of its own falls back to).
    ''' </summary>
    <Fact>
    Public Sub ImportsAProductInTwoPriceCategoriesOnce()
        Dim stored As TorvozoDTAServices.StoredCatalog = SmallCatalog()
        Dim cat As Catalog = stored.Catalog
        cat.PriceCategories = {cat.PriceCategories(0), New Category With {.Id = "RED", .Name = Text("Reduced")}}
        cat.PriceLists = {cat.PriceLists(0), New PriceList With {.Id = "PL2", .Name = Text("Reduced"), .PriceListItem = {New PriceListItem With {.UnitPrice = New Money With {.Amount = 20, .CurrencyCode = CurrencyCodeEnum.EUR}}}}}
        Dim p As Product = cat.Products(0)
        p.PriceCategoryIds = {"STD", "RED"}
        p.PriceMaps = {p.PriceMaps(0), New PriceMap With {.ConsumerCategoryId = "ADULT", .PriceCategoryId = "RED", .PriceListId = {"PL2"}}}
        For version As Integer = 1 To 2
            stored.Version = version
            TorvozoDTAServices.Store.SaveCatalog(stored)
            Import()
            Dim rs As GMDBResultSet = Nothing
            Assert.True(Data.ExecuteQueryWithResult("SELECT Code FROM Ticket WHERE CompanyCode=? AND Code IN (SELECT Ticket_Code FROM ParamTicket WHERE ExternalRef=?)", rs, 0, Company, GGBasic.FormatId(CatalogId, "P1")))
            Assert.Equal(1, rs.RowCount)
            Dim code As String = rs.rdoColumns("Code").Value
            Assert.True(Data.ExecuteQueryWithResult("SELECT Group_Code, count(*) AS n FROM GroupTicket WHERE Ticket_CompanyCode=? AND Ticket_Code=? GROUP BY Group_Code", rs, 0, Company, code))
            Dim links As New Dictionary(Of String, Integer)
            Do While Not rs.EOF
                links(rs.rdoColumns("Group_Code").Value) = CInt(rs.rdoColumns("n").Value)
                rs.MoveNext()
            Loop
            Assert.All(links.Values, Sub(n) Assert.Equal(1, n))
            For Each category As String In {"STD", "RED"}
                Dim pg As GData.GPriceGroup = GData.GPriceGroup.FindByExternalRef(New GBString(GGBasic.FormatId(CatalogId, category))).Item(1)
                Assert.True(links.ContainsKey(pg.Group_Code.Value), category)
                Dim ticket As GData.GTicket = GData.GTicket.FindByExternalRef(GGBasic.FormatId(CatalogId, "P1"), pg.Code.Value).Single()
                Dim price As New GBDouble
                Assert.True(pg.FindPriceWithDate(ticket, ticket.MinUnit, New GData.GDGlobal().GD.MainCurrency.Code, New GBDate(Today), price, False), category)
                Assert.Equal(20.0, price.Value)
            Next
        Next
    End Sub

    ''' <summary>
    ''' A sale of the imported day pass on a key card in a shift of company 1: 036 prices it through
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
    ''' The day pass sold at a cash desk of company 1 whose access control is the DTA sales channel,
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
        ' A ticket at 10 in price group "Standard".
        Exec("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label) VALUES ('1', 'PLN', 1, 1, 'Parking')")
        Exec("INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid) VALUES ('1', '1', 'GESKI', '1', 'PLN', 1, 1, 1), ('1', '1', 'CDS', '1', 'PLN', 1, 1, 1)")
        Exec("INSERT INTO Calendar (CompanyCode, Code, Label, Type, PeriodType_Code) VALUES ('1', 'CDC', 'Season', 0, 'CDP')")
        Exec("INSERT INTO PeriodType (CompanyCode, Calendar_Code, Calendar_Type, Code, Label) VALUES ('1', 'CDC', 0, 'CDP', 'High')")
        Exec("INSERT INTO PriceGroup (CompanyCode, Code, Label, type, Sale, Calendar_CompanyCode, Calendar_Code, Calendar_Type) VALUES ('1', 'CDS', 'Standard', 1, 1, '1', 'CDC', 0)")
        Exec("INSERT INTO Price (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PeriodType_CompanyCode, PeriodType_Cal, PeriodType_CalType, PeriodType_Code, TCurrency_CompanyCode, TCurrency_Code, Price) " &
             "VALUES ('1', '1', 'CDS', '1', 'PLN', 1, '1', 'CDC', 0, 'CDP', '" & currency.CompanyCode.Value & "', '" & currency.Code.Value & "', 10)")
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
        Dim parking As New Torvozo.CashDeskServices.ProductOperationView With {.ProductId = "1|PLN|1", .PriceCategoryId = "1|CDS"}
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
        sales.AddPaymentOperation(login, shift, transaction, New Torvozo.CashDeskServices.PaymentOperationView(Guid.NewGuid().ToString(), "1|ESP", "Cash", 40D, Nothing, False))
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

    ''' <summary>
    ''' A contract customer with a town (as GuiData's customer window makes one) is sent to the contact
    ''' service, renamed and sent again: the contact keeps its address, which is updated in place, and
    ''' no second address is made.
    ''' </summary>
    <Fact>
    Public Sub UpdatingAnExportedCustomerKeepsItsAddress()
        Exec("INSERT INTO ContractCustomer (CompanyCode, Code, Name, Town, OrderEntry) VALUES (?, 'T9B', 'Alpine Tours', 'Paris', 1)", Company)
        Dim addressFolder As String = IO.Path.Combine(TorvozoDTAServices.Store.Root, "addresses")
        Dim before As String() = If(IO.Directory.Exists(addressFolder), IO.Directory.GetFiles(addressFolder), New String() {})
        Dim contactId As String = Nothing
        Try
            Dim imp As GDTAImport.GGDTAImport = New GDTAImport.GDTGlobal().GDTAImp
            imp.Company.Code.Value = Company
            Assert.True(imp.Init() AndAlso imp.ConnectContact())
            Dim customer As New GData.GContractCustomer
            Assert.True(customer.Find(New GBString(Company), New GBString("T9B")))
            Assert.True(imp.Exporter.TransfertAndUpdate(customer))
            contactId = customer.ExternalRef.Value
            Dim addressId As String = TorvozoDTAServices.Store.Load(Of B2BContact)("contacts", contactId).AddressIds(0)
            Dim addresses As Integer = TorvozoDTAServices.Store.Count("addresses")
            customer.Name.Value = "Alpine Tours SA"
            customer.Town.Value = "Lyon"
            Assert.True(imp.Exporter.TransfertAndUpdate(customer))

            Dim contact As B2BContact = TorvozoDTAServices.Store.Load(Of B2BContact)("contacts", contactId)
            Assert.Equal("Alpine Tours SA " & addressId, contact.Name & " " & contact.AddressIds(0))
            Assert.Equal("Lyon", TorvozoDTAServices.Store.Load(Of Address)("addresses", addressId).City)
            Assert.Equal(addresses, TorvozoDTAServices.Store.Count("addresses"))
        Finally
            Exec("DELETE FROM ContractCustomer WHERE CompanyCode=? AND Code='T9B'", Company)
            ' The contact and the addresses that the test made.
            If contactId IsNot Nothing Then IO.File.Delete(IO.Path.Combine(IO.Path.Combine(TorvozoDTAServices.Store.Root, "contacts"), contactId & ".xml"))
            For Each made As String In IO.Directory.GetFiles(addressFolder).Except(before)
                IO.File.Delete(made)
            Next
        End Try
    End Sub
End Class
