Namespace GDTAPersist

    ''' <summary>
    ''' How much of an order is read: None the order alone, Partial/WithChild its items with their
    ''' sub items, ticket items and attributes (the other depths read as much).
    ''' </summary>
    Public Enum PersistenceDepthEnum
        None = 0
        WithoutChild = None
        [Partial] = 1
        WithChild = [Partial]
        BookingDepth = [Partial]
        DB_ReadOnlyDepth = [Partial]
        AggregatesDepth = [Partial]
    End Enum

    ''' <summary>
    ''' An order booked by a partner through the web service (table [Order]), with its items
    ''' (table OrderItem), their ticket items (table TicketItem) and attributes (table
    ''' OrderAttribute). A cancelation is an order of its own whose CanceledId is the order it
    ''' cancels.
    ''' </summary>
    Public Class Order

        Public Id As String = ""
        Public PaymentTransactionCode As String = ""
        Public VoucherNumber As String = ""
        Public ConfirmationNumber As String = ""
        Public DeliveryMode As GDeclaration.EDeliveryMode
        Public [Date] As Date
        Public ContactId As String = ""  ' the contact id (cash desk code and number)
        Public CanceledId As String = ""
        Public TicketSellerId As String = ""
        Public TicketSellerName As String = ""
        ' When the order was stored (as read).
        Public InsertDate As New GBDate(Date.MinValue)
        Public Attributes As New List(Of AbstractAttribute)
        Public OrderItems As New List(Of AbstractOrderItem)

        ''' <summary>
        ''' A copy of the order and of its item lists (the items themselves are shared).
        ''' </summary>
        Public Function Clone() As Order
            Dim o As Order = CType(Me.MemberwiseClone(), Order)
            o.Attributes = New List(Of AbstractAttribute)(Attributes)
            o.OrderItems = New List(Of AbstractOrderItem)(OrderItems)
            Return o
        End Function

        ''' <summary>
        ''' Stores the order of partner under contract pc with its items, ticket items and
        ''' attributes; False (GB.Error set) when a row can't be written.
        ''' </summary>
        Public Shared Function AddNew(ByVal partner As GPartner, ByVal pc As GPartnerContract, ByVal order As Order, ByVal mdb As GMDB, ByVal WithTransaction As Boolean) As Boolean
            Dim ok As Boolean = True
            If WithTransaction Then ok = mdb.BeginTransaction()
            ' A booking stored with errors is booked again: its earlier rows give way to the new ones.
            If ok And order.CanceledId = "" Then ok = GGDta.Execute(mdb, False, _
                New Object() {"DELETE FROM OrderAttribute WHERE Owner_Id=? OR Owner_Id IN (SELECT Id FROM OrderItem WHERE Order_Id=?) OR Owner_Id IN (SELECT Id FROM TicketItem WHERE Order_Id=?)", order.Id, order.Id, order.Id}, _
                New Object() {"DELETE FROM TicketItem WHERE Order_Id=?", order.Id}, _
                New Object() {"DELETE FROM OrderItem WHERE Order_Id=?", order.Id}, _
                New Object() {"DELETE FROM [Order] WHERE Id=? AND CanceledId=''", order.Id})
            If ok Then ok = mdb.ExecuteQuery("INSERT INTO [Order] (Id, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, PaymentTransactionCode, VoucherNumber, " & _
                "ConfirmationNumber, DeliveryMode, OrderDate, ContactId, CanceledId, TicketSellerId, TicketSellerName) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", _
                order.Id, partner.CompanyCode.Value, partner.Code.Value, pc.Contract_CompanyCode.Value, pc.Contract_Code.Value, order.PaymentTransactionCode, order.VoucherNumber, _
                order.ConfirmationNumber, CInt(order.DeliveryMode), order.Date, order.ContactId, order.CanceledId, order.TicketSellerId, order.TicketSellerName)
            If ok Then ok = AbstractAttribute.AddAll(order.Id, order.Attributes, mdb)
            For Each item As AbstractOrderItem In order.OrderItems
                If ok Then ok = item.AddNew(order.Id, "", mdb)
            Next
            If WithTransaction Then ok = mdb.EndTransaction(ok) And ok
            Return ok
        End Function

        ''' <summary>
        ''' The order OrderId booked under contract pc; Nothing when there is none.
        ''' </summary>
        Public Shared Function Retrieve(ByVal pc As GPartnerContract, ByVal OrderId As String, ByVal depth As PersistenceDepthEnum, ByVal mdb As GMDB) As Order
            Return Read(mdb, "Contract_CompanyCode=? AND Contract_Code=? AND Id=?", depth, pc.Contract_CompanyCode.Value, pc.Contract_Code.Value, OrderId)
        End Function

        ''' <summary>
        ''' The booking (not a cancelation) of partner that holds the order item.
        ''' </summary>
        Public Shared Function Retrieve(ByVal partner As GPartner, ByVal orderItem As AbstractOrderItem, ByVal depth As PersistenceDepthEnum, ByVal mdb As GMDB) As Order
            Return Read(mdb, "Partner_CompanyCode=? AND Partner_Code=? AND CanceledId='' AND Id IN (SELECT Order_Id FROM OrderItem WHERE Id=?)", depth, _
                        partner.CompanyCode.Value, partner.Code.Value, orderItem.Id)
        End Function

        ''' <summary>
        ''' True when an item, a sub item or a ticket of the order was not booked successfully.
        ''' </summary>
        Public Function HasErrors() As Boolean
            Return HasErrors(OrderItems)
        End Function

        Private Shared Function HasErrors(ByVal items As List(Of AbstractOrderItem)) As Boolean
            For Each oi As AbstractOrderItem In items
                If Not oi.SuccessfulFlag OrElse HasErrors(oi.OrderItems) Then Return True
                If TypeOf oi Is TicketOrderItem AndAlso CType(oi, TicketOrderItem).TicketItems.Exists(Function(ti) Not ti.SuccessfulFlag) Then Return True
            Next
            Return False
        End Function

        Private Shared Function Read(ByVal mdb As GMDB, ByVal Where As String, ByVal depth As PersistenceDepthEnum, ByVal ParamArray Values() As Object) As Order
            Dim rs As GMDBResultSet = Nothing
            If Not GGDta.Query(mdb, "SELECT Id, PaymentTransactionCode, VoucherNumber, ConfirmationNumber, DeliveryMode, OrderDate, ContactId, CanceledId, TicketSellerId, TicketSellerName, InsertDate " & _
                               "FROM [Order] WHERE " & Where, rs, Values) OrElse rs.EOF Then Return Nothing
            Dim o As New Order
            o.Id = GBString.ConvertFromSQL(GGDta.Col(rs, "Id"))
            o.PaymentTransactionCode = GBString.ConvertFromSQL(GGDta.Col(rs, "PaymentTransactionCode"))
            o.VoucherNumber = GBString.ConvertFromSQL(GGDta.Col(rs, "VoucherNumber"))
            o.ConfirmationNumber = GBString.ConvertFromSQL(GGDta.Col(rs, "ConfirmationNumber"))
            o.DeliveryMode = CType(CInt(GGDta.Col(rs, "DeliveryMode")), GDeclaration.EDeliveryMode)
            o.Date = CDate(GGDta.Col(rs, "OrderDate"))
            o.ContactId = GBString.ConvertFromSQL(GGDta.Col(rs, "ContactId"))
            o.CanceledId = GBString.ConvertFromSQL(GGDta.Col(rs, "CanceledId"))
            o.TicketSellerId = GBString.ConvertFromSQL(GGDta.Col(rs, "TicketSellerId"))
            o.TicketSellerName = GBString.ConvertFromSQL(GGDta.Col(rs, "TicketSellerName"))
            o.InsertDate.SQLToVB(GGDta.Col(rs, "InsertDate"))
            ' Every depth reads the items: the web service confirms and cancels from them.
            o.Attributes = AbstractAttribute.ReadAll(o.Id, mdb)
            o.OrderItems = AbstractOrderItem.ReadAll(o.Id, "", mdb)
            Return o
        End Function

    End Class

End Namespace
