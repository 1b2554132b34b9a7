''' <summary>
''' Each ticket booked through the HS2 back end answers for its own permission: two tickets of one
''' product on one card, of which only the second passes a gate (a Usage at the HS2 stand-in).
''' </summary>
Partial Public Class WebServiceTests

    ''' <summary>An order of two tickets of PR1 on the card Serial, named by the serials Id-S1 and Id-S2.</summary>
    Private Function BookTwoTicketsOnOneCard(ByVal Id As String, ByVal Serial As String) As List(Of String)
        Dim order As OrderInformation = NewOrder(Id, Serial)
        Dim item As TicketOrderItem = DirectCast(order.Order.OrderItems(0), TicketOrderItem)
        item.Quantity = 2
        item.TicketItems = {item.TicketItems(0), New TicketItem With {.Id = Id & "-T2", .PermissionSerialNumber = Id & "-S2",
            .Identifications = {New DataCarrierDescriptor("1", Serial, 3)}}}
        Dim ticket = Assert.IsType(Of TicketOrderItemConfirmation)(Assert.Single(Service("pw1").BookOrders({order})).OrderItemConfirmations(0))
        Assert.All(ticket.TicketItemConfirmations, Sub(c) Assert.True(c.OrderError.SuccessfulFlag, c.OrderError.ErrorMessage))
        Return ticket.TicketItemConfirmations.Select(Function(c) c.ReservationNumber).ToList()
    End Function

    Private Shared Sub PassTheGate(ByVal Serial As String, ByVal Upid As String)
        Dim answer As String = Nothing
        Assert.True(New GSocket().SendAndReceive("127.0.0.1", Hs2.Port, "<StartSession><UserData IssuerID=""1""/><Usage Coding=""2"" UTID=""1-" & Serial & """ UPID=""" & Upid & """/></StartSession>", answer, New GError, 5000))
        Assert.Contains("Status=""0""", answer)
    End Sub

    ''' <summary>The usage of each permission of the card: is it used, and the kinds of its history.</summary>
    Private Shared Function Usage(ByVal Permissions As IEnumerable(Of Permission)) As String()
        Return Permissions.OrderBy(Function(p) p.SerialNumber).Select(Function(p) p.SerialNumber & " " & p.IsUsed & ": " & String.Join(",", p.HistoryList.Select(Function(h) h.Usage.ToString()))).ToArray()
    End Function

    ''' <summary>
    ''' A booked ticket is unused and has its sale alone in its history until a gate's passage on it;
    ''' then it alone is used, with that passage, both in the card's list and asked on its own.
    ''' </summary>
    <Fact>
    Public Sub OnlyTheGatePassagesOfAPermissionMakeItUsed()
        Dim id As String = "G" & Now.Ticks
        Dim serial As String = "906" & id.Substring(id.Length - 6)
        BookTwoTicketsOnOneCard(id, serial)
        Dim card As New DataCarrierDescriptor("1", serial, 3)
        Assert.Equal({id & "-S1 False: Sale", id & "-S2 False: Sale"}, Usage(Service("pw1").GetPermissions(card, Nothing, False, Nothing, False, False)))

        PassTheGate(serial, id & "-S2")
        Assert.Equal({id & "-S1 False: Sale", id & "-S2 True: Sale,Passage"}, Usage(Service("pw1").GetPermissions(card, Nothing, False, Nothing, False, False)))
        Assert.Equal({id & "-S1 False: Sale"}, Usage({Service("pw1").GetPermission(id & "-S1")}))
    End Sub

    ''' <summary>
    ''' Of two tickets of one product on one card, the one whose permission passed a gate is consumed
    ''' and the other is still issued.
    ''' </summary>
    <Fact>
    Public Sub EachTicketOfACardAnswersForItsOwnConsumption()
        Dim id As String = "H" & Now.Ticks
        Dim serial As String = "907" & id.Substring(id.Length - 6)
        Dim reservations As List(Of String) = BookTwoTicketsOnOneCard(id, serial)
        PassTheGate(serial, id & "-S2")
        Dim status = Service("pw1").CheckOrderConsumptionStatus({New ConsumptionIdentifier(id & "-T1", reservations(0), id & "-S1"),
            New ConsumptionIdentifier(id & "-T2", reservations(1), id & "-S2")}).ToDictionary(Function(c) c.TicketItemId, Function(c) c.Permission)
        Assert.Equal({PermissionStatusEnum.Issued, PermissionStatusEnum.Consumed}, {status(id & "-T1"), status(id & "-T2")})
    End Sub

End Class
