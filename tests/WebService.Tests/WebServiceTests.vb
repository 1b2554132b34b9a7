Imports ContractorService = GWSDTA.GWSDTA.ContractorService

''' <summary>
''' The partner web service as its host calls it (001's ContractorService), on the database GDta
''' with the partner of Partner.sql, booking through the Handshake-2 stand-in.
''' </summary>
Public Class WebServiceTests

    Private Shared ReadOnly Hs2 As HS2Server.Server = Start()
    Private ReadOnly mdb As New GMDB

    ''' <summary>The HS2 stand-in, the partner, and the service started as Global.asax starts it.</summary>
    Private Shared Function Start() As HS2Server.Server
        Dim s As New HS2Server.Server("1")
        s.Start("127.0.0.1", 0)
        Dim m As New GMDB
        Assert.True(m.Init("GDta"), "DSN GDta: run db/setup")
        Dim sql As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "tests", "WebService.Tests", "Partner.sql"))
        For Each statement As String In sql.Split(";"c)
            Dim lines = statement.Split(ControlChars.Lf).Where(Function(l) Not l.TrimStart().StartsWith("--"))
            If String.Join("", lines).Trim() <> "" Then Assert.True(m.ExecuteQuery(String.Join(ControlChars.Lf, lines)), statement)
        Next
        Assert.True(m.ExecuteQuery("UPDATE ConfigHS2 SET PortNumber=? WHERE CompanyCode='C1'", s.Port))
        m.Dispose()
        GWSDTA.GGlobal.Application_Start()
        Return s
    End Function

    Public Sub New()
        Assert.True(mdb.Init("GDta"))
    End Sub

    Private Shared Function Service(ByVal Password As String) As ContractorService
        Dim ws As New ContractorService
        ws.AuthenticationHeaderValue = New AuthenticationHeader With {.ContractorId = "C1", .ClientId = "cl1", .UserName = "user1", .Password = Password}
        Return ws
    End Function

    Private Function Scalar(ByVal Sql As String, ByVal ParamArray Values() As Object) As Object
        Dim rs As GMDBResultSet = Nothing
        Assert.True(mdb.ExecuteQueryWithResult(Sql, rs, 0, Values))
        Return rs.rdoColumns(0).Value
    End Function

    Private Shared Function NewOrder(ByVal Id As String, ByVal Serial As String) As OrderInformation
        Dim ticket As New TicketOrderItem With {.Id = Id & "-T", .ProductId = "PR1", .ConsumerCategoryId = "AD", .PriceCategoryId = "STD", .Quantity = 1,
            .OrderType = OrderTypeCode.TICKET_PRODUCTION, .UnitPrice = New Money(40D, CurrencyCodeEnum.EUR),
            .TicketItems = {New TicketItem With {.Id = Id & "-T1", .PermissionSerialNumber = Id & "-S1",
                .Identifications = {New DataCarrierDescriptor("1", Serial, 3)}}}}
        Dim product As New OrderItem With {.Id = Id & "-P", .ProductId = "PR2", .Quantity = 2, .OrderType = OrderTypeCode.PRODUCT_ORDER,
            .UnitPrice = New Money(5D, CurrencyCodeEnum.EUR)}
        Return New OrderInformation With {.Order = New Order With {.Id = Id, .ConfirmationNumber = "CN-" & Id, .Date = Now, .OrderItems = {ticket, product}}}
    End Function

    <Fact>
    Public Sub BookedOrderIsStoredAndItsItemsCanBeCanceled()
        Dim id As String = "O" & Now.Ticks
        Dim confirmation As OrderConfirmation = Assert.Single(Service("pw1").BookOrders({NewOrder(id, "900" & id.Substring(id.Length - 6))}))
        Dim ticket = Assert.IsType(Of TicketOrderItemConfirmation)(confirmation.OrderItemConfirmations(0))
        Assert.True(Assert.Single(ticket.TicketItemConfirmations).OrderError.SuccessfulFlag, ticket.TicketItemConfirmations(0).OrderError.ErrorMessage)
        Assert.Equal(2L, CLng(Scalar("SELECT COUNT(*) FROM OrderItem WHERE Order_Id=?", id)))

        Dim product = Assert.IsType(Of OrderItemConfirmation)(confirmation.OrderItemConfirmations(1))
        Assert.Empty(Service("pw1").CancelItems({New ItemIdentifier With {.OrderItemID = id & "-P", .ReservationNumber = product.ReservationNumber, .Quantity = 1}}))
        Assert.Equal(1, CInt(Scalar("SELECT CanceledQuantity FROM OrderItem WHERE Order_Id=? AND Id=?", id, id & "-P")))
        ' One more than what is left is refused.
        Dim tooMany As CancelationError = Assert.Single(Service("pw1").CancelItems({New ItemIdentifier With {.OrderItemID = id & "-P", .ReservationNumber = product.ReservationNumber, .Quantity = 2}}))
        Assert.Equal(25, tooMany.ErrorCode)

        Assert.Empty(Service("pw1").CancelTicketItems({New TicketItemIdentifier With {.TicketOrderItemID = id & "-T",
            .TicketItems = {New TicketIdentifier(id & "-T1", ticket.TicketItemConfirmations(0).ReservationNumber)}}}))
        Assert.True(CBool(Scalar("SELECT IsCanceled FROM TicketItem WHERE Order_Id=? AND Id=?", id, id & "-T1")))
    End Sub

    <Fact>
    Public Sub BlockPermissionsReportsOnlyThePermissionsItCouldNotBlock()
        Dim id As String = "B" & Now.Ticks
        Service("pw1").BookOrders({NewOrder(id, "901" & id.Substring(id.Length - 6))})
        Dim errors As PermissionError() = Service("pw1").BlockPermissions({New BlockPermissionCallItem With {.PermissionSerialNumber = id & "-S1"},
                                                                          New BlockPermissionCallItem With {.PermissionSerialNumber = "UNKNOWN"}})
        Assert.Equal("UNKNOWN", Assert.Single(errors).PermissionSerialNumber)
        Assert.Empty(Service("pw1").UnblockPermissions({id & "-S1"}))
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() Service("bad").GetProductCatalog())
        Assert.Contains("Login error", ex.Message)
    End Sub

End Class
