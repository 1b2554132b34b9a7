''' <summary>
''' GData on the database GData (db/GData.sql), reached by the DSNs of g7/Ini/GData.ini. Each test
''' writes inside a transaction that it rolls back, so the database keeps only its seed rows.
''' </summary>
Public Class GDataTests
    Implements IDisposable

    Private ReadOnly GD As GGData = (New GDGlobal).GD
    Private ReadOnly Company01 As New GBString("1")

    Public Sub New()
        Assert.True(GD.Init(), "GGData.Init: run db/setup, G7PATH=g7")
        Assert.True(GD.BeginTransaction())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        GD.EndTransaction(False)
    End Sub

    <Fact>
    Public Sub InitFindsTheOnlyCompanyAndLeavesUnconfiguredContractModulesOut()
        Assert.Equal(1, GD.NumberOfCompany)
        Assert.Equal("1", GD.CompanyCode.Value)
        ' The contract modules are loaded, but none has a DSN in GData.ini.
        Assert.Null(GD.GDCB)
        Assert.Null(GD.GDCBedDay)
    End Sub

    <Fact>
    Public Sub CompanyRoundTrip()
        Dim Company As New GCompany
        Company.Code.Value = "7"
        Company.Name.Value = "Test company"
        Assert.True(Company.AddNew(False), GD.Error.ToString())
        Company.Name.Value = "Renamed"
        Assert.True(Company.Update(False), GD.Error.ToString())
        Dim Found As New GCompany
        Assert.True(GD.FindCompany(New GBString("7"), Found))
        Assert.Equal("Renamed", Found.Name.Value.Trim())
        Assert.True(Found.Delete(False), GD.Error.ToString())
        Assert.False(GD.FindCompany(New GBString("7"), New GCompany))
    End Sub

    Private Function NewTicket(ByVal Code As String, Optional ByVal CompanyCode As String = "1") As GTicket
        Dim Ticket As New GTicket
        Ticket.CompanyCode.Value = CompanyCode
        Ticket.Code.Value = Code
        Ticket.Label.Value = "Day pass"
        Ticket.MinUnit = 1
        Ticket.MaxUnit = 1
        Ticket.TType = GDeclaration.ETicketType.ETTSimpleTicket
        Ticket.PriceMode = GDeclaration.ETicketPriceMode.ETPMAutomaticPrice
        Ticket.ProductType_CompanyCode.Value = CompanyCode
        Ticket.ProductType_Code.Value = "P"
        Ticket.CustomerType_CompanyCode.Value = CompanyCode
        Ticket.CustomerType_Code.Value = "C"
        Ticket.Unit_CompanyCode.Value = CompanyCode
        Ticket.Unit_Code.Value = "U"
        Return Ticket
    End Function

    <Fact>
    Public Sub TicketRoundTrip()
        Dim Ticket As GTicket = NewTicket("TK1")
        Assert.True(Ticket.AddNew(False), GD.Error.ToString())
        Ticket.Label.Value = "Two days"
        Assert.True(Ticket.Update(False), GD.Error.ToString())
        Dim Found As New GTicket
        Assert.True(GD.FindTicket(Company01, New GBString("TK1"), 1, Found), GD.Error.ToString())
        Assert.Equal("Two days", Found.Label.Value.Trim())
        Assert.True(Found.Delete(True, False), GD.Error.ToString())
        Assert.False(GD.FindTicket(Company01, New GBString("TK1"), 1, New GTicket))
    End Sub

    Private Sub AddCalendar(Optional ByVal CompanyCode As String = "1")
        Dim Calendar As New GCalendar
        Calendar.CompanyCode.Value = CompanyCode
        Calendar.Code.Value = "CAL"
        Calendar.Label.Value = "Prices"
        Calendar.CType = GDeclaration.ECalendarType.ECATPrice
        Assert.True(Calendar.AddNew(False), GD.Error.ToString())
        Dim PeriodType As New GPeriodType
        PeriodType.CompanyCode.Value = CompanyCode
        PeriodType.Calendar_Code.Value = "CAL"
        PeriodType.Calendar_Type = GDeclaration.ECalendarType.ECATPrice
        PeriodType.Code.Value = "HIGH"
        PeriodType.Label.Value = "High season"
        Assert.True(PeriodType.AddNew(False), GD.Error.ToString())
        Dim Period As New GPeriod
        Period.CompanyCode.Value = CompanyCode
        Period.Calendar_Code.Value = "CAL"
        Period.Calendar_Type = GDeclaration.ECalendarType.ECATPrice
        Period.PeriodType_Code.Value = "HIGH"
        Period.StartDate.Value = New Date(2000, 1, 1)
        Period.EndDate.Value = New Date(2099, 12, 31)
        Assert.True(Period.AddNew(False), GD.Error.ToString())
    End Sub

    Private Function NewPriceGroup(ByVal Code As String, ByVal Exclusive As Boolean, Optional ByVal CompanyCode As String = "1") As GPriceGroup
        Dim PriceGroup As New GPriceGroup
        PriceGroup.CompanyCode.Value = CompanyCode
        PriceGroup.Code.Value = Code
        PriceGroup.Label.Value = "Group " & Code
        PriceGroup.PGType = GDeclaration.EPriceGroupType.EPGDescribed
        PriceGroup.Calendar_CompanyCode.Value = CompanyCode
        PriceGroup.Calendar_Code.Value = "CAL"
        PriceGroup.Calendar_Type = GDeclaration.ECalendarType.ECATPrice
        PriceGroup.Exclusive.Value = Exclusive
        Return PriceGroup
    End Function

    <Fact>
    Public Sub PriceGroupRoundTrip()
        AddCalendar()
        Dim PriceGroup As GPriceGroup = NewPriceGroup("PG1", False)
        Assert.True(PriceGroup.AddNew(False), GD.Error.ToString())
        PriceGroup.Label.Value = "Adults"
        Assert.True(PriceGroup.Update(False), GD.Error.ToString())
        Dim Found As New GPriceGroup
        Assert.True(Found.Find(Company01, New GBString("PG1")), GD.Error.ToString())
        Assert.Equal("Adults", Found.Label.Value.Trim())
        Assert.True(Found.Delete(True, False), GD.Error.ToString())
        Assert.False(New GPriceGroup().Find(Company01, New GBString("PG1")))
    End Sub

    ''' <summary>
    ''' A price group that a discount price group is based on reports that link and its flag.
    ''' </summary>
    <Fact>
    Public Sub ControlLinkFlagsAPriceGroupThatAnotherIsBasedOn()
        AddCalendar()
        Dim Base As GPriceGroup = NewPriceGroup("BASE", False)
        Assert.True(Base.AddNew(False), GD.Error.ToString())
        Dim Discount As GPriceGroup = NewPriceGroup("DISC", False)
        Discount.PGType = GDeclaration.EPriceGroupType.EPGDiscount
        Discount.BPriceGroup_CompanyCode.Value = "1"
        Discount.BPriceGroup_Code.Value = "BASE"
        Assert.True(Discount.AddNew(False), GD.Error.ToString())
        Dim WithPriceGroup As Boolean = False
        Dim Codes As New GCollectionString
        Assert.True(Base.ControlLink(WithPriceGroup, Codes), GD.Error.ToString())
        Assert.Equal(1, Codes.Count)
        Assert.True(WithPriceGroup)
    End Sub

    ''' <summary>
    ''' A price group with no price for a ticket sells it at the price of the company's default
    ''' price group, unless it is exclusive.
    ''' </summary>
    <Fact>
    Public Sub PriceOfATicketFallsBackToTheDefaultPriceGroupUnlessExclusive()
        Dim Company As New GCompany
        Company.Code.Value = "8"
        Company.Name.Value = "Prices"
        Assert.True(Company.AddNew(False), GD.Error.ToString())
        AddCalendar("8")
        Dim Ticket As GTicket = NewTicket("TK2", "8")
        Assert.True(Ticket.AddNew(False), GD.Error.ToString())
        For Each pg As GPriceGroup In {NewPriceGroup("DEF", False, "8"), NewPriceGroup("OPEN", False, "8"), NewPriceGroup("EXCL", True, "8")}
            Assert.True(pg.AddNew(False), GD.Error.ToString())
        Next
        Company.PriceGroup_CompanyCode.Value = "8"
        Company.PriceGroup_Code.Value = "DEF"
        Assert.True(Company.Update(False), GD.Error.ToString())
        Dim DefaultPrice As New GPrice
        DefaultPrice.CompanyCode.Value = "8"
        DefaultPrice.PriceGroup_CompanyCode.Value = "8"
        DefaultPrice.PriceGroup_Code.Value = "DEF"
        DefaultPrice.Ticket_CompanyCode.Value = "8"
        DefaultPrice.Ticket_Code.Value = "TK2"
        DefaultPrice.Ticket_MinUnit = 1
        DefaultPrice.PeriodType_CompanyCode.Value = "8"
        DefaultPrice.PeriodType_cal.Value = "CAL"
        DefaultPrice.PeriodType_CalType = GDeclaration.ECalendarType.ECATPrice
        DefaultPrice.PeriodType_Code.Value = "HIGH"
        DefaultPrice.TCurrency_CompanyCode.Value = GD.MainCurrency.CompanyCode.Value
        DefaultPrice.TCurrency_Code.Value = GD.MainCurrency.Code.Value
        DefaultPrice.Price.Value = 42
        Assert.True(DefaultPrice.AddNew(False), GD.Error.ToString())
        Dim Price As New GBDouble
        Dim Day As New GBDate(New Date(2030, 7, 1))
        Dim Open As New GPriceGroup
        Assert.True(Open.Find(New GBString("8"), New GBString("OPEN")))
        Assert.True(Open.FindPriceWithDate(Ticket, 1, GD.MainCurrency.Code, Day, Price, False), GD.Error.ToString())
        Assert.Equal(42.0, Price.Value)
        Dim Excl As New GPriceGroup
        Assert.True(Excl.Find(New GBString("8"), New GBString("EXCL")))
        Assert.False(Excl.FindPriceWithDate(Ticket, 1, GD.MainCurrency.Code, Day, Price, False))
    End Sub

    ''' <summary>
    ''' Reordering a company's price groups or product types (the configurator's custom order)
    ''' keeps the order of another company's rows.
    ''' </summary>
    <Fact>
    Public Sub ReorderingACompanysListKeepsTheOrderOfTheOtherCompanies()
        AddCalendar()
        AddCalendar("8")
        Dim PriceGroups As New List(Of GPriceGroup)
        Dim ProductTypes As New List(Of GProductType)
        For Each CompanyCode As String In {"8", "1"}
            Dim PriceGroup As GPriceGroup = NewPriceGroup("PG" & CompanyCode, False, CompanyCode)
            PriceGroup.SortOrder = 5
            Assert.True(PriceGroup.AddNew(False), GD.Error.ToString())
            Dim ProductType As New GProductType
            ProductType.CompanyCode.Value = CompanyCode
            ProductType.Code.Value = "PT" & CompanyCode
            ProductType.Label.Value = "Skiing"
            ProductType.SortOrder = 5
            Assert.True(ProductType.AddNew(False), GD.Error.ToString())
            PriceGroups = New List(Of GPriceGroup) From {PriceGroup}
            ProductTypes = New List(Of GProductType) From {ProductType}
        Next
        ' Company 1's lists, as the configurator saves them.
        Assert.True(GD.UpdatePriceGroupSortOrder(PriceGroups, True), GD.Error.ToString())
        Assert.True(GD.UpdateProductTypeSortOrder(ProductTypes, True), GD.Error.ToString())
        Dim Rows As GMDBResultSet = Nothing
        Dim Nbr As Integer
        For Each Table As String In {"PriceGroup", "ProductType"}
            Assert.True(GD.ExecuteQueryWithResult("SELECT SortOrder FROM " & Table & " WHERE CompanyCode='8'", Rows, Nbr))
            Assert.Equal(5, CInt(Rows.rdoColumns("SortOrder").Value))
        Next
    End Sub

    <Fact>
    Public Sub CashDeskRoundTrip()
        Dim CashDesk As New GCashDesk
        CashDesk.CompanyCode.Value = "1"
        CashDesk.Code.Value = "CD1"
        CashDesk.Label.Value = "Front desk"
        CashDesk.LockKey.Value = "KEY-CD1"
        Assert.True(CashDesk.AddNew(False), GD.Error.ToString())
        CashDesk.Label.Value = "Back desk"
        Assert.True(CashDesk.Update(False), GD.Error.ToString())
        Dim Found As New GCashDesk
        Assert.True(GD.FindCashDesk(Company01, New GBString("CD1"), Found), GD.Error.ToString())
        Assert.Equal("Back desk", Found.Label.Value.Trim())
        Assert.True(Found.Delete(False), GD.Error.ToString())
        Assert.False(GD.FindCashDesk(Company01, New GBString("CD1"), New GCashDesk))
    End Sub

    ''' <summary>
    ''' Deleting a company's rows leaves the bar-code fields of the other companies.
    ''' </summary>
    <Fact>
    Public Sub DeletingACompanyKeepsTheBarCodeFieldsOfTheOthers()
        Dim Field As New GBarCodeField
        Field.CompanyCode.Value = "1"
        Field.Label.Value = "Pass number"
        Field.PrintingFormat_Code.Value = "PF1"
        Assert.True(Field.AddNew(False), GD.Error.ToString())
        Assert.True(New GCompany().DeleteAll(New GBString("8"), False), GD.Error.ToString())
        Dim Rows As GMDBResultSet = Nothing
        Dim Nbr As Integer
        Assert.True(GD.ExecuteQueryWithResult("SELECT Label FROM BarCodeField WHERE CompanyCode='1' AND PrintingFormat_Code='PF1'", Rows, Nbr))
        Assert.Equal(1, Nbr)
    End Sub

    ''' <summary>
    ''' A contract customer keeps the type and the code of its group and of its payment group.
    ''' </summary>
    <Fact>
    Public Sub ContractCustomerKeepsTheTypeAndCodeOfItsGroups()
        Dim Customer As New GContractCustomer
        Customer.CompanyCode.Value = "1"
        Customer.Code.Value = "CC1"
        Customer.Name.Value = "North Hall"
        Customer.Group_CompanyCode.Value = "1"
        Customer.Group_Type.Value = "GT"
        Customer.Group_Code.Value = "G1"
        Customer.PaymentGroup_CompanyCode.Value = "1"
        Customer.PaymentGroup_Type.Value = "PT"
        Customer.PaymentGroup_Code.Value = "P1"
        Assert.True(Customer.AddNew(False), GD.Error.ToString())
        Dim Found As New GContractCustomer
        Assert.True(Found.Find(Company01, New GBString("CC1")), GD.Error.ToString())
        Assert.Equal({"GT", "G1", "PT", "P1"}, {Found.Group_Type.Value.Trim(), Found.Group_Code.Value.Trim(), Found.PaymentGroup_Type.Value.Trim(), Found.PaymentGroup_Code.Value.Trim()})
    End Sub

    ''' <summary>
    ''' A price group with no ticket group lists the tickets of its own company only.
    ''' </summary>
    <Fact>
    Public Sub PriceGroupWithoutTicketGroupListsOnlyItsCompanysTickets()
        Dim Company As New GCompany
        Company.Code.Value = "8"
        Company.Name.Value = "Prices"
        Assert.True(Company.AddNew(False), GD.Error.ToString())
        AddCalendar("8")
        Assert.True(NewTicket("TK8", "8").AddNew(False), GD.Error.ToString())
        Assert.True(NewTicket("TK1").AddNew(False), GD.Error.ToString())
        Dim PriceGroup As GPriceGroup = NewPriceGroup("PG8", False, "8")
        Assert.True(PriceGroup.AddNew(False), GD.Error.ToString())
        Dim Ticket As New GTicket
        Dim Codes As New List(Of String)
        Dim Found As Boolean = PriceGroup.FindFirstTicket(Ticket)
        While Found
            Codes.Add(Ticket.CompanyCode.Value.Trim() & "/" & Ticket.Code.Value.Trim())
            Found = PriceGroup.FindNextTicket(Ticket)
        End While
        Assert.Equal({"8/TK8"}, Codes)
    End Sub

    ''' <summary>
    ''' A customer with a block contract, while the block contract module is not installed, gets
    ''' no price group query instead of an error.
    ''' </summary>
    <Fact>
    Public Sub PriceGroupQueryOfABlockContractCustomerWithoutItsModuleIsEmpty()
        Dim Customer As New GContractCustomer
        Customer.CompanyCode.Value = "1"
        Customer.Code.Value = "CCB"
        Customer.Name.Value = "Block"
        Customer.ContractType = GDeclaration.EContractCUType.ECCUTBlockContract
        Customer.Contract_Code.Value = "BL1"
        Assert.True(Customer.AddNew(False), GD.Error.ToString())
        Assert.Equal("", GD.MakeReqPriceGroupOfContractCustomer(Company01, New GBString("CCB")))
    End Sub

    ''' <summary>
    ''' The ticket pad sorted by usage finds the page of a ticket's usage.
    ''' </summary>
    <Fact>
    Public Sub TicketPadSortedByUsageFindsTheObjectsPage()
        Dim Ticket As GTicket = NewTicket("TKP")
        Ticket.MaxUnit = 2
        Assert.True(Ticket.AddNew(False), GD.Error.ToString())
        Assert.True(New GProductType With {.CompanyCode = Company01, .Code = New GBString("P"), .Label = New GBString("Ski")}.AddNew(False), GD.Error.ToString())
        Assert.True(New GCustomerType With {.CompanyCode = Company01, .Code = New GBString("C"), .Label = New GBString("Adult"), .AgeMin = -1, .AgeMax = -1}.AddNew(False), GD.Error.ToString())
        Assert.True(New GUnit With {.CompanyCode = Company01, .Code = New GBString("U"), .Label = New GBString("Day"), .RefUnit = GDeclaration.ERefUnit.ERUNone}.AddNew(False), GD.Error.ToString())
        Assert.True(GD.ExtractAllTicket(Company01), GD.Error.ToString())
        Dim Sort As New Dictionary(Of String, GBasic.GDeclaration.ESortDirection) From {{"Ticket_Usage", GBasic.GDeclaration.ESortDirection.ASC}}
        Assert.Equal(1, GD.GetTicketsPadPage(Company01, New GBString("CD"), Nothing, Nothing, Nothing, Nothing, Sort, GGBasic.FormatId("1", "TKP", 2), Nothing))
    End Sub

    ''' <summary>
    ''' A cashier's profile allows only the services linked to it.
    ''' </summary>
    <Fact>
    Public Sub ProfileRefusesAServiceItDoesNotHave()
        ' GSafe has its own connection: its transaction is rolled back here.
        Assert.True(GSafe.GSA.BeginTransaction())
        Try
            ' The services SGDTicket and SGDTicketUpd are shipped (GGData.InitCompanies).
            Dim Profile As New GSafe.GProfile
            Profile.CompanyCode.Value = "1"
            Profile.Code.Value = "SELLER"
            Profile.Label.Value = "Seller"
            Assert.True(Profile.AddNew())
            Dim Ticket As New GSafe.GService
            Assert.True(GSafe.GSA.FindService(New GBString("SGDTicket"), Ticket))
            Assert.True(Profile.LinkAutorisation(Ticket))
            Dim Found As GSafe.GProfile = Nothing
            Assert.True(GSafe.GSA.FindProfile(Company01, New GBString("SELLER"), Found))
            Assert.True(Found.Allow("SGDTicket"))
            Assert.False(Found.Allow("SGDTicketUpd"))
        Finally
            GSafe.GSA.EndTransaction(False)
        End Try
    End Sub

    ''' <summary>
    ''' A sequential paper is short of stock when a range of its model is not covered, though a
    ''' later range is.
    ''' </summary>
    <Fact>
    Public Sub SequentialPaperIsShortWhenAnEarlierRangeIsNotCovered()
        Dim Paper As New GPaper
        Paper.CompanyCode.Value = "1"
        Paper.Code.Value = "PSEQ"
        Paper.Label.Value = "Numbered tickets"
        Paper.SequentialPaper.Value = True
        Assert.True(Paper.AddNew(False), GD.Error.ToString())
        Dim Day As New GBDate(Now)
        Assert.True(Paper.LinkStock(Day, 201, 300, 100, False), GD.Error.ToString())
        Dim Model As New GCashDeskModel
        Model.CompanyCode.Value = "1"
        Model.Code.Value = "MSEQ"
        Model.Label.Value = "Front desk"
        Assert.True(Model.AddNew(False), GD.Error.ToString())
        Assert.True(Model.LinkPaper(Day, 1, 100, 100, Paper, False), GD.Error.ToString())
        Assert.True(Model.LinkPaper(Day, 201, 300, 100, Paper, False), GD.Error.ToString())
        Assert.False(GD.TestCashDeskModelPaper(Company01, Paper, Model, False))
    End Sub

    ''' <summary>
    ''' Two companies may each have a calendar of one type under the same code: both are listed.
    ''' </summary>
    <Fact>
    Public Sub AllCalendarsOfATypeListTheSameCodeOfTwoCompanies()
        AddCalendar()
        AddCalendar("8")
        Dim Companies As New List(Of String)
        For Each Calendar As GCalendar In GD.FindAllCalendar(GDeclaration.ECalendarType.ECATPrice)
            If Calendar.Code.Value.Trim() = "CAL" Then Companies.Add(Calendar.CompanyCode.Value.Trim())
        Next
        Assert.Contains("1", Companies)
        Assert.Contains("8", Companies)
    End Sub

    ''' <summary>
    ''' The built-in administrator logs in with the password of the installation's settings.
    ''' </summary>
    <Fact>
    Public Sub AdministratorLogsInWithThePasswordOfTheSettings()
        Dim G7 As String = Environment.GetEnvironmentVariable("G7PATH")
        Dim Root As String = IO.Path.Combine(IO.Path.GetTempPath(), "g7admin" & Diagnostics.Process.GetCurrentProcess().Id)
        IO.Directory.CreateDirectory(IO.Path.Combine(Root, "Ini"))
        For Each f As String In IO.Directory.GetFiles(IO.Path.Combine(G7, "Ini"))
            IO.File.Copy(f, IO.Path.Combine(Root, "Ini", IO.Path.GetFileName(f)), True)
        Next
        Dim Ini As String = IO.Path.Combine(Root, "Ini", "GData.ini")
        IO.File.WriteAllText(Ini, IO.File.ReadAllText(Ini).Replace("AdminPassword=<ADMIN_PASSWORD>", "AdminPassword=Site 7"))
        Environment.SetEnvironmentVariable("G7PATH", Root)
        Try
            Assert.True(GBGlobal.GB.Init(False))
            Dim Cashier As New GCashier
            Assert.True(GD.ConnectCashier(Company01, New GBString("ADMIN"), New GBString("Site 7"), Cashier))
            Assert.True(Cashier.IsAdmin())
            Assert.False(GD.ConnectCashier(Company01, New GBString("ADMIN"), New GBString("<ADMIN_PASSWORD>"), New GCashier))
        Finally
            Environment.SetEnvironmentVariable("G7PATH", G7)
            GBGlobal.GB.Init(False)
            IO.Directory.Delete(Root, True)
        End Try
    End Sub

End Class
