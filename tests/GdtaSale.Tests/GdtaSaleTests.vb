''' <summary>
''' The sale integration on the databases GDta, GData, GSale and DallaBex (db/*.sql), with the
''' partner T8 and contract T8 of company 01 that the tests write and remove.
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
        Exec(Data, "INSERT INTO PaymentType (CompanyCode, Code, Label, Sale) VALUES ('01', 'T8CB', 'Card', 1)")
        Exec(Dta, "UPDATE Config SET B2CPaymentTypeCode='T8CB', B2CPaymentTypeCompanyCode='01' WHERE CompanyCode='01'")
        Exec(Dta, "INSERT INTO Partner (CompanyCode, Code, Label, Type, CashDeskCode, UserCode) VALUES ('01', 'T8', 'Test partner', 2, 'T8', 'T8')")
        Exec(Dta, "INSERT INTO Contract (CompanyCode, Code, Label, CashDeskModelCompanyCode, CashDeskModelCode) VALUES ('01', 'T8', 'Test contract', '01', 'T8')")
        Exec(Dta, "INSERT INTO PartnerContract (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code) VALUES ('01', 'T8', '01', 'T8')")
        Exec(Dta, "INSERT INTO Contact (CompanyCode, ContactID, ContactType, DTAContactID, FirstName, LastName, BirthDate, ClientCode) VALUES ('01', 'T80000001', 1, 'T8X1', 'Ann', 'Test', '1990-05-01', '')")
        Exec(Dta, "INSERT INTO PublishedTicket (CompanyCode, InternalRef, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ProductID, ConsumerCategoryID, PriceCategoryID, " & _
                  "TicketCompanyCode, TicketCode, TicketMinUnit, TicketUsage, PriceGroupCompanyCode, PriceGroupCode) VALUES ('01', 'T8PT', '01', 'T8', '01', 'T8', 'DAY', 'ADULT', 'STD', '01', 'T8', 1, 1, '01', 'T8')")
        Order("T8O1", "DAY")
        Order("T8O2", "NOTPUBLISHED")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CleanUp()
        Dta.Dispose()
        Data.Dispose()
        Sale.Dispose()
        Crm.Dispose()
    End Sub

    Private Sub CleanUp()
        Exec(Data, "DELETE FROM PaymentType WHERE Code='T8CB'")
        Exec(Crm, "DELETE FROM Client WHERE CExternalRef='T8X1'")
        Exec(Dta, "UPDATE Config SET B2CPaymentTypeCode=NULL, B2CPaymentTypeCompanyCode=NULL WHERE CompanyCode='01'")
        For Each t As String In New String() {"TicketItem WHERE Order_Id LIKE 'T8%'", "OrderItem WHERE Order_Id LIKE 'T8%'", "[Order] WHERE Id LIKE 'T8%'", "PublishedTicket WHERE Partner_Code='T8'", _
                                              "Contact WHERE ContactID='T80000001'", "PartnerContract WHERE Partner_Code='T8'", "Contract WHERE Code='T8'", "Partner WHERE Code='T8'"}
            Exec(Dta, "DELETE FROM " & t)
        Next
    End Sub

    Private Sub Exec(ByVal DB As GMDB, ByVal Sql As String)
        Assert.True(DB.ExecuteQuery(Sql), Sql)
    End Sub

    ''' <summary>An order of one ticket of ProductID for the contact.</summary>
    Private Sub Order(ByVal Id As String, ByVal ProductID As String)
        Exec(Dta, "INSERT INTO [Order] (Id, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ConfirmationNumber, OrderDate, ContactId) " & _
                  "VALUES ('" & Id & "', '01', 'T8', '01', 'T8', 'CONF" & Id & "', now(), 'T80000001')")
        Exec(Dta, "INSERT INTO OrderItem (Id, Order_Id, IsTicket, ProductId, ContactId, ConsumerCategoryId, PriceCategoryId, Quantity, TicketPrice, CurrencyCode, OrderType, OperationType, ValidFrom) " & _
                  "VALUES ('" & Id & "I', '" & Id & "', true, '" & ProductID & "', 'T80000001', 'ADULT', 'STD', 1, 25, 'EUR', 0, 1, now())")
        Exec(Dta, "INSERT INTO TicketItem (Id, Order_Id, OrderItem_Id, ContactId) VALUES ('" & Id & "T', '" & Id & "', '" & Id & "I', 'T80000001')")
    End Sub

    Private Function Value(ByVal DB As GMDB, ByVal Sql As String) As Object
        Dim rs As GMDBResultSet = Nothing
        Assert.True(DB.ExecuteQueryWithResult(Sql, rs, 0), Sql)
        If rs.EOF Then Return Nothing
        Return rs.rdoColumns(0).Value
    End Function

    ''' <summary>
    ''' The first order names a published ticket that the price group of GData lacks, the second a
    ''' product that is not published: each fails and is rolled back, the run goes on to the next
    ''' order, both stay unposted for a later run, and Generate reports the failure.
    ''' </summary>
    <Fact>
    Public Sub GenerateRollsBackEachFailingOrderAndGoesOn()
        Assert.True(GGDtaSale.Init(), New GBGlobal().GB.Error.message.Message)
        Dim pc As New GDta.GPartnerContract
        Assert.True(pc.Find(New GBString("01"), New GBString("T8"), New GBString("01"), New GBString("T8")))
        Dim errors As New List(Of String)
        Dim progress As Integer = 0
        Dim generator As New GSaleGenerator(New GBString("01"), True)
        AddHandler generator.ErrorEvent, Sub(e) errors.Add(e.message.Message & " " & e.Info)
        AddHandler generator.ProgressEvent, Sub(total, current) progress = total

        Assert.False(generator.Generate(New GBDate(Date.Today), pc))

        Assert.Equal(2, progress)
        Assert.Equal(2, errors.Count)
        Assert.True(IsDBNull(Value(Dta, "SELECT AccountingDate FROM [Order] WHERE Id='T8O1'")))
        Assert.True(IsDBNull(Value(Dta, "SELECT AccountingDate FROM [Order] WHERE Id='T8O2'")))
        Assert.Equal(0, CInt(Value(Dta, "SELECT COUNT(*) FROM OrderItem WHERE Order_Id LIKE 'T8%' AND IntegrationStatus<>0")))
    End Sub

End Class
