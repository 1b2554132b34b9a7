''' <summary>
''' The contract of a partner (table PartnerContract): which sale profile (GContract) it books
''' from, how its catalogue is published and the state of the last publication.
''' </summary>
Public Class GPartnerContract

    Friend Const Columns As String = "Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ClientId, UserName, Password, PublishType, DepotAllowed, LastPublishState, LastPublishDate"

    Public Partner_CompanyCode As New GBString
    Public Partner_Code As New GBString
    Public Contract_CompanyCode As New GBString
    Public Contract_Code As New GBString
    ' The web service login of the contract.
    Public ClientID As New GBString
    Public Login As New GBString
    Public Password As New GBString
    Public PublishType As GDeclaration.EPublishType
    Public DepotAllowed As New GBBoolean
    Public LastPublishState As GDeclaration.ELastPublishState
    Public LastPublishDate As New GBDate(Date.MinValue)

    Friend Function Read(ByVal rs As GMDBResultSet) As Boolean
        If rs.EOF Then Return False
        Partner_CompanyCode.SQLToVB(GGDta.Col(rs, "Partner_CompanyCode"))
        Partner_Code.SQLToVB(GGDta.Col(rs, "Partner_Code"))
        Contract_CompanyCode.SQLToVB(GGDta.Col(rs, "Contract_CompanyCode"))
        Contract_Code.SQLToVB(GGDta.Col(rs, "Contract_Code"))
        ClientID.SQLToVB(GGDta.Col(rs, "ClientId"))
        Login.SQLToVB(GGDta.Col(rs, "UserName"))
        Password.SQLToVB(GGDta.Col(rs, "Password"))
        PublishType = CType(CInt(GGDta.Col(rs, "PublishType")), GDeclaration.EPublishType)
        DepotAllowed.SQLToVB(GGDta.Col(rs, "DepotAllowed"))
        LastPublishState = CType(CInt(GGDta.Col(rs, "LastPublishState")), GDeclaration.ELastPublishState)
        LastPublishDate.SQLToVB(GGDta.Col(rs, "LastPublishDate"))
        Return True
    End Function

    Public Function Find(ByVal Partner_CompanyCode As GBString, ByVal Partner_Code As GBString, ByVal Contract_CompanyCode As GBString, ByVal Contract_Code As GBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.MDB, "SELECT " & Columns & " FROM PartnerContract WHERE Partner_CompanyCode=? AND Partner_Code=? AND Contract_CompanyCode=? AND Contract_Code=?", rs, _
                           Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value) Then Return False
        Return Read(rs)
    End Function

    ''' <summary>
    ''' The contract whose web service login is this client id, user and password.
    ''' </summary>
    Public Function Find(ByVal ClientId As GBString, ByVal UserName As GBString, ByVal Password As GBString, ByVal mdb As GMDB) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(mdb, "SELECT " & Columns & " FROM PartnerContract WHERE ClientId=? AND UserName=? AND Password=?", rs, ClientId.Value, UserName.Value, Password.Value) Then Return False
        Return Read(rs)
    End Function

    ''' <summary>
    ''' Writes the publication state (LastPublishState, LastPublishDate).
    ''' </summary>
    Public Function Update(ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(GGDta.MDB, WithTransaction, New Object() { _
            "UPDATE PartnerContract SET PublishType=?, DepotAllowed=?, LastPublishState=?, LastPublishDate=? WHERE Partner_CompanyCode=? AND Partner_Code=? AND Contract_CompanyCode=? AND Contract_Code=?", _
            CInt(PublishType), DepotAllowed.Value, CInt(LastPublishState), GGDta.DateParam(LastPublishDate), _
            Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value})
    End Function

    ''' <summary>
    ''' The catalogue published for this contract, as the web service sends it.
    ''' </summary>
    Public Function GetTicketCatalogue(ByVal mdb As GMDB, ByRef TicketCatalogue As GTicketCatalogue) As Boolean
        Return TicketCatalogue.Read(Me, mdb)
    End Function

    ''' <summary>
    ''' The ticket published for this contract under the product and categories that an order item
    ''' names; False when the catalogue has none.
    ''' </summary>
    Public Function GetPublishedTicket(ByVal ProductID As GBString, ByVal ConsumerCategoryID As GBString, ByVal PriceCategoryID As GBString, ByRef PublishedTicket As GPublishedTicket) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.MDB, "SELECT " & GPublishedTicket.Columns & " FROM PublishedTicket WHERE Partner_CompanyCode=? AND Partner_Code=? AND Contract_CompanyCode=? AND Contract_Code=? " & _
                           "AND ProductID=? AND ConsumerCategoryID=? AND PriceCategoryID=?", rs, Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value, _
                           ProductID.Value, ConsumerCategoryID.Value, PriceCategoryID.Value) Then Return False
        If rs.EOF Then
            Call (New GBGlobal).GB.Error.InitWithString("DTA ticket not published", GBasic.GDeclaration.EErrorLevel.ELError, "GPartnerContract", "GetPublishedTicket", ProductID.Value & " " & ConsumerCategoryID.Value & " " & PriceCategoryID.Value)
            Return False
        End If
        If PublishedTicket Is Nothing Then PublishedTicket = New GPublishedTicket
        PublishedTicket.Read(rs)
        rs.Close()
        Return True
    End Function

    Public Function GetContractor(ByVal mdb As GMDB, ByRef Contractor As GContractor) As Boolean
        Return Contractor.Read(Me, mdb)
    End Function

    ''' <summary>
    ''' Deletes the tickets published for this contract and their properties.
    ''' </summary>
    Public Function DeleteAllPublishedTickets(ByVal WithTransaction As Boolean) As Boolean
        Dim Where As String = " WHERE Partner_CompanyCode=? AND Partner_Code=? AND Contract_CompanyCode=? AND Contract_Code=?"
        Return GGDta.Execute(GGDta.MDB, WithTransaction, _
            New Object() {"DELETE FROM PublishedProperty WHERE PublishedTicket_InternalRef IN (SELECT InternalRef FROM PublishedTicket" & Where & ")", _
                          Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value}, _
            New Object() {"DELETE FROM PublishedTicket" & Where, Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value})
    End Function

End Class
