Partial Public Class GACDTATests

    ''' <summary>
    ''' The day pass imported at 32.25, then from the catalogue's next version at 34.75: GData's price
    ''' of the ticket (in the company's price group, where the import writes it) is 34.75.
    ''' </summary>
    <Fact>
    Public Sub StoresTheChangedPriceOfTheNextVersion()
        Dim stored As TorvozoDTAServices.StoredCatalog = SmallCatalog()
        For version As Integer = 1 To 2
            stored.Version = version
            stored.Catalog.PriceLists(0).PriceListItem(0).UnitPrice.Amount = If(version = 1, 32.25D, 34.75D)
            TorvozoDTAServices.Store.SaveCatalog(stored)
            Import()
        Next
        Dim rs As GMDBResultSet = Nothing
        Assert.True(Data.ExecuteQueryWithResult("SELECT Price FROM Price WHERE CompanyCode=? AND Ticket_Code IN (SELECT Ticket_Code FROM ParamTicket WHERE ExternalRef=?)", rs, 0, Company, GGBasic.FormatId(CatalogId, "P1")))
        Assert.Equal(1, rs.RowCount)
        Assert.Equal(34.75, CDbl(rs.rdoColumns("Price").Value))
    End Sub
End Class
