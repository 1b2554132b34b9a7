Imports ContractorService = GWSDTA.GWSDTA.ContractorService

''' <summary>
''' The partner web service as its host calls it (001's ContractorService), on the database GDta
''' with the partners of Partner.sql (booking through the Handshake-2 stand-in) and Partner370.sql
''' (PELVEVO, and '370' forwarding to the service hosted by stubs/xsp4 on 127.0.0.1:8080).
''' </summary>
Public Class WebServiceTests

    Private Const HostedUrl As String = "http://127.0.0.1:8080/GWSDTA.asmx"
    Private Shared ReadOnly Hs2 As HS2Server.Server = Start()
    Private Shared ReadOnly Host As Process = StartHost()
    Private ReadOnly mdb As New GMDB

    ''' <summary>The HS2 stand-in, the partner, and the service started as Global.asax starts it.</summary>
    Private Shared Function Start() As HS2Server.Server
        Dim s As New HS2Server.Server("1")
        s.Start("127.0.0.1", 0)
        Dim m As New GMDB
        Assert.True(m.Init("GDta"), "DSN GDta: run db/setup")
        For Each file As String In {"Partner.sql", "Partner370.sql"}
            Dim sql As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "tests", "WebService.Tests", file))
            For Each statement As String In sql.Split(";"c)
                Dim lines = statement.Split(ControlChars.Lf).Where(Function(l) Not l.TrimStart().StartsWith("--"))
                If String.Join("", lines).Trim() <> "" Then Assert.True(m.ExecuteQuery(String.Join(ControlChars.Lf, lines)), statement)
            Next
        Next
        Assert.True(m.ExecuteQuery("UPDATE ConfigHS2 SET PortNumber=? WHERE CompanyCode='C1'", s.Port))
        Assert.True(m.ExecuteQuery("UPDATE Config370 SET Url=? WHERE CompanyCode='C3'", HostedUrl))
        m.Dispose()
        GWSDTA.GGlobal.Application_Start()
        Return s
    End Function

    ''' <summary>The service as README hosts it, stopped when the tests end.</summary>
    Private Shared Function StartHost() As Process
        Dim root As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."))
        Dim p As Process = Process.Start(New ProcessStartInfo("mono", "bin/xsp4.exe --address 127.0.0.1 --port 8080 --root web --nonstop") With {.WorkingDirectory = root, .UseShellExecute = False})
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() If Not p.HasExited Then p.Kill()
        For i As Integer = 1 To 100
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", 8080)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
        Return p
    End Function

    Public Sub New()
        Assert.True(mdb.Init("GDta"))
    End Sub

    Private Shared Function Service(ByVal Password As String, Optional ByVal ContractorId As String = "C1", Optional ByVal Login As String = "1") As ContractorService
        Dim ws As New ContractorService
        ws.AuthenticationHeaderValue = New AuthenticationHeader With {.ContractorId = ContractorId, .ClientId = "cl" & Login, .UserName = "user" & Login, .Password = Password}
        Return ws
    End Function

    Private Function Scalar(ByVal Sql As String, ByVal ParamArray Values() As Object) As Object
        Dim rs As GMDBResultSet = Nothing
        Assert.True(mdb.ExecuteQueryWithResult(Sql, rs, 0, Values))
        Return rs.rdoColumns(0).Value
    End Function

    Private Shared Function NewOrder(ByVal Id As String, ByVal Serial As String, Optional ByVal ProductId As String = "PR1", Optional ByVal Consumer As String = "AD",
                                     Optional ByVal Price As String = "STD", Optional ByVal Permission As String = Nothing) As OrderInformation
        Dim ticket As New TicketOrderItem With {.Id = Id & "-T", .ProductId = ProductId, .ConsumerCategoryId = Consumer, .PriceCategoryId = Price, .Quantity = 1,
            .OrderType = OrderTypeCode.TICKET_PRODUCTION, .UnitPrice = New Money(40D, CurrencyCodeEnum.EUR),
            .TicketItems = {New TicketItem With {.Id = Id & "-T1", .PermissionSerialNumber = If(Permission, Id & "-S1"),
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

    ''' <summary>
    ''' Canceling part of an item cancels its sub items in proportion: 5 products with 2 sub
    ''' products each (10 booked), 2 of them canceled take 4 sub products.
    ''' </summary>
    <Fact>
    Public Sub PartOfAnItemCancelsItsSubItemsInProportion()
        Dim id As String = "Q" & Now.Ticks
        Dim order As OrderInformation = NewOrder(id, "903" & id.Substring(id.Length - 6))
        order.Order.OrderItems(1).Quantity = 5
        order.Order.OrderItems(1).OrderItems = {New OrderItem With {.Id = id & "-S", .ProductId = "PR2", .Quantity = 2, .OrderType = OrderTypeCode.PRODUCT_ORDER,
            .UnitPrice = New Money(1D, CurrencyCodeEnum.EUR)}}
        Dim confirmation As OrderConfirmation = Assert.Single(Service("pw1").BookOrders({order}))
        Dim product = Assert.IsType(Of OrderItemConfirmation)(confirmation.OrderItemConfirmations(1))

        Assert.Empty(Service("pw1").CancelItems({New ItemIdentifier With {.OrderItemID = id & "-P", .ReservationNumber = product.ReservationNumber, .Quantity = 2}}))
        Assert.Equal(4, CInt(Scalar("SELECT CanceledQuantity FROM OrderItem WHERE Order_Id=? AND Id=?", id, id & "-S")))
    End Sub

    ''' <summary>
    ''' Sub tickets are canceled with their main item and only as far as it is: 2 products with a
    ''' sub ticket each (2 tickets on 2 cards), 1 canceled takes the first ticket and leaves the
    ''' other booked; a main ticket whose card the access control no longer knows is refused, and
    ''' its sub ticket stays booked at the access control as in GDta.
    ''' </summary>
    <Fact>
    Public Sub SubTicketsAreCanceledOnlyAsFarAsTheirMain()
        Dim id As String = "R" & Now.Ticks
        Dim serial As String = id.Substring(id.Length - 6)
        Dim subTicket = Function(Suffix As String, Cards As String()) New TicketOrderItem With {.Id = id & Suffix, .ProductId = "PR1",
            .ConsumerCategoryId = "AD", .PriceCategoryId = "STD", .Quantity = 1, .OrderType = OrderTypeCode.TICKET_PRODUCTION, .UnitPrice = New Money(40D, CurrencyCodeEnum.EUR),
            .TicketItems = Cards.Select(Function(c, i) New TicketItem With {.Id = id & Suffix & (i + 1), .PermissionSerialNumber = id & Suffix & "S" & (i + 1),
                .Identifications = {New DataCarrierDescriptor("1", c & serial, 3)}}).ToArray()}
        Dim order As OrderInformation = NewOrder(id, "906" & serial)
        order.Order.OrderItems(0).OrderItems = {subTicket("-U", {"907"})}
        order.Order.OrderItems(1).OrderItems = {subTicket("-V", {"908", "909"})}
        Dim confirmation As OrderConfirmation = Assert.Single(Service("pw1").BookOrders({order}))
        Dim product = confirmation.OrderItemConfirmations.OfType(Of OrderItemConfirmation)().Single()

        Assert.Empty(Service("pw1").CancelItems({New ItemIdentifier With {.OrderItemID = id & "-P", .ReservationNumber = product.ReservationNumber, .Quantity = 1}}))
        Assert.True(CBool(Scalar("SELECT IsCanceled FROM TicketItem WHERE Order_Id=? AND Id=?", id, id & "-V1")))
        Assert.False(CBool(Scalar("SELECT IsCanceled FROM TicketItem WHERE Order_Id=? AND Id=?", id, id & "-V2")))

        Dim answer As String = Nothing
        Assert.True(New GSocket().SendAndReceive("127.0.0.1", Hs2.Port, "<StartSession><UserData IssuerID=""1""/><Recycle Coding=""2"" UTID=""1-906" & serial & """/></StartSession>", answer, New GError, 5000))
        Dim ticket = confirmation.OrderItemConfirmations.OfType(Of TicketOrderItemConfirmation)().Single(Function(c) c.TicketOrderItemID = id & "-T")
        Assert.Single(Service("pw1").CancelTicketItems({New TicketItemIdentifier With {.TicketOrderItemID = id & "-T",
            .TicketItems = {New TicketIdentifier(id & "-T1", ticket.TicketItemConfirmations(0).ReservationNumber)}}}))
        Assert.True(New GSocket().SendAndReceive("127.0.0.1", Hs2.Port, "<StartSession><UserData IssuerID=""1""/><Inquiry Type=""eInquiryPermission"" Coding=""2"" UTID=""1-907" & serial & """ PermissionStatus=""eCancelled""/></StartSession>", answer, New GError, 5000))
        Assert.DoesNotContain("<Permission", answer)
        Assert.False(CBool(Scalar("SELECT IsCanceled FROM TicketItem WHERE Order_Id=? AND Id=?", id, id & "-U1")))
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

    ''' <summary>
    ''' A real SOAP round trip with the hosted service, on the PELVEVO back end of partner 7.
    ''' </summary>
    <Fact>
    Public Sub HostedServiceBooksAndCancelsOverSoap()
        Dim ws As New GWSDTACommon.ContractorService With {.Url = HostedUrl,
            .AuthenticationHeaderValue = New AuthenticationHeader With {.ContractorId = "7", .ClientId = "cl7", .UserName = "user7", .Password = "pw7"}}
        Dim id As String = "V" & Now.Ticks
        Dim confirmation As OrderConfirmation = Assert.Single(ws.BookOrders({NewOrder(id, "902" & id.Substring(id.Length - 6), "V1", "A1", "")}))
        Dim ticket = Assert.IsType(Of TicketOrderItemConfirmation)(confirmation.OrderItemConfirmations(0))
        Assert.True(Assert.Single(ticket.TicketItemConfirmations).OrderError.SuccessfulFlag, ticket.TicketItemConfirmations(0).OrderError.ErrorMessage)
        Dim product = Assert.IsType(Of OrderItemConfirmation)(confirmation.OrderItemConfirmations(1))

        Assert.Empty(ws.CancelItems({New ItemIdentifier With {.OrderItemID = id & "-P", .ReservationNumber = product.ReservationNumber, .Quantity = 2}}))
        Assert.Equal(2, CInt(Scalar("SELECT CanceledQuantity FROM OrderItem WHERE Order_Id=? AND Id=?", id, id & "-P")))
    End Sub

    ''' <summary>
    ''' The '370' back end books and cancels the ticket through the remote ContractorService of its
    ''' config (the hosted service, as partner 7): the remote booking's reservation is kept as the
    ''' access-control reservation, and the cancelation reaches the remote ticket.
    ''' </summary>
    <Fact>
    Public Sub The370BackEndForwardsToTheRemoteService()
        Dim id As String = "W" & Now.Ticks
        Dim remote As String = "C3-K3-7-" & id
        Dim confirmation As OrderConfirmation = Assert.Single(Service("pw3", "C3", "3").BookOrders({NewOrder(id, "903" & id.Substring(id.Length - 6), "PR3", "AD", "STD", "S-7-5-" & id)}))
        Dim ticket = Assert.IsType(Of TicketOrderItemConfirmation)(confirmation.OrderItemConfirmations(0))
        Assert.True(Assert.Single(ticket.TicketItemConfirmations).OrderError.SuccessfulFlag, ticket.TicketItemConfirmations(0).OrderError.ErrorMessage)
        Assert.Equal(Scalar("SELECT ReservationNumber FROM TicketItem WHERE Order_Id=?", remote), Scalar("SELECT ACReservationNumber FROM TicketItem WHERE Order_Id=?", id))

        Assert.Empty(Service("pw3", "C3", "3").CancelTicketItems({New TicketItemIdentifier With {.TicketOrderItemID = id & "-T",
            .TicketItems = {New TicketIdentifier(id & "-T1", ticket.TicketItemConfirmations(0).ReservationNumber)}}}))
        Assert.True(CBool(Scalar("SELECT IsCanceled FROM TicketItem WHERE Order_Id=? AND Id=?", remote, id & "-T1")))
        Assert.True(CBool(Scalar("SELECT IsCanceled FROM TicketItem WHERE Order_Id=? AND Id=?", id, id & "-T1")))
    End Sub

    ''' <summary>
    ''' The consumption status of booked tickets, asked of the hosted service: a ticket booked with the
    ''' partner's permission serial and one booked without are issued while the HS2 stand-in holds them
    ''' unused, the first is consumed once a gate's passage on it has reached the stand-in, and an item
    ''' the partner never booked is issued, as the service answers unknown items.
    ''' </summary>
    <Fact>
    Public Sub ConsumptionStatusFollowsTheUseOfThePermission()
        Dim ws As New GWSDTACommon.ContractorService With {.Url = HostedUrl,
            .AuthenticationHeaderValue = New AuthenticationHeader With {.ContractorId = "C1", .ClientId = "cl1", .UserName = "user1", .Password = "pw1"}}
        Dim id As String = "U" & Now.Ticks
        Dim serial As String = "904" & id.Substring(id.Length - 6)
        Dim reservations As New List(Of String)
        For Each order As OrderInformation In {NewOrder(id, serial), NewOrder(id & "N", "905" & id.Substring(id.Length - 6), Permission:="")}
            Dim ticket = Assert.IsType(Of TicketOrderItemConfirmation)(Assert.Single(ws.BookOrders({order})).OrderItemConfirmations(0))
            Assert.True(Assert.Single(ticket.TicketItemConfirmations).OrderError.SuccessfulFlag, ticket.TicketItemConfirmations(0).OrderError.ErrorMessage)
            reservations.Add(ticket.TicketItemConfirmations(0).ReservationNumber)
        Next
        Dim ask = Function()
                      Dim status = ws.CheckOrderConsumptionStatus({New ConsumptionIdentifier(id & "-T1", reservations(0), id & "-S1"),
                          New ConsumptionIdentifier(id & "N-T1", reservations(1), ""), New ConsumptionIdentifier("NONE", "NONE", "")}).ToDictionary(Function(c) c.TicketItemId, Function(c) c.Permission)
                      Return {status(id & "-T1"), status(id & "N-T1"), status("NONE")}
                  End Function
        Assert.Equal({PermissionStatusEnum.Issued, PermissionStatusEnum.Issued, PermissionStatusEnum.Issued}, ask())

        Dim answer As String = Nothing
        Assert.True(New GSocket().SendAndReceive("127.0.0.1", Hs2.Port, "<StartSession><UserData IssuerID=""1""/><Usage Coding=""2"" UTID=""1-" & serial & """ UPID=""" & id & "-S1""/></StartSession>", answer, New GError, 5000))
        Assert.Contains("Status=""0""", answer)
        Assert.Equal({PermissionStatusEnum.Consumed, PermissionStatusEnum.Issued, PermissionStatusEnum.Issued}, ask())
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() Service("bad").GetProductCatalog())
        Assert.Contains("Login error", ex.Message)
    End Sub

    <Fact>
    Public Sub LoginOfAnotherContractorIsRefused()
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() Service("pw1", "C3").GetProductCatalog())
        Assert.Contains("invalid contractorId C3", ex.Message)
    End Sub

End Class
