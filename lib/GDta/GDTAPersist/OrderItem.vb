Namespace GDTAPersist

    ''' <summary>
    ''' An item of an order (table OrderItem); its sub items are rows whose Parent_Id is its Id.
    ''' </summary>
    Public MustInherit Class AbstractOrderItem

        Public Id As String = ""
        Public ProductId As String = ""
        Public ContactId As Integer
        Public ConsumerCategoryId As String = ""
        Public PriceCategoryId As String = ""
        Public Quantity As Integer
        Public TicketPrice As Decimal
        Public CurrencyCode As String = ""
        Public OrderType As GDeclaration.EOrderType
        Public OperationType As GDeclaration.EOperationType
        Public Attributes As New List(Of AbstractAttribute)
        Public OrderItems As New List(Of AbstractOrderItem)

        ''' <summary>Stores the row of the item; ticket order items add their own columns.</summary>
        Friend Overridable Function AddNew(ByVal OrderId As String, ByVal ParentId As String, ByVal mdb As GMDB) As Boolean
            Dim ok As Boolean = mdb.ExecuteQuery("INSERT INTO OrderItem (Id, Order_Id, Parent_Id, IsTicket, ProductId, ContactId, ConsumerCategoryId, PriceCategoryId, Quantity, " & _
                "TicketPrice, CurrencyCode, OrderType, OperationType, ValidFrom, IsDepotTicket) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", _
                Id, OrderId, ParentId, TypeOf Me Is TicketOrderItem, ProductId, ContactId, ConsumerCategoryId, PriceCategoryId, Quantity, _
                TicketPrice, CurrencyCode, CInt(OrderType), CInt(OperationType), ValidFromParam(), TypeOf Me Is TicketOrderItem AndAlso CType(Me, TicketOrderItem).IsDepotTicket)
            If ok Then ok = AbstractAttribute.AddAll(Id, Attributes, mdb)
            For Each item As AbstractOrderItem In OrderItems
                If ok Then ok = item.AddNew(OrderId, Id, mdb)
            Next
            Return ok
        End Function

        Protected Overridable Function ValidFromParam() As Object
            Return Nothing
        End Function

        Protected Overridable Sub Read(ByVal rs As GMDBResultSet)
        End Sub

        ''' <summary>The items of an order under ParentId ("" for its main items).</summary>
        Friend Shared Function ReadAll(ByVal OrderId As String, ByVal ParentId As String, ByVal mdb As GMDB) As List(Of AbstractOrderItem)
            Dim list As New List(Of AbstractOrderItem)
            Dim rs As GMDBResultSet = Nothing
            If Not GGDta.Query(mdb, "SELECT Id, IsTicket, ProductId, ContactId, ConsumerCategoryId, PriceCategoryId, Quantity, TicketPrice, CurrencyCode, OrderType, OperationType, " & _
                               "ValidFrom, IsDepotTicket FROM OrderItem WHERE Order_Id=? AND Parent_Id=? ORDER BY Id", rs, OrderId, ParentId) Then Return list
            Do While Not rs.EOF
                Dim oi As AbstractOrderItem
                If GBBoolean.ConvertFromSQL(GGDta.Col(rs, "IsTicket")) Then oi = New TicketOrderItem Else oi = New OrderItem
                oi.Id = GBString.ConvertFromSQL(GGDta.Col(rs, "Id"))
                oi.ProductId = GBString.ConvertFromSQL(GGDta.Col(rs, "ProductId"))
                oi.ContactId = CInt(GGDta.Col(rs, "ContactId"))
                oi.ConsumerCategoryId = GBString.ConvertFromSQL(GGDta.Col(rs, "ConsumerCategoryId"))
                oi.PriceCategoryId = GBString.ConvertFromSQL(GGDta.Col(rs, "PriceCategoryId"))
                oi.Quantity = CInt(GGDta.Col(rs, "Quantity"))
                oi.TicketPrice = CDec(GGDta.Col(rs, "TicketPrice"))
                oi.CurrencyCode = GBString.ConvertFromSQL(GGDta.Col(rs, "CurrencyCode"))
                oi.OrderType = CType(CInt(GGDta.Col(rs, "OrderType")), GDeclaration.EOrderType)
                oi.OperationType = CType(CInt(GGDta.Col(rs, "OperationType")), GDeclaration.EOperationType)
                oi.Read(rs)
                list.Add(oi)
                rs.MoveNext()
            Loop
            For Each oi As AbstractOrderItem In list
                oi.Attributes = AbstractAttribute.ReadAll(oi.Id, mdb)
                If TypeOf oi Is TicketOrderItem Then CType(oi, TicketOrderItem).ReadTicketItems(mdb)
                oi.OrderItems = ReadAll(OrderId, oi.Id, mdb)
            Next
            Return list
        End Function

    End Class

    Public Class OrderItem
        Inherits AbstractOrderItem
    End Class

    ''' <summary>
    ''' An item of tickets: when they are valid, whether they are loaded on a depot data carrier,
    ''' and one ticket item per ticket (table TicketItem).
    ''' </summary>
    Public Class TicketOrderItem
        Inherits AbstractOrderItem

        Public ValidFrom As Date
        Public ValidFromSpecified As Boolean
        Public IsDepotTicket As Boolean
        Public TicketItems As New List(Of TicketItem)

        Friend Overrides Function AddNew(ByVal OrderId As String, ByVal ParentId As String, ByVal mdb As GMDB) As Boolean
            Dim ok As Boolean = MyBase.AddNew(OrderId, ParentId, mdb)
            For Each ti As TicketItem In TicketItems
                If ok Then ok = mdb.ExecuteQuery("INSERT INTO TicketItem (Id, OrderItem_Id, PermissionSerialNumber, ContactId) VALUES (?, ?, ?, ?)", _
                                                 ti.Id, Id, ti.PermissionSerialNumber, ti.ContactId)
                If ok Then ok = AbstractAttribute.AddAll(ti.Id, ti.Attributes, mdb)
            Next
            Return ok
        End Function

        Protected Overrides Function ValidFromParam() As Object
            If ValidFromSpecified Then Return ValidFrom
            Return Nothing
        End Function

        Protected Overrides Sub Read(ByVal rs As GMDBResultSet)
            Dim vf As Object = GGDta.Col(rs, "ValidFrom")
            ValidFromSpecified = Not (vf Is Nothing OrElse IsDBNull(vf))
            If ValidFromSpecified Then ValidFrom = CDate(vf)
            IsDepotTicket = GBBoolean.ConvertFromSQL(GGDta.Col(rs, "IsDepotTicket"))
        End Sub

        Friend Sub ReadTicketItems(ByVal mdb As GMDB)
            Dim ti As TicketItem
            Dim rs As GMDBResultSet = Nothing
            TicketItems.Clear()
            If Not GGDta.Query(mdb, "SELECT Id, PermissionSerialNumber, ContactId FROM TicketItem WHERE OrderItem_Id=? ORDER BY Id", rs, Id) Then Return
            Do While Not rs.EOF
                ti = New TicketItem
                ti.Id = GBString.ConvertFromSQL(GGDta.Col(rs, "Id"))
                ti.PermissionSerialNumber = GBString.ConvertFromSQL(GGDta.Col(rs, "PermissionSerialNumber"))
                ti.ContactId = CInt(GGDta.Col(rs, "ContactId"))
                TicketItems.Add(ti)
                rs.MoveNext()
            Loop
            For Each ti In TicketItems
                ti.Attributes = AbstractAttribute.ReadAll(ti.Id, mdb)
            Next
        End Sub

    End Class

    ''' <summary>A ticket of a ticket order item.</summary>
    Public Class TicketItem
        Public Id As String = ""
        Public PermissionSerialNumber As String = ""
        Public ContactId As Integer
        Public Attributes As New List(Of AbstractAttribute)
    End Class

    ''' <summary>
    ''' An attribute of an order, order item or ticket item (table OrderAttribute, by the Id of its
    ''' owner).
    ''' </summary>
    Public MustInherit Class AbstractAttribute

        Public Key As String = ""

        Protected MustOverride ReadOnly Property Text() As String

        Friend Shared Function AddAll(ByVal OwnerId As String, ByVal Attributes As List(Of AbstractAttribute), ByVal mdb As GMDB) As Boolean
            For Each a As AbstractAttribute In Attributes
                If Not mdb.ExecuteQuery("INSERT INTO OrderAttribute (Owner_Id, AKey, AValue) VALUES (?, ?, ?)", OwnerId, a.Key, a.Text) Then Return False
            Next
            Return True
        End Function

        Friend Shared Function ReadAll(ByVal OwnerId As String, ByVal mdb As GMDB) As List(Of AbstractAttribute)
            Dim list As New List(Of AbstractAttribute)
            Dim rs As GMDBResultSet = Nothing
            If Not GGDta.Query(mdb, "SELECT AKey, AValue FROM OrderAttribute WHERE Owner_Id=? ORDER BY AKey", rs, OwnerId) Then Return list
            Do While Not rs.EOF
                list.Add(New StringAttribute(GBString.ConvertFromSQL(GGDta.Col(rs, "AKey")), GBString.ConvertFromSQL(GGDta.Col(rs, "AValue"))))
                rs.MoveNext()
            Loop
            Return list
        End Function

    End Class

    Public Class StringAttribute
        Inherits AbstractAttribute

        Public Value As String

        Public Sub New(ByVal Key As String, ByVal Value As String)
            Me.Key = Key
            Me.Value = Value
        End Sub

        Protected Overrides ReadOnly Property Text() As String
            Get
                Return Value
            End Get
        End Property
    End Class

End Namespace
