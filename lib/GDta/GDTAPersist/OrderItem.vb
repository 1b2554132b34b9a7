Namespace GDTAPersist

    ''' <summary>
    ''' An item of an order (table OrderItem); its sub items are rows whose Parent_Id is its Id.
    ''' </summary>
    Public MustInherit Class AbstractOrderItem

        Public Id As String = ""
        Public ProductId As String = ""
        Public ContactId As String = ""  ' the contact id (cash desk code and number)
        Public ConsumerCategoryId As String = ""
        Public PriceCategoryId As String = ""
        Public Quantity As Integer
        Public TicketPrice As Decimal
        Public CurrencyCode As String = ""
        Public OrderType As GDeclaration.EOrderType
        Public OperationType As GDeclaration.EOperationType
        Public Attributes As New List(Of AbstractAttribute)
        Public OrderItems As New List(Of AbstractOrderItem)
        ' The answer of the booking: the reservation number given to the partner and the error.
        Public ReservationNumber As String = ""
        Public ErrorCode As Integer
        Public ErrorMessage As String = ""
        Public CanceledQuantity As Integer
        ' The item this one is a sub item of ("" for a main item), as read.
        Public ParentId As String = ""

        Public ReadOnly Property SuccessfulFlag() As Boolean
            Get
                Return ErrorCode = 0
            End Get
        End Property

        Public ReadOnly Property IsSubItem() As Boolean
            Get
                Return ParentId <> ""
            End Get
        End Property

        Public ReadOnly Property IsCanceled() As Boolean
            Get
                Return CanceledQuantity >= Quantity
            End Get
        End Property

        ''' <summary>
        ''' A copy of the item and of its lists (the elements themselves are shared).
        ''' </summary>
        Public Overridable Function Clone() As AbstractOrderItem
            Dim oi As AbstractOrderItem = CType(Me.MemberwiseClone(), AbstractOrderItem)
            oi.Attributes = New List(Of AbstractAttribute)(Attributes)
            oi.OrderItems = New List(Of AbstractOrderItem)(OrderItems)
            Return oi
        End Function

        ''' <summary>
        ''' The item of a cancelation order that cancels this one (its Quantity, its ticket items):
        ''' operation Cancelation, the given result, without attributes and sub items. Its id is this
        ''' one's followed by two characters, which the sale integration (GdtaSale) drops to find the
        ''' item it cancels; its ticket items keep their ids.
        ''' </summary>
        Public Overridable Function CreateCancelationItem(ByVal ErrorCode As Integer, ByVal ErrorMessage As String) As AbstractOrderItem
            Dim oi As AbstractOrderItem = Clone()
            oi.Id = Id & "-C"
            oi.OperationType = GDeclaration.EOperationType.Cancelation
            oi.ErrorCode = ErrorCode
            oi.ErrorMessage = ErrorMessage
            oi.CanceledQuantity = 0
            oi.Attributes.Clear()
            oi.OrderItems.Clear()
            Return oi
        End Function

        ''' <summary>
        ''' The item Id as booked by partner (in an order that is no cancelation), with its ticket
        ''' items and sub items; Nothing when there is none.
        ''' </summary>
        Public Shared Function Retrieve(ByVal partner As GPartner, ByVal Id As String, ByVal depth As PersistenceDepthEnum, Optional ByVal mdb As GMDB = Nothing) As AbstractOrderItem
            Return Find(partner, "CanceledId=''", "SELECT Order_Id FROM OrderItem WHERE Id=?", Id, Id, GGDta.Connection(mdb))
        End Function

        ''' <summary>
        ''' The ticket order item of partner whose ticket has the permission PermissionSerialNumber, in a
        ''' booking (Sale) or a cancelation order (Cancelation), or either (Other).
        ''' </summary>
        Public Shared Function RetrieveFromPermission(ByVal partner As GPartner, ByVal PermissionSerialNumber As String, ByVal OperationType As GDeclaration.EOperationType, ByVal depth As PersistenceDepthEnum, ByVal mdb As GMDB) As AbstractOrderItem
            Dim rs As GMDBResultSet = Nothing
            Dim Where As String = "CanceledId<>'' OR CanceledId=''"
            If OperationType = GDeclaration.EOperationType.Sale Then Where = "CanceledId=''"
            If OperationType = GDeclaration.EOperationType.Cancelation Then Where = "CanceledId<>''"
            If Not GGDta.Query(mdb, "SELECT t.OrderItem_Id FROM TicketItem t INNER JOIN [Order] o ON o.Id=t.Order_Id WHERE o.Partner_CompanyCode=? AND o.Partner_Code=? AND (" & Where & _
                               ") AND t.PermissionSerialNumber=? ORDER BY o.OrderDate DESC", rs, partner.CompanyCode.Value, partner.Code.Value, PermissionSerialNumber) OrElse rs.EOF Then Return Nothing
            Dim ItemId As String = GBString.ConvertFromSQL(GGDta.Col(rs, "OrderItem_Id"))
            Return Find(partner, Where, "SELECT Order_Id FROM TicketItem WHERE PermissionSerialNumber=?", PermissionSerialNumber, ItemId, mdb)
        End Function

        Private Shared Function Find(ByVal partner As GPartner, ByVal OrderWhere As String, ByVal OrderIdQuery As String, ByVal OrderIdValue As String, ByVal ItemId As String, ByVal mdb As GMDB) As AbstractOrderItem
            Dim rs As GMDBResultSet = Nothing
            If Not GGDta.Query(mdb, "SELECT Id FROM [Order] WHERE Partner_CompanyCode=? AND Partner_Code=? AND (" & OrderWhere & ") AND Id IN (" & OrderIdQuery & ") ORDER BY OrderDate DESC", rs, _
                               partner.CompanyCode.Value, partner.Code.Value, OrderIdValue) OrElse rs.EOF Then Return Nothing
            Return FindIn(ReadAll(GBString.ConvertFromSQL(GGDta.Col(rs, "Id")), "", mdb), ItemId)
        End Function

        Private Shared Function FindIn(ByVal items As List(Of AbstractOrderItem), ByVal ItemId As String) As AbstractOrderItem
            For Each oi As AbstractOrderItem In items
                If oi.Id = ItemId Then Return oi
                Dim found As AbstractOrderItem = FindIn(oi.OrderItems, ItemId)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ''' <summary>Stores the row of the item; ticket order items add their own columns.</summary>
        Friend Overridable Function AddNew(ByVal OrderId As String, ByVal ParentId As String, ByVal mdb As GMDB) As Boolean
            Dim ok As Boolean = mdb.ExecuteQuery("INSERT INTO OrderItem (Id, Order_Id, Parent_Id, IsTicket, ProductId, ContactId, ConsumerCategoryId, PriceCategoryId, Quantity, " & _
                "TicketPrice, CurrencyCode, OrderType, OperationType, ValidFrom, IsDepotTicket, ReservationNumber, ErrorCode, ErrorMessage) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", _
                Id, OrderId, ParentId, TypeOf Me Is TicketOrderItem, ProductId, ContactId, ConsumerCategoryId, PriceCategoryId, Quantity, _
                TicketPrice, CurrencyCode, CInt(OrderType), CInt(OperationType), ValidFromParam(), TypeOf Me Is TicketOrderItem AndAlso CType(Me, TicketOrderItem).IsDepotTicket, _
                ReservationNumber, ErrorCode, ErrorMessage)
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
                               "ValidFrom, IsDepotTicket, ReservationNumber, ErrorCode, ErrorMessage, CanceledQuantity FROM OrderItem WHERE Order_Id=? AND Parent_Id=? ORDER BY Id", rs, OrderId, ParentId) Then Return list
            Do While Not rs.EOF
                Dim oi As AbstractOrderItem
                If GBBoolean.ConvertFromSQL(GGDta.Col(rs, "IsTicket")) Then oi = New TicketOrderItem Else oi = New OrderItem
                oi.Id = GBString.ConvertFromSQL(GGDta.Col(rs, "Id"))
                oi.ProductId = GBString.ConvertFromSQL(GGDta.Col(rs, "ProductId"))
                oi.ContactId = GBString.ConvertFromSQL(GGDta.Col(rs, "ContactId"))
                oi.ConsumerCategoryId = GBString.ConvertFromSQL(GGDta.Col(rs, "ConsumerCategoryId"))
                oi.PriceCategoryId = GBString.ConvertFromSQL(GGDta.Col(rs, "PriceCategoryId"))
                oi.Quantity = CInt(GGDta.Col(rs, "Quantity"))
                oi.TicketPrice = CDec(GGDta.Col(rs, "TicketPrice"))
                oi.CurrencyCode = GBString.ConvertFromSQL(GGDta.Col(rs, "CurrencyCode"))
                oi.OrderType = CType(CInt(GGDta.Col(rs, "OrderType")), GDeclaration.EOrderType)
                oi.OperationType = CType(CInt(GGDta.Col(rs, "OperationType")), GDeclaration.EOperationType)
                oi.ReservationNumber = GBString.ConvertFromSQL(GGDta.Col(rs, "ReservationNumber"))
                oi.ErrorCode = CInt(GGDta.Col(rs, "ErrorCode"))
                oi.ErrorMessage = GBString.ConvertFromSQL(GGDta.Col(rs, "ErrorMessage"))
                oi.CanceledQuantity = CInt(GGDta.Col(rs, "CanceledQuantity"))
                oi.ParentId = ParentId
                oi.Read(rs)
                list.Add(oi)
                rs.MoveNext()
            Loop
            For Each oi As AbstractOrderItem In list
                oi.Attributes = AbstractAttribute.ReadAll(oi.Id, mdb)
                If TypeOf oi Is TicketOrderItem Then CType(oi, TicketOrderItem).ReadTicketItems(OrderId, mdb)
                oi.OrderItems = ReadAll(OrderId, oi.Id, mdb)
            Next
            Return list
        End Function

    End Class

    Public Class OrderItem
        Inherits AbstractOrderItem

        ''' <summary>
        ''' Adds Quantity to the canceled quantity of the item Id booked by partner.
        ''' </summary>
        Public Shared Function UpdateCancelationData(ByVal partner As GPartner, ByVal Id As String, ByVal Quantity As Integer, ByVal mdb As GMDB, ByVal WithTransaction As Boolean) As Boolean
            Return GGDta.Execute(mdb, WithTransaction, New Object() { _
                "UPDATE OrderItem SET CanceledQuantity=CanceledQuantity+?, CanceledDate=? WHERE Id=? AND Order_Id IN (SELECT Id FROM [Order] WHERE Partner_CompanyCode=? AND Partner_Code=? AND CanceledId='')", _
                Quantity, Now, Id, partner.CompanyCode.Value, partner.Code.Value})
        End Function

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
                If ok Then ok = mdb.ExecuteQuery("INSERT INTO TicketItem (Id, OrderItem_Id, PermissionSerialNumber, ContactId, Order_Id, ReservationNumber, ACReservationNumber, " & _
                                                 "ACPermissionSerialNumber, ErrorCode, ErrorMessage, IntegrationStatus, IsCanceled, IdentificationType, ChipId, SerialNumber, LuhnNumber, " & _
                                                 "Identificator, Symbology, Photo) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", _
                                                 ti.Id, Id, ti.PermissionSerialNumber, ti.ContactId, OrderId, ti.ReservationNumber, ti.ACReservationNumber, _
                                                 ti.ACPermissionSerialNumber, ti.ErrorCode, ti.ErrorMessage, CInt(ti.IntegrationStatus), ti.IsCanceled, _
                                                 ti.IdentificationType, ti.ChipId, ti.SerialNumber, ti.LuhnNumber, ti.Identificator, ti.Symbology, ti.Photo)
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

        ''' <summary>
        ''' The copy cancels the ticket items in its list.
        ''' </summary>
        Public Overrides Function Clone() As AbstractOrderItem
            Dim toi As TicketOrderItem = CType(MyBase.Clone(), TicketOrderItem)
            toi.TicketItems = New List(Of TicketItem)(TicketItems)
            Return toi
        End Function

        Public Overrides Function CreateCancelationItem(ByVal ErrorCode As Integer, ByVal ErrorMessage As String) As AbstractOrderItem
            Dim toi As TicketOrderItem = CType(MyBase.CreateCancelationItem(ErrorCode, ErrorMessage), TicketOrderItem)
            toi.Quantity = toi.TicketItems.Count
            Return toi
        End Function

        Friend Sub ReadTicketItems(ByVal OrderId As String, ByVal mdb As GMDB)
            Dim ti As TicketItem
            Dim rs As GMDBResultSet = Nothing
            TicketItems.Clear()
            If Not GGDta.Query(mdb, "SELECT * FROM TicketItem WHERE OrderItem_Id=? AND Order_Id=? ORDER BY Id", rs, Id, OrderId) Then Return
            Do While Not rs.EOF
                ti = New TicketItem
                ti.Id = GBString.ConvertFromSQL(GGDta.Col(rs, "Id"))
                ti.PermissionSerialNumber = GBString.ConvertFromSQL(GGDta.Col(rs, "PermissionSerialNumber"))
                ti.ContactId = GBString.ConvertFromSQL(GGDta.Col(rs, "ContactId"))
                ti.Read(rs)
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
        Public ContactId As String = ""  ' the contact id (cash desk code and number)
        Public Attributes As New List(Of AbstractAttribute)
        ' The answer of the booking, and the reservation and serial number of the access control.
        Public ReservationNumber As String = ""
        Public ACReservationNumber As String = ""
        Public ACPermissionSerialNumber As String = ""
        Public ErrorCode As Integer
        Public ErrorMessage As String = ""
        Public IntegrationStatus As GDeclaration.EIntegrationStatus
        Public IsCanceled As Boolean
        Public Identification As AbstractIdentification
        Public Photo As Byte()

        Public ReadOnly Property SuccessfulFlag() As Boolean
            Get
                Return ErrorCode = 0
            End Get
        End Property

        Public ReadOnly Property IsBookingWithoutIdentification() As Boolean
            Get
                Return Identification Is Nothing
            End Get
        End Property

        ''' <summary>
        ''' Marks the ticket Id booked by partner canceled.
        ''' </summary>
        Public Shared Function UpdateCancelationData(ByVal partner As GPartner, ByVal Id As String, ByVal mdb As GMDB, ByVal WithTransaction As Boolean) As Boolean
            Return GGDta.Execute(mdb, WithTransaction, New Object() { _
                "UPDATE TicketItem SET IsCanceled=?, CanceledDate=? WHERE Id=? AND Order_Id IN (SELECT Id FROM [Order] WHERE Partner_CompanyCode=? AND Partner_Code=? AND CanceledId='')", _
                True, Now, Id, partner.CompanyCode.Value, partner.Code.Value})
        End Function

        ' The identification as the columns of table TicketItem store it: 0 none, 1 data carrier, 2 barcode.
        Friend ReadOnly Property IdentificationType() As Integer
            Get
                If TypeOf Identification Is DataCarrierDescriptor Then Return 1
                If TypeOf Identification Is BarcodeIdentification Then Return 2
                Return 0
            End Get
        End Property

        Friend ReadOnly Property ChipId() As String
            Get
                If TypeOf Identification Is DataCarrierDescriptor Then Return CType(Identification, DataCarrierDescriptor).ChipId
                Return ""
            End Get
        End Property

        Friend ReadOnly Property SerialNumber() As String
            Get
                If TypeOf Identification Is DataCarrierDescriptor Then Return CType(Identification, DataCarrierDescriptor).SerialNumber
                Return ""
            End Get
        End Property

        Friend ReadOnly Property LuhnNumber() As Integer
            Get
                If TypeOf Identification Is DataCarrierDescriptor Then Return CType(Identification, DataCarrierDescriptor).LuhnNumber
                Return 0
            End Get
        End Property

        Friend ReadOnly Property Identificator() As String
            Get
                If TypeOf Identification Is BarcodeIdentification Then Return CType(Identification, BarcodeIdentification).Identificator
                Return ""
            End Get
        End Property

        Friend ReadOnly Property Symbology() As Integer
            Get
                If TypeOf Identification Is BarcodeIdentification Then Return CInt(CType(Identification, BarcodeIdentification).Symbology)
                Return 0
            End Get
        End Property

        Friend Sub Read(ByVal rs As GMDBResultSet)
            ReservationNumber = GBString.ConvertFromSQL(GGDta.Col(rs, "ReservationNumber"))
            ACReservationNumber = GBString.ConvertFromSQL(GGDta.Col(rs, "ACReservationNumber"))
            ACPermissionSerialNumber = GBString.ConvertFromSQL(GGDta.Col(rs, "ACPermissionSerialNumber"))
            ErrorCode = CInt(GGDta.Col(rs, "ErrorCode"))
            ErrorMessage = GBString.ConvertFromSQL(GGDta.Col(rs, "ErrorMessage"))
            IntegrationStatus = CType(CInt(GGDta.Col(rs, "IntegrationStatus")), GDeclaration.EIntegrationStatus)
            IsCanceled = GBBoolean.ConvertFromSQL(GGDta.Col(rs, "IsCanceled"))
            Select Case CInt(GGDta.Col(rs, "IdentificationType"))
                Case 1
                    Identification = New DataCarrierDescriptor(GBString.ConvertFromSQL(GGDta.Col(rs, "ChipId")), GBString.ConvertFromSQL(GGDta.Col(rs, "SerialNumber")), CInt(GGDta.Col(rs, "LuhnNumber")))
                Case 2
                    Identification = New BarcodeIdentification(GBString.ConvertFromSQL(GGDta.Col(rs, "Identificator")), CType(CInt(GGDta.Col(rs, "Symbology")), BarcodeSymbologyEnum))
            End Select
            Dim p As Object = GGDta.Col(rs, "Photo")
            If TypeOf p Is Byte() Then Photo = CType(p, Byte())
        End Sub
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
