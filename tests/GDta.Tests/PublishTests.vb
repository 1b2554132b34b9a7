''' <summary>
''' GDTAPublish publishes the catalogue of a partner contract from GData (db/GData.sql, in a
''' transaction rolled back at the end) into GDta, where the web service reads it.
''' </summary>
<Collection("GDta")>
Public Class PublishTests
    Implements IDisposable

    Private ReadOnly GD As GData.GGData = (New GData.GDGlobal).GD
    Private mdb As GMDB

    Public Sub New()
        Assert.True(GD.Init(), "GGData.Init: run db/setup, G7PATH=g7")
        Assert.True(GGDta.Init() AndAlso GGDta.ConnectDB(mdb), "DSN GDta: run db/setup")
        For Each Table As String In New String() {"PublishedProperty", "PublishedTicket", "TicketCatalogue", "Contractor", "PartnerContract", "Partner", "Contract", "SupportedLanguage", "SupportedChipType", "Config"}
            mdb.ExecuteQuery("DELETE FROM " & Table)
        Next
        mdb.ExecuteQuery("INSERT INTO Config (CompanyCode, ACType, PublishWarning) VALUES ('1', 0, 0)")
        ' English (2), the installation's language (Ini\GBasic.ini), is published.
        mdb.ExecuteQuery("INSERT INTO SupportedLanguage (CompanyCode, LanguageCode) VALUES ('1', 2)")
        mdb.ExecuteQuery("INSERT INTO SupportedChipType (CompanyCode, ChipTypeCode) VALUES ('1', 1)")
        mdb.ExecuteQuery("INSERT INTO Partner (CompanyCode, Code, Label, Type) VALUES ('1', 'P1', 'Partner 1', 2)")
        mdb.ExecuteQuery("INSERT INTO Contract (CompanyCode, Code, CashDeskModelCompanyCode, CashDeskModelCode) VALUES ('1', 'C1', '1', 'WEB')")
        mdb.ExecuteQuery("INSERT INTO PartnerContract (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ClientId, UserName, Password, PublishType) VALUES ('1', 'P1', '1', 'C1', 'cl', 'us', 'pw', 1)")
        Assert.True(GD.BeginTransaction())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        GD.EndTransaction(False)
        mdb.Dispose()
    End Sub

    ''' <summary>A day pass at 30 in the (exclusive) price group that the web sale profile may sell.</summary>
    Private Function AddDayPassOnSaleProfile() As GData.GTicket
        ' The main currency is the shipped euro (978); the season is the one the catalogue covers.
        GD.GDConfig.StartDate.Value = New Date(2030, 12, 1)
        GD.GDConfig.EndDate.Value = New Date(2031, 4, 30, 23, 59, 59)
        Dim Calendar As New GData.GCalendar
        Calendar.CompanyCode.Value = "1"
        Calendar.Code.Value = "CAL"
        Calendar.Label.Value = "Prices"
        Calendar.CType = GData.GDeclaration.ECalendarType.ECATPrice
        Assert.True(Calendar.AddNew(False), GD.Error.ToString())
        Dim PeriodType As New GData.GPeriodType
        PeriodType.CompanyCode.Value = "1"
        PeriodType.Calendar_Code.Value = "CAL"
        PeriodType.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
        PeriodType.Code.Value = "HIGH"
        PeriodType.Label.Value = "High season"
        Assert.True(PeriodType.AddNew(False), GD.Error.ToString())
        Dim Period As New GData.GPeriod
        Period.CompanyCode.Value = "1"
        Period.Calendar_Code.Value = "CAL"
        Period.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
        Period.PeriodType_Code.Value = "HIGH"
        Period.StartDate.Value = New Date(2000, 1, 1)
        Period.EndDate.Value = New Date(2099, 12, 31)
        Assert.True(Period.AddNew(False), GD.Error.ToString())

        Dim PriceGroup As New GData.GPriceGroup
        PriceGroup.CompanyCode.Value = "1"
        PriceGroup.Code.Value = "PUB"
        PriceGroup.Label.Value = "Public"
        PriceGroup.PGType = GData.GDeclaration.EPriceGroupType.EPGDescribed
        PriceGroup.Calendar_CompanyCode.Value = "1"
        PriceGroup.Calendar_Code.Value = "CAL"
        PriceGroup.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
        PriceGroup.Exclusive.Value = True
        Assert.True(PriceGroup.AddNew(False), GD.Error.ToString())

        Dim Tax As New GData.GTax
        Tax.CompanyCode.Value = "1"
        Tax.Code.Value = "VAT"
        Tax.Label.Value = "VAT"
        Assert.True(Tax.AddNew(False), GD.Error.ToString())
        ' GData has no writer of tax periods (the back office writes them): one row on GData's connection.
        Assert.True(GD.ExecuteQueryWithResultNoNbr("INSERT INTO TaxPeriod (CompanyCode, InternalRef, Tax_Code, StartDate, Rate) VALUES ('1', 1, 'VAT', '2000-01-01', 20) RETURNING Rate", Nothing))

        Dim Adult As New GData.GCustomerType
        Adult.CompanyCode.Value = "1"
        Adult.Code.Value = "ADULT"
        Adult.Label.Value = "Adult"
        Assert.True(Adult.AddNew(False), GD.Error.ToString())
        Dim Pass As New GData.GProductType
        Pass.CompanyCode.Value = "1"
        Pass.Code.Value = "P"
        Pass.Label.Value = "Passes"
        Assert.True(Pass.AddNew(False), GD.Error.ToString())
        Dim Day As New GData.GUnit
        Day.CompanyCode.Value = "1"
        Day.Code.Value = "DAY"
        Day.Label.Value = "Day"
        Day.NumberOfRefUnit.Value = 1
        Assert.True(Day.AddNew(False), GD.Error.ToString())

        Dim Ticket As New GData.GTicket
        Ticket.CompanyCode.Value = "1"
        Ticket.Code.Value = "DAY"
        Ticket.Label.Value = "Day pass"
        Ticket.MinUnit = 1
        Ticket.MaxUnit = 1
        Ticket.TType = GData.GDeclaration.ETicketType.ETTSimpleTicket
        Ticket.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMAutomaticPrice
        Ticket.ProductType_CompanyCode.Value = "1"
        Ticket.ProductType_Code.Value = "P"
        Ticket.CustomerType_CompanyCode.Value = "1"
        Ticket.CustomerType_Code.Value = "ADULT"
        Ticket.Unit_CompanyCode.Value = "1"
        Ticket.Unit_Code.Value = "DAY"
        Ticket.Tax_CompanyCode.Value = "1"
        Ticket.TaxCode.Value = "VAT"
        Assert.True(Ticket.AddNew(False), GD.Error.ToString())

        Dim Price As New GData.GPrice
        Price.CompanyCode.Value = "1"
        Price.PriceGroup_CompanyCode.Value = "1"
        Price.PriceGroup_Code.Value = "PUB"
        Price.Ticket_CompanyCode.Value = "1"
        Price.Ticket_Code.Value = "DAY"
        Price.Ticket_MinUnit = 1
        Price.PeriodType_CompanyCode.Value = "1"
        Price.PeriodType_cal.Value = "CAL"
        Price.PeriodType_CalType = GData.GDeclaration.ECalendarType.ECATPrice
        Price.PeriodType_Code.Value = "HIGH"
        Price.TCurrency_CompanyCode.Value = GD.MainCurrency.CompanyCode.Value
        Price.TCurrency_Code.Value = GD.MainCurrency.Code.Value
        Price.Price.Value = 30
        Assert.True(Price.AddNew(False), GD.Error.ToString())

        Dim SaleProfile As New GData.GCashDeskModel
        SaleProfile.CompanyCode.Value = "1"
        SaleProfile.Code.Value = "WEB"
        SaleProfile.Label.Value = "Web"
        Assert.True(SaleProfile.AddNew(False), GD.Error.ToString())
        Dim Company As New GData.GCompany
        Assert.True(GD.FindCompany(New GBString("1"), Company))
        Assert.True(SaleProfile.LinkCompany(Company, New GBBoolean, False), GD.Error.ToString())
        Assert.True(SaleProfile.LinkPriceGroup(PriceGroup, False), GD.Error.ToString())
        Return Ticket
    End Function

    <Fact>
    Public Sub PublishedCatalogueAndTicketsAreWhatTheWebServiceReads()
        AddDayPassOnSaleProfile()
        Dim pc As New GPartnerContract
        Assert.True(pc.Find(New GBString("cl"), New GBString("us"), New GBString("pw"), mdb))
        Dim Publisher As New GDTAPublish.GPublisher
        Assert.True(GGDta.GetConfig(pc.Contract_CompanyCode, Publisher.Config))
        Assert.True(Publisher.Publish("1", pc), GD.Error.ToString())

        Dim Catalogue As New GTicketCatalogue
        Assert.True(pc.GetTicketCatalogue(mdb, Catalogue))
        Assert.Contains("Day pass", Catalogue.Catalogue.Value)
        Dim rs As GMDBResultSet = Nothing
        Assert.True(mdb.ExecuteQueryWithResult("SELECT ProductID, TicketCode, TicketUsage, PriceGroupCode FROM PublishedTicket WHERE Partner_Code='P1'", rs, 0))
        Assert.False(rs.EOF)
        Assert.Equal("DAY", CStr(rs.rdoColumns("TicketCode").Value))
        Assert.Equal("PUB", CStr(rs.rdoColumns("PriceGroupCode").Value))
        Assert.Contains(CStr(rs.rdoColumns("ProductID").Value), Catalogue.Catalogue.Value)
        rs.MoveNext()
        Assert.True(rs.EOF)
        Dim Stored As New GPartnerContract
        Assert.True(Stored.Find(pc.Partner_CompanyCode, pc.Partner_Code, pc.Contract_CompanyCode, pc.Contract_Code))
        Assert.Equal(GDeclaration.ELastPublishState.ESuccess, Stored.LastPublishState)
    End Sub

    ''' <summary>
    ''' The day pass asks for a number of persons from 1 to 9 (an integer more info, as GuiData's
    ''' more info editor makes it, linked to the ticket): the published attribute type has both bounds.
    ''' </summary>
    <Fact>
    Public Sub PublishesBothBoundsOfANumericMoreInfo()
        Dim Ticket As GData.GTicket = AddDayPassOnSaleProfile()
        Dim Persons As New GData.GMoreInfo
        Persons.CompanyCode.Value = "1"
        Persons.Code.Value = "PERS"
        Persons.Label.Value = "Persons"
        Persons.MIType = GData.GDeclaration.EMoreInfoType.EMITInteger
        Persons.MinValue.Value = "1"
        Persons.MaxValue.Value = "9"
        Assert.True(Persons.AddNew(False), GD.Error.ToString())
        Assert.True(Ticket.LinkMoreInfo(New GCodeAndCompany("PERS", "1"), New GBBoolean(True), New GBBoolean(False), New GBDate(New Date(2000, 1, 1)), New GBDate(New Date(2099, 12, 31)), 1, 1, New GBBoolean(True), False), GD.Error.ToString())
        Dim pc As New GPartnerContract
        Assert.True(pc.Find(New GBString("cl"), New GBString("us"), New GBString("pw"), mdb))
        Dim Publisher As New GDTAPublish.GPublisher
        Assert.True(GGDta.GetConfig(pc.Contract_CompanyCode, Publisher.Config))
        Assert.True(Publisher.Publish("1", pc), GD.Error.ToString())

        Dim Catalogue As New GTicketCatalogue
        Assert.True(pc.GetTicketCatalogue(mdb, Catalogue))
        Assert.Equal("1", Text.RegularExpressions.Regex.Match(Catalogue.Catalogue.Value, "MinIncluded[^>]*>([^<]*)<").Groups(1).Value)
        Assert.Equal("9", Text.RegularExpressions.Regex.Match(Catalogue.Catalogue.Value, "MaxIncluded[^>]*>([^<]*)<").Groups(1).Value)
    End Sub

End Class
