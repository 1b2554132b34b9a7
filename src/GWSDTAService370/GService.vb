' Adapts the generic booking service to the 370 contractor webservice by overriding each
' _Implementation hook. Each hook resolves a ContractorService through GDataProxy.GetWebCashDesk,
' translates permission serial numbers between the local form and the contractor (AC) form via
' GDta.GGDta, calls the service, and traces the request, the response and the elapsed time on the
' session. Bookings are split by the domain read from each published ticket's properties, so one
' incoming order can lead to several BookOrders calls, one per domain. Before each booking call,
' ticket serials are rewritten so that their second and third dash-separated parts hold the
' contractor id and the cash-desk number, and the cash desk itself is read from the third part of
' a serial. All methods share the session for partner data, company codes, database and proxy, and
' use base-class helpers for errors and confirmations.
Option Explicit On

Imports GWSDTACommon
Imports GWSDTAService
Imports GDta.GDTAPersist
Imports GDTAPersist = GDta.GDTAPersist
Imports GBasic

''' <summary>
''' Specialized service implementation that handles BookOrder webservice
''' of 370 contractor. The spcialization regarding to the base BookingService
''' is given by the special format for cashdesk ids and domain numbers in the
''' 370 contractor.
''' </summary>
''' <remarks></remarks>
Public Class GService
    Inherits GWSDTAService.GService

    ''' <summary>
    ''' Maps each incoming serial to its contractor form before unblocking, then maps the serials in
    ''' the returned errors back to local form. A serial whose lookup returns False is left out of
    ''' the request entirely. A lookup that succeeds with an empty result sends the original serial
    ''' instead. Example: for inputs A and B, where A maps to A' and B's lookup fails, only A' is
    ''' sent.
    ''' </summary>
    Protected Overrides Function UnblockPermissions_Implementation(ByVal requestId As String,
                                                                   ByVal PermissionSerialNumbers() As String) As GWSDTACommon.PermissionError()
        ' The web cash desk is chosen by the partner company code and the partner's own cash-desk
        ' code, not by any serial. The booking and cancel paths choose it differently.
        Dim cdkService As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(session.pc.Partner_CompanyCode.Value, session.partner.CashDeskCode.Value))

        ' Call 370 contractor's webservice
        Dim tac370PermSerialNos As List(Of String) = New List(Of String)
        For Each permSerialNo As String In PermissionSerialNumbers
            Dim tacPermSerialNo As String = String.Empty
            If GDta.GGDta.GetACPermissionSerialNumber(New GBString(permSerialNo), session.mdb, tacPermSerialNo) Then
                If Not String.IsNullOrEmpty(tacPermSerialNo) Then
                    tac370PermSerialNos.Add(tacPermSerialNo)
                Else
                    tac370PermSerialNos.Add(permSerialNo)
                End If
            End If
        Next

        ' The traced request holds the contractor serials exactly as they are sent.
        session.TraceToBookerFlow(requestId, tac370PermSerialNos)

        ' calling the webservice
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Dim errors() As PermissionError = cdkService.UnblockPermissions(tac370PermSerialNos.ToArray())

        ' log the time until we received seats informations
        session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from 370 server (duration={0:0.00}s)", watch.Elapsed.TotalSeconds))

        ' The response is traced before its serials are mapped back, so the log shows contractor
        ' serials.
        session.TraceFromBookerFlow(requestId, errors)

        ' change permission serial number
        For Each _err As PermissionError In errors
            Dim permSerialNo As String = String.Empty
            ' The lookup runs in the reverse direction and changes the returned error objects in
            ' place. An error whose serial has no local counterpart, or maps to an empty string,
            ' keeps the contractor serial it came with.
            If (GDta.GGDta.GetPermissionSerialNumber(New GBString(_err.PermissionSerialNumber), session.mdb, permSerialNo)) Then
                If Not String.IsNullOrEmpty(permSerialNo) Then
                    _err.PermissionSerialNumber = permSerialNo
                End If
            End If
        Next

        ' forwarding the response from the 370 server
        Return errors
    End Function

    ''' <summary>
    ''' Passes the call items to the contractor unchanged, with the request and response traced; no
    ''' serial mapping is done here.
    ''' </summary>
    Protected Overrides Function BlockIdentifications_Implementation(ByVal requestId As String,
                                                                     ByVal BlockIdentificationCallItems() As GWSDTACommon.BlockIdentificationCallItem) As GWSDTACommon.IdentificationError()
        Dim cdkService As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(session.pc.Partner_CompanyCode.Value, session.partner.CashDeskCode.Value))

        session.TraceToBookerFlow(requestId, BlockIdentificationCallItems)

        ' calling the webservice
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Dim errors() As IdentificationError = cdkService.BlockIdentifications(BlockIdentificationCallItems)

        ' log the time until we received seats informations
        session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from 370 server (duration={0:0.00}s)", watch.Elapsed.TotalSeconds))

        session.TraceFromBookerFlow(requestId, errors)

        ' forwarding the response from the 370 server
        Return errors
    End Function

    ''' <summary>
    ''' Rewrites each call item's serial in place to its contractor form when the lookup succeeds
    ''' with a non-empty, different value; otherwise the item keeps its serial. Unlike
    ''' UnblockPermissions, no item is ever dropped. The caller's call item objects are modified, so
    ''' after return they hold contractor serials.
    ''' </summary>
    Protected Overrides Function BlockPermissions_Implementation(requestId As String,
                                                                 ByVal BlockPermissionCallItems() As GWSDTACommon.BlockPermissionCallItem) As GWSDTACommon.PermissionError()
        Dim cdkService As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(session.pc.Partner_CompanyCode.Value, session.partner.CashDeskCode.Value))
        ' Records whether any serial was replaced. The reverse mapping of the returned errors runs
        ' only when this is True.
        Dim hasPermSerialNumberReplacement As Boolean = False

        For Each blockPerCallItem As BlockPermissionCallItem In BlockPermissionCallItems
            ' replace permission serial number if necessary (dtaPermNumber to acPermNumber)
            Dim acPermSerialNumber As String = String.Empty
            If GDta.GGDta.GetACPermissionSerialNumber(New GBString(blockPerCallItem.PermissionSerialNumber), session.mdb, acPermSerialNumber) _
            AndAlso Not String.IsNullOrEmpty(acPermSerialNumber) _
            AndAlso blockPerCallItem.PermissionSerialNumber <> acPermSerialNumber Then
                blockPerCallItem.PermissionSerialNumber = acPermSerialNumber
                hasPermSerialNumberReplacement = True
            End If
        Next

        ' Timing starts before the request trace, so the logged duration includes writing that
        ' trace.
        Dim watch As Stopwatch = Stopwatch.StartNew()

        ' output xml to log
        session.TraceToBookerFlow(requestId, BlockPermissionCallItems)

        ' calling the webservice
        Dim errors() As GWSDTACommon.PermissionError = cdkService.BlockPermissions(BlockPermissionCallItems)

        ' log the time until we received seats informations
        session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from 370 server (duration={0:0.00}s)", watch.Elapsed.TotalSeconds))

        ' output xml to log
        session.TraceFromBookerFlow(requestId, errors)

        ' change permission serial number
        If hasPermSerialNumberReplacement Then
            ' Every returned error is looked up, not only those for items that were replaced. An
            ' error whose lookup fails or yields an empty string keeps its serial.
            For Each _err As PermissionError In errors
                Dim permSerialNo As String = String.Empty
                If (GDta.GGDta.GetPermissionSerialNumber(New GBString(_err.PermissionSerialNumber), session.mdb, permSerialNo)) Then
                    If Not String.IsNullOrEmpty(permSerialNo) Then
                        _err.PermissionSerialNumber = permSerialNo
                    End If
                End If
            Next
        End If

        ' forwarding the response from the 370 server
        Return errors
    End Function

    ''' <summary>
    ''' Handles this partners ordering management, with special handling of domains since more than
    ''' 10 cashdesks are used and more than 10 domains residing on one cashDesk.
    ''' </summary>
    ''' <param name="requestId"></param>
    ''' <param name="orderId"></param>
    ''' <param name="sellerId"></param>
    ''' <param name="orderItems"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub BookTicketOrderItems_Implementation(ByVal requestId As String,
                                                                ByVal orderId As String,
                                                                ByVal sellerId As String,
                                                                ByVal orderItems As List(Of GDTAPersist.TicketOrderItem))
        ' Set from the first kept ticket item across the whole order, not per domain. It is then
        ' passed to every GetNewOrderInformation call, so all domain groups use this one cash desk
        ' for their seller lookup. -1 means no kept item has had a parsable serial yet.
        Dim cashDeskId As Integer = -1
        ' Both dictionaries are keyed by domain and filled together, so every key in
        ' orderInformations also has a list here.
        Dim ticketOrderItemsAllDomain As Dictionary(Of Integer, List(Of GWSDTACommon.TicketOrderItem)) = New Dictionary(Of Integer, List(Of GWSDTACommon.TicketOrderItem))
        Dim orderInformations As Dictionary(Of Integer, GWSDTACommon.OrderInformation) = New Dictionary(Of Integer, GWSDTACommon.OrderInformation)
        ' Maps ticket item id to the persisted ticket item for every item that is sent. After
        ' booking it is used to store the contractor serial and to route per-item confirmations
        ' back. A repeated id keeps the last item.
        Dim filteredTicketItem As Dictionary(Of String, GDTAPersist.TicketItem) = New Dictionary(Of String, GDTAPersist.TicketItem)

        For Each ticketOrderItem As GDTAPersist.TicketOrderItem In orderItems
            Dim publishedTicket As GDta.GDTAPersist.PublishedTicket = session.proxy.GetPublishedTicket(ticketOrderItem, PersistenceDepthEnum.BookingDepth)
            ' Built before the null check: WPropertySet accepts Nothing and then reports IsValid
            ' as False.
            Dim propertySet As WPropertySet = New WPropertySet(publishedTicket)

            ' The three checks run in this order so that IsControlled is never read on a missing
            ' ticket. Each failure sets its error on the whole order item through SetConfirmations
            ' and skips to the next order item.
            If publishedTicket Is Nothing Then
                SetConfirmations(ticketOrderItem, GetErrorInfo(ErrorCodeEnum.PublishedTicketNotFound))
                Continue For
            End If

            If Not publishedTicket.IsControlled Then
                SetConfirmations(ticketOrderItem, GetErrorInfo(ErrorCodeEnum.ExternalOrderItem))
                Continue For
            End If

            If Not propertySet.IsValid Then
                SetConfirmations(ticketOrderItem, GetErrorInfo(ErrorCodeEnum.PublishedPropertyIsMissing))
                Continue For
            End If

            Dim filteredTicketItems As List(Of GDTAPersist.TicketItem) = New List(Of GDTAPersist.TicketItem)

            ' Items booked without identification are rejected one at a time with
            ' ExternalOrderItem, while the other items of the same order item still go ahead.
            For Each ticketItem As GDTAPersist.TicketItem In ticketOrderItem.TicketItems
                'if the dataCarrierDescriptor is null or something else
                If ticketItem.IsBookingWithoutIdentification Then
                    'return eHS error code for error because eacx370 demand the DCD
                    SetConfirmation(ticketItem, GetErrorInfo(ErrorCodeEnum.ExternalOrderItem))
                Else
                    filteredTicketItems.Add(ticketItem)

                    filteredTicketItem(ticketItem.Id) = ticketItem

                    ' Only the first kept item sets the cash desk. If its serial does not parse,
                    ' the value stays -1 and the next kept item is tried.
                    If cashDeskId = -1 Then
                        cashDeskId = GetCashDeskIdFromPermissionSerialNumber(ticketItem.PermissionSerialNumber)
                    End If
                End If
            Next

            ' An order item whose ticket items were all rejected adds nothing. If that happens for
            ' every item of a domain, no group is created for that domain and no booking call is
            ' made.
            If filteredTicketItems.Count > 0 Then
                If Not orderInformations.ContainsKey(propertySet.Domain) Then
                    ' The first order item of a new domain creates the group, and later items of
                    ' the same domain are appended to it. Example: order items in domains 3, 5 and
                    ' 3 give two groups, 3 with two order items and 5 with one.
                    orderInformations(propertySet.Domain) = GetNewOrderInformation(orderId, propertySet.Domain, cashDeskId)
                    ticketOrderItemsAllDomain(propertySet.Domain) = New List(Of GWSDTACommon.TicketOrderItem)
                End If

                ticketOrderItemsAllDomain(propertySet.Domain).Add(GetNewTicketOrderItem(ticketOrderItem, filteredTicketItems, propertySet))
            End If
        Next

        ' Makes one BookOrder370 call per domain, in dictionary key order. An exception from any
        ' call ends the loop, so later domains are neither booked nor confirmed.
        For Each domain As Integer In orderInformations.Keys
            Dim orderInformation As GWSDTACommon.OrderInformation = orderInformations(domain)
            ' The order items are attached only here, after all items have been grouped.
            orderInformation.Order.OrderItems = ticketOrderItemsAllDomain(domain).ToArray()
            ' BookOrder370 rewrites the serials of these same request objects before sending them,
            ' so the loop below reads the rewritten values.
            Dim confirmations() As GWSDTACommon.AbstractOrderItemConfirmation = BookOrder370(requestId, orderInformation, domain).OrderItemConfirmations

            ' save assigned permission serial number assigned by the contractor for ticket items.
            For Each orderItem As GWSDTACommon.OrderItem In orderInformation.Order.OrderItems
                If TypeOf orderItem Is GWSDTACommon.TicketOrderItem Then
                    Dim ticketOrderItem As GWSDTACommon.TicketOrderItem = CType(orderItem, GWSDTACommon.TicketOrderItem)
                    For Each ticketItem As GWSDTACommon.TicketItem In ticketOrderItem.TicketItems
                        ' Stores the serial held on the request item after booking as the
                        ' persisted item's ACPermissionSerialNumber. Items with no serial, or ids
                        ' that were never sent, are skipped.
                        If Not String.IsNullOrEmpty(ticketItem.PermissionSerialNumber) AndAlso filteredTicketItem.ContainsKey(ticketItem.Id) Then
                            filteredTicketItem(ticketItem.Id).ACPermissionSerialNumber = ticketItem.PermissionSerialNumber
                        End If
                    Next
                End If
            Next

            For Each confirmation As GWSDTACommon.AbstractOrderItemConfirmation In confirmations
                If TypeOf confirmation Is GWSDTACommon.TicketOrderItemConfirmation Then
                    For Each ticketItemConfirmation As GWSDTACommon.TicketItemConfirmation In CType(confirmation, GWSDTACommon.TicketOrderItemConfirmation).TicketItemConfirmations
                        ' Per-ticket confirmations are matched by ticket item id. Ids that were
                        ' not sent are ignored.
                        If filteredTicketItem.ContainsKey(ticketItemConfirmation.TicketItemID) Then
                            SetConfirmation(filteredTicketItem(ticketItemConfirmation.TicketItemID), ticketItemConfirmation)
                        End If
                    Next
                ElseIf TypeOf confirmation Is GWSDTACommon.OrderItemConfirmation Then
                    Dim orderItemConfirmation As GWSDTACommon.OrderItemConfirmation = CType(confirmation, GWSDTACommon.OrderItemConfirmation)
                    ' An order-level confirmation is applied through SetConfirmations to each
                    ' persisted order item with the same id. This works because
                    ' GetNewTicketOrderItem copies ids unchanged.
                    For Each _orderItem As GDTAPersist.TicketOrderItem In orderItems
                        If _orderItem.Id = orderItemConfirmation.OrderItemID Then
                            SetConfirmations(_orderItem, orderItemConfirmation.OrderError)
                        End If
                    Next
                    orderItemConfirmation = Nothing
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Change permssion serial number.
    ''' </summary>
    ''' <param name="oldPerId">first permission serial number</param>
    ''' <param name="cdkNum">cashdesk number</param>
    ''' <param name="poolId">domain</param>
    ''' <returns>String - new generate permission serial number</returns>
    ''' <remarks></remarks>
    Private Function ChangePermissionSerialNumber(ByVal oldPerId As String, ByVal cdkNum As Integer, ByVal poolId As Integer) As String
        Dim newPerId As String

        ' Replaces the second and third of four dash-separated parts with poolId and cdkNum,
        ' keeping the first and fourth parts. Example: oldPerId "a-12-05-9" with cdkNum 7 and
        ' poolId 3 gives "a-3-7-9". Numbers are written without padding, so a cdkNum of 5 gives
        ' "5", not "05".
        Dim perIdTokens() As String = oldPerId.Split("-"c)

        ' A serial that does not split into exactly four parts, such as "a-b-c", is returned
        ' unchanged.
        If Not perIdTokens.Length = 4 Then
            Return oldPerId
        End If

        newPerId = perIdTokens(0) + "-" + poolId.ToString + "-" + cdkNum.ToString + "-" + perIdTokens(3)

        Return newPerId
    End Function

    ''' <summary>
    ''' Sends one domain group as a single-order BookOrders call and returns its confirmation. The
    ''' cash desk is read again from this group's first serial. The partner check, web cash desk
    ''' lookup, serial rewrite and seller override then run in that order, each using the cash desk
    ''' or web cash desk found before it.
    ''' </summary>
    Private Function BookOrder370(ByVal requestId As String,
                                  ByVal orderInformation As GWSDTACommon.OrderInformation,
                                  ByVal domain As Integer) As GWSDTACommon.OrderConfirmation

        ' Example: a first serial "a-12-05-9" gives 5. A group with no serial, or whose serial
        ' does not have four parts, gives -1.
        Dim cashDeskId As Integer = GetCashDeskId(orderInformation)
        Dim cashDeskNumber As Integer = 0
        ' Applies only to an organizer partner publishing by data transfer whose own cash-desk
        ' code is numeric. The booking is refused when that code differs from the permission's
        ' cash desk. Example: code "4" with cash desk 7 throws "Permission cashdesk (07) does not
        ' match partner cashdesk (4)". A non-numeric code skips the check.
        If session.partner.Type = GDta.GDeclaration.EPartnerType.Organizer AndAlso session.pc.PublishType = GDta.GDeclaration.EPublishType.DataTransfer AndAlso Int32.TryParse(session.partner.CashDeskCode.Value, cashDeskNumber) AndAlso cashDeskNumber <> cashDeskId Then
            Dim ex As Exception = New Exception(String.Format("Permission cashdesk ({0:D2}) does not match partner cashdesk ({1})", cashDeskId, session.partner.CashDeskCode.Value))
            ' The failure is traced to the vendor flow before it is thrown.
            session.TraceToVendorFlow(requestId, ex.ToString())
            Throw ex
        End If
        ' The web cash desk is chosen by company code, domain and cash desk, so groups of
        ' different domains can use different web cash desks and contractor services.
        Dim WebCashDesk As WebCashDesk370 = GDataProxy.GetWebCashDesk(session.pc.Partner_CompanyCode.Value, domain, cashDeskId)
        Dim cdkService As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(WebCashDesk)

        ' change permission serial number to manage cases tickets maybe purchased in different globalpools and
        ' cashdesks during the same order request.
        For Each orderItem As GWSDTACommon.OrderItem In orderInformation.Order.OrderItems
            If TypeOf orderItem Is GWSDTACommon.TicketOrderItem Then
                Dim ticketOrderItem As GWSDTACommon.TicketOrderItem = DirectCast(orderItem, GWSDTACommon.TicketOrderItem)
                For Each ticketItem As GWSDTACommon.TicketItem In ticketOrderItem.TicketItems
                    If Not String.IsNullOrEmpty(ticketItem.PermissionSerialNumber) Then
                        ' The argument order matters: cashDeskId goes to cdkNum and ContractorId
                        ' goes to poolId. The serial's second part therefore becomes the web cash
                        ' desk's ContractorId and its third part the cash desk. These request
                        ' objects are shared with BookTicketOrderItems, which later persists the
                        ' rewritten values.
                        ticketItem.PermissionSerialNumber = ChangePermissionSerialNumber(ticketItem.PermissionSerialNumber, cashDeskId, WebCashDesk.ContractorId)
                    End If
                Next
            End If
        Next

        ' for the exact partner, the seller information is given by the permission
        ' for multipartner the seller information is defined by the partner configuration
        If session.partner.Type = GDta.GDeclaration.EPartnerType.Retailer Then
            ' For retailers, the seller set by GetNewOrderInformation is replaced with one built
            ' from this group's web cash desk. Other partner types keep that seller.
            orderInformation.Seller = New GWSDTACommon.Seller(WebCashDesk.TicketSellerId, WebCashDesk.TicketSellerName, WebCashDesk.PointOfSaleName)
        End If

        ' Exactly one order is sent, so only the first confirmation is returned at the end.
        Dim orderInfos() As GWSDTACommon.OrderInformation = {orderInformation}
        Dim orderConfirmations() As GWSDTACommon.OrderConfirmation

        Try
            Dim watch As Stopwatch = Stopwatch.StartNew()

            ' The domain is passed as text so the traces of different groups of one order can be
            ' told apart.
            session.TraceToBookerFlow(requestId, domain.ToString, orderInformation)
            orderConfirmations = cdkService.BookOrders(orderInfos)

            ' log the time until we received seats informations
            session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from 370 server (duration={0:0.00}s)", watch.Elapsed.TotalSeconds))

            session.TraceFromBookerFlow(requestId, domain.ToString, orderConfirmations)
        Catch ex As Exception
            ' On failure, the exception text is traced under the order id and the exception is
            ' rethrown, so BookTicketOrderItems receives it and stops.
            session.TraceFromBookerFlow(requestId, orderInformation.Order.Id, ex.ToString())
            Throw ex
        End Try

        Return orderConfirmations(0)
    End Function

    ''' <summary>
    ''' In order to remain compatible with the webservice of the given contractor, the method extract the cash-desk number
    ''' from the permissionSerialNumber of the first retailer or organizer
    ''' </summary>
    ''' <param name="orderInfo"></param>
    ''' <returns>The cash desk id or -1</returns>
    ''' <remarks></remarks>
    Private Function GetCashDeskId(ByVal orderInfo As GWSDTACommon.OrderInformation) As Integer
        ' The first non-empty serial of the group decides the cash desk. A group without any
        ' serial gives String.Empty and therefore -1.
        Dim permissionSerialNumber As String = GetFirstPermissionSerialNumber(orderInfo)
        Return GetCashDeskIdFromPermissionSerialNumber(permissionSerialNumber)
    End Function

    ''' <summary>
    ''' Peels out the cash-desk number from the permissionSerialNumber
    ''' </summary>
    ''' <param name="PermissionSerialNumber"></param>
    ''' <returns>The cash desk id or -1</returns>
    ''' <remarks></remarks>
    Private Function GetCashDeskIdFromPermissionSerialNumber(ByVal PermissionSerialNumber As String) As Integer
        ' -1 is the common "unknown" result and is also returned for null or empty input.
        If String.IsNullOrEmpty(PermissionSerialNumber) Then
            Return -1
        End If

        Dim tokens() As String = PermissionSerialNumber.Split(New Char() {"-"c})

        ' Only the four-part form is accepted, and its third part must parse as an Int32. Example:
        ' "a-12-05-9" gives 5, while "a-12-x-9" and "a-12-05" both give -1.
        If tokens IsNot Nothing AndAlso tokens.Length = 4 Then
            Dim cashDeskId As Integer = -1
            If Integer.TryParse(tokens(2), cashDeskId) Then
                Return cashDeskId
            End If
        End If
        Return -1
    End Function

    Private Function GetFirstPermissionSerialNumber(ByVal orderInfo As GWSDTACommon.OrderInformation) As String
        ' Scans the order items in order and returns the first non-empty serial of any ticket
        ' item. Non-ticket order items are skipped.
        For Each orderItem As GWSDTACommon.OrderItem In orderInfo.Order.OrderItems
            If TypeOf orderItem Is GWSDTACommon.TicketOrderItem Then
                For Each ticketItem As GWSDTACommon.TicketItem In CType(orderItem, GWSDTACommon.TicketOrderItem).TicketItems
                    If Not String.IsNullOrEmpty(ticketItem.PermissionSerialNumber) Then
                        Return ticketItem.PermissionSerialNumber
                    End If
                Next
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Picks the seller from the web cash desk for this domain. Organizers use their own configured
    ''' cash-desk code, and other partner types use the cash desk read from a permission serial.
    ''' When no web cash desk is found, a warning is traced and Nothing is returned, so the order or
    ''' cancel request may carry no seller.
    ''' </summary>
    Private Function GetSeller(ByVal domain As Integer, ByVal CashDeskId As Integer) As GWSDTACommon.Seller
        Dim cashDeskNumber As Integer

        If session.partner.Type = GDta.GDeclaration.EPartnerType.Organizer Then
            cashDeskNumber = CInt(session.partner.CashDeskCode.Value)
        Else
            cashDeskNumber = CashDeskId
        End If

        Dim WebCashDesk As WebCashDesk370 = GDataProxy.GetWebCashDesk(session.pc.Partner_CompanyCode.Value, domain, cashDeskNumber)

        If WebCashDesk Is Nothing Then
            session.Trace(LogLevel.Warning, String.Format("No seller found (domain={0})", domain))
            Return Nothing
        End If

        Return New GWSDTACommon.Seller(WebCashDesk.TicketSellerId, WebCashDesk.TicketSellerName, WebCashDesk.PointOfSaleName)
    End Function

    ''' <summary>
    ''' Organize a domain number to seller booking grouping for the entire order
    ''' </summary>
    ''' <param name="orderId"></param>
    ''' <param name="domain"></param>
    ''' <param name="CashDeskId"></param>
    ''' <returns></returns>
    ''' <remarks>We need to recalculate the order ID because of the new domain number</remarks>
    Private Function GetNewOrderInformation(ByVal orderId As String, ByVal domain As Integer, ByVal CashDeskId As Integer) As GWSDTACommon.OrderInformation
        Dim orderInformation As GWSDTACommon.OrderInformation
        orderInformation = New GWSDTACommon.OrderInformation()
        orderInformation.Seller = GetSeller(domain, CashDeskId)

        orderInformation.Order = New GWSDTACommon.Order
        With orderInformation.Order
            ' The order id combines contract company code, contract code, domain and incoming
            ' order id, so each domain group of one order gets its own id. Example: codes C and K,
            ' domain 3 and order 42 give "C-K-3-42".
            .Id = session.pc.Contract_CompanyCode.Value & "-" & session.pc.Contract_Code.Value & "-" & domain & "-" & orderId
            ' Date is the server's local time when the group is created. The payment transaction
            ' code and voucher number are sent as empty strings.
            .Date = Now
            .PaymentTransactionCode = ""
            .VoucherNumber = ""
        End With

        Return orderInformation
    End Function

    ''' <summary>
    ''' For Organizer and Retailers
    ''' recalculate the order item ID and add the seller information
    ''' </summary>
    ''' <param name="ticketOrderItem"></param>
    ''' <param name="ticketItems"></param>
    ''' <param name="propertySet"></param>
    ''' <returns></returns>
    ''' <remarks>We need to recalculate the order item ID because of the new domain number</remarks>
    Private Function GetNewTicketOrderItem(ByVal ticketOrderItem As GDTAPersist.TicketOrderItem, ByVal ticketItems As List(Of GDTAPersist.TicketItem), ByVal propertySet As WPropertySet) As GWSDTACommon.TicketOrderItem
        Dim newTicketOrderItem As GWSDTACommon.TicketOrderItem = New GWSDTACommon.TicketOrderItem()

        ' The base OrderItem fields are set through a cast. Product and consumer category come
        ' from the published ticket's Validity and Consumer properties, quantity is fixed at 1,
        ' and the ticket price is sent in euro.
        With CType(newTicketOrderItem, GWSDTACommon.OrderItem)
            ' The id is copied unchanged, which lets confirmations be matched back to the
            ' persisted order item by id.
            .Id = ticketOrderItem.Id
            .ProductId = propertySet.Validity
            .ConsumerCategoryId = propertySet.Consumer
            .PriceCategoryId = ""
            .Quantity = 1
            .UnitPrice = New GWSDTACommon.Money(ticketOrderItem.TicketPrice, GWSDTACommon.CurrencyCodeEnum.EUR)
            .OrderType = ticketOrderItem.OrderType
        End With

        With newTicketOrderItem
            .ValidFrom = ticketOrderItem.ValidFrom
            .ValidFromSpecified = ticketOrderItem.ValidFromSpecified
            .IsDepotTicket = ticketOrderItem.IsDepotTicket
        End With

        Dim result As List(Of GWSDTACommon.TicketItem) = New List(Of GWSDTACommon.TicketItem)()

        ' Only the ticket items kept by BookTicketOrderItems are passed in, so rejected items
        ' never reach the contractor.
        For Each ticketItem As GDTAPersist.TicketItem In ticketItems
            result.Add(GetNewTicketItem(ticketItem))
        Next

        newTicketOrderItem.TicketItems = result.ToArray

        Return newTicketOrderItem
    End Function

    ''' <summary>
    ''' Modifies given ticket item into a format
    ''' that is acceptable by the 370 webservice
    ''' </summary>
    ''' <param name="ticketItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNewTicketItem(ByVal ticketItem As GDTAPersist.TicketItem) As GWSDTACommon.TicketItem
        Dim newTicketItem As GWSDTACommon.TicketItem = New GWSDTACommon.TicketItem()

        With newTicketItem
            .Id = ticketItem.Id
            ' The array always has exactly one slot. When the identification is neither a data
            ' carrier nor a barcode, that slot holds Nothing and IsBookingWithoutDatacarrier
            ' becomes True.
            .Identifications = New GWSDTACommon.Identification() {GetNewIdentification(ticketItem.Identification)}
            .IsBookingWithoutDatacarrier = (.Identifications(0) Is Nothing)
            ' The serial is copied in local form; BookOrder370 rewrites it before sending.
            .PermissionSerialNumber = ticketItem.PermissionSerialNumber
            Dim lAttributes As New List(Of GWSDTACommon.Attribute)
            ' Iterates over a ToArray snapshot so matching attributes can be removed from
            ' ticketItem.Attributes inside the loop without breaking the enumeration.
            For Each attr As GDta.GDTAPersist.AbstractAttribute In ticketItem.Attributes.ToArray
                If TypeOf attr Is GDta.GDTAPersist.BinaryAttribute Then
                    Dim binaryAttribute As GDta.GDTAPersist.BinaryAttribute = DirectCast(attr, GDta.GDTAPersist.BinaryAttribute)
                    ' Only binary attributes with this type id are moved. Each is copied as a
                    ' non-variable permission attribute with its value and MIME type, then removed
                    ' from the persisted item, so a second call on the same item would not copy it
                    ' again.
                    If binaryAttribute.AttributeTypeId = "AxessComp_Binary_Type" Then
                        Dim newAttribute As New GWSDTACommon.Attribute
                        newAttribute.AttributeTypeId = binaryAttribute.AttributeTypeId
                        newAttribute.Key = attr.Key
                        newAttribute.IsVariable = False
                        newAttribute.Category = GWSDTACommon.AttributeCategoryEnum.Permission
                        newAttribute.Value = New GWSDTACommon.BinaryAttributeValue

                        Dim binaryValue As GWSDTACommon.BinaryAttributeValue = CType(newAttribute.Value, GWSDTACommon.BinaryAttributeValue)
                        binaryValue.Value = binaryAttribute.Value
                        binaryValue.Mimetype = binaryAttribute.MimeType
                        lAttributes.Add(newAttribute)
                        ticketItem.Attributes.Remove(attr)
                    End If
                End If
            Next
            ' Attributes stays unset, rather than an empty array, when nothing matched.
            If lAttributes.Count > 0 Then
                .Attributes = lAttributes.ToArray
            End If
        End With

        Return newTicketItem
    End Function

    ''' <summary>
    ''' Modifies a given identification (Barcode or DTA-DCD) into a format
    ''' that is acceptable by the 370 webservice
    ''' </summary>
    ''' <param name="identification"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNewIdentification(ByVal identification As GDTAPersist.AbstractIdentification) As GWSDTACommon.Identification
        ' Data carrier descriptors keep their chip id, serial number and Luhn number. Barcodes
        ' keep their identificator with symbology Other. Nothing, or any other type, maps to
        ' Nothing, which GetNewTicketItem treats as a booking without a data carrier.
        If TypeOf identification Is GDTAPersist.DataCarrierDescriptor Then
            Dim ident As GDTAPersist.DataCarrierDescriptor = CType(identification, GDTAPersist.DataCarrierDescriptor)
            Return New GWSDTACommon.DataCarrierDescriptor(ident.ChipId, ident.SerialNumber, ident.LuhnNumber)
        ElseIf TypeOf identification Is GDTAPersist.BarcodeIdentification Then
            Return New GWSDTACommon.BarcodeIdentification(CType(identification, GDTAPersist.BarcodeIdentification).Identificator, GWSDTACommon.BarcodeSymbologyEnum.Other)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Cancels all ticket items of one order item in a single CancelTicketItems call. A missing
    ''' published ticket or an invalid property set returns a rejection for every ticket item
    ''' without calling the contractor.
    ''' </summary>
    Protected Overrides Function CancelTicketOrderItem_Implementation(ByVal requestId As String,
                                                                      ByVal ticketOrderItem As GDta.GDTAPersist.TicketOrderItem) As GWSDTACommon.CancelationError()
        Dim publishedTicket As GDta.GDTAPersist.PublishedTicket = session.proxy.GetPublishedTicket(ticketOrderItem, PersistenceDepthEnum.BookingDepth)
        Dim propertySet As WPropertySet = New WPropertySet(publishedTicket)

        If publishedTicket Is Nothing Then
            Return GetRejectedCancelation(ticketOrderItem, GetErrorInfo(ErrorCodeEnum.PublishedTicketNotFound))
        End If

        If Not propertySet.IsValid Then
            Return GetRejectedCancelation(ticketOrderItem, GetErrorInfo(ErrorCodeEnum.PublishedPropertyIsMissing))
        End If

        ' We only need one cashDesk so we find it for some TicketItem from ticketOrderItem
        Dim cashDeskId As Integer = -10
        Dim ticketIdentifiers As List(Of GWSDTACommon.TicketIdentifier) = New List(Of GWSDTACommon.TicketIdentifier)

        For Each ticketItem As GDta.GDTAPersist.TicketItem In ticketOrderItem.TicketItems
            ' Each item is identified by its contractor reservation number, and its cancellation
            ' date is the local time of this call.
            Dim _TicketIdentifier As GWSDTACommon.TicketIdentifier = New GWSDTACommon.TicketIdentifier(ticketItem.Id, ticketItem.ACReservationNumber)
            _TicketIdentifier.CancellationDate = DateTime.Now
            ticketIdentifiers.Add(_TicketIdentifier)

            ' -10 marks "not yet looked up" and is distinct from the -1 the parser returns. Only
            ' the first ticket item's serial is used, even when it gives -1.
            If cashDeskId = -10 Then
                cashDeskId = GetCashDeskIdFromPermissionSerialNumber(ticketItem.PermissionSerialNumber)
            End If
        Next

        Dim ticketItemIdentifier As GWSDTACommon.TicketItemIdentifier = New GWSDTACommon.TicketItemIdentifier()
        ticketItemIdentifier.TicketOrderItemID = ticketOrderItem.Id
        ' The cancellation price is always sent as zero euro.
        ticketItemIdentifier.CancelationPrice = New GWSDTACommon.Money(0D, GWSDTACommon.CurrencyCodeEnum.EUR)
        ticketItemIdentifier.TicketItems = ticketIdentifiers.ToArray()
        ' The seller and the web cash desk are both chosen by the ticket's domain and the cash
        ' desk found above.
        ticketItemIdentifier.Seller = GetSeller(propertySet.Domain, cashDeskId)

        Dim WebCashDesk As WebCashDesk370 = GDataProxy.GetWebCashDesk(session.pc.Partner_CompanyCode.Value, propertySet.Domain, cashDeskId)
        Dim cdkService As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(WebCashDesk)

        Dim watch As Stopwatch = Stopwatch.StartNew()

        session.TraceToBookerFlow(requestId, ticketItemIdentifier)
        Dim errors() As GWSDTACommon.CancelationError = cdkService.CancelTicketItems(New GWSDTACommon.TicketItemIdentifier() {ticketItemIdentifier})

        ' log the time until we received seats informations
        session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from 370 server (duration={0:0.00}s)", watch.Elapsed.TotalSeconds))

        session.TraceFromBookerFlow(requestId, errors)

        Return errors
    End Function

    ''' <summary>
    ''' Builds one error per ticket item, all with the same error information. Unlike the contractor
    ''' request, it uses the local ReservationNumber.
    ''' </summary>
    Private Function GetRejectedCancelation(ByVal ticketOrderItem As GDta.GDTAPersist.TicketOrderItem, ByVal errInfo As GWSDTACommon.ErrorInformation) As GWSDTACommon.CancelationError()
        Dim cancelationErrors As List(Of GWSDTACommon.CancelationError) = New List(Of GWSDTACommon.CancelationError)()

        For Each ticketItem As GDta.GDTAPersist.TicketItem In ticketOrderItem.TicketItems
            cancelationErrors.Add(New GWSDTACommon.CancelationError(ticketItem.Id, ticketItem.ReservationNumber, errInfo))
        Next

        Return cancelationErrors.ToArray
    End Function

    ''' <summary>
    ''' Uses the web cash desk found by company code alone. No request trace is written because the
    ''' call has no arguments.
    ''' </summary>
    Protected Overrides Function CheckOnlineStatus_Implementation(ByVal requestId As String) As GWSDTACommon.AccessLocationItem()
        Dim WebCashDesk As WebCashDesk370 = GDataProxy.GetWebCashDesk(session.pc.Partner_CompanyCode.Value)
        Dim cdkService As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(WebCashDesk)

        Dim watch As Stopwatch = Stopwatch.StartNew()

        Dim accessLocationItems() As AccessLocationItem = cdkService.CheckOnlineStatus()

        ' log the time until we received seats informations
        session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from 370 server (duration={0:0.00}s)", watch.Elapsed.TotalSeconds))

        session.TraceFromBookerFlow(requestId, accessLocationItems)

        Return accessLocationItems
    End Function

    ''' <summary>
    ''' Maps each identifier's serial to contractor form before asking for the consumption status.
    ''' The results are returned without mapping any serials back.
    ''' </summary>
    Protected Overrides Function CheckIdentifiersConsumptionStatus_Implementation(ByVal requestId As String, ByVal identifiers As List(Of GDta.GDTAPersist.ConsumptionIdentifier)) As GWSDTACommon.ConsumptionItem()
        Dim cdkService As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(session.pc.Partner_CompanyCode.Value, session.partner.CashDeskCode.Value))
        Dim wsIdentifiers As List(Of GWSDTACommon.ConsumptionIdentifier) = New List(Of GWSDTACommon.ConsumptionIdentifier)()

        For Each identifier As GDta.GDTAPersist.ConsumptionIdentifier In identifiers
            Dim tacPermSerialNo As String = String.Empty
            ' The lookup's Boolean result is ignored: whatever the output holds afterwards,
            ' starting from String.Empty, is sent as the serial.
            GDta.GGDta.GetACPermissionSerialNumber(New GBString(identifier.PermissionSerialNumber), session.mdb, tacPermSerialNo)
            wsIdentifiers.Add(New GWSDTACommon.ConsumptionIdentifier(identifier.TicketItemId, identifier.ACReservationId, tacPermSerialNo))
        Next

        Dim watch As Stopwatch = Stopwatch.StartNew()

        session.TraceToBookerFlow(requestId, wsIdentifiers)

        Dim consumptionItems() As GWSDTACommon.ConsumptionItem = cdkService.CheckOrderConsumptionStatus(wsIdentifiers.ToArray())

        ' log the time until we received seats informations
        session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from 370 server (duration={0:0.00}s)", watch.Elapsed.TotalSeconds))

        session.TraceFromBookerFlow(requestId, consumptionItems)

        Return consumptionItems
    End Function

    ''' <summary>
    ''' Returns Nothing in three cases: the serial cannot be mapped to contractor form, the
    ''' contractor returns nothing, or TranslatePermissionFields fails.
    ''' </summary>
    Protected Overrides Function GetPermission_Implementation(ByVal requestId As String, ByVal permissionSerialNumber As String) As GWSDTACommon.Permission
        Dim cdkService As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(session.pc.Partner_CompanyCode.Value, session.partner.CashDeskCode.Value))

        ' get contractor permission serial number
        Dim tacPermSerialNo As String = String.Empty
        If Not (GDta.GGDta.GetACPermissionSerialNumber(New GBString(permissionSerialNumber), session.mdb, tacPermSerialNo)) Then
            ' return null if conversion from dtaPermSerialNo to acPermSerialNo fails.
            Return Nothing
        End If

        ' The trace holds the contractor serial, not the one the caller passed.
        session.TraceToBookerFlow(requestId, tacPermSerialNo)

        ' calling the webservice
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Dim per As GWSDTACommon.Permission = cdkService.GetPermission(tacPermSerialNo)

        ' log the time until we received seats Informations
        session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from 370 server (duration={0:0.00}s)", watch.Elapsed.TotalSeconds))

        session.TraceFromBookerFlow(requestId, per)

        ' Translation runs only on a non-null permission and changes that permission in place.
        If Not per Is Nothing AndAlso Not TranslatePermissionFields(per) Then
            Return Nothing
        End If
        ' forwarding the response from the 370 server
        Return per
    End Function

    ''' <summary>
    ''' Maps the permission's contractor serial back to local form and finds the sold ticket order
    ''' item for it. It then copies the published ticket's ValidityCategoryId onto the permission in
    ''' place. Returns False, with an audit log entry, when either lookup finds nothing. The reverse
    ''' serial lookup's own result is not checked.
    ''' </summary>
    Private Function TranslatePermissionFields(ByRef permission As GWSDTACommon.Permission) As Boolean
        Dim dtaPermNo As String = String.Empty
        GDta.GGDta.GetPermissionSerialNumber(New GBString(permission.SerialNumber), session.mdb, dtaPermNo)
        ' we are sure to get a ticketOrderItem here, since this is running at partners in 370
        Dim orderItem As GDTAPersist.AbstractOrderItem = GDTAPersist.AbstractOrderItem.RetrieveFromPermission(session.partner, dtaPermNo, GDta.GDeclaration.EOperationType.Sale, PersistenceDepthEnum.DB_ReadOnlyDepth, session.mdb)
        ' No order item, or one that is not a ticket order item, fails the translation; the
        ' failure is logged under the contractor serial.
        If orderItem Is Nothing OrElse Not TypeOf orderItem Is GDTAPersist.TicketOrderItem Then
            session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId(GetErrorInfo(ErrorCodeEnum.NoItemFoundWithPermissionId).ErrorMessage, permission.SerialNumber))
            'this should never happen, the permission it comes from an Item we sold
            Return False
        End If
        ' Read-only persistence depth is used here, unlike the booking depth used by the booking
        ' and cancel paths.
        Dim publishedTicket As GDta.GDTAPersist.PublishedTicket = session.proxy.GetPublishedTicket(CType(orderItem, GDTAPersist.TicketOrderItem), PersistenceDepthEnum.DB_ReadOnlyDepth)
        If publishedTicket Is Nothing Then
            session.AddNewAuditLog(LogLevel.Error, GetErrorInfo(ErrorCodeEnum.PublishedTicketNotFound).ErrorMessage)
            Return False
        End If
        ' other fields of the permission need not be modified
        permission.ValidityCategoryId = publishedTicket.ValidityCategoryId
        Return True
    End Function

    ''' <summary>
    ''' Passes the query to the contractor unchanged and keeps only the permissions that
    ''' TranslatePermissionFields accepts. A null response, an empty one, or one where every
    ''' permission fails translation is returned as Nothing, never as an empty array.
    ''' </summary>
    Protected Overrides Function GetPermissions_Implementation(requestId As String, Identification As GWSDTACommon.Identification, StartDate As Date, StartDateSpecified As Boolean, EndDate As Date, EndDateSpecified As Boolean, OnlyValidOnes As Boolean) As GWSDTACommon.Permission()
        Dim cdkService As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(session.pc.Partner_CompanyCode.Value, session.partner.CashDeskCode.Value))

        ' calling the webservice
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Dim permissions() As GWSDTACommon.Permission = cdkService.GetPermissions(Identification, StartDate, StartDateSpecified, EndDate, EndDateSpecified, OnlyValidOnes)

        ' log the time until we received seats Informations
        session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from 370 server (duration={0:0.00}s)", watch.Elapsed.TotalSeconds))

        session.TraceFromBookerFlow(requestId, permissions)

        Dim listPermissions As List(Of GWSDTACommon.Permission) = New List(Of GWSDTACommon.Permission)()
        If Not permissions Is Nothing Then
            For Each per As GWSDTACommon.Permission In permissions
                ' Each accepted permission has already been updated in place; rejected permissions
                ' are dropped from the result.
                If TranslatePermissionFields(per) Then
                    listPermissions.Add(per)
                End If
            Next

            If listPermissions.Count > 0 Then
                Return listPermissions.ToArray
            End If
        End If
        ' forwarding the null response from 370 server
        Return Nothing
    End Function

    ''' <summary>
    ''' Passes the identifications to the contractor unchanged, with the request and response traced
    ''' and the answer forwarded as is.
    ''' </summary>
    Protected Overrides Function UnblockIdentifications_Implementation(ByVal requestId As String, ByVal Identifications() As GWSDTACommon.Identification) As GWSDTACommon.IdentificationError()
        Dim cdkService As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(session.pc.Partner_CompanyCode.Value, session.partner.CashDeskCode.Value))

        session.TraceToBookerFlow(requestId, Identifications)

        ' calling the webservice
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Dim IdenErrors() As GWSDTACommon.IdentificationError = cdkService.UnblockIdentifications(Identifications)

        ' log the time until we received seats information
        session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from 370 server (duration={0:0.00}s)", watch.Elapsed.TotalSeconds))

        ' output xml to log
        session.TraceFromBookerFlow(requestId, IdenErrors)

        ' forwarding the response from 370 server
        Return IdenErrors
    End Function

    ''' <summary>
    ''' Only passes the session to the base class, which provides the session used by every method
    ''' here.
    ''' </summary>
    Public Sub New(ByVal session As GWSDTAService.GSession)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' Reads the 370-Domain, 370-Consumer and 370-Validity properties from a published ticket. A
    ''' Nothing ticket leaves every property at its default, so IsValid is False.
    ''' </summary>
    Private Class WPropertySet
        Public ReadOnly Property Domain As Integer
        Public ReadOnly Property Consumer As String
        Public ReadOnly Property Validity As String
        Public ReadOnly Property IsValid As Boolean

        Public Sub New(ByVal p As GDTAPersist.PublishedTicket)
            If p IsNot Nothing Then
                Dim domainText As String = String.Empty
                ' When a key appears more than once, the last value wins; other keys are ignored.
                For Each pt As GDTAPersist.PublishedProperty In p.Properties
                    Select Case pt.Key
                        Case "370-Domain"
                            domainText = pt.Value
                        Case "370-Consumer"
                            Me._Consumer = pt.Value
                        Case "370-Validity"
                            Me._Validity = pt.Value
                    End Select
                Next

                ' IsValid requires non-empty consumer and validity values and domain text that
                ' parses as an Int32, with Domain as the parse target. Example: domain text "x",
                ' or a missing validity property, gives False.
                Me._IsValid = (Not String.IsNullOrEmpty(Me.Consumer) AndAlso
                                Not String.IsNullOrEmpty(Me.Validity) AndAlso
                                Int32.TryParse(domainText, Me.Domain))
            End If
        End Sub
    End Class

End Class
