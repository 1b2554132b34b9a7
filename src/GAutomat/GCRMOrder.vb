' Loads a reserved order by its reference number into the shared CRMOrder, splits its lines into
' order items, and prepares and validates a sale for each item. Later, LockReservedOrder and then
' UpdateReservedOrder write back to the order lines. The update does nothing unless the lock
' succeeded. Both walk every main and linked operation in GGlobal.SaleInfos and write the matching
' order line inside one transaction, rolling back on the first failure. Client lookups are cached
' in a shared dictionary keyed by company and client code, and the cache keeps misses as well as
' hits.
Imports DallaBex.GDeclaration
Imports GData.GDeclaration
Friend Class GCRMOrder
    Public Order As DallaBex.GOrder
    Public Client As DallaBex.GClient
    ''' <summary>
    ''' Top-level items only; linked lines that are not printed as separate items sit in each item's
    ''' LinkedOperations.
    ''' </summary>
    Public OrderItems As New List(Of GACDTA.GOrderItem)
    ''' <summary>
    ''' LockDone records that a lock attempt has already run, so LockReservedOrder calls
    ''' LockReservedOrder_ at most once per loaded order and replays LockSuccessful afterwards.
    ''' </summary>
    Public LockDone As Boolean
    Public LockSuccessful As Boolean
    ''' <summary>
    ''' The order currently loaded. Nothing means no reserved order, and the shared methods then
    ''' return True or blank the operation's order fields instead of failing.
    ''' </summary>
    Public Shared CRMOrder As GCRMOrder
    ''' <summary>
    ''' Stores Nothing for clients that were not found, so a repeated miss skips the database
    ''' lookup.
    ''' </summary>
    Private Shared _clients As New Dictionary(Of String, DallaBex.GClient)

    ''' <summary>
    ''' Nothing when no credit payment type is configured; GetReservations_ then refuses to load any
    ''' order with ErrCRMPaymentNotDefined.
    ''' </summary>
    Public Shared ReadOnly Property CRMPaymentType() As GData.GPaymentType
        Get
            If String.IsNullOrEmpty(GGC.CConfig.OrderCreditPaymentType.Value) Then
                Return Nothing
            Else
                Return GData.GDataProxy.GetPaymentType( _
                            GGC.CConfig.OCreditPayment_CompanyCode, _
                            GGC.CConfig.OrderCreditPaymentType)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Either copies both parts of the current order reference or blanks both, so an operation
    ''' never keeps a reference left over from an earlier order.
    ''' </summary>
    Public Shared Sub SetOrderToOperation(ByVal SOpe As GSale.GSOperation)
        If CRMOrder Is Nothing Then
            SOpe.OrderCompanyCode.Value = ""
            SOpe.OrderCode.Value = ""
        Else
            SOpe.OrderCompanyCode.Value = CRMOrder.Order.CompanyCode.Value
            SOpe.OrderCode.Value = CRMOrder.Order.Code.Value
        End If
    End Sub

    ''' <summary>
    ''' Writes each line's printed count back in a single transaction; any failing line is logged,
    ''' EndTransaction(False) is called and False is returned.
    ''' </summary>
    Public Shared Function UpdateReservedOrder() As Boolean
        If CRMOrder Is Nothing Then Return True
        If Not CRMOrder.LockSuccessful Then Return True
        If Not GGC.BeginTransaction Then Return False

        For Each SInfo As GSaleInfo In GGlobal.SaleInfos
            If Not UpdateSOOrder(SInfo.MainOpe) Then GoTo ErrorError
            For Each SOpe As GSaleOpeLink In SInfo.LinkOpes
                If Not UpdateSOOrder(SOpe) Then GoTo ErrorError
            Next


        Next
        Return GGC.EndTransaction(True)

