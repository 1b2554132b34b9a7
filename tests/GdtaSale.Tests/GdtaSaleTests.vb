''' <summary>
''' The sale integration on the databases GDta, GData, GSale and DallaBex (db/*.sql), with the
''' partner T8 and contract T8 of company 1 that the tests write and remove (the euro and the
''' season are company 1's, shipped).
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
        Exec(Data, "INSERT INTO PaymentType (CompanyCode, Code, Label, Sale) VALUES ('1', 'T8CB', 'Card', 1)")
        Exec(Data, "INSERT INTO PriceGroup (CompanyCode, Code, Label, Sale) VALUES ('1', 'T8', 'Web', 1)")
        Exec(Data, "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label) VALUES ('1', 'T8', 1, 1, 'Day pass')")
        Exec(Data, "INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, ValidityDateType, Duration, DurationUnit, Printable, Valid, Tax_CompanyCode, TaxCode) " & _
                   "VALUES ('1', '1', 'T8', '1', 'T8', 1, 2, 1, 5, 1, 1, '1', 'T8')")
        Exec(Data, "INSERT INTO TaxPeriod (CompanyCode, InternalRef, Tax_Code, StartDate, Rate) VALUES ('1', 8, 'T8', '2000-01-01', 8)")
        Exec(Dta, "UPDATE Config SET ACType=2, B2CPaymentTypeCode='T8CB', B2CPaymentTypeCompanyCode='1' WHERE CompanyCode='1'")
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
        Exec(Data, "DELETE FROM PaymentType WHERE Code='T8CB'")
        For Each t As String In New String() {"PriceGroup WHERE Code='T8'", "Ticket WHERE Code='T8'", "ParamTicket WHERE Ticket_Code='T8'", "TaxPeriod WHERE Tax_Code='T8'"}
            Exec(Data, "DELETE FROM " & t)
        Next
        Exec(Crm, "DELETE FROM Client WHERE CExternalRef='T8X1'")
        Exec(Dta, "UPDATE Config SET ACType=0, B2CPaymentTypeCode=NULL, B2CPaymentTypeCompanyCode=NULL WHERE CompanyCode='1'")
        For Each t As String In New String() {"TicketItem WHERE Order_Id LIKE 'T8%'", "OrderItem WHERE Order_Id LIKE 'T8%'", "[Order] WHERE Id LIKE 'T8%'", "PublishedTicket WHERE Partner_Code='T8'", _
                                              "Contact WHERE ContactID='T80000001'", "PartnerContract WHERE Partner_Code='T8'", "Contract WHERE Code='T8'", "Partner WHERE Code='T8'"}
            Exec(Dta, "DELETE FROM " & t)
        Next
    End Sub

    Private Sub Exec(ByVal DB As GMDB, ByVal Sql As String)
        Assert.True(DB.ExecuteQuery(Sql), Sql)
    End Sub

    ''' <summary>An order of the contact with one ticket of 25 of the published product DAY per currency.</summary>
    Private Sub Order(ByVal Id As String, ByVal ParamArray Currencies As String())
        Exec(Dta, "INSERT INTO [Order] (Id, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ConfirmationNumber, OrderDate, ContactId) " & _
                  "VALUES ('" & Id & "', '1', 'T8', '1', 'T8', 'CONF" & Id & "', now(), 'T80000001')")
        For i As Integer = 1 To Currencies.Length
            Exec(Dta, "INSERT INTO OrderItem (Id, Order_Id, IsTicket, ProductId, ContactId, ConsumerCategoryId, PriceCategoryId, Quantity, TicketPrice, CurrencyCode, OrderType, OperationType, ValidFrom) " & _
                      "VALUES ('" & Id & "I" & i & "', '" & Id & "', true, 'DAY', 'T80000001', 'ADULT', 'STD', 1, 25, '" & Currencies(i - 1) & "', 0, 1, now())")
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
        Assert.Equal(25.0, CDbl(Value(Sale, "SELECT Amount FROM SOperation WHERE ExternalRef='CONFT8O1' AND PaymentTypeCode='T8CB'")))
        Assert.True(IsDBNull(Value(Dta, "SELECT AccountingDate FROM [Order] WHERE Id='T8O2'")))
        Assert.Equal(0, CInt(Value(Dta, "SELECT COUNT(*) FROM TicketItem WHERE Order_Id='T8O2' AND IntegrationStatus<>0")))
        Assert.Equal(0, CInt(Value(Sale, "SELECT COUNT(*) FROM SOperation WHERE ExternalRef='CONFT8O2'")))
    End Sub

End Class
