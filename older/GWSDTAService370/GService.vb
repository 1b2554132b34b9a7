' Connects partner sessions to a contractor booking service: it translates permission serial
' numbers, regroups ticket order items by booking domain and maps the service's replies back onto
' local items. Most operations resolve a contractor service from the session's partner company
' code and cash desk code. They then send the request between TraceToBookerFlow and
' TraceFromBookerFlow calls and return the reply. Serials are converted with
' GetACPermissionSerialNumber before sending and with GetPermissionSerialNumber on the way back.
' Booking reads the "370-" published ticket properties through WPropertySet, builds one order per
' domain and books each through BookOrder370. BookOrder370 picks the cash desk from the third
' dash-separated segment of the first serial and rewrites every serial for that desk.
Imports GDta.GDTAPersist

Public Class GService

    Inherits GWSDTAService.GService

#Region " Constructor "

    Public Sub New(ByVal session As GWSDTAService.GSession)
        MyBase.New(session)
    End Sub

#End Region

    ''' <summary>
    ''' Only serials whose lookup succeeds with a non-empty, different value are replaced. The conv
    ''' flag records whether any was replaced, so that the reverse lookup on the results runs only
    ''' when at least one outgoing serial changed.
    ''' </summary>
    Protected Overrides Function BlockPermissions_Implementation(ByVal requestId As String, ByVal BlockPermissionCallItems() As GWSDTACommon.BlockPermissionCallItem) As GWSDTACommon.PermissionError()

        Dim cs As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(Me.session.pc.Partner_CompanyCode.Value, Me.Session.partner.CashDeskCode.Value))
        Dim conv As Boolean = False

        For Each bpci As GWSDTACommon.BlockPermissionCallItem In BlockPermissionCallItems
            Dim acSN As String = String.Empty
            If GDta.GGDta.GetACPermissionSerialNumber(New GBasic.GBString(bpci.PermissionSerialNumber), Me.Session.mdb, acSN) AndAlso String.IsNullOrEmpty(acSN) = False Then
                If bpci.PermissionSerialNumber <> acSN Then
                    bpci.PermissionSerialNumber = acSN
                    conv = True
                End If
            End If
        Next

        Me.session.TraceToBookerFlow(requestId, BlockPermissionCallItems)
        Dim result As GWSDTACommon.PermissionError() = cs.BlockPermissions(BlockPermissionCallItems)
        Me.session.TraceFromBookerFlow(requestId, result)

        If conv = True Then
            ' Each returned error's serial is mapped back with the reverse lookup. Errors whose
            ' lookup fails or yields an empty value keep the service's serial.
            For Each pe As GWSDTACommon.PermissionError In result
                Dim pSN As String = String.Empty
                If GDta.GGDta.GetPermissionSerialNumber(New GBasic.GBString(pe.PermissionSerialNumber), Me.session.mdb, pSN) AndAlso String.IsNullOrEmpty(pSN) = False Then
                    pe.PermissionSerialNumber = pSN
                End If
            Next
        End If

        Return result

    End Function

    ''' <summary>
    ''' Builds the outgoing identifiers from ticket item id, reservation id and the mapped serial.
    ''' The lookup's Boolean result is not checked, so whatever acSN holds after the call is sent,
    ''' starting from String.Empty.
    ''' </summary>
    Protected Overrides Function CheckIdentifiersConsumptionStatus_Implementation(ByVal requestId As String, _
                                                                                  ByVal identifiers As List(Of GDta.GDTAPersist.ConsumptionIdentifier)) As GWSDTACommon.ConsumptionItem()

        Dim cs As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(Me.session.pc.Partner_CompanyCode.Value, Me.session.partner.CashDeskCode.Value))

        Dim gwsIdentifiers As New List(Of GWSDTACommon.ConsumptionIdentifier)
        For Each id As GDta.GDTAPersist.ConsumptionIdentifier In identifiers
            Dim acSN As String = String.Empty
            GDta.GGDta.GetACPermissionSerialNumber(New GBasic.GBString(id.PermissionSerialNumber), Me.session.mdb, acSN)
            gwsIdentifiers.Add(New GWSDTACommon.ConsumptionIdentifier(id.TicketItemId, id.ACReservationId, acSN))
        Next

        Me.session.TraceToBookerFlow(requestId, gwsIdentifiers)
        Dim result() As GWSDTACommon.ConsumptionItem = cs.CheckOrderConsumptionStatus(gwsIdentifiers.ToArray)
        Me.session.TraceFromBookerFlow(requestId, result)
        Return result
    End Function

    ''' <summary>
    ''' Unlike the other calls, the web cash desk here is resolved from the partner company code
    ''' alone. Only the reply is traced, because no request payload is sent.
    ''' </summary>
    Protected Overrides Function CheckOnlineStatus_Implementation(ByVal requestId As String) As GWSDTACommon.AccessLocationItem()

        Dim cs As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(Me.session.pc.Partner_CompanyCode.Value))

        Dim result() As GWSDTACommon.AccessLocationItem = cs.CheckOnlineStatus()
        Me.session.TraceFromBookerFlow(requestId, result)
        Return result

    End Function

    ''' <summary>
    ''' Identifications are passed to the service unchanged. No serial mapping applies here.
    ''' </summary>
    Protected Overrides Function BlockIdentifications_Implementation(ByVal requestId As String, _
                                                                     ByVal BlockIdentificationCallItems() As GWSDTACommon.BlockIdentificationCallItem) As GWSDTACommon.IdentificationError()

        Dim cs As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(Me.session.pc.Partner_CompanyCode.Value, Me.session.partner.CashDeskCode.Value))

        Me.session.TraceToBookerFlow(requestId, BlockIdentificationCallItems)
        Dim result() As GWSDTACommon.IdentificationError = cs.BlockIdentifications(BlockIdentificationCallItems)
        Me.session.TraceFromBookerFlow(requestId, result)
        Return result

    End Function

    Protected Overrides Function UnblockIdentifications_Implementation(ByVal requestId As String, ByVal Identifications() As GWSDTACommon.Identification) As GWSDTACommon.IdentificationError()

        Dim cs As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(Me.session.pc.Partner_CompanyCode.Value, Me.Session.partner.CashDeskCode.Value))

        Me.session.TraceToBookerFlow(requestId, Identifications)
        Dim result() As GWSDTACommon.IdentificationError = cs.UnblockIdentifications(Identifications)
        Me.session.TraceFromBookerFlow(requestId, result)
        Return result

    End Function

    ''' <summary>
    ''' A serial whose lookup returns False is not sent at all. A successful lookup with an empty
    ''' result sends the original serial. A non-empty result sends the mapped one. The reverse
    ''' mapping on the results runs unconditionally, unlike BlockPermissions.
    ''' </summary>
    Protected Overrides Function UnblockPermissions_Implementation(ByVal requestId As String, ByVal PermissionSerialNumbers() As String) As GWSDTACommon.PermissionError()

        Dim cs As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(Me.session.pc.Partner_CompanyCode.Value, Me.Session.partner.CashDeskCode.Value))

        Dim psn As New List(Of String)
        For Each p As String In PermissionSerialNumbers
            Dim acSN As String = String.Empty
            If GDta.GGDta.GetACPermissionSerialNumber(New GBasic.GBString(p), Me.session.mdb, acSN) Then
                If String.IsNullOrEmpty(acSN) = False Then
                    psn.Add(acSN)
                Else
                    psn.Add(p)
                End If
            End If
        Next

        Me.session.TraceToBookerFlow(requestId, psn)
        Dim result() As GWSDTACommon.PermissionError = cs.UnblockPermissions(psn.ToArray)
        Me.session.TraceFromBookerFlow(requestId, result)

        For Each pe As GWSDTACommon.PermissionError In result
            Dim permSN As String = String.Empty
            If GDta.GGDta.GetPermissionSerialNumber(New GBasic.GBString(pe.PermissionSerialNumber), Me.session.mdb, permSN) AndAlso String.IsNullOrEmpty(permSN) = False Then
                pe.PermissionSerialNumber = permSN
            End If
        Next

        Return result

    End Function

    ''' <summary>
    ''' Every returned permission must pass TranslatePermissionFields, and those that fail are
    ''' dropped. Nothing is returned when the service returns Nothing, an empty array, or no
    ''' permission survives translation.
    ''' </summary>
    Protected Overrides Function GetPermissions_Implementation(ByVal requestId As String, _
                                      ByVal Identification As GWSDTACommon.Identification, _
                                      ByVal StartDate As Date, ByVal StartDateSpecified As Boolean, _
                                      ByVal EndDate As Date, ByVal EndDateSpecified As Boolean, _
                                      ByVal OnlyValidOnes As Boolean) As GWSDTACommon.Permission()

        Dim cs As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(Me.session.pc.Partner_CompanyCode.Value, Me.Session.partner.CashDeskCode.Value))

        Dim gwsPs() As GWSDTACommon.Permission = cs.GetPermissions(Identification, StartDate, StartDateSpecified, EndDate, EndDateSpecified, OnlyValidOnes)
        Me.session.TraceFromBookerFlow(requestId, gwsPs)

        Dim permissions As New List(Of GWSDTACommon.Permission)
        If gwsPs IsNot Nothing Then
            For Each gwsP As GWSDTACommon.Permission In gwsPs
                Dim transPer As GWSDTACommon.Permission = gwsP
                If TranslatePermissionFields(transPer) Then
                    permissions.Add(transPer)
                End If
            Next
            If permissions.Count > 0 Then Return permissions.ToArray
        End If
        Return Nothing

    End Function

    Protected Overrides Function GetPermission_Implementation(ByVal requestId As String, _
                                                              ByVal permissionSerialNumber As String) As GWSDTACommon.Permission

        Dim cs As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(GDataProxy.GetWebCashDesk(Me.session.pc.Partner_CompanyCode.Value, Me.Session.partner.CashDeskCode.Value))

        ' psn remains String.Empty when the lookup fails to fill it, and that value is then what
        ' the service is asked for.
        Dim psn As String = String.Empty
        GDta.GGDta.GetACPermissionSerialNumber(New GBasic.GBString(permissionSerialNumber), Me.session.mdb, psn)
        Me.session.TraceToBookerFlow(requestId, psn)
        Dim gwsP As GWSDTACommon.Permission = cs.GetPermission(psn)
        Me.session.TraceFromBookerFlow(requestId, gwsP)

        ' A permission that the service returns but that fails translation is reported as Nothing,
        ' the same as "not found".
        If gwsP IsNot Nothing Then
            If TranslatePermissionFields(gwsP) = False Then Return Nothing
        End If

        Return gwsP

    End Function

    ''' <summary>
    ''' The service serial is mapped back to a local serial, and the local sell order item is loaded
    ''' from it with one level of children. The item must be a TicketOrderItem with a resolvable
    ''' published ticket. Then ValidityCategoryId is overwritten from that ticket. Each failure
    ''' writes an error audit log entry and returns False, and the permission is left unchanged.
    ''' </summary>
    Private Function TranslatePermissionFields(ByRef permission As GWSDTACommon.Permission) As Boolean

        Dim pSN As String = String.Empty
        GDta.GGDta.GetPermissionSerialNumber(New GBasic.GBString(permission.SerialNumber), Me.session.mdb, pSN)
        Dim ao As AbstractOrderItem = AbstractOrderItem.RetrieveFromPermission(Me.session.partner, pSN, GDta.GDeclaration.EOperationType.Sell, PersistenceDepthEnum.WithChildsOneLevel, Me.session.mdb)

        Dim pt As New GDta.GPublishedTicket

        If ao Is Nothing OrElse TypeOf ao Is TicketOrderItem = False Then
            Me.session.AddNewAuditLog(GDta.GDeclaration.ELogType.Err, GWSDTAService.GLogMaker.GetStateWithId(GetErrorInfo(ErrorCodeEnum.PermissionNotValid).ErrorMessage, permission.SerialNumber))
            Return False
        ElseIf GetPublishedTicket(CType(ao, TicketOrderItem), pt) = False Then
            Me.session.AddNewAuditLog(GDta.GDeclaration.ELogType.Err, GetErrorInfo(ErrorCodeEnum.ProductNotFound).ErrorMessage)
            Return False
        Else
            permission.ValidityCategoryId = pt.ValidityCategoryID.Value
            Return True
        End If

    End Function

    ''' <summary>
    ''' Sorts each order item into one of four paths: product not found (error confirmations),
    ''' explicitly uncontrolled product (immediate success), missing "370-" properties (error), or
    ''' bookable. Bookable items are collected by domain, and each domain is then booked as a
    ''' separate order. pt and properties are reused for every item.
    ''' </summary>
    Protected Overrides Sub BookTicketOrderItems_Implementation(ByVal requestId As String, ByVal orderId As String, ByVal sellerId As String, ByVal orderItems As System.Collections.Generic.List(Of GDta.GDTAPersist.TicketOrderItem))

        Dim properties As New WPropertySet
        Dim pt As New GDta.GPublishedTicket
        Dim oe As GWSDTACommon.OrderError = Nothing

        ' bagsDic and infoDic are always filled together for a new domain, so every key of infoDic
        ' also exists in bagsDic when the second loop reads it.
        Dim bagsDic As New Dictionary(Of Integer, List(Of GWSDTACommon.TicketOrderItem))
        Dim infoDic As New Dictionary(Of Integer, GWSDTACommon.OrderInformation)

        ' Keyed by ticket item id over all order items, so a repeated id keeps only the last item.
        ' It is used after booking to route serials and confirmations back to local items.
        Dim ticketItemDic As New Dictionary(Of String, GDta.GDTAPersist.TicketItem)


        For Each toi As GDta.GDTAPersist.TicketOrderItem In orderItems

            If GetPublishedTicket(toi, pt) = False Then

                SetConfirmations(toi, GetErrorInfo(ErrorCodeEnum.ProductNotFound))

            ElseIf pt.IsControlled.HasValue AndAlso pt.IsControlled.Value = False Then

                SetConfirmations(toi, GetErrorInfo(ErrorCodeEnum.Success))

            ElseIf properties.GetProperties(pt, Me.session.mdb) = False Then

                SetConfirmations(toi, GetErrorInfo(ErrorCodeEnum.TicketHasNoProperties))

            Else

                Dim ticketItemsWithId As New List(Of GDta.GDTAPersist.TicketItem)
                For Each ti As GDta.GDTAPersist.TicketItem In toi.TicketItems
                    ' Items booked without identification are confirmed as successful here and
                    ' never sent to the service.
                    If ti.IsBookingWithoutIdentification Then
                        SetConfirmation(ti, GetErrorInfo(ErrorCodeEnum.Success))
                    Else
                        ticketItemsWithId.Add(ti)
                        ticketItemDic.Item(ti.Id) = ti
                    End If
                Next

                ' An order item whose ticket items all book without identification adds nothing to
                ' any domain's order.
                If ticketItemsWithId.Count > 0 Then
                    If infoDic.ContainsKey(properties.domain) = False Then
                        infoDic.Item(properties.domain) = GetNewOrderInformation(orderId, properties.domain)
                        bagsDic.Item(properties.domain) = New List(Of GWSDTACommon.TicketOrderItem)
                    End If

                    bagsDic.Item(properties.domain).Add(GetNewTicketOrderItem(toi, ticketItemsWithId, properties))
                End If

            End If
        Next

        ' Order items are placed on the order only now, after every input item has been grouped.
        ' An exception from BookOrder370 propagates and leaves later domains unbooked.
        For Each domain As Integer In infoDic.Keys
            Dim orderInfo As GWSDTACommon.OrderInformation = infoDic.Item(domain)
            orderInfo.Order.OrderItems = CType(bagsDic.Item(domain).ToArray, GWSDTACommon.OrderItem())

            Dim aoic() As GWSDTACommon.AbstractOrderItemConfirmation = BookOrder370(requestId, orderInfo, domain).OrderItemConfirmations

            ' BookOrder370 rewrites the outgoing serials in place. This loop copies the rewritten
            ' serials into the local items' ACPermissionSerialNumber, matched by ticket item id.
            For Each oi As GWSDTACommon.OrderItem In orderInfo.Order.OrderItems
                If TypeOf oi Is GWSDTACommon.TicketOrderItem Then
                    Dim toi = CType(oi, GWSDTACommon.TicketOrderItem)
                    For Each toiTi As GWSDTACommon.TicketItem In toi.TicketItems
                        If String.IsNullOrEmpty(toiTi.PermissionSerialNumber) = False Then
                            If ticketItemDic.ContainsKey(toiTi.Id) Then
                                ticketItemDic.Item(toiTi.Id).ACPermissionSerialNumber = toiTi.PermissionSerialNumber
                            End If
                        End If
                    Next
                End If
            Next

            ' Ticket-level confirmations go to single ticket items by id. Order-level
            ' confirmations apply their OrderError to every ticket item of the local order item
            ' whose id matches.
            For Each ac As GWSDTACommon.AbstractOrderItemConfirmation In aoic
                If TypeOf ac Is GWSDTACommon.TicketOrderItemConfirmation Then
                    For Each ticketConfirmation As GWSDTACommon.TicketItemConfirmation In CType(ac, GWSDTACommon.TicketOrderItemConfirmation).TicketItemConfirmations
                        If ticketItemDic.ContainsKey(ticketConfirmation.TicketItemID) Then
                            Me.SetConfirmation(ticketItemDic.Item(ticketConfirmation.TicketItemID), ticketConfirmation)
                        End If
                    Next
                ElseIf TypeOf ac Is GWSDTACommon.OrderItemConfirmation Then
                    Dim confirmation As GWSDTACommon.OrderItemConfirmation = CType(ac, GWSDTACommon.OrderItemConfirmation)
                    For Each gdtaToi As GDta.GDTAPersist.TicketOrderItem In orderItems
                        If gdtaToi.Id = confirmation.OrderItemID Then
                            Me.SetConfirmations(gdtaToi, confirmation.OrderError)
                        End If
                    Next
                    confirmation = Nothing
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Replaces the second segment with poolId and the third with cdkNum when the serial has
    ''' exactly four dash-separated parts. Any other shape is returned unchanged. Example: "P-1-2-Z"
    ''' with poolId 5 and cdkNum "9" gives "P-5-9-Z".
    ''' </summary>
    Private Function ChangePermissionSerialNumber(ByVal oldPerId As String, ByVal cdkNum As String, ByVal poolId As Integer) As String
        Dim permpurwerIdSplit() As String = oldPerId.Split("-"c)

        If permpurwerIdSplit.Length = 4 Then
            Dim permId As String = permpurwerIdSplit(0) & "-" & _
                                   poolId.ToString & "-" & _
                                   cdkNum & "-" & _
                                   permpurwerIdSplit(3)
            Return permId
        Else
            Return oldPerId
        End If
    End Function

    ''' <summary>
    ''' The cash desk id comes from the first serial in the order, read before the serials are
    ''' rewritten. For a Vendor partner it must equal the session's CashDeskCode as text. Otherwise
    ''' the mismatch is traced and an exception is thrown before anything is sent.
    ''' </summary>
    Private Function BookOrder370(ByVal requestId As String, ByVal orderInformation As GWSDTACommon.OrderInformation, ByVal domain As Integer) As GWSDTACommon.OrderConfirmation
        Dim cashDeskId As Int32 = Me.GetCashDeskId(orderInformation)
        If Me.session.partner.Type = GDta.GDeclaration.EPartnerType.Vendor And Me.session.partner.CashDeskCode.Value <> cashDeskId.ToString Then
            Dim ex As New System.Exception("wrong cash desk Id")
            session.TraceToVendorFlow(requestId, ex.ToString)
            Throw ex
        End If

        ' The web cash desk is resolved per domain and cash desk id. Its TicketSellerId and
        ' ContractorId become the third and second segments of every serial below.
        Dim cashDesk As GDta.G370WebCashDesk = GDataProxy.GetWebCashDesk(Me.session.pc.Partner_CompanyCode.Value, domain, cashDeskId)

        Dim cs As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(cashDesk)
        Dim BookResult As GWSDTACommon.OrderConfirmation

        For Each oi As GWSDTACommon.OrderItem In orderInformation.Order.OrderItems
            If TypeOf oi Is GWSDTACommon.TicketOrderItem Then
                Dim toi = CType(oi, GWSDTACommon.TicketOrderItem)
                For Each toiTi As GWSDTACommon.TicketItem In toi.TicketItems
                    If String.IsNullOrEmpty(toiTi.PermissionSerialNumber) = False Then
                        toiTi.PermissionSerialNumber = ChangePermissionSerialNumber(toiTi.PermissionSerialNumber, cashDesk.TicketSellerId.Value, cashDesk.ContractorId)
                    End If
                Next
            End If
        Next


        ' Only for Ca partners, the seller set by GetNewOrderInformation is replaced with one
        ' built from the cash desk chosen here.
        If Me.session.partner.Type = GDta.GDeclaration.EPartnerType.Ca Then
            orderInformation.Seller = New GWSDTACommon.Seller(cashDesk.TicketSellerId.Value, cashDesk.TicketSellerName.Value, cashDesk.PointOfSaleName.Value)
        End If

        ' Exactly one OrderInformation is sent, so only the first confirmation is taken. A failure
        ' is traced against the order id and rethrown to the caller.
        Try
            Dim infos(0) As GWSDTACommon.OrderInformation
            infos(0) = orderInformation
            Me.session.TraceToBookerFlow(requestId, domain.ToString, orderInformation)
            Dim bacr() As GWSDTACommon.OrderConfirmation = cs.BookOrders(infos)
            Me.session.TraceFromBookerFlow(requestId, domain.ToString, bacr)
            BookResult = bacr(0)

        Catch ex As System.Exception
            Me.session.TraceFromBookerFlow(requestId, orderInformation.Order.Id, ex.ToString)
            Throw ex
        End Try

        Return BookResult

    End Function

    Private Function GetCashDeskId(ByVal orderInfo As GWSDTACommon.OrderInformation) As Int32
        Dim firstPermissionSerialNumber As String = GetFirstPermissionSerialNumber(orderInfo)
        Return GetCashDeskIdFromPermissionSerialNumber(firstPermissionSerialNumber)
    End Function


    ''' <summary>
    ''' Returns the third dash-separated segment as an integer, or -1 for an empty serial, a part
    ''' count other than four, or a non-numeric segment. Example: "P-7-42-Z" gives 42, "P-7-X-Z"
    ''' gives -1.
    ''' </summary>
    Private Function GetCashDeskIdFromPermissionSerialNumber(ByVal PermissionSerialNumber As String) As Int32
        If String.IsNullOrEmpty(PermissionSerialNumber) Then
            Return -1
        End If
        Dim SN() As String = PermissionSerialNumber.Split("-"c)
        If SN IsNot Nothing AndAlso SN.Length = 4 Then
            Dim result As Integer = -1
            If Integer.TryParse(SN(2), result) Then
                Return result
            End If
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Scans order items and their ticket items in order and returns the first non-empty serial, or
    ''' String.Empty when there is none. In that case GetCashDeskId yields -1.
    ''' </summary>
    Private Function GetFirstPermissionSerialNumber(ByVal orderInfo As GWSDTACommon.OrderInformation) As String
        For Each oi As GWSDTACommon.OrderItem In orderInfo.Order.OrderItems
            If TypeOf oi Is GWSDTACommon.TicketOrderItem Then
                Dim toi = CType(oi, GWSDTACommon.TicketOrderItem)
                For Each toiTi As GWSDTACommon.TicketItem In toi.TicketItems
                    If String.IsNullOrEmpty(toiTi.PermissionSerialNumber) = False Then
                        Return toiTi.PermissionSerialNumber
                    End If
                Next
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' The session's CashDeskCode must convert to Integer, or CType throws. Returns Nothing, with
    ''' an informational trace, when no cash desk exists for that domain.
    ''' </summary>
    Private Function GetSeller(ByVal domain As Integer) As GWSDTACommon.Seller
        Dim cashDeskId As Integer = CType(Me.session.partner.CashDeskCode.Value, Integer)
        Dim cashDesk As GDta.G370WebCashDesk = GDataProxy.GetWebCashDesk(Me.session.pc.Partner_CompanyCode.Value, domain, cashDeskId)
        If cashDesk IsNot Nothing Then
            Return New GWSDTACommon.Seller(cashDesk.TicketSellerId.Value, cashDesk.TicketSellerName.Value, cashDesk.PointOfSaleName.Value)
        Else
            session.Trace(GDta.GDeclaration.ELogType.Inf, String.Format("No seller found (domain={0})", domain))
            Return Nothing
        End If


    End Function

    ''' <summary>
    ''' The order id joins the contract company code, contract code, domain and local order id with
    ''' dashes. Example: "C-K-3-55" for domain 3 and order 55. The seller may be Nothing when
    ''' GetSeller finds no cash desk.
    ''' </summary>
    Private Function GetNewOrderInformation(ByVal orderId As String, ByVal domain As Integer) As GWSDTACommon.OrderInformation
        Dim oi As New GWSDTACommon.OrderInformation
        oi.Seller = Me.GetSeller(domain)
        oi.Order = New GWSDTACommon.Order
        With oi.Order
            .Id = Me.session.pc.Contract_CompanyCode.Value & "-" & Me.session.pc.Contract_Code.Value & "-" & domain & "-" & orderId
            .Date = Now
            .PaymentTransactionCode = ""
            .VoucherNumber = ""
        End With
        Return oi
    End Function

    ''' <summary>
    ''' Product and consumer category come from the "370-Validity" and "370-Consumer" properties.
    ''' Each order item is sent as quantity 1 at its ticket price in EUR, with an empty price
    ''' category.
    ''' </summary>
    Private Function GetNewTicketOrderItem(ByVal ticketOrderItem As GDta.GDTAPersist.TicketOrderItem, _
                                           ByVal ticketItems As List(Of GDta.GDTAPersist.TicketItem), _
                                           ByVal propertySet As GService.WPropertySet) As GWSDTACommon.TicketOrderItem

        Dim gwsToi As New GWSDTACommon.TicketOrderItem
        With gwsToi
            .Id = ticketOrderItem.Id
            .ProductId = propertySet.validity
            .ConsumerCategoryId = propertySet.consumer
            .PriceCategoryId = ""
            .Quantity = 1
            .UnitPrice = New GWSDTACommon.Money(ticketOrderItem.TicketPrice, GWSDTACommon.CurrencyCodeEnum.EUR)
            .OrderType = ticketOrderItem.OrderType
            .ValidFrom = ticketOrderItem.ValidFrom
            .ValidFromSpecified = ticketOrderItem.ValidFromSpecified
            .IsDepotTicket = ticketOrderItem.IsDepotTicket
        End With

        Dim tis As New List(Of GWSDTACommon.TicketItem)
        For Each ti As GDta.GDTAPersist.TicketItem In ticketItems
            tis.Add(Me.GetNewTicketItem(ti))
        Next
        gwsToi.TicketItems = tis.ToArray
        Return gwsToi

    End Function

    ''' <summary>
    ''' The one identification slot may hold Nothing, which marks the item as booked without data
    ''' carrier. The serial is passed through unchanged, and BookOrder370 rewrites it later.
    ''' </summary>
    Private Function GetNewTicketItem(ByVal ticketItem As GDta.GDTAPersist.TicketItem) As GWSDTACommon.TicketItem
        Dim gwsti As New GWSDTACommon.TicketItem
        With gwsti
            .Id = ticketItem.Id
            .Identifications = New GWSDTACommon.Identification() {Me.GetNewIdentification(ticketItem.Identification)}
            .IsBookingWithoutDatacarrier = .Identifications(0) Is Nothing
            .PermissionSerialNumber = ticketItem.PermissionSerialNumber

            Dim ga As New List(Of GWSDTACommon.Attribute)
            ' Only binary attributes with this exact type id are copied as non-variable additional
            ' attributes. Each copied attribute is also removed from the local ticket item's
            ' Attributes. The loop runs over ToArray's result while those removals happen.
            For Each gda As AbstractAttribute In ticketItem.Attributes.ToArray
                If TypeOf gda Is BinaryAttribute Then
                    Dim bga As BinaryAttribute = CType(gda, BinaryAttribute)
                    If bga.AttributeTypeId = "AxessComp_Binary_Type" Then
                        Dim d As New GWSDTACommon.Attribute
                        d.AttributeTypeId = bga.AttributeTypeId
                        d.Key = gda.Key
                        d.IsVariable = False
                        d.Category = GWSDTACommon.AttributeCategoryEnum.additional
                        d.Value = New GWSDTACommon.BinaryAttributeValue
                        With CType(d.Value, GWSDTACommon.BinaryAttributeValue)
                            .Value = bga.Value
                            .Mimetype = bga.MimeType
                        End With
                        ga.Add(d)

                        ticketItem.Attributes.Remove(gda)
                    End If
                End If
            Next

            ' Attributes stays unset when nothing matched, rather than becoming an empty array.
            If ga.Count > 0 Then
                .Attributes = ga.ToArray
            End If

            Return gwsti
        End With
    End Function

    ''' <summary>
    ''' Data carriers map to chip id, serial and check number. Barcodes are always sent as EAN13.
    ''' Any other type, or Nothing, returns Nothing.
    ''' </summary>
    Private Function GetNewIdentification(ByVal identification As GDta.GDTAPersist.AbstractIdentification) As GWSDTACommon.Identification
        If TypeOf identification Is GDta.GDTAPersist.DataCarrierDescriptor Then
            With CType(identification, GDta.GDTAPersist.DataCarrierDescriptor)
                Return New GWSDTACommon.DataCarrierDescriptor(.ChipId, .SerialNumber, .LuhnNumber)
            End With
        ElseIf TypeOf identification Is GDta.GDTAPersist.BarcodeIdentification Then
            With CType(identification, GDta.GDTAPersist.BarcodeIdentification)
                Return New GWSDTACommon.BarcodeIdentification(.Identificator, GWSDTACommon.BarcodeSymbologyEnum.EAN13)
            End With
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Rejects every ticket item without calling the service when the product or its "370-"
    ''' properties cannot be found. Otherwise all ticket items are cancelled in a single request at
    ''' zero price, each stamped with the current time.
    ''' </summary>
    Protected Overrides Function CancelTicketOrderItem_Implementation(ByVal requestId As String, ByVal ticketOrderItem As GDta.GDTAPersist.TicketOrderItem) As GWSDTACommon.CancelationError()
        Dim properties As New WPropertySet
        Dim pt As New GDta.GPublishedTicket

        If GetPublishedTicket(ticketOrderItem, pt) = False Then
            Return GetRejectedCancelation(ticketOrderItem, GetErrorInfo(ErrorCodeEnum.ProductNotFound))
        End If

        If properties.GetProperties(pt, Me.session.mdb) = False Then
            Return GetRejectedCancelation(ticketOrderItem, GetErrorInfo(ErrorCodeEnum.TicketHasNoProperties))
        End If

        ' -10 marks "not yet set", distinct from the -1 that the parser returns. Only the first
        ' ticket item's serial decides the cash desk, even when it parses to -1. With no ticket
        ' items, -10 itself is passed to GetWebCashDesk.
        Dim cashDeskId As Integer = -10

        Dim tisis As New List(Of GWSDTACommon.TicketIdentifier)
        For Each ti As GDta.GDTAPersist.TicketItem In ticketOrderItem.TicketItems
            Dim tis As New GWSDTACommon.TicketIdentifier(ti.Id, ti.ACReservationNumber)
            tis.CancellationDate = Date.Now
            tisis.Add(tis)

            If cashDeskId = -10 Then cashDeskId = GetCashDeskIdFromPermissionSerialNumber(ti.PermissionSerialNumber)
        Next

        Dim toii As New GWSDTACommon.TicketItemIdentifier()
        With toii
            .TicketOrderItemID = ticketOrderItem.Id
            .CancelationPrice = New GWSDTACommon.Money(0, GWSDTACommon.CurrencyCodeEnum.EUR)
            .TicketItems = tisis.ToArray
            .Seller = GetSeller(properties.domain)
        End With

        Dim cashdesk As GDta.G370WebCashDesk = GDataProxy.GetWebCashDesk(Me.session.pc.Partner_CompanyCode.Value, properties.domain, cashDeskId)
        Dim cs As GWSDTACommon.ContractorService = GDataProxy.GetContractorService(cashdesk)

        Dim result As GWSDTACommon.CancelationError()

        Me.session.TraceToBookerFlow(requestId, toii)
        result = cs.CancelTicketItems(New GWSDTACommon.TicketItemIdentifier() {toii})
        Me.session.TraceFromBookerFlow(requestId, result)

        Return result

    End Function

    ''' <summary>
    ''' Builds one CancelationError per ticket item with the same error information. It uses
    ''' ReservationNumber, whereas the outgoing cancel request uses ACReservationNumber.
    ''' </summary>
    Private Function GetRejectedCancelation(ByVal ticketOrderItem As GDta.GDTAPersist.TicketOrderItem, ByVal errInfo As GWSDTACommon.ErrorInformation) As GWSDTACommon.CancelationError()
        Dim result As New List(Of GWSDTACommon.CancelationError)
        For Each ti As GDta.GDTAPersist.TicketItem In ticketOrderItem.TicketItems
            result.Add(New GWSDTACommon.CancelationError(ti.Id, ti.ReservationNumber, errInfo))
        Next
        Return result.ToArray
    End Function

    ''' <summary>
    ''' Holds the three "370-" published properties that booking and cancellation need: domain,
    ''' consumer category and validity product.
    ''' </summary>
    Private Class WPropertySet
        Public domain As Integer
        Public consumer As String
        Public validity As String

        ''' <summary>
        ''' Consumer and validity are cleared first, so values from a previously read ticket cannot
        ''' carry over. A repeated key keeps its last value. Returns False when consumer or validity
        ''' is empty, or when the domain is missing or not an integer. In that case TryParse leaves
        ''' domain at 0.
        ''' </summary>
        Public Function GetProperties(ByVal pt As GDta.GPublishedTicket, ByVal mdb As GBasic.GMDB) As Boolean
            Dim d As String = ""
            Me.consumer = Nothing
            Me.validity = Nothing
            For Each ppty As GDta.GPublishedProperty In pt.GetProperties(mdb)
                Select Case ppty.PKey.Value
                    Case "370-Domain"
                        d = ppty.PValue.Value
                    Case "370-Consumer"
                        Me.consumer = ppty.PValue.Value
                    Case "370-Validity"
                        Me.validity = ppty.PValue.Value
                End Select
            Next
            If String.IsNullOrEmpty(Me.consumer) OrElse _
                String.IsNullOrEmpty(Me.validity) OrElse _
                Int32.TryParse(d, Me.domain) = False Then
                Return False
            End If
            Return True
        End Function

    End Class

End Class