ErrorError:
        GGlobal.LogGError("GCRMOrder.UpdateReservedOrder failed")
        GGC.EndTransaction(False)
        Return False
    End Function

    Public Shared Function LockReservedOrder() As Boolean
        If CRMOrder Is Nothing Then Return True
        ' A later call returns the stored outcome without touching the database again.
        If CRMOrder.LockDone Then Return CRMOrder.LockSuccessful

        CRMOrder.LockSuccessful = CRMOrder.LockReservedOrder_
        ' Set even when the lock failed, so a failed lock is not retried and each later call
        ' returns False.
        CRMOrder.LockDone = True
        Return CRMOrder.LockSuccessful
    End Function

    ''' <summary>
    ''' Re-reads the order, then checks every line against the database before opening the
    ''' transaction, so a conflict aborts without writing anything.
    ''' </summary>
    Private Function LockReservedOrder_() As Boolean
        Dim bOK As Boolean

        If Order.Find(Order.WorkTable, Order.CompanyCode, Order.Code) = False Then
            GGlobal.LogGError("GCRMOrder.LockReservedOrder failed. Order does not exist anymore")
            Return False
        End If
        For Each SInfo As GSaleInfo In GGlobal.SaleInfos
            If CheckSOOrder(SInfo.MainOpe) = False Then Return False
            For Each SOpe As GSaleOpeLink In SInfo.LinkOpes
                If CheckSOOrder(SOpe) = False Then Return False
            Next
        Next

        If Not GGC.BeginTransaction Then Return False

        bOK = True
        ' An order still in the edit table is transferred to the current table first, so the order
        ' and its locked lines end up in the same table.
        If Order.WorkTable = EOrderWorkTable.EOWTEdit Then
            If Not Order.Transfer(EOrderWorkTable.EOWTCurrent, False) Then GoTo ErrorError
            Order.WorkTable = EOrderWorkTable.EOWTCurrent
        End If

        For Each SInfo As GSaleInfo In GGlobal.SaleInfos
            If Not LockSOOrder(SInfo.MainOpe) Then GoTo ErrorError
            For Each SOpe As GSaleOpeLink In SInfo.LinkOpes
                If Not LockSOOrder(SOpe) Then GoTo ErrorError
            Next


        Next

        Return GGC.EndTransaction(True)

