Partial Public Class GACDTATests

    ''' <summary>
    ''' The day pass imported at 32.25, then from the catalogue's next version at 34.75: GData's price
    ''' of the ticket (in the company's price group, where the import writes it) is 34.75. A support
    ''' of the company's own, made between the two as GuiData's supports window makes it (no external
    ''' reference), is still there after the catalogue's key-card support is imported again.
    ''' </summary>
    <Fact>
    Public Sub StoresTheChangedPriceOfTheNextVersion()
        Dim stored As TorvozoDTAServices.StoredCatalog = SmallCatalog()
        stored.Catalog.TicketMedias = New TicketMedia() {New TicketMedia With {.Id = "KC", .Name = Text("Key card"), .TicketMediaType = TicketMediaTypeEnum.Keycard, .Erasable = True}}
        Try
            For version As Integer = 1 To 2
                stored.Version = version
                stored.Catalog.PriceLists(0).PriceListItem(0).UnitPrice.Amount = If(version = 1, 32.25D, 34.75D)
                TorvozoDTAServices.Store.SaveCatalog(stored)
                Import()
                If version = 1 Then
                    Dim own As New GData.GSupport
                    own.CompanyCode.Value = Company
                    own.Code.Value = "ZZSP"
                    own.Label.Value = "Own support"
                    Assert.True(own.AddNew(True))
                End If
            Next
            Dim rs As GMDBResultSet = Nothing
            Assert.True(Data.ExecuteQueryWithResult("SELECT Price FROM Price WHERE CompanyCode=? AND Ticket_Code IN (SELECT Ticket_Code FROM ParamTicket WHERE ExternalRef=?)", rs, 0, Company, GGBasic.FormatId(CatalogId, "P1")))
            Assert.Equal(1, rs.RowCount)
            Assert.Equal(34.75, CDbl(rs.rdoColumns("Price").Value))
            Assert.True(Data.ExecuteQueryWithResult("SELECT Label FROM Support WHERE CompanyCode=? AND Code=?", rs, 0, Company, "ZZSP"))
            Assert.Equal(1, rs.RowCount)
        Finally
            Exec("DELETE FROM Support WHERE CompanyCode=? AND Code=?", Company, "ZZSP")
        End Try
    End Sub
End Class
