''' <summary>
''' An order as the sale integration (008 GdtaSale) reads it (table [Order]): the cash desk
''' posts it on AccountingDate; InternalRef is its key there.
''' </summary>
Public Class GOrder

    Friend Const Columns As String = "InternalRef, Id, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, Contact_CompanyCode, ContactId, " & _
        "PaymentTransactionCode, VoucherNumber, ConfirmationNumber, TicketSellerId, OrderDate, InsertDate, AccountingDate"

    Public InternalRef As New GBString
    Public OrderID As New GBString
    Public Partner_CompanyCode As New GBString
    Public Partner_Code As New GBString
    Public Contract_CompanyCode As New GBString
    Public Contract_Code As New GBString
    Public Contact_CompanyCode As New GBString
    Public Contact_ContactID As New GBString
    Public PaymentTransactionCode As New GBString
    Public VoucherNumber As New GBString
    Public ConfirmationNumber As New GBString
    Public TicketSellerID As New GBString
    Public OrderDate As New GBDate
    Public InsertDate As New GBDate
    Public AccountingDate As New GBDate

    Friend Sub Read(ByVal rs As GMDBResultSet)
        InternalRef.SQLToVB(GGDta.Col(rs, "InternalRef"))
        OrderID.SQLToVB(GGDta.Col(rs, "Id"))
        Partner_CompanyCode.SQLToVB(GGDta.Col(rs, "Partner_CompanyCode"))
        Partner_Code.SQLToVB(GGDta.Col(rs, "Partner_Code"))
        Contract_CompanyCode.SQLToVB(GGDta.Col(rs, "Contract_CompanyCode"))
        Contract_Code.SQLToVB(GGDta.Col(rs, "Contract_Code"))
        Contact_CompanyCode.SQLToVB(GGDta.Col(rs, "Contact_CompanyCode"))
        Contact_ContactID.SQLToVB(GGDta.Col(rs, "ContactId"))
        PaymentTransactionCode.SQLToVB(GGDta.Col(rs, "PaymentTransactionCode"))
        VoucherNumber.SQLToVB(GGDta.Col(rs, "VoucherNumber"))
        ConfirmationNumber.SQLToVB(GGDta.Col(rs, "ConfirmationNumber"))
        TicketSellerID.SQLToVB(GGDta.Col(rs, "TicketSellerId"))
        OrderDate.SQLToVB(GGDta.Col(rs, "OrderDate"))
        InsertDate.SQLToVB(GGDta.Col(rs, "InsertDate"))
        AccountingDate.SQLToVB(GGDta.Col(rs, "AccountingDate"))
    End Sub

    Public Function Find(ByVal InternalRef As GBString, Optional ByVal mdb As GMDB = Nothing) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.Connection(mdb), "SELECT " & Columns & " FROM [Order] WHERE InternalRef=?", rs, InternalRef.Value) Then Return False
        If rs.EOF Then Return False
        Read(rs)
        Return True
    End Function

    ''' <summary>
    ''' Writes back the accounting date (the null date unposts the order).
    ''' </summary>
    Public Function Update(Optional ByVal mdb As GMDB = Nothing) As Boolean
        Return GGDta.Execute(GGDta.Connection(mdb), False, New Object() { _
            "UPDATE [Order] SET AccountingDate=? WHERE InternalRef=?", GGDta.DateParam(AccountingDate), InternalRef.Value})
    End Function

    ''' <summary>
    ''' The main items and sub items of the order.
    ''' </summary>
    Public Function GetAllOrderItems(ByRef Items As GCollectionGOrderItem) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Items Is Nothing Then Items = New GCollectionGOrderItem
        If Not GGDta.Query(GGDta.MDB, "SELECT " & GOrderItem.Columns & " FROM OrderItem WHERE Order_Id=? ORDER BY Parent_Id, Id", rs, OrderID.Value) Then Return False
        While Not rs.EOF
            Dim oi As New GOrderItem
            oi.Read(rs)
            oi.Order_InternalRef.Value = InternalRef.Value
            ' The contacts of an order are those of its contact company.
            oi.Contact_CompanyCode.Value = Contact_CompanyCode.Value
            Items.Add(oi)
            rs.MoveNext()
        End While
        rs.Close()
        Return True
    End Function

    Public Function GetAllAttributes(ByRef Attributes As GGenericCollection(Of GOrderAttribute)) As Boolean
        Return GOrderAttribute.ReadAll(OrderID.Value, Attributes)
    End Function

