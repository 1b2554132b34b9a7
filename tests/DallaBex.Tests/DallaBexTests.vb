''' <summary>
''' DallaBex on the database DallaBex (db/DallaBex.sql), reached by the DSN that
''' g7/LocalIni/DallaBex.ini names, after GData (db/GData.sql). Each test writes inside a
''' transaction that it rolls back, so the database keeps what Init leaves.
''' </summary>
Public Class DallaBexTests
    Implements IDisposable

    Private ReadOnly GGC As GDallaBex = (New GGCGlobal).GGC
    Private ReadOnly Company01 As New GBString("1")

    Public Sub New()
        Assert.True(GGC.Init(False, ""), "GDallaBex.Init: run db/setup, G7PATH=g7")
        Assert.True(GGC.BeginTransaction())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        GGC.EndTransaction(False)
    End Sub

    Private Function NewClient(ByVal Code As String, ByVal PostCode As String) As GClient
        Dim Client As New GClient
        Client.CompanyCode.Value = "1"
        Client.Code.Value = Code
        Client.Name.Value = "Martin"
        Client.PostCode.Value = PostCode
        Assert.True(Client.AddNew(False), GGC.Error.ToString())
        Return Client
    End Function

    <Fact>
    Public Sub InitConnectsAndSeedsTheCriteria()
        Assert.True(GGC.IsConnected)
        Dim rs As GMDBResultSet = Nothing
        Dim Nbr As Integer
        Assert.True(GGC.ExecuteQueryWithResult("SELECT Code FROM CriteriaType WHERE Code=3", rs, Nbr))
        Assert.Equal(13, Nbr)
        rs.Close()
    End Sub

    <Fact>
    Public Sub ClientRoundTripAndItsCashDeskView()
        Dim Client As GClient = NewClient("ZZ0000001", "74400")
        Client.Town.Value = "Chamonix"
        Assert.True(Client.Update(False), GGC.Error.ToString())
        Dim Found As New GClient
        Assert.True(GGC.FindClient(Company01, New GBString("ZZ0000001"), Found), GGC.Error.ToString())
        Assert.Equal("Chamonix", Found.Town.Value.Trim())

        ' The clients view of this company and cash desk joins the client types (a system list of
        ' GData that db/GData.sql ships, copied into tmpInfoLabel); the pad rebuilds it and pages
        ' through it.
        Assert.True(GGC.CopyInfoLabel(Company01), GGC.Error.ToString())
        Dim Filters As New Dictionary(Of String, GBString)
        Filters.Add("Name", New GBString("Mart*"))
        Dim Table As DataTable = Nothing
        Dim Filtered As Integer
        Assert.True(GGC.UpdateClientsPadTable(Company01, Filters, New Dictionary(Of String, GBString), New Dictionary(Of String, GBTimePeriod), _
            New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), 1, Table, Filtered, Nothing, False), GGC.Error.ToString())
        Assert.Equal(1, Filtered)
        Assert.Equal("ZZ0000001", CStr(Table.Rows(0)("Code")).Trim())
    End Sub

    <Fact>
    Public Sub FamilyRoundTripAndItsCashDeskView()
        Dim Families As New GMFamily
        Dim Family As New GFamily
        Family.CompanyCode.Value = "1"
        Family.Code.Value = "ZZF1"
        Family.Label.Value = "Martin family"
        Assert.True(Families.AddNewFamily(Family, False), GGC.Error.ToString())
        Family.Label.Value = "Martins"
        Assert.True(Families.UpdateFamily(Family, False), GGC.Error.ToString())
        Dim Found As New GFamily
        Assert.True(GGC.FindFamily(Company01, New GBString("ZZF1"), Found), GGC.Error.ToString())
        Assert.Equal("Martins", Found.Label.Value.Trim())

        ' The pad rebuilds the families view of this company and cash desk and pages through it.
        Dim Filters As New Dictionary(Of String, GBString)
        Filters.Add("Name", New GBString("Mart*"))
        Dim Table As DataTable = Nothing
        Dim Filtered As Integer
        Assert.True(GGC.UpdateFamiliesPadTable(Company01, Filters, New Dictionary(Of String, GBString), _
            New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), 1, Table, Filtered), GGC.Error.ToString())
        Assert.Equal(1, Filtered)
        Assert.Equal("ZZF1", CStr(Table.Rows(0)("Code")).Trim())
    End Sub

    <Fact>
    Public Sub OrderRoundTripThenProduced()
        NewClient("ZZ0000002", "74400")
        Dim Order As New GOrder
        Order.CompanyCode.Value = "1"
        Order.Code.Value = "ZZ0000001"
        Order.Client_Code.Value = "ZZ0000002"
        Order.ExternalRef.Value = "WEB-42"
        Order.OrderDate.Value = Today
        Assert.True(Order.AddNew(False), GGC.Error.ToString())
        Order.Comment.Value = "Two passes"
        Assert.True(Order.Update(False), GGC.Error.ToString())
        Dim Found As New GOrder
        Assert.True(Found.Find(DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent, Company01, New GBString("ZZ0000001")), GGC.Error.ToString())
        Assert.Equal("Two passes", Found.Comment.Value.Trim())

        ' Not produced while it is a current order; produced once moved to the edited orders.
        Assert.Null(GGC.GetProducedOrdersFromRef(Company01, New GBString("WEB-42")))
        Assert.True(Found.Transfer(DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit, False), GGC.Error.ToString())
        Assert.Equal(1, GGC.GetProducedOrdersFromRef(Company01, New GBString("WEB-42")).Count)
    End Sub

    <Fact>
    Public Sub PostCodeLimitSelectsMatchingClients()
        NewClient("ZZ0000003", "74400")
        NewClient("ZZ0000004", "73000")
        Dim Limit As New GLimit
        Limit.CompanyCode.Value = "1"
        Limit.Code.Value = "ZZL"
        Limit.Label.Value = "Haute-Savoie"
        Limit.CriteriaTypeCode = DallaBex.GDeclaration.ERefCriteriaType.ERCTClient
        Assert.True(Limit.AddNew(False), GGC.Error.ToString())
        Dim Criteria As New GLimitCriteria
        Criteria.CompanyCode.Value = "1"
        Criteria.Limit_Code.Value = "ZZL"
        Criteria.Criteria = DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPostalCode
        Criteria.Comparison = DallaBex.GDeclaration.EComparison.ECEgal
        Criteria.Val.Value = "74*"
        Assert.True(GGC.AddNewLimitCriteria(Criteria, False), GGC.Error.ToString())

        Dim Found As New GLimit
        Assert.True(Found.Find(Company01, New GBString("ZZL"), DallaBex.GDeclaration.ERefCriteriaType.ERCTClient), GGC.Error.ToString())
        Assert.True(Found.GetAllCriteria())
        Dim rs As GMDBResultSet = Nothing
        Dim Nbr As Integer
        Assert.True(GGC.ExecuteQueryWithResult("SELECT Code FROM Client WHERE Code LIKE 'ZZ%'" & Found.MakeQueryLimit(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPostalCode, "PostCode"), rs, Nbr), GGC.Error.ToString())
        Assert.Equal(1, Nbr)
        Assert.Equal("ZZ0000003", CStr(rs.rdoColumns("Code").Value).Trim())
        rs.Close()
    End Sub

    <Fact>
    Public Sub RenumberedClientsTakeTheDeskPrefixAndItsCounter()
        ' A desk that has no client of its own prefix yet: the highest code is NULL, numbering
        ' starts at 1, and the counter is the last code given, so a later pass goes on from it.
        Dim SavedDesk As String = GGC.CashDeskCode.Value, SavedCompany As GBString = GGC.CompanyCode
        Dim SavedCounter As Integer = GGC.LastClientCode
        GGC.CashDeskCode.Value = "ZY"
        GGC.CompanyCode = Company01
        Try
            NewClient("41", "74400")
            NewClient("42", "74400")
            Assert.True(GGC.RenumClient(New Collection), GGC.Error.ToString())
            Assert.True(GGC.FindClient(Company01, New GBString("ZY0000002"), New GClient), GGC.Error.ToString())
            Assert.Equal(2, GGC.LastClientCode)
            NewClient("43", "74400")
            Assert.True(GGC.RenumClient(New Collection), GGC.Error.ToString())
            Assert.True(GGC.FindClient(Company01, New GBString("ZY0000003"), New GClient), GGC.Error.ToString())
            Assert.Equal(3, GGC.LastClientCode)
        Finally
            GGC.CashDeskCode.Value = SavedDesk
            GGC.CompanyCode = SavedCompany
            GGC.LastClientCode = SavedCounter
        End Try
    End Sub

    <Fact>
    Public Sub AnEditedCardKeepsTheDateItWasCreated()
        NewClient("ZZ0000005", "74400")
        Dim Card As New GBadgeHisto
        Card.CompanyCode.Value = "1"
        Card.Client_Code.Value = "ZZ0000005"
        Card.NumBadge.Value = "ZZB0000005"
        Card.DeliveryDate.Value = Today
        Card.Valid.Value = True
        Assert.True(Card.AddNew(False), GGC.Error.ToString())
        Dim Created As New GBadgeHisto
        Assert.True(GGC.FindBadgeHistoFromSerialNumber(Company01, New GBString("ZZB0000005"), True, Created), GGC.Error.ToString())

        ' Edited a while later.
        Threading.Thread.Sleep(1100)
        Created.Main_NumBadge.Value = "ZZB0000004"
        Assert.True(Created.Update(False), GGC.Error.ToString())

        Dim Found As New GBadgeHisto
        Assert.True(GGC.FindBadgeHistoFromSerialNumber(Company01, New GBString("ZZB0000005"), True, Found), GGC.Error.ToString())
        Assert.Equal("ZZB0000004", Found.Main_NumBadge.Value.Trim())
        Assert.Equal(Card.CreationDate.Value.ToString("yyyy-MM-dd HH:mm:ss"), Found.CreationDate.Value.ToString("yyyy-MM-dd HH:mm:ss"))
    End Sub

End Class
