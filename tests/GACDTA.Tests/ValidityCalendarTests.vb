Partial Public Class GACDTATests

    ''' <summary>
    ''' The day pass sold within a time range of the catalogue (its issue validity period): the
    ''' import makes the validity calendar of the ticket, and each of the calendar's periods has its
    ''' period type in the calendar.
    ''' </summary>
    <Fact>
    Public Sub ImportsTheValidityCalendarWithThePeriodTypeOfItsPeriods()
        Dim stored As TorvozoDTAServices.StoredCatalog = SmallCatalog()
        stored.Catalog.TimePeriods = New TimePeriod() {New TimeRange With {.Id = "TP1", .Start = Today, .End = Today.AddDays(30)}}
        CType(stored.Catalog.Products(0), TicketProduct).IssueValidityPeriodId = "TP1"
        TorvozoDTAServices.Store.SaveCatalog(stored)
        Import()
        Dim ticket As GData.GTicket = GData.GTicket.FindByExternalRef(New GBString(GGBasic.FormatId(CatalogId, "P1"))).Item(1)
        Assert.NotEqual("", ticket.Calendar_Code.Value)
        Dim rs As GMDBResultSet = Nothing
        Assert.True(Data.ExecuteQueryWithResult("SELECT P.PeriodType_Code, T.Code FROM Period P LEFT JOIN PeriodType T ON T.CompanyCode=P.CompanyCode AND T.Calendar_Type=P.Calendar_Type AND T.Calendar_Code=P.Calendar_Code AND T.Code=P.PeriodType_Code WHERE P.CompanyCode=? AND P.Calendar_Code=?", rs, 0, Company, ticket.Calendar_Code.Value))
        Assert.Equal(1, rs.RowCount)
        Assert.Equal(rs.rdoColumns("PeriodType_Code").Value, rs.rdoColumns("Code").Value)
    End Sub
End Class