End Class

''' <summary>
''' An item of an order as the sale integration reads it (table OrderItem); MainOrderItemID is the
''' main item of a sub item, "0" for a main item.
''' </summary>
Public Class GOrderItem

    Public Enum OrderItemTypeEnum
        enTicket = 0
        PACKAGE = 1
    End Enum

    Friend Const Columns As String = "Id, MainOrderItemID, IsTicket, ProductId, ContactId, ConsumerCategoryId, PriceCategoryId, Quantity, TicketPrice, CurrencyCode, " & _
        "OrderType, OperationType, ValidFrom, IsDepotTicket, IntegrationStatus, ReservationNumber, ErrorCode, ErrorMessage, CanceledQuantity"

    Public Order_InternalRef As New GBString
    Public OrderItemID As New GBString
    Public Contact_CompanyCode As New GBString
    Public Contact_ContactID As New GBString
    Public ProductID As New GBString
    Public ConsumerCategoryID As New GBString
    Public PriceCategoryID As New GBString
    Public MainOrderItemID As New GBString
    Public ValidityStartDate As New GBDate
    Public TicketPrice As New GBDouble
    Public Quantity As Integer
    Public CurrencyCode As New GBString
    Public IsDepotTicket As New GBBoolean
    Public OperationType As GDeclaration.EOperationType
    Public CanceledQuantity As Integer
    Public OrderType As GDeclaration.EOrderType
    Public IntegrationStatus As GDeclaration.EIntegrationStatus
    Public OrderItemType As OrderItemTypeEnum
    Public ReservationNumber As New GBString
    Public ErrorCode As Integer
    Public ErrorMessage As New GBString

    Public ReadOnly Property SuccessfulFlag() As Boolean
        Get
            Return ErrorCode = 0
        End Get
    End Property

    Friend Sub Read(ByVal rs As GMDBResultSet)
        OrderItemID.SQLToVB(GGDta.Col(rs, "Id"))
        MainOrderItemID.SQLToVB(GGDta.Col(rs, "MainOrderItemID"))
        ' A ticket item is a ticket; an item that is none is a package of sub items.
        OrderItemType = If(CBool(GGDta.Col(rs, "IsTicket")), OrderItemTypeEnum.enTicket, OrderItemTypeEnum.PACKAGE)
        ProductID.SQLToVB(GGDta.Col(rs, "ProductId"))
        Contact_ContactID.SQLToVB(GGDta.Col(rs, "ContactId"))
        ConsumerCategoryID.SQLToVB(GGDta.Col(rs, "ConsumerCategoryId"))
        PriceCategoryID.SQLToVB(GGDta.Col(rs, "PriceCategoryId"))
        Quantity = CInt(GGDta.Col(rs, "Quantity"))
        TicketPrice.SQLToVB(GGDta.Col(rs, "TicketPrice"))
        CurrencyCode.SQLToVB(GGDta.Col(rs, "CurrencyCode"))
        OrderType = CType(CInt(GGDta.Col(rs, "OrderType")), GDeclaration.EOrderType)
        OperationType = CType(CInt(GGDta.Col(rs, "OperationType")), GDeclaration.EOperationType)
        ValidityStartDate.SQLToVB(GGDta.Col(rs, "ValidFrom"))
        IsDepotTicket.SQLToVB(GGDta.Col(rs, "IsDepotTicket"))
        IntegrationStatus = CType(CInt(GGDta.Col(rs, "IntegrationStatus")), GDeclaration.EIntegrationStatus)
        ReservationNumber.SQLToVB(GGDta.Col(rs, "ReservationNumber"))
        ErrorCode = CInt(GGDta.Col(rs, "ErrorCode"))
        ErrorMessage.SQLToVB(GGDta.Col(rs, "ErrorMessage"))
        CanceledQuantity = CInt(GGDta.Col(rs, "CanceledQuantity"))
    End Sub

    Public Function GetAllTicketItems(ByRef TicketItems As GGenericCollection(Of GTicketItem)) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If TicketItems Is Nothing Then TicketItems = New GGenericCollection(Of GTicketItem)
        If Not GGDta.Query(GGDta.MDB, "SELECT " & GTicketItem.Columns & " FROM TicketItem WHERE Order_Id=? AND OrderItem_Id=? ORDER BY Id", rs, Order_InternalRef.Value, OrderItemID.Value) Then Return False
        While Not rs.EOF
            Dim ti As New GTicketItem
            ti.Read(rs)
            ti.Order_InternalRef.Value = Order_InternalRef.Value
            ti.Contact_CompanyCode.Value = Contact_CompanyCode.Value
            TicketItems.Add(ti)
            rs.MoveNext()
        End While
        rs.Close()
        Return True
    End Function

    Public Function GetAllAttributes(ByRef Attributes As GGenericCollection(Of GOrderItemAttribute)) As Boolean
        Return GOrderAttribute.ReadAll(OrderItemID.Value, Attributes)
    End Function

    ''' <summary>
    ''' Writes back the integration status of the item; GCommit runs it in a transaction of its own.
    ''' </summary>
    Public Function UpdateIntegrationStatus(Optional ByVal GCommit As Boolean = True) As Boolean
        Return GGDta.Execute(GGDta.MDB, GCommit, New Object() { _
            "UPDATE OrderItem SET IntegrationStatus=? WHERE Order_Id=? AND Id=?", CInt(IntegrationStatus), Order_InternalRef.Value, OrderItemID.Value})
    End Function

    Public Function Clone() As GOrderItem
        Return CType(Me.MemberwiseClone(), GOrderItem)
    End Function

End Class

''' <summary>
''' A ticket of an order item as the sale integration reads it (table TicketItem).
''' </summary>
Public Class GTicketItem

    Friend Const Columns As String = "Id, OrderItem_Id, PermissionSerialNumber, ContactId, TicketNumber, Identification, IdentificationType, IntegrationStatus, " & _
        "IsCanceled, ReservationNumber, ACReservationNumber, ACPermissionSerialNumber, ErrorCode, ErrorMessage"

    Public Order_InternalRef As New GBString
    Public OrderItemID As New GBString
    Public TicketItemID As New GBString
    Public Contact_CompanyCode As New GBString
    Public Contact_ContactID As New GBString
    Public IntegrationStatus As GDeclaration.EIntegrationStatus
    Public IsCanceled As New GBBoolean
    Public TicketNumber As Integer
    Public Identification As New GBString
    Public IdentificationType As GDeclaration.EIdentificationType
    Public ReservationNumber As New GBString
    Public ACReservationNumber As New GBString
    Public ErrorCode As Integer
    Public ErrorMessage As New GBString
    Public PermissionSerialNumber As New GBString
    Public ACPermissionSerialNumber As New GBString

    Public ReadOnly Property IsBookingWithoutDataCarrier() As Boolean
        Get
            Return IdentificationType = GDeclaration.EIdentificationType.OF_BOOKING_WITHOUT_CARD
        End Get
    End Property

    Friend Sub Read(ByVal rs As GMDBResultSet)
        TicketItemID.SQLToVB(GGDta.Col(rs, "Id"))
        OrderItemID.SQLToVB(GGDta.Col(rs, "OrderItem_Id"))
        PermissionSerialNumber.SQLToVB(GGDta.Col(rs, "PermissionSerialNumber"))
        Contact_ContactID.SQLToVB(GGDta.Col(rs, "ContactId"))
        TicketNumber = CInt(GGDta.Col(rs, "TicketNumber"))
        Identification.SQLToVB(GGDta.Col(rs, "Identification"))
        IdentificationType = CType(CInt(GGDta.Col(rs, "IdentificationType")), GDeclaration.EIdentificationType)
        IntegrationStatus = CType(CInt(GGDta.Col(rs, "IntegrationStatus")), GDeclaration.EIntegrationStatus)
        IsCanceled.SQLToVB(GGDta.Col(rs, "IsCanceled"))
        ReservationNumber.SQLToVB(GGDta.Col(rs, "ReservationNumber"))
        ACReservationNumber.SQLToVB(GGDta.Col(rs, "ACReservationNumber"))
        ACPermissionSerialNumber.SQLToVB(GGDta.Col(rs, "ACPermissionSerialNumber"))
        ErrorCode = CInt(GGDta.Col(rs, "ErrorCode"))
        ErrorMessage.SQLToVB(GGDta.Col(rs, "ErrorMessage"))
    End Sub

    Public Function GetAllAttributes(ByRef Attributes As GGenericCollection(Of GTicketItemAttribute)) As Boolean
        Return GOrderAttribute.ReadAll(TicketItemID.Value, Attributes)
    End Function

    ''' <summary>
    ''' Writes back the state of the ticket (integration, access control numbers, identification).
    ''' </summary>
    Public Function Update(Optional ByVal GCommit As Boolean = True) As Boolean
        Return GGDta.Execute(GGDta.MDB, GCommit, New Object() { _
            "UPDATE TicketItem SET IntegrationStatus=?, IsCanceled=?, TicketNumber=?, IdentificationType=?, ReservationNumber=?, ACReservationNumber=?, " & _
            "ACPermissionSerialNumber=?, PermissionSerialNumber=?, ErrorCode=?, ErrorMessage=? WHERE Order_Id=? AND Id=?", _
            CInt(IntegrationStatus), IsCanceled.Value, TicketNumber, CInt(IdentificationType), ReservationNumber.Value, ACReservationNumber.Value, _
            ACPermissionSerialNumber.Value, PermissionSerialNumber.Value, ErrorCode, ErrorMessage.Value, Order_InternalRef.Value, TicketItemID.Value})
    End Function

End Class

''' <summary>
''' An attribute of an order, order item or ticket item (table OrderAttribute, Owner_Id the id of
''' the one it belongs to); a picture is kept in ImageValue.
''' </summary>
Public Class GOrderAttribute

    Public AKey As New GBString
    Public StringValue As New GBString
    Public ImageValue As Byte()
    Public Type As GDeclaration.EAttributeType

    Friend Shared Function ReadAll(Of T As {GOrderAttribute, New})(ByVal OwnerId As String, ByRef Attributes As GGenericCollection(Of T)) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Attributes Is Nothing Then Attributes = New GGenericCollection(Of T)
        If Not GGDta.Query(GGDta.MDB, "SELECT AKey, AValue, AType, ImageValue FROM OrderAttribute WHERE Owner_Id=? ORDER BY AKey", rs, OwnerId) Then Return False
        While Not rs.EOF
            Dim a As New T
            a.AKey.SQLToVB(GGDta.Col(rs, "AKey"))
            a.StringValue.SQLToVB(GGDta.Col(rs, "AValue"))
            a.Type = CType(CInt(GGDta.Col(rs, "AType")), GDeclaration.EAttributeType)
            If Not IsDBNull(GGDta.Col(rs, "ImageValue")) Then a.ImageValue = CType(GGDta.Col(rs, "ImageValue"), Byte())
            Attributes.Add(a)
            rs.MoveNext()
        End While
        rs.Close()
        Return True
    End Function

End Class

Public Class GOrderItemAttribute
    Inherits GOrderAttribute
End Class

Public Class GTicketItemAttribute
    Inherits GOrderAttribute
End Class
