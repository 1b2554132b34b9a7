''' <summary>
''' A partner of a company (table Partner): an organizer or retailer that books through the
''' web service or whose sales are posted in a cash desk.
''' </summary>
Public Class GPartner

    Friend Const Columns As String = "CompanyCode, Code, Label, Type, CashDeskCode, CashDeskCompanyCode, Anonymous_CompanyCode, Anonymous_ContactID, UserCode"

    Public CompanyCode As New GBString
    Public Code As New GBString
    Public Label As New GBString
    Public Type As GDeclaration.EPartnerType
    Public CashDeskCode As New GBString
    Public CashDeskCompanyCode As New GBString
    ' The contact that the web service books for when an order names none.
    Public Anonymous_CompanyCode As New GBString
    Public Anonymous_ContactID As New GBString
    ' The cash desk user that the partner's sales are posted under (008 GdtaSale).
    Public UserCode As New GBString

    Friend Sub Read(ByVal rs As GMDBResultSet)
        CompanyCode.SQLToVB(GGDta.Col(rs, "CompanyCode"))
        Code.SQLToVB(GGDta.Col(rs, "Code"))
        Label.SQLToVB(GGDta.Col(rs, "Label"))
        Type = CType(CInt(GGDta.Col(rs, "Type")), GDeclaration.EPartnerType)
        CashDeskCode.SQLToVB(GGDta.Col(rs, "CashDeskCode"))
        CashDeskCompanyCode.SQLToVB(GGDta.Col(rs, "CashDeskCompanyCode"))
        Anonymous_CompanyCode.SQLToVB(GGDta.Col(rs, "Anonymous_CompanyCode"))
        Anonymous_ContactID.SQLToVB(GGDta.Col(rs, "Anonymous_ContactID"))
        UserCode.SQLToVB(GGDta.Col(rs, "UserCode"))
    End Sub

    ''' <summary>
    ''' Reads the partner Code of CompanyCode; False (GB.Error set) when there is none.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBString, ByVal Code As GBString, Optional ByVal mdb As GMDB = Nothing) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.Connection(mdb), "SELECT " & Columns & " FROM Partner WHERE CompanyCode=? AND Code=?", rs, CompanyCode.Value, Code.Value) Then Return False
        If rs.EOF Then
            Call (New GBGlobal).GB.Error.InitWithString("DTA partner not found", GBasic.GDeclaration.EErrorLevel.ELError, "GPartner", "Find", CompanyCode.Value & " " & Code.Value)
            Return False
        End If
        Read(rs)
        Return True
    End Function

    Public Function UpdateAnonymousContact(ByVal mdb As GMDB, ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(mdb, WithTransaction, New Object() { _
            "UPDATE Partner SET Anonymous_CompanyCode=?, Anonymous_ContactID=? WHERE CompanyCode=? AND Code=?", _
            Anonymous_CompanyCode.Value, Anonymous_ContactID.Value, CompanyCode.Value, Code.Value})
    End Function

    ''' <summary>
    ''' The contracts of the partner (empty when the query fails).
    ''' </summary>
    Public Function GetContracts() As List(Of GPartnerContract)
        Dim rs As GMDBResultSet = Nothing
        GetContracts = New List(Of GPartnerContract)
        If Not GGDta.Query(GGDta.MDB, "SELECT " & GPartnerContract.Columns & " FROM PartnerContract WHERE Partner_CompanyCode=? AND Partner_Code=? ORDER BY Contract_CompanyCode, Contract_Code", rs, CompanyCode.Value, Code.Value) Then Exit Function
        While Not rs.EOF
            Dim pc As New GPartnerContract
            pc.Read(rs)
            GetContracts.Add(pc)
            rs.MoveNext()
        End While
        rs.Close()
    End Function

    ''' <summary>
    ''' The order item OrderItemId booked by the partner and its order; OrderItem is Nothing when the
    ''' partner has no such item.
    ''' </summary>
    Public Function GetOrderItemData(ByVal OrderItemId As GBString, ByRef Order As GOrder, ByRef OrderItem As GOrderItem) As Boolean
        Dim rs As GMDBResultSet = Nothing
        OrderItem = Nothing
        If Not GGDta.Query(GGDta.MDB, "SELECT " & GOrder.Columns & " FROM [Order] WHERE Partner_CompanyCode=? AND Partner_Code=? AND Id IN (SELECT Order_Id FROM OrderItem WHERE Id=?)", rs, _
                           CompanyCode.Value, Code.Value, OrderItemId.Value) Then Return False
        If rs.EOF Then Return True
        If Order Is Nothing Then Order = New GOrder
        Order.Read(rs)
        rs.Close()
        If Not GGDta.Query(GGDta.MDB, "SELECT " & GOrderItem.Columns & " FROM OrderItem WHERE Id=?", rs, OrderItemId.Value) Then Return False
        If Not rs.EOF Then
            OrderItem = New GOrderItem
            OrderItem.Read(rs)
            OrderItem.Order_InternalRef.Value = Order.InternalRef.Value
        End If
        rs.Close()
        Return True
    End Function

End Class