ErrorError:
        GGlobal.LogGError("GCRMOrder.LockReservedOrder failed")
        GGC.EndTransaction(False)
        Return False
    End Function

    ''' <summary>
    ''' True when the count already stored on the line plus this operation's printed count equals
    ''' the ordered quantity; for example, quantity 5, stored 3 and printed now 2 gives True.
    ''' Non-printable operations and operations without an order item count as OK.
    ''' </summary>
    Private Shared Function IsPrintOK(ByVal saleope As GSaleOpe) As Boolean
        Dim sot As DallaBex.GSOOrder
        Dim q1 As Short
        Dim q2 As Short

        If saleope.IsPrintable = False Then Return True
        If saleope._OrderItem Is Nothing Then Return True
        sot = saleope._OrderItem.Operation

        q1 = sot.Quantity
        q2 = sot.RealNumberOfPrinted + saleope.SOpe.RealNumberOfPrinted

        Return (q2 = q1)
    End Function

    ''' <summary>
    ''' Both branches store the operation's printed ticket count. Printable operations also fill the
    ''' control and first ticket numbers, but only while these are still zero, so numbers from an
    ''' earlier print are kept.
    ''' </summary>
    Private Shared Function UpdateSOOrder(ByVal saleope As GSaleOpe) As Boolean
        Dim sot As DallaBex.GSOOrder

        If saleope._OrderItem Is Nothing Then Return True

        sot = saleope._OrderItem.Operation
        If saleope.IsPrintable Then
            sot.RealNumberOfPrinted = saleope.NumberOfPrintedTickets
            If sot.NumControlTicket = 0 Then sot.NumControlTicket = saleope.SOpe.NumControlTicket
            If sot.NumFirstTicket = 0 Then sot.NumFirstTicket = saleope.SOpe.NumFirstTicket
        Else
            sot.RealNumberOfPrinted = saleope.NumberOfPrintedTickets
        End If
        sot.SCashState_InternalRef.Value = GSL.SCashState.InternalRef.Value

        Return sot.Update(False)
    End Function

    ''' <summary>
    ''' Marks the line as current and fully printed (RealNumberOfPrinted = Quantity) and stamps it
    ''' with this cash state.
    ''' </summary>
    Private Function LockSOOrder(ByVal saleope As GSaleOpe) As Boolean
        Dim sot As DallaBex.GSOOrder

        If saleope._OrderItem Is Nothing Then Return True

        sot = saleope._OrderItem.Operation

        sot.WorkTable = EOrderWorkTable.EOWTCurrent
        sot.RealNumberOfPrinted = sot.Quantity
        sot.SCashState_InternalRef.Value = GSL.SCashState.InternalRef.Value

        Return sot.Update(False)
    End Function

    ''' <summary>
    ''' Reloads the line by its InternalRef and compares printed counts. A differing count means the
    ''' line changed since it was loaded, and a missing line means it was removed; either case fails
    ''' the lock.
    ''' </summary>
    Private Function CheckSOOrder(ByVal saleope As GSaleOpe) As Boolean
        Dim sot1 As DallaBex.GSOOrder
        Dim sot2 As New DallaBex.GSOOrder

        If saleope._OrderItem Is Nothing Then Return True

        sot1 = saleope._OrderItem.Operation

        If Not Order.FindSOOrder(New GBasic.GBDouble(sot1.InternalRef), sot2) Then
            GGlobal.LogGError("Order part does not exist anymore." & _
                "" & _
                " product:" & sot1.TicketCode.Value & sot1.TicketUsage & " ref:" & sot1.InternalRef)
            Return False
        ElseIf sot2.RealNumberOfPrinted <> sot1.RealNumberOfPrinted Then
            GGlobal.LogGError("Order part is being produced on another cash desk." & _
                "" & _
                " product:" & sot1.TicketCode.Value & sot1.TicketUsage & " ref:" & sot1.InternalRef)
            Return False
        Else
            Return True
        End If
    End Function

    Public Shared Function GetReservations(ByVal reservationNumber As String) As GetReservationsStatus
        ' Cleared first so that after a failure the generic status message is logged only when no
        ' more specific error was recorded during the load.
        GGlobal.ResetLastError()
        Dim status As GetReservationsStatus = GetReservations_(reservationNumber)

        If status <> GetReservationsStatus.Success AndAlso String.IsNullOrEmpty(GGlobal.GetLastError) Then
            GGlobal.LogError("GetReservations failed : status=" & status.ToString)
        End If
        Return status
    End Function

    Public Shared Function GetReservations_(ByVal reservationNumber As String) As GetReservationsStatus
        Dim Order As DallaBex.GOrder
        Dim reservationRef As GBasic.GBString
        Dim orders As List(Of DallaBex.GSOOrder)
        Dim item As GACDTA.GOrderItem
        Dim item2 As GACDTA.GOrderItem

        If Not GGC.IsConnected Then Return GetReservationsStatus.ErrCRMNotConnected
        If CRMPaymentType Is Nothing Then Return GetReservationsStatus.ErrCRMPaymentNotDefined

        Order = New DallaBex.GOrder
        reservationRef = New GBasic.GBString(reservationNumber)
        ' Tables are searched in the order edit, current, cancel, archive. A hit in edit or
        ' current continues loading, while cancel and archive end it with their own status.
        If Order.FindFromRef(EOrderWorkTable.EOWTEdit, GGlobal.UI.CompanyCode, reservationRef) Then
        ElseIf Order.FindFromRef(EOrderWorkTable.EOWTCurrent, GGlobal.UI.CompanyCode, reservationRef) Then
        ElseIf Order.FindFromRef(EOrderWorkTable.EOWTCancel, GGlobal.UI.CompanyCode, reservationRef) Then
            Return GetReservationsStatus.ErrCanceled
        ElseIf Order.FindFromRef(EOrderWorkTable.EOWTArchive, GGlobal.UI.CompanyCode, reservationRef) Then
            Return GetReservationsStatus.ErrAlreadyProduced
        Else
            ' Checked again so that a connection lost during the lookups is reported as such
            ' rather than as a missing order.
            If Not GGC.IsConnected Then
                Return GetReservationsStatus.ErrCRMNotConnected
            Else
                Return GetReservationsStatus.ErrNoExist
            End If
        End If

        ' When a queue source is configured, orders from that source are reported as not existing.
        If String.IsNullOrEmpty(GGC.CConfig.OSourceForQueue.Value) = False _
        AndAlso Order.OrderSource_ListCode.Value = GGC.CConfig.OSourceForQueue.Value Then
            Return GetReservationsStatus.ErrNoExist
        End If

        ' Assigned before the client check, so after ErrB2CNotFound or any later error CRMOrder
        ' still refers to this partly loaded order.
        CRMOrder = New GCRMOrder
        CRMOrder.Order = Order
        CRMOrder.Client = GetClient(GGlobal.UI.CompanyCode, Order.Client_Code)
        If CRMOrder.Client Is Nothing Then
            Return GetReservationsStatus.ErrB2CNotFound
        End If

        ' Work on a usual client : get his contract selected
        If Not String.IsNullOrEmpty(CRMOrder.Order.ContractCustomer_Code.Value) Then
            GGlobal.ContractCustomer = GData.GDataProxy.GetContractCustomer(CRMOrder.Order.ContractCustomer_CompanyCode, CRMOrder.Order.ContractCustomer_Code)
        Else
            GGlobal.ContractCustomer = Nothing
        End If

        ' Orders already in the current table are prepared for reedition, and only their reedition
        ' lines are used.
        If Order.WorkTable = EOrderWorkTable.EOWTCurrent Then
            If Not Order.PrepareOrderForReedition(True) Then
                GGlobal.LogGError("Error PrepareOrderForReedition")
                Return GetReservationsStatus.ErrProductNotFound
            End If
            orders = New List(Of DallaBex.GSOOrder)(Order.GetSOOrdersForReedition)
        Else
            orders = New List(Of DallaBex.GSOOrder)(Order.GetSOOrders)
        End If

        ' Iterates over a copy so lines can be removed. Zero-quantity lines are dropped, and a
        ' single negative quantity aborts the whole load.
        For Each Odr As DallaBex.GSOOrder In orders.ToArray
            If Odr.Quantity = 0 Then
                orders.Remove(Odr)
            ElseIf Odr.Quantity < 0 Then
                Return GetReservationsStatus.ErrNegativeQuantity
            End If
        Next

        ' With no lines left, an order from the current table counts as already produced and any
        ' other order as empty.
        If orders.Count = 0 Then
            If Order.WorkTable = EOrderWorkTable.EOWTCurrent Then
                Return GetReservationsStatus.ErrAlreadyProduced
            Else
                Return GetReservationsStatus.ErrEmptyReservedOrder
            End If
        End If

        CRMOrder.OrderItems = New List(Of GACDTA.GOrderItem)

        ' Takes the first remaining line as a main item, then pulls out every remaining line whose
        ' MainInternalRef equals the main line's InternalRef.
        While orders.Count > 0
            Dim Odr As DallaBex.GSOOrder
            Dim Odr2 As DallaBex.GSOOrder

            Odr = orders.Item(0)
            orders.Remove(Odr)

            item = LoadOrderItem(Odr)
            If item Is Nothing Then
                Return GetReservationsStatus.ErrInvalidProduct
            End If
            CRMOrder.OrderItems.Add(item)

            For Each Odr2 In orders.ToArray
                If Odr2.MainInternalRef = Odr.InternalRef Then
                    orders.Remove(Odr2)
                    item2 = LoadOrderItem(Odr2)
                    If item2 Is Nothing Then
                        Return GetReservationsStatus.ErrInvalidProduct
                    End If
                    ' A linked line becomes its own item only if it has a different client and its
                    ' ticket is printable on its own. For example, a main line for client A with a
                    ' printable link for client B yields two items; otherwise the linked line
                    ' stays under the main item.
                    If (item2.Client IsNot item.Client) AndAlso IsLinkTicketPrintable(item.Ticket, item.PriceGroup, item2.Ticket) Then
                        CRMOrder.OrderItems.Add(item2)
                    Else
                        item.LinkedOperations.Add(item2)
                    End If
                End If
            Next
        End While
        Dim orderItem As GACDTA.GOrderItem

        ' Each item gets a reservation-context ticket info and sale info. Any failing step returns
        ' ErrInvalidProduct, and items validated before that point stay validated.
        For Each orderItem In CRMOrder.OrderItems
            Dim priceCateg As GPriceCategory
            Dim SInfo As GSaleInfo
            Dim ticketInfo As GTicketInfo

            priceCateg = New GPriceCategory(EContext.EContextReservation, Nothing, orderItem.PriceGroup, Nothing)

            ticketInfo = New GTicketInfo(priceCateg, orderItem.PriceGroup, orderItem.Ticket, orderItem.TicketUsage)
            If ticketInfo.InitReservation(orderItem) = False Then
                Return GetReservationsStatus.ErrInvalidProduct
            End If
            ' Set before the sale info is created, so each sale is prepared for its own item's
            ' client.
            GGC.Client = orderItem.Client

            SInfo = New GSaleInfo(ticketInfo)
            If SInfo.PrepareSale = False Then
                Return GetReservationsStatus.ErrInvalidProduct
            End If
            If SInfo.ValidateSale(orderItem) = False Then
                Return GetReservationsStatus.ErrInvalidProduct
            End If
        Next

        Return GetReservationsStatus.Success
    End Function

    Private Shared Function IsLinkTicketPrintable(ByVal mainTicket As GData.GTicket, _
                        ByVal priceGroup As GData.GPriceGroup, ByVal lt As GData.GTicket) As Boolean

        ' A link definition applies only if it matches the ticket's code, company and MinUnit. It
        ' then makes the ticket printable only when it is not printed on the main ticket and the
        ' ticket itself is printable; with no match, the ticket's own Printable flag decides.
        Dim LKTickets() As GData.GLinkTicket = mainTicket.FindAllLinkTicketsInPG(priceGroup)

        If LKTickets Is Nothing = False Then
            For Each lkt As GData.GLinkTicket In LKTickets
                If lt.Code.Value = lkt.Ticket.Code.Value And _
                        lt.CompanyCode.Value = lkt.Ticket.CompanyCode.Value AndAlso _
                        lt.MinUnit = lkt.Ticket.MinUnit Then
                    Return lkt.PrintedOnMainTicket = False And lt.Printable.Value
                End If
            Next
        End If
        Return lt.Printable.Value
    End Function

    Private Shared Function GetClient(clientCompanyCode As GBasic.GBString,
                                      clientCode As GBasic.GBString) As DallaBex.GClient
        ' Key is "company-client"; for example, company C1 and client 42 give "C1-42".
        Dim key As String = clientCompanyCode.Value + "-" + clientCode.Value
        Dim client As DallaBex.GClient

        client = Nothing
        If _clients.TryGetValue(key, client) Then
            ' A cached miss raises this warning on every later hit as well, not only on the first
            ' lookup.
            If client Is Nothing Then GB.Error.InitWithString("B2C not found", GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GCRMOrder", "GetClient", key)
            Return client
        End If
        client = New DallaBex.GClient
        If Not GGC.FindClient(clientCompanyCode, clientCode, client) Then
            client = Nothing
        End If
        _clients(key) = client

        Return client
    End Function

    ''' <summary>
    ''' Returns Nothing when the price group or ticket cannot be resolved, which the caller maps to
    ''' ErrInvalidProduct. The client and photo are optional, and the photo is kept only if the
    ''' client-code file exists under PathPhoto.
    ''' </summary>
    Private Shared Function LoadOrderItem(ByVal so As DallaBex.GSOOrder) As GACDTA.GOrderItem
        Dim item As GACDTA.GOrderItem
        Dim smi As DallaBex.GSMIOrder
        Dim gotone As Boolean
        Dim path As String

        item = New GACDTA.GOrderItem
        item.LinkedOperations = New List(Of GACDTA.GOrderItem)
        item.Operation = so
        item.Client = GetClient(so.ClientCompanyCode, so.Client_Code)
        If item.Client IsNot Nothing Then
            path = GGC.PathPhoto + "\" + item.Client.Code.Value + ".jpg"
            If System.IO.File.Exists(path) Then
                item.PhotoPath = path
            End If
        End If
        item.PriceGroup = GData.GDataProxy.GetPriceGroup(so.CompanyCode, so.PriceGroupCode)
        If item.PriceGroup Is Nothing Then
            Return Nothing
        End If

        item.Ticket = GData.GDataProxy.GetTicket(item.PriceGroup.PriceGroupCodeAndCompany, New GBasic.GTicketCodeUsage(so.CompanyCode.Value, so.TicketCode.Value, so.TicketUsage))
        If item.Ticket Is Nothing Then
            Return Nothing
        End If

        item.Attributes = New List(Of DallaBex.GSMIOrder)
        ' A new GSMIOrder is created before each fetch, so each attribute added to the list is a
        ' distinct object.
        smi = New DallaBex.GSMIOrder
        gotone = so.FindFirstSMIOrder(smi)
        While gotone = True
            item.Attributes.Add(smi)
            smi = New DallaBex.GSMIOrder
            gotone = so.FindNextSMIOrder(smi)
        End While

        Return item
    End Function

End Class
