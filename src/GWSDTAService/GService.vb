' Implements the contractor operations: it validates and translates incoming calls, delegates
' back-end work to the abstract hooks, stores results in the database and writes trace and audit
' logs. Booking validates each order, converts it with ContactWrapper merging repeated contacts,
' calls the booking hook, stores everything in one transaction and builds confirmations.
' Cancellation locks each item, reloads the stored booking, asks the hook to cancel, cascades to
' sub items and stores a new order linked by CanceledId. Sub item quantities are stored multiplied
' by their main quantity, and cancellation divides that ratio back out.
Option Explicit On
Option Strict On
Option Infer Off
Imports System.Xml.Serialization

Partial Public MustInherit Class GService
    Implements IContractorService

    ''' <summary>
    ''' Cancels plain order items one at a time and returns only the failures, or an empty array
    ''' when all succeed. While a catalog publication runs for this partner contract, it returns
    ''' Nothing without touching anything, unlike BookOrders, which throws. A lock failure is logged
    ''' as a warning; any other exception becomes an UndefinedError rejection, and processing
    ''' continues with the next item.
    ''' </summary>
    Public Overridable Function CancelItems(ByVal ItemIdentifiers() As GWSDTACommon.ItemIdentifier) As GWSDTACommon.CancelationError() Implements IContractorService.CancelItems
        Dim cancelationErrors As New List(Of GWSDTACommon.CancelationError)
        Dim successCount As Integer = 0

        'Check running publication
        Dim partnerContractLock As New GDta.GpartnerContractLock()
        If partnerContractLock.IsPublicationRunning(Me.session.pc.Partner_CompanyCode, _
                                                    Me.session.pc.Partner_Code, _
                                                    Me.session.pc.Contract_CompanyCode, _
                                                    Me.session.pc.Contract_Code, _
                                                    Me.session.mdb) Then
            Me.session.Trace(LogLevel.Warning, "Catalog is being published, cancelations are postponed")
            ' Nothing, not an empty array, is returned, so the caller gets no per-item answer
            ' rather than an all-success one.
            Return Nothing
        End If

        'Cancel items
        For Each itemIdentifier As GWSDTACommon.ItemIdentifier In ItemIdentifiers
            ' Tracks whether the lock was taken, so Finally releases it only when LockTransaction
            ' succeeded.
            Dim locked As Boolean = False
            Try
                ' Locks by the order item id before anything is read, so the reload, the checks
                ' and the storage below all happen under the lock.
                Me.session.LockTransaction(itemIdentifier.OrderItemID)
                locked = True

                ' Traces the whole request array under this item's id, once for each item.
                Me.session.TraceFromVendorFlow(itemIdentifier.OrderItemID, ItemIdentifiers)
                ' Nothing means canceled, or skipped as a sub item; both count as success here.
                Dim err As GWSDTACommon.CancelationError = Me.CancelItem(itemIdentifier)
                Me.session.TraceToVendorFlow(itemIdentifier.OrderItemID, err)

                If err Is Nothing Then
                    successCount += 1
                    Me.session.Trace(LogLevel.Verbose, String.Format("Cancellation done (reservation={0})", itemIdentifier.ReservationNumber))
                Else
                    Me.session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId("Cancellation failed", err.ItemId, err.ErrorMessage))
                    cancelationErrors.Add(err)
                End If
            Catch lex As LockException
                ' A locked item is only logged as a warning; it is neither canceled nor reported
                ' back as an error.
                Me.session.AddNewAuditLog(LogLevel.Warning, lex.Message)
            Catch ex As Exception
                Me.session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId("Cancellation failed", itemIdentifier.OrderItemID), ex)
                ' Exceptions from storage, such as the PersistenceException thrown by
                ' PersistCancelation, end up here as a generic rejection for the whole item.
                cancelationErrors.Add(Me.GetRejectedCancelation(itemIdentifier, Me.GetErrorInfo(ErrorCodeEnum.UndefinedError)))
            Finally
                If locked Then Me.session.UnlockTransaction(itemIdentifier.OrderItemID)
            End Try
        Next

        'Finalize log
        If successCount > 0 Then
            ' One summary line carries the count of items that returned no error.
            Me.session.AddNewAuditLog(LogLevel.Info, GLogMaker.GetStateWithCount("Cancellations done", successCount))
        End If

        'Create result
        Return cancelationErrors.ToArray()
    End Function

    ''' <summary>
    ''' Validates and applies one cancellation in this order: quantity check, reload of the stored
    ''' order and item, reservation number match, check against the open quantity, sub item cascade,
    ''' then storage. Returns Nothing on success, and also for a sub item, which is only canceled
    ''' through its main.
    ''' </summary>
    Private Function CancelItem(ByVal itemIdentifier As GWSDTACommon.ItemIdentifier) As GWSDTACommon.CancelationError
        Dim originalOrderItem As GDta.GDTAPersist.OrderItem = Nothing
        Dim originalOrder As GDta.GDTAPersist.Order = Nothing
        Dim cancelationError As GWSDTACommon.CancelationError = Nothing

        'Control quantity
        Dim err As GWSDTACommon.ErrorInformation = Me.IsQuantityValid(itemIdentifier.Quantity)
        If Not err Is Nothing Then
            Return Me.GetRejectedCancelation(itemIdentifier, err)
        End If

        'Retrieve original booking
        If Not Me.GetOriginalData(itemIdentifier, originalOrder, originalOrderItem) Then
            Return Me.GetRejectedCancelation(itemIdentifier, Me.GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId, itemIdentifier.OrderItemID))
        End If

        'Skip sub item, they will be canceled thanks to their main
        If originalOrderItem.IsSubItem Then Return Nothing

        'Control reservation number
        If originalOrderItem.ReservationNumber <> itemIdentifier.ReservationNumber Then
            Return Me.GetRejectedCancelation(itemIdentifier, Me.GetErrorInfo(ErrorCodeEnum.NoItemFoundWithReservationId, itemIdentifier.ReservationNumber))
        End If

        'Cancel item
        Dim bookedQuantity As Integer = originalOrderItem.Quantity
        If Not Me.CancelOrderItem(originalOrderItem, CInt(itemIdentifier.Quantity), cancelationError) Then
            Return cancelationError
        End If

        'Cancel sub items (their ratio is based on the booked quantity, restored for this call)
        originalOrderItem.Quantity = bookedQuantity
        Me.CancelSubItems(originalOrderItem, CInt(itemIdentifier.Quantity))
        ' Set back to the canceled quantity, which is the value UpdateOriginalCancelationData
        ' stores for the main item.
        originalOrderItem.Quantity = CInt(itemIdentifier.Quantity)

        'Store item and return cancelation result
        Me.PersistCancelation(originalOrder, originalOrderItem)
        Return Nothing
    End Function

    ''' <summary>
    ''' Rejects an item already canceled, and a request that exceeds the quantity still open. It
    ''' then overwrites Quantity with the canceled quantity so that storage records how many were
    ''' canceled. For example, booked 5 with 2 already canceled leaves 3 open: a request for 4 fails
    ''' with CanceledQuantityTooHigh, and a request for 3 succeeds. The item is changed in place, so
    ''' afterwards its Quantity no longer holds the booked value.
    ''' </summary>
    Private Function CancelOrderItem(ByVal orderItem As GDta.GDTAPersist.OrderItem, _
                                     ByVal canceledQuantity As Integer, _
                                     ByRef err As GWSDTACommon.CancelationError) As Boolean
        If orderItem.IsCanceled Then
            err = Me.GetRejectedCancelation(orderItem, Me.GetErrorInfo(ErrorCodeEnum.OrderItemAlreadyCancelled))
            Return False
        End If

        If canceledQuantity > orderItem.Quantity - orderItem.CanceledQuantity Then
            err = Me.GetRejectedCancelation(orderItem, Me.GetErrorInfo(ErrorCodeEnum.CanceledQuantityTooHigh))
            Return False
        End If
        orderItem.Quantity = canceledQuantity
        Return True
    End Function

    ''' <summary>
    ''' Loads the stored item by id with depth None, then its order with partial depth. Returns
    ''' False when the id is unknown, when it belongs to another item type such as a ticket order
    ''' item (TryCast yields Nothing), or when the order cannot be loaded. In that case the ByRef
    ''' outputs may be partly set.
    ''' </summary>
    Private Function GetOriginalData(ByVal itemIdentifier As GWSDTACommon.ItemIdentifier, _
                                     ByRef order As GDta.GDTAPersist.Order, _
                                     ByRef orderItem As GDta.GDTAPersist.OrderItem) As Boolean
        'Get current booking
        orderItem = TryCast(GDta.GDTAPersist.AbstractOrderItem.Retrieve(Me.session.partner, itemIdentifier.OrderItemID, GDta.GDTAPersist.PersistenceDepthEnum.None, Me.session.mdb), GDta.GDTAPersist.OrderItem)
        Dim success As Boolean = Not orderItem Is Nothing


        'Get current order
        If success Then
            order = GDta.GDTAPersist.Order.Retrieve(Me.session.partner, orderItem, GDta.GDTAPersist.PersistenceDepthEnum.Partial, Me.session.mdb)
            success = Not order Is Nothing
        End If

        Return success
    End Function

    ''' <summary>
    ''' The three overloads build the same rejection from whichever object carries the id and
    ''' reservation number at that point: the stored order item, a stored ticket item, or the
    ''' caller's identifier.
    ''' </summary>
    Private Function GetRejectedCancelation(ByVal orderItem As GDta.GDTAPersist.OrderItem, ByVal errInfo As GWSDTACommon.ErrorInformation) As GWSDTACommon.CancelationError
        Return New GWSDTACommon.CancelationError(orderItem.Id, orderItem.ReservationNumber, errInfo)
    End Function
    Private Function GetRejectedCancelation(ByVal ticketItem As GDta.GDTAPersist.TicketItem, ByVal errInfo As GWSDTACommon.ErrorInformation) As GWSDTACommon.CancelationError
        Return New GWSDTACommon.CancelationError(ticketItem.Id, ticketItem.ReservationNumber, errInfo)
    End Function

    Private Function GetRejectedCancelation(ByVal itemIdentifier As GWSDTACommon.ItemIdentifier, ByVal errInfo As GWSDTACommon.ErrorInformation) As GWSDTACommon.CancelationError
        Return New GWSDTACommon.CancelationError(itemIdentifier.OrderItemID, itemIdentifier.ReservationNumber, errInfo)
    End Function

    ''' <summary>
    ''' Ticket counterpart of CancelItems, with the same publication check, locking and error
    ''' handling. One identifier covers a ticket order item and the tickets to cancel inside it, so
    ''' a single identifier can yield several errors. An unexpected exception rejects every ticket
    ''' that the identifier named, with UndefinedError. Success is counted per identifier, not per
    ''' ticket.
    ''' </summary>
    Public Overridable Function CancelTicketItems(ByVal TicketItemIdentifiers() As GWSDTACommon.TicketItemIdentifier) As GWSDTACommon.CancelationError() Implements IContractorService.CancelTicketItems
        Dim cancelationErrors As New List(Of GWSDTACommon.CancelationError)
        Dim successCount As Integer = 0

        'Check running publication
        Dim partnerContractLock As New GDta.GpartnerContractLock()
        If partnerContractLock.IsPublicationRunning(Me.session.pc.Partner_CompanyCode, _
                                                    Me.session.pc.Partner_Code, _
                                                    Me.session.pc.Contract_CompanyCode, _
                                                    Me.session.pc.Contract_Code, _
                                                    Me.session.mdb) Then
            Me.session.Trace(LogLevel.Warning, "Catalog is being published, cancelations are postponed")
            Return Nothing
        End If

        'Cancel items
        For Each ticketItemIdentifier As GWSDTACommon.TicketItemIdentifier In TicketItemIdentifiers
            Dim locked As Boolean = False
            Try
                Me.session.LockTransaction(ticketItemIdentifier.TicketOrderItemID)
                locked = True

                Me.session.TraceFromVendorFlow(ticketItemIdentifier.TicketOrderItemID, TicketItemIdentifiers)
                Dim errors() As GWSDTACommon.CancelationError = Me.CancelTicketItemIdentifier(ticketItemIdentifier)
                Me.session.TraceToVendorFlow(ticketItemIdentifier.TicketOrderItemID, errors)

                ' Nothing comes back when there was nothing to do, for example for a sub item or
                ' for tickets already canceled, and it counts as success like an empty array.
                If errors Is Nothing OrElse errors.Length = 0 Then
                    successCount += 1
                    ' The reservation numbers logged are the ones the caller sent, not the stored
                    ' ones.
                    If GGlobal.LogMaker.IsValidLevel(LogLevel.Verbose) AndAlso Not ticketItemIdentifier.TicketItems Is Nothing Then
                        For Each ticketItem As GWSDTACommon.TicketIdentifier In ticketItemIdentifier.TicketItems
                            Me.session.Trace(LogLevel.Verbose, String.Format("Cancellation done (reservation={0})", ticketItem.ReservationNumber))
                        Next
                    End If
                Else
                    cancelationErrors.AddRange(errors)
                    For Each err As GWSDTACommon.CancelationError In errors
                        Me.session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId("Cancellation failed", err.ItemId, err.ErrorMessage))
                    Next
                End If
            Catch lex As LockException
                Me.session.AddNewAuditLog(LogLevel.Warning, lex.Message)
            Catch ex As Exception
                Me.session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId("Cancellation failed", ticketItemIdentifier.TicketOrderItemID), ex)
                cancelationErrors.AddRange(Me.GetRejectedCancelations(ticketItemIdentifier, Me.GetErrorInfo(ErrorCodeEnum.UndefinedError)))
            Finally
                If locked Then Me.session.UnlockTransaction(ticketItemIdentifier.TicketOrderItemID)
            End Try
        Next

        'Finalize log
        If successCount > 0 Then
            Me.session.AddNewAuditLog(LogLevel.Info, GLogMaker.GetStateWithCount("Cancellations done", successCount))
        End If

        'Create result
        Return cancelationErrors.ToArray()
    End Function

    ''' <summary>
    ''' Reloads the ticket order item, limited to the requested tickets not yet canceled. It cancels
    ''' them through the hook and stores the ones that did not fail. An unknown id rejects every
    ''' requested ticket with NoItemFoundWithId. A sub item, or an identifier whose requested
    ''' tickets are all already canceled, returns Nothing.
    ''' </summary>
    Private Function CancelTicketItemIdentifier(ByVal ticketItemIdentifier As GWSDTACommon.TicketItemIdentifier) As GWSDTACommon.CancelationError()
        Dim cancelationErrors As New List(Of GWSDTACommon.CancelationError)
        Dim originalTicketOrderItem As GDta.GDTAPersist.TicketOrderItem = Nothing
        Dim originalOrder As GDta.GDTAPersist.Order = Nothing

        'Retrieve original ticket item
        If Not Me.GetOriginalData(ticketItemIdentifier, originalOrder, originalTicketOrderItem) Then
            Return Me.GetRejectedCancelations(ticketItemIdentifier, Me.GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId, ticketItemIdentifier.TicketOrderItemID))
        End If

        'Skip sub item, they will be canceled thanks to their main
        If originalTicketOrderItem.IsSubItem Then Return Nothing

        'Check if there is at least one not already canceled item
        If originalTicketOrderItem.TicketItems.Count = 0 Then
            Me.session.AddNewAuditLog(LogLevel.Warning, GLogMaker.GetStateWithId("TicketItems are already canceled", originalTicketOrderItem.Id))
            Return Nothing
        End If

        'Loop to cancel each item (permission by permission)
        cancelationErrors.AddRange(Me.CancelTicketOrderItem(originalTicketOrderItem))

        'Store only canceled ticket items
        If cancelationErrors.Count < originalTicketOrderItem.TicketItems.Count Then
            'Cancel sub items (only when a main ticket was canceled, as only then is anything stored)
            Me.CancelSubItems(originalTicketOrderItem, ticketItemIdentifier.TicketItems.Length)

            'Create dictionnary of error
            Dim ticketItemsErrors As New Dictionary(Of String, GWSDTACommon.CancelationError)
            For Each cancelationError As GWSDTACommon.CancelationError In cancelationErrors
                ticketItemsErrors.Add(cancelationError.ItemId, cancelationError)
            Next

            'Loop on original ticket items, remove failed items from original ticket order item
            For Each originalTicketItem As GDta.GDTAPersist.TicketItem In originalTicketOrderItem.TicketItems.ToArray()
                If ticketItemsErrors.ContainsKey(originalTicketItem.Id) Then
                    originalTicketOrderItem.TicketItems.Remove(originalTicketItem)
                End If
            Next

            'Store item cancellation
            Me.PersistCancelation(originalOrder, originalTicketOrderItem)
        End If

        'Create result
        Return cancelationErrors.ToArray()
    End Function

    ''' <summary>
    ''' Sends only eligible tickets to the hook, on a clone whose ticket list is rebuilt, and
    ''' returns the rejected tickets. Produced tickets are rejected with TicketItemAlreadyProduced
    ''' without calling the hook. Tickets that are canceled, booked without identification, lacking
    ''' an access control reservation number or not booked successfully are neither sent nor
    ''' reported. Callers that store the remaining list therefore treat them as canceled.
    ''' </summary>
    Private Function CancelTicketOrderItem(ByVal originalTicketOrderItem As GDta.GDTAPersist.TicketOrderItem) As GWSDTACommon.CancelationError()
        'Copy original ticket order item
        Dim ticketOrderItem As GDta.GDTAPersist.TicketOrderItem = CType(originalTicketOrderItem.Clone, GDta.GDTAPersist.TicketOrderItem)
        Dim cancelationErrors As New List(Of GWSDTACommon.CancelationError)
        Dim ticketItemsDict As New Dictionary(Of String, GDta.GDTAPersist.TicketItem)
        ticketOrderItem.TicketItems.Clear()

        'Create a new ticket order item with cancelable ticket items attached
        For Each ticketItem As GDta.GDTAPersist.TicketItem In originalTicketOrderItem.TicketItems
            If ticketItem.IsCanceled Then
                Me.session.AddNewAuditLog(LogLevel.Warning, GLogMaker.GetStateWithId("TicketItem is already canceled", ticketItem.Id))
            ElseIf ticketItem.IntegrationStatus = GDta.GDeclaration.EIntegrationStatus.Produced Then
                cancelationErrors.Add(Me.GetRejectedCancelation(ticketItem, Me.GetErrorInfo(ErrorCodeEnum.TicketItemAlreadyProduced)))
                Me.session.AddNewAuditLog(LogLevel.Warning, GLogMaker.GetStateWithId("TicketItem is already produced (Gescom)", ticketItem.Id))
            ElseIf Not ticketItem.IsBookingWithoutIdentification AndAlso _
                   Not String.IsNullOrEmpty(ticketItem.ACReservationNumber) AndAlso _
                   ticketItem.SuccessfulFlag Then
                ticketOrderItem.TicketItems.Add(ticketItem)
                ticketItemsDict.Add(ticketItem.Id, ticketItem)
            End If
        Next

        ' With no eligible ticket, the hook is not called and only the production rejections are
        ' returned, possibly as an empty array.
        If ticketOrderItem.TicketItems.Count = 0 Then Return cancelationErrors.ToArray()

        'Cancel ticket order item
        Dim cancelationResults() As GWSDTACommon.CancelationError = Me.CancelTicketOrderItem_Implementation(ticketOrderItem.Id, ticketOrderItem)

        'Catch cancelation errors
        If Not cancelationResults Is Nothing Then
            For Each cancelationResult As GWSDTACommon.CancelationError In cancelationResults
                If ticketItemsDict.ContainsKey(cancelationResult.ItemId) Then
                    Dim ticketItem As GDta.GDTAPersist.TicketItem = ticketItemsDict(cancelationResult.ItemId)
                    Dim newCancelationError As New GWSDTACommon.CancelationError(ticketItem.Id, _
                                                                                 ticketItem.ReservationNumber, _
                                                                                 cancelationResult.ErrorCode, _
                                                                                 cancelationResult.ErrorMessage)
                    cancelationErrors.Add(newCancelationError)
                    ticketItem = Nothing
                End If
            Next
        End If

        Return cancelationErrors.ToArray()
    End Function

    ''' <summary>
    ''' Loads the stored ticket order item and its order like the plain overload. It then narrows
    ''' the item's TicketItems in place to tickets that are not canceled and whose id the caller
    ''' listed. Requested ids not found on the item are dropped silently. A repeated TicketItemID in
    ''' the request makes Dictionary.Add throw, which CancelTicketItems turns into UndefinedError
    ''' for all of that identifier's tickets.
    ''' </summary>
    Private Function GetOriginalData(ByVal ticketItemIdentifier As GWSDTACommon.TicketItemIdentifier, _
                                     ByRef order As GDta.GDTAPersist.Order, _
                                     ByRef ticketOrderItem As GDta.GDTAPersist.TicketOrderItem) As Boolean
        'Get original ticket order item
        ticketOrderItem = TryCast(GDta.GDTAPersist.AbstractOrderItem.Retrieve(Me.session.partner, ticketItemIdentifier.TicketOrderItemID, GDta.GDTAPersist.PersistenceDepthEnum.None, Me.session.mdb), GDta.GDTAPersist.TicketOrderItem)
        If ticketOrderItem Is Nothing Then Return False

        'Get current order
        order = GDta.GDTAPersist.Order.Retrieve(Me.session.partner, ticketOrderItem, GDta.GDTAPersist.PersistenceDepthEnum.Partial, Me.session.mdb)
        If order Is Nothing Then Return False

        'Get cancelable ticket items
        'Criteria:
        '   * not already canceled
        '   * permission is in cancelation list
        Dim ticketItemIds As New Dictionary(Of String, GWSDTACommon.TicketIdentifier)
        For Each ticketItemId As GWSDTACommon.TicketIdentifier In ticketItemIdentifier.TicketItems
            ticketItemIds.Add(ticketItemId.TicketItemID, ticketItemId)
        Next

        Dim ticketItems As New List(Of GDta.GDTAPersist.TicketItem)
        For Each ticketItem As GDta.GDTAPersist.TicketItem In ticketOrderItem.TicketItems
            If Not ticketItem.IsCanceled AndAlso ticketItemIds.ContainsKey(ticketItem.Id) Then
                ticketItems.Add(ticketItem)
            End If
        Next

        ' The filtered list replaces the loaded one on this object, so later steps, including
        ' storage, see only the requested tickets.
        ticketOrderItem.TicketItems.Clear()
        ticketOrderItem.TicketItems.AddRange(ticketItems)
        Return True
    End Function

    ''' <summary>
    ''' Cascades a main item's cancellation to its sub items in proportion to their stored quantity.
    ''' It edits the main's OrderItems so that only successfully canceled sub items remain for
    ''' PersistCancelation. Plain sub items fail when already canceled or when the share exceeds
    ''' their open quantity; ticket sub items lose the tickets that are rejected. Errors are logged
    ''' as warnings and also returned.
    ''' </summary>
    Private Function CancelSubItems(ByVal mainItem As GDta.GDTAPersist.AbstractOrderItem, ByVal canceledQuantity As Integer) As GWSDTACommon.CancelationError()
        Dim cancelationErrors As New List(Of GWSDTACommon.CancelationError)
        Dim refusedItems As New List(Of GDta.GDTAPersist.AbstractOrderItem)

        'Cancel sub items
        For Each subItem As GDta.GDTAPersist.AbstractOrderItem In mainItem.OrderItems
            ' Sub quantities are stored multiplied by the main quantity, so the division recovers
            ' the per-unit ratio. With sub 6, main 3 and 2 canceled, the result is 2 * CInt(2.0) =
            ' 4. The division is floating point and CInt rounds half to even, so sub 5 over main 2
            ' gives a ratio of 2. A zero main quantity makes CInt throw OverflowException. For an
            ' OrderItem main, CancelItem restores the booked quantity for this call.
            Dim subCanceledQuantity As Integer = canceledQuantity * CInt(subItem.Quantity / mainItem.Quantity)

            If TypeOf subItem Is GDta.GDTAPersist.OrderItem Then
                Dim subOrderItem As GDta.GDTAPersist.OrderItem = CType(subItem, GDta.GDTAPersist.OrderItem)
                Dim cancelationError As GWSDTACommon.CancelationError = Nothing
                If Not Me.CancelOrderItem(subOrderItem, subCanceledQuantity, cancelationError) Then
                    cancelationErrors.Add(cancelationError)
                    refusedItems.Add(subOrderItem)
                End If
            ElseIf TypeOf subItem Is GDta.GDTAPersist.TicketOrderItem Then
                ' The sub item's own ticket list is replaced below with only the tickets chosen for
                ' cancellation, so only they are stored as canceled.
                Dim subTicketOrderItem As GDta.GDTAPersist.TicketOrderItem = CType(subItem, GDta.GDTAPersist.TicketOrderItem)
                ' Takes the first uncanceled tickets in list order until the share is reached;
                ' fewer may exist, which is logged below.
                Dim cancelableTickets As New List(Of GDta.GDTAPersist.TicketItem)

                'Get cancelable ticket items
                For Each ticketItem As GDta.GDTAPersist.TicketItem In subTicketOrderItem.TicketItems
                    If Not ticketItem.IsCanceled Then
                        cancelableTickets.Add(ticketItem)
                        If cancelableTickets.Count = subCanceledQuantity Then Exit For
                    End If
                Next

                'Replace all ticket items by cancelable ones
                subTicketOrderItem.TicketItems.Clear()
                subTicketOrderItem.TicketItems.AddRange(cancelableTickets)

                'Log warning if not enough tickets available
                If cancelableTickets.Count < subCanceledQuantity Then
                    Me.session.AddNewAuditLog(LogLevel.Warning, GLogMaker.GetStateWithExpected("Not enough cancelable additionnal ticket items can be found", cancelableTickets.Count.ToString(), subCanceledQuantity.ToString()))
                End If

                'Cancel ticket order item and all sub items, refused tickets are not stored as canceled
                Dim subErrors() As GWSDTACommon.CancelationError = Me.CancelTicketOrderItem(subTicketOrderItem)
                cancelationErrors.AddRange(subErrors)
                subTicketOrderItem.TicketItems.RemoveAll(Function(ti As GDta.GDTAPersist.TicketItem) subErrors.Any(Function(e As GWSDTACommon.CancelationError) e.ItemId = ti.Id))
            End If
        Next

        'Refused sub order items are not stored as cancellations
        For Each refusedItem As GDta.GDTAPersist.AbstractOrderItem In refusedItems
            mainItem.OrderItems.Remove(refusedItem)
        Next

        'Log errors
        For Each err As GWSDTACommon.CancelationError In cancelationErrors
            Me.session.AddNewAuditLog(LogLevel.Warning, GLogMaker.GetStateWithId("Cancellation of sub item failed", err.ItemId, err.ErrorMessage))
        Next

        'Return errors
        Return cancelationErrors.ToArray()
    End Function

    ''' <summary>
    ''' Writes one cancellation inside a single database transaction. It adds a new order cloned
    ''' from the original, with a fresh GUID id, CanceledId pointing at the original order, the
    ''' current time and a single cancelation item built from the changed item. It then updates the
    ''' cancellation data of the original item and of each remaining sub item. Any failed step ends
    ''' the transaction with False and throws PersistenceException, which the public callers report
    ''' as UndefinedError.
    ''' </summary>
    Private Sub PersistCancelation(ByVal originalOrder As GDta.GDTAPersist.Order, ByVal originalOrderItem As GDta.GDTAPersist.AbstractOrderItem)
        Dim success As Boolean = True
        Dim sw As Stopwatch = Stopwatch.StartNew()

        'Begin database transaction
        Me.session.mdb.BeginTransaction()

        'Insert copy of original order (only this order item, the other booked order items can not be modified)
        Dim realOrder As GDta.GDTAPersist.Order = originalOrder.Clone()
        Dim err As GWSDTACommon.ErrorInformation = Me.GetErrorInfo(ErrorCodeEnum.OK)
        With realOrder
            .Id = Guid.NewGuid().ToString()
            .CanceledId = originalOrder.Id
            .Date = Now
            .OrderItems.Clear()
            ' The cancelation item carries the OK code and message.
            .OrderItems.Add(originalOrderItem.CreateCancelationItem(err.ErrorCode, err.ErrorMessage))
        End With
        success = GDta.GDTAPersist.Order.AddNew(Me.session.partner, Me.session.pc, realOrder, Me.session.mdb, False)

        'Update original data with cancelation information (canceled date and quantity)
        If success Then success = Me.UpdateOriginalCancelationData(originalOrderItem)
        If success Then
            For Each subItem As GDta.GDTAPersist.AbstractOrderItem In originalOrderItem.OrderItems
                success = Me.UpdateOriginalCancelationData(subItem)
                If Not success Then Exit For
            Next
        End If

        'End database transaction
        Me.session.mdb.EndTransaction(success)
        ' Thrown only after EndTransaction, so no transaction is left open when a caller catches
        ' it.
        If Not success Then Throw New PersistenceException(GGlobal.GB.Error)

        'Create new AuditLog
        Me.session.Trace(LogLevel.Verbose, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Data stored (duration={0:0.00}s)", sw.Elapsed.TotalSeconds))

    End Sub

    ''' <summary>
    ''' Stores cancellation data for one item. An OrderItem records its Quantity, which by now holds
    ''' the canceled quantity. A TicketOrderItem records each ticket still in its list, which the
    ''' callers have narrowed to the tickets actually canceled. Other item types return True without
    ''' writing anything.
    ''' </summary>
    Private Function UpdateOriginalCancelationData(ByVal originalOrderItem As GDta.GDTAPersist.AbstractOrderItem) As Boolean

        If TypeOf originalOrderItem Is GDta.GDTAPersist.OrderItem Then
            Dim oi As GDta.GDTAPersist.OrderItem = CType(originalOrderItem, GDta.GDTAPersist.OrderItem)
            If Not GDta.GDTAPersist.OrderItem.UpdateCancelationData(Me.session.partner, oi.Id, oi.Quantity, Me.session.mdb, False) Then
                Return False
            End If
            oi = Nothing
        ElseIf TypeOf originalOrderItem Is GDta.GDTAPersist.TicketOrderItem Then
            For Each ti As GDta.GDTAPersist.TicketItem In CType(originalOrderItem, GDta.GDTAPersist.TicketOrderItem).TicketItems
                If Not GDta.GDTAPersist.TicketItem.UpdateCancelationData(Me.session.partner, ti.Id, Me.session.mdb, False) Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Rejects every ticket the caller listed under one error. It uses the caller's ids and
    ''' reservation numbers, because the stored data is not loaded or not usable in these cases.
    ''' </summary>
    Private Function GetRejectedCancelations(ByVal ticketItemIdentifier As GWSDTACommon.TicketItemIdentifier, _
                                             ByVal errInfo As GWSDTACommon.ErrorInformation) As GWSDTACommon.CancelationError()
        Dim errors As New List(Of GWSDTACommon.CancelationError)
        For Each ticketIdentifier As GWSDTACommon.TicketIdentifier In ticketItemIdentifier.TicketItems
            errors.Add(New GWSDTACommon.CancelationError(ticketIdentifier.TicketItemID, ticketIdentifier.ReservationNumber, errInfo))
        Next
        Return errors.ToArray()
    End Function

    ''' <summary>
    ''' Passes the serial number both as the request id and as the lookup value, so traces are keyed
    ''' by it. A Nothing result is logged as not found and returned unchanged.
    ''' </summary>
    Public Overridable Function GetPermission(ByVal permissionSerialNumber As String) As GWSDTACommon.Permission Implements IContractorService.GetPermission
        Me.session.TraceFromVendorFlow(permissionSerialNumber, permissionSerialNumber)
        Dim p As GWSDTACommon.Permission = Me.GetPermission_Implementation(permissionSerialNumber, permissionSerialNumber)
        Me.session.TraceToVendorFlow(permissionSerialNumber, p)

        'Log result
        If p Is Nothing Then
            Me.session.AddNewAuditLog(LogLevel.Info, GLogMaker.GetStateWithId("No permission found", permissionSerialNumber))
        Else
            Me.session.AddNewAuditLog(LogLevel.Info, GLogMaker.GetStateWithId("Permission sent", permissionSerialNumber))
        End If

        Return p
    End Function

    ''' <summary>
    ''' Forwards the identification, the dates and their Specified flags unchanged to the hook under
    ''' a fresh GUID request id. The result is returned as given; Nothing or empty is logged as not
    ''' found.
    ''' </summary>
    Public Overridable Function GetPermissions(ByVal Identification As GWSDTACommon.Identification, _
                                               ByVal StartDate As Date, _
                                               ByVal StartDateSpecified As Boolean, _
                                               ByVal EndDate As Date, _
                                               ByVal EndDateSpecified As Boolean, _
                                               ByVal OnlyValidOnes As Boolean) As GWSDTACommon.Permission() Implements IContractorService.GetPermissions
        Dim requestId As String = Guid.NewGuid().ToString()
        Me.session.TraceFromVendorFlow(requestId, Identification)
        Dim retour As GWSDTACommon.Permission() = Me.GetPermissions_Implementation(requestId, Identification, StartDate, StartDateSpecified, EndDate, EndDateSpecified, OnlyValidOnes)
        Me.session.TraceToVendorFlow(requestId, retour)

        If retour Is Nothing OrElse retour.Length = 0 Then
            Me.session.AddNewAuditLog(LogLevel.Info, String.Format("No permission found (identification={0})", Identification))
        Else
            ' Per-permission lines are built only when verbose logging is enabled.
            If GGlobal.LogMaker.IsValidLevel(LogLevel.Verbose) Then
                For Each p As GWSDTACommon.Permission In retour
                    Me.session.Trace(LogLevel.Verbose, String.Format("Permission found (id={0})", p))
                Next
            End If

            Me.session.AddNewAuditLog(LogLevel.Info, GLogMaker.GetStateWithCount(String.Format("Permissions sent (identification={0})", Identification), retour.Length))
        End If

        Return retour
    End Function

    ''' <summary>
    ''' Unblocks identifications through the hook and returns its errors unchanged. The success
    ''' count is the number of inputs minus the number of errors: 5 inputs and 2 errors log the
    ''' unblocking summary with 3. Both arrays are read through Length, so neither may be Nothing.
    ''' </summary>
    Public Overridable Function UnblockIdentifications(ByVal Identifications() As GWSDTACommon.Identification) As GWSDTACommon.IdentificationError() Implements IContractorService.UnblockIdentifications
        Dim requestId As String = Guid.NewGuid().ToString()
        Me.session.TraceFromVendorFlow(requestId, Identifications)
        Dim idErrors() As GWSDTACommon.IdentificationError = Me.UnblockIdentifications_Implementation(requestId, Identifications)
        Dim successCount As Integer = Identifications.Length - idErrors.Length
        Me.session.TraceToVendorFlow(requestId, idErrors)

        'Log errors
        If idErrors.Length > 0 Then
            Me.session.TraceToVendorFlow(requestId, idErrors)
            For Each idError As GWSDTACommon.IdentificationError In idErrors
                Me.session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId("Unblocking failed", idError.Identification.ToString(), idError.ErrorMessage))
            Next
        End If

        'Log success
        If GGlobal.LogMaker.IsValidLevel(LogLevel.Verbose) Then
            ' Inputs are matched to errors through their ToString text, so an input counts as
            ' failed when any error's identification renders the same.
            For Each id As GWSDTACommon.Identification In Identifications
                'Skip error
                If Not idErrors.Any(Function(r) r.Identification.ToString() = id.ToString()) Then
                    Me.session.Trace(LogLevel.Verbose, GLogMaker.GetStateWithId("Identification unblocked", id.ToString()))
                End If
            Next
        End If

        'Log finalization
        If successCount > 0 Then
            Me.session.AddNewAuditLog(LogLevel.Info, GLogMaker.GetStateWithCount("Unblocking done", successCount))
        End If

        Return idErrors
    End Function

    ''' <summary>
    ''' Same flow as UnblockIdentifications, keyed by each call item's Identification; the success
    ''' count is inputs minus errors.
    ''' </summary>
    Public Overridable Function BlockIdentifications(ByVal BlockIdentificationCallItems() As GWSDTACommon.BlockIdentificationCallItem) As GWSDTACommon.IdentificationError() Implements IContractorService.BlockIdentifications
        Dim requestId As String = Guid.NewGuid().ToString()
        Me.session.TraceFromVendorFlow(requestId, BlockIdentificationCallItems)
        Dim idErrors() As GWSDTACommon.IdentificationError = Me.BlockIdentifications_Implementation(requestId, BlockIdentificationCallItems)
        Dim successCount As Integer = BlockIdentificationCallItems.Length - idErrors.Length
        Me.session.TraceToVendorFlow(requestId, idErrors)

        'Log errors
        If idErrors.Length > 0 Then
            Me.session.TraceToVendorFlow(requestId, idErrors)
            For Each idError As GWSDTACommon.IdentificationError In idErrors
                Me.session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId("Blocking failed", idError.Identification.ToString(), idError.ErrorMessage))
            Next
        End If

        'Log success
        If GGlobal.LogMaker.IsValidLevel(LogLevel.Verbose) Then
            For Each blockIdentificationCallItem As GWSDTACommon.BlockIdentificationCallItem In BlockIdentificationCallItems
                'Skip error
                If Not idErrors.Any(Function(r) r.Identification.ToString() = blockIdentificationCallItem.Identification.ToString()) Then
                    Me.session.Trace(LogLevel.Verbose, GLogMaker.GetStateWithId("Identification blocked", blockIdentificationCallItem.Identification.ToString()))
                End If
            Next
        End If

        'Log finalization
        If successCount > 0 Then
            Me.session.AddNewAuditLog(LogLevel.Info, GLogMaker.GetStateWithCount("Blocking done", successCount))
        End If

        Return idErrors
    End Function

    ''' <summary>
    ''' Returns one consumption status per input identifier, deciding locally where it can and
    ''' asking the hook only about tickets under production control. An unknown ticket id reports
    ''' Issued, and a stored reservation id that differs from the caller's reports Consumed.
    ''' Uncontrolled items get a status from their integration status. Controlled tickets are
    ''' queried in one hook call: those with an access control reservation id, and sub items whose
    ''' main has one. Each such input takes the status of its own result or of its main's result.
    ''' </summary>
    Public Overridable Function CheckOrderConsumptionStatus(ByVal ConsumptionIdentifierList() As GWSDTACommon.ConsumptionIdentifier) As GWSDTACommon.ConsumptionItem() Implements IContractorService.CheckOrderConsumptionStatus
        Dim consumptionItems As New List(Of GWSDTACommon.ConsumptionItem)
        Dim requestId As String = Guid.NewGuid().ToString()
        ' Distinct identifiers to send to the hook, keyed by the ticket item id actually queried;
        ' a main shared by several sub items is sent once.
        Dim dictIdentifiers As New Dictionary(Of String, GDta.GDTAPersist.ConsumptionIdentifier)
        ' Every controlled input identifier, in input order; each one gets exactly one result
        ' after the hook call.
        Dim controlableConsumptionIdentifiers As New List(Of GDta.GDTAPersist.ConsumptionIdentifier)
        ' Maps each controlled input ticket id to the id whose hook result it uses: itself, or its
        ' main for a linked sub item. For a sub S under main M it stores S to M, so when the hook
        ' reports M as Consumed, S is reported Consumed with its own ticket and reservation ids.
        Dim consumptionIdentifiersIds As New Dictionary(Of String, String)
        Me.session.TraceFromVendorFlow(requestId, ConsumptionIdentifierList)

        'Control existing identifiers and supported integration status
        For Each identifier As GWSDTACommon.ConsumptionIdentifier In ConsumptionIdentifierList
            ' Each input is looked up by its ticket item id alone; the reservation id is compared
            ' afterwards.
            Dim consumptionIdentifier As GDta.GDTAPersist.ConsumptionIdentifier = GDta.GDTAPersist.ConsumptionIdentifier.Retrieve(Me.session.partner, identifier.TicketItemId, Me.session.mdb)

            'Does identifier exist?
            If consumptionIdentifier Is Nothing Then
                'ConsumptionIdentifier not found
                Me.session.AddNewAuditLog(LogLevel.Warning, GLogMaker.GetStateWithId(Me.GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId).ErrorMessage, identifier.TicketItemId))
                ' An unknown ticket item is reported Issued, not as an error.
                consumptionItems.Add(New GWSDTACommon.ConsumptionItem(identifier.TicketItemId, identifier.ReservationId, GWSDTACommon.PermissionStatusEnum.Issued))
            ElseIf consumptionIdentifier.ReservationId <> identifier.ReservationId Then
                'ConsumptionIdentifier has been changed
                Me.session.AddNewAuditLog(LogLevel.Warning, GLogMaker.GetStateWithId(Me.GetErrorInfo(ErrorCodeEnum.NoItemFoundWithReservationId).ErrorMessage, identifier.ReservationId))
                ' A stored ticket whose reservation id differs is reported Consumed without asking
                ' the hook.
                consumptionItems.Add(New GWSDTACommon.ConsumptionItem(identifier.TicketItemId, identifier.ReservationId, GWSDTACommon.PermissionStatusEnum.Consumed))
            Else
                With consumptionIdentifier
                    'Is item "production-controlled"?
                    If Not String.IsNullOrEmpty(.ACReservationId) Then
                        consumptionIdentifiersIds(.TicketItemId) = .TicketItemId
                        dictIdentifiers(consumptionIdentifier.TicketItemId) = consumptionIdentifier
                        controlableConsumptionIdentifiers.Add(consumptionIdentifier)

                        'Link to the main one
                    ElseIf .IntegrationStatus = GDta.GDeclaration.EIntegrationStatus.SubItem AndAlso Not .MainIdentifier Is Nothing AndAlso Not String.IsNullOrEmpty(.MainIdentifier.ACReservationId) Then
                        consumptionIdentifiersIds(.TicketItemId) = .MainIdentifier.TicketItemId
                        dictIdentifiers(.MainIdentifier.TicketItemId) = .MainIdentifier
                        controlableConsumptionIdentifiers.Add(consumptionIdentifier)
                    Else
                        'Not a production controlled item
                        consumptionItems.Add(Me.GetNotControlledConsumptionStatus(consumptionIdentifier))
                    End If
                End With
            End If
        Next

        'Add consumption items for all controlled ticket items
        If dictIdentifiers.Count > 0 Then
            'Check all controlled ticket items
            Dim controlableIdentifiers As New List(Of GDta.GDTAPersist.ConsumptionIdentifier)(dictIdentifiers.Values)
            ' Only the distinct controlled identifiers are sent. A Nothing answer leaves the
            ' lookup empty, so every controlled ticket falls to the Issued default below. If the
            ' hook returns one ticket id twice, the later entry wins.
            Dim getConsumptions() As GWSDTACommon.ConsumptionItem = Me.CheckIdentifiersConsumptionStatus_Implementation(requestId, controlableIdentifiers)
            Dim dictConsumptions As New Dictionary(Of String, GWSDTACommon.ConsumptionItem)
            If Not getConsumptions Is Nothing Then
                For Each getConsumption As GWSDTACommon.ConsumptionItem In getConsumptions
                    dictConsumptions(getConsumption.TicketItemId) = getConsumption
                Next
            End If

            'Associate original identifier with its consumption
            For Each consumptionIdentifier As GDta.GDTAPersist.ConsumptionIdentifier In controlableConsumptionIdentifiers
                If dictConsumptions.ContainsKey(consumptionIdentifiersIds(consumptionIdentifier.TicketItemId)) Then
                    consumptionItems.Add(New GWSDTACommon.ConsumptionItem(consumptionIdentifier.TicketItemId, consumptionIdentifier.ReservationId, dictConsumptions(consumptionIdentifiersIds(consumptionIdentifier.TicketItemId)).Permission))
                Else
                    Me.session.AddNewAuditLog(LogLevel.Warning, GLogMaker.GetStateWithId(Me.GetErrorInfo(ErrorCodeEnum.TicketConsumptionNotFound).ErrorMessage, consumptionIdentifiersIds(consumptionIdentifier.TicketItemId)))
                    ' A controlled ticket the implementation did not answer for is reported Issued
                    ' with a warning.
                    consumptionItems.Add(New GWSDTACommon.ConsumptionItem(consumptionIdentifier.TicketItemId, consumptionIdentifier.ReservationId, GWSDTACommon.PermissionStatusEnum.Issued))
                End If
            Next
        End If

        'Log result
        If GGlobal.LogMaker.IsValidLevel(LogLevel.Verbose) Then
            ' The verbose log pairs each input with the first result that has the same reservation
            ' id, so inputs sharing a reservation id all log that first match.
            For Each ci As GWSDTACommon.ConsumptionIdentifier In ConsumptionIdentifierList
                Dim c As GWSDTACommon.ConsumptionItem = consumptionItems.FirstOrDefault(Function(r) r.ReservationId = ci.ReservationId)
                If Not c Is Nothing Then Me.session.Trace(LogLevel.Verbose, String.Format("Status retrieved (permission={0}, value={1})", ci.PermissionSerialNumber, c.Permission))
            Next
        End If
        Me.session.TraceToVendorFlow(requestId, consumptionItems)
        ' Every branch above adds exactly one result per input, so this count equals the number of
        ' input identifiers.
        Me.session.AddNewAuditLog(LogLevel.Info, GLogMaker.GetStateWithCount("Status sent", consumptionItems.Count))

        Return consumptionItems.ToArray()
    End Function
    ''' <summary>
    ''' Status for items without production control: Reserved and SubItem map to Issued; Produced and
    ''' every other status map to Consumed.
    ''' </summary>
    Private Function GetNotControlledConsumptionStatus(ByVal identifier As GDta.GDTAPersist.ConsumptionIdentifier) As GWSDTACommon.ConsumptionItem
        With identifier
            Select Case .IntegrationStatus
                Case GDta.GDeclaration.EIntegrationStatus.Reserved
                    Return New GWSDTACommon.ConsumptionItem(.TicketItemId, .ReservationId, GWSDTACommon.PermissionStatusEnum.Issued)
                Case GDta.GDeclaration.EIntegrationStatus.Produced
                    Return New GWSDTACommon.ConsumptionItem(.TicketItemId, .ReservationId, GWSDTACommon.PermissionStatusEnum.Consumed)
                Case GDta.GDeclaration.EIntegrationStatus.SubItem
                    Return New GWSDTACommon.ConsumptionItem(.TicketItemId, .ReservationId, GWSDTACommon.PermissionStatusEnum.Issued)
                Case Else
                    Return New GWSDTACommon.ConsumptionItem(.TicketItemId, .ReservationId, GWSDTACommon.PermissionStatusEnum.Consumed)
            End Select
        End With
    End Function

    ''' <summary>
    ''' Asks the hook for every access location and classifies the answer for the audit log only;
    ''' the array is returned unchanged. No inbound trace is written, because the call has no input.
    ''' </summary>
    Public Overridable Function CheckOnlineStatus() As GWSDTACommon.AccessLocationItem() Implements IContractorService.CheckOnlineStatus
        Dim requestId As String = Guid.NewGuid().ToString()
        Dim accessLocations() As GWSDTACommon.AccessLocationItem = Me.CheckOnlineStatus_Implementation(requestId)
        Me.session.TraceToVendorFlow(requestId, accessLocations)
        ' Counts the online locations. All online logs that the system is online; none online logs
        ' an offline warning; any mix logs a neutral line. An empty array logs online, since 0
        ' equals its Length.
        Dim count As Integer = 0

        'Find out how many access locations are online
        For Each accessLocation As GWSDTACommon.AccessLocationItem In accessLocations
            If accessLocation.SystemOnlineFlag Then count += 1
        Next

        'Log behaviors of test
        If count = accessLocations.Length Then
            'Online
            Me.session.AddNewAuditLog(LogLevel.Info, "Status sent, system is online")
        ElseIf count = 0 Then
            'Offline
            Me.session.AddNewAuditLog(LogLevel.Warning, "Status sent, system is offline")
        Else
            'Some online, some offline
            Me.session.AddNewAuditLog(LogLevel.Info, "Status sent")
        End If

        Return accessLocations
    End Function

    ''' <summary>
    ''' Books each order under a lock named by the contract code, a hyphen and the order id. It
    ''' returns one confirmation per order, or Nothing when the input is empty. Unlike
    ''' cancellations, a running catalog publication throws. Any failure in one order also throws:
    ''' the loop stops and the confirmations built so far are not returned. Lock failures are
    ''' rethrown as they are; other failures are wrapped with the order's confirmation number.
    ''' </summary>
    Public Overridable Function BookOrders(ByVal OrderInformations() As GWSDTACommon.OrderInformation) As GWSDTACommon.OrderConfirmation() Implements IContractorService.BookOrders
        Dim pcLocker As New GDta.GpartnerContractLock()
        If pcLocker.IsPublicationRunning(session.pc.Partner_CompanyCode, session.pc.Partner_Code, session.pc.Contract_CompanyCode, session.pc.Contract_Code, session.mdb) Then
            Throw New Exception("Catalog is being published")
        End If

        Dim confirmations As New List(Of GWSDTACommon.OrderConfirmation)

        For Each orderInfo As GWSDTACommon.OrderInformation In OrderInformations
            ' The same id, built the same way, becomes the booking hook's request id in
            ' BookOrderItems, so the lock, the traces and the back end share one key.
            Dim bookingId As String = session.pc.Contract_Code.Value & "-" & orderInfo.Order.Id
            Dim locked As Boolean = False
            Try
                Me.session.LockTransaction(bookingId)
                locked = True

                Me.session.TraceFromVendorFlow(bookingId, orderInfo)
                Dim orderConfirmation As GWSDTACommon.OrderConfirmation = Me.BookOrder(orderInfo)
                Me.session.TraceToVendorFlow(bookingId, orderConfirmation)
                confirmations.Add(orderConfirmation)
            Catch lex As LockException
                Throw
            Catch ex As Exception
                Throw New Exception(GLogMaker.GetStateWithId("Transaction failed", orderInfo.Order.ConfirmationNumber), ex)
            Finally
                If locked Then Me.session.UnlockTransaction(bookingId)
            End Try
        Next

        Return CType(IIf(confirmations.Count > 0, confirmations.ToArray(), Nothing), GWSDTACommon.OrderConfirmation())
    End Function

    ''' <summary>
    ''' Books one order and returns a confirmation unless an exception occurs. An order already
    ''' stored without errors is not booked again; its stored result is returned instead, so a
    ''' resent order gets its first answer. A stored order with errors is booked again. Otherwise
    ''' the hook runs before storage, so the confirmation fields it writes onto the items are stored
    ''' with them.
    ''' </summary>
    Private Function BookOrder(ByVal orderInformation As GWSDTACommon.OrderInformation) As GWSDTACommon.OrderConfirmation
        Dim existingOrder As GDta.GDTAPersist.Order = GDta.GDTAPersist.Order.Retrieve(Me.session.pc, orderInformation.Order.Id, GDta.GDTAPersist.PersistenceDepthEnum.None, Me.session.mdb)

        'Check if order exists and is fully valid
        If Not existingOrder Is Nothing AndAlso Not existingOrder.HasErrors() Then
            Me.session.AddNewAuditLog(LogLevel.Warning, GLogMaker.GetStateWithId("Transaction already booked", orderInformation.Order.Id))
            Return Me.GetAlreadyBookedOrderConfirmation(existingOrder)
        End If

        'Integrity control
        Dim err As GWSDTACommon.OrderError = Me.IsOrderValid(orderInformation)
        ' A validation failure produces a rejected confirmation, not an exception: nothing is
        ' stored, the hook is not called, and BookOrders continues with the next order.
        If Not err.SuccessfulFlag Then
            Me.session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId("Transaction rejected", orderInformation.Order.Id, err.ErrorMessage))
            Return Me.GetRejectedOrderConfirmation(orderInformation, err)
        End If

        'Get order
        Dim contactWrappers As New List(Of ContactWrapper)
        ' Conversion also fills contactWrappers with the distinct contacts to create or update,
        ' which PersistBooking stores before the order.
        Dim order As GDta.GDTAPersist.Order = Me.GetPersistOrder(orderInformation, contactWrappers)

        'Booking implementation
        Me.BookOrderItems(order.Id, Me.GetSellerId(orderInformation), Me.GetFlatOrderItems(order))

        'Persist
        Me.PersistBooking(order, contactWrappers)

        'Return generated data
        Return Me.GetOrderConfirmation(order)
    End Function

    ''' <summary>
    ''' Stores the contacts, with their addresses and attributes, and then the order, all inside one
    ''' database transaction. The first failing step stops the rest. The transaction ends with the
    ''' success flag, and a failure throws PersistenceException, which BookOrders wraps as a failed
    ''' transaction.
    ''' </summary>
    Private Sub PersistBooking(ByVal order As GDta.GDTAPersist.Order, ByVal contactWrappers As List(Of ContactWrapper))
        Dim success As Boolean = True
        Dim sw As Stopwatch = Stopwatch.StartNew()

        'Begin database transaction
        Me.session.mdb.BeginTransaction()

        'Insert or update contact and its addresses
        For Each wrapper As ContactWrapper In contactWrappers
            success = wrapper.Store(Me.session.mdb)
            If Not success Then Exit For
        Next

        'Insert tickets
        If success Then
            success = GDta.GDTAPersist.Order.AddNew(Me.session.partner, Me.session.pc, order, Me.session.mdb, False)
        End If

        'End database transaction
        Me.session.mdb.EndTransaction(success)
        ' Thrown only after EndTransaction, so no transaction stays open.
        If Not success Then Throw New PersistenceException(GGlobal.GB.Error)

        'Create new AuditLog
        Me.session.Trace(LogLevel.Verbose, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Data stored (duration={0:0.00}s)", sw.Elapsed.TotalSeconds))

    End Sub

    ''' <summary>
    ''' Builds the confirmation from the stored order's items, each main item followed by its sub
    ''' items. It logs one audit line per order: done when no item or ticket carries an error,
    ''' otherwise failed with the message of the last error found.
    ''' </summary>
    Private Function GetOrderConfirmation(ByVal order As GDta.GDTAPersist.Order) As GWSDTACommon.OrderConfirmation
        Dim errorCount As Integer = 0
        Dim itemCount As Integer = 0
        Dim lastErrorMessage As String = ""

        'Get OrderConfirmation
        Dim orderConfirmation As New GWSDTACommon.OrderConfirmation
        With orderConfirmation
            .TransactionContactID = Me.GetContactId(order.ContactId)
            .OrderID = order.Id

            Dim itemConfirmations As New List(Of GWSDTACommon.AbstractOrderItemConfirmation)
            For Each item As GDta.GDTAPersist.AbstractOrderItem In order.OrderItems
                'Add item confirmations (main item + additional items)
                itemConfirmations.Add(Me.GetConfirmation(item))
                For Each subItem As GDta.GDTAPersist.AbstractOrderItem In item.OrderItems
                    itemConfirmations.Add(Me.GetConfirmation(subItem))
                Next
            Next
            .OrderItemConfirmations = itemConfirmations.ToArray()
        End With

        'Get success indicatif data
        For Each itemConfirmation As GWSDTACommon.AbstractOrderItemConfirmation In orderConfirmation.OrderItemConfirmations
            ' Ticket order items are judged ticket by ticket, since the item entry has no error of
            ' its own. A Nothing entry from GetConfirmation, for an unhandled item type, matches
            ' neither branch and is skipped.
            If TypeOf itemConfirmation Is GWSDTACommon.TicketOrderItemConfirmation Then
                For Each ticketConfirmation As GWSDTACommon.TicketItemConfirmation In CType(itemConfirmation, GWSDTACommon.TicketOrderItemConfirmation).TicketItemConfirmations
                    If Not ticketConfirmation.OrderError.SuccessfulFlag Then
                        errorCount += 1
                        lastErrorMessage = ticketConfirmation.OrderError.ErrorMessage
                    End If
                    itemCount += 1
                Next
            ElseIf TypeOf itemConfirmation Is GWSDTACommon.OrderItemConfirmation Then
                Dim orderItemConfirmation As GWSDTACommon.OrderItemConfirmation = CType(itemConfirmation, GWSDTACommon.OrderItemConfirmation)
                If Not orderItemConfirmation.OrderError.SuccessfulFlag Then
                    errorCount += 1
                    lastErrorMessage = orderItemConfirmation.OrderError.ErrorMessage
                End If
                itemCount += 1
            End If
        Next
        'Global log
        If errorCount = 0 Then
            Me.session.AddNewAuditLog(LogLevel.Info, GLogMaker.GetStateWithId("Transaction done", order.ConfirmationNumber))
        Else
            Me.session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId("Transaction failed", order.ConfirmationNumber, lastErrorMessage))
        End If

        Return orderConfirmation
    End Function

    ''' <summary>
    ''' Decides for each item who confirms it. Exact OrderItem instances are confirmed here with OK
    ''' and a new reservation number. Items of order type Preorder, which GetPersistOrderType
    ''' assigns to TICKET_RESERVATION, have all their tickets confirmed here with OK and an empty
    ''' access control reservation number. The remaining exact TicketOrderItem instances go to the
    ''' booking hook in one call, and the hook is not called when there are none.
    ''' </summary>
    Private Sub BookOrderItems(ByVal orderId As String, ByVal sellerId As String, ByVal orderItems As List(Of GDta.GDTAPersist.AbstractOrderItem))
        Dim asyncOrderItems As New List(Of GDta.GDTAPersist.TicketOrderItem)

        'Update regular order item confirmation, or sort ticket order items
        For Each orderItem As GDta.GDTAPersist.AbstractOrderItem In orderItems
            If orderItem.GetType() Is GetType(GDta.GDTAPersist.OrderItem) Then
                Me.SetConfirmation(CType(orderItem, GDta.GDTAPersist.OrderItem), Me.GetErrorInfo(ErrorCodeEnum.OK))
            ElseIf orderItem.OrderType = GDta.GDeclaration.EOrderType.Preorder Then
                Me.SetConfirmations(CType(orderItem, GDta.GDTAPersist.TicketOrderItem), Me.GetErrorInfo(ErrorCodeEnum.OK))
            ElseIf orderItem.GetType() Is GetType(GDta.GDTAPersist.TicketOrderItem) Then
                asyncOrderItems.Add(CType(orderItem, GDta.GDTAPersist.TicketOrderItem))
            End If
        Next

        'Book asynchronous ticket order items with implementation
        If asyncOrderItems.Count > 0 Then
            Dim requestId As String = Me.session.pc.Contract_Code.Value & "-" & orderId
            BookTicketOrderItems_Implementation(requestId, orderId, sellerId, asyncOrderItems)
        End If
    End Sub

    ''' <summary>
    ''' Flattens one level: each main item followed by its direct sub items. IsOrderValid rejects
    ''' deeper nesting, so no item is left out.
    ''' </summary>
    Private Function GetFlatOrderItems(ByVal order As GDta.GDTAPersist.Order) As List(Of GDta.GDTAPersist.AbstractOrderItem)
        Dim orderItems As New List(Of GDta.GDTAPersist.AbstractOrderItem)
        For Each item As GDta.GDTAPersist.AbstractOrderItem In order.OrderItems
            'Add items (main item + additional items)
            orderItems.Add(item)
            For Each subItem As GDta.GDTAPersist.AbstractOrderItem In item.OrderItems
                orderItems.Add(subItem)
            Next
        Next
        Return orderItems
    End Function

    ''' <summary>
    ''' Prefers the value of the first matching contact attribute when the order contact is a B2B
    ''' contact. Otherwise it falls back to the seller's TicketSellerID, and returns an empty string
    ''' when neither exists. A matching attribute with an empty value also falls through to the
    ''' seller.
    ''' </summary>
    Private Function GetSellerId(ByVal orderInfo As GWSDTACommon.OrderInformation) As String
        Dim sellerId As String = ""

        'Find out on B2B contact
        With orderInfo.Order
            ' The TypeOf test lets only B2B contacts contribute; other contact kinds go straight
            ' to the seller fallback.
            If Not .Contact Is Nothing AndAlso TypeOf .Contact Is GWSDTACommon.B2BContact AndAlso Not .Contact.Attributes Is Nothing Then
                For Each attribut As GWSDTACommon.ContactAttribute In .Contact.Attributes()
                    If attribut.AttributeKey = "G7B2BCODE" Then
                        sellerId = attribut.AttributeValue
                        Exit For
                    End If
                Next
            End If
        End With

        'Return seller id if no contact attribute is given
        If String.IsNullOrEmpty(sellerId) AndAlso Not orderInfo.Seller Is Nothing Then
            sellerId = orderInfo.Seller.TicketSellerID
        End If

        Return sellerId
    End Function

    ''' <summary>
    ''' Dispatches on the exact runtime type; any other type yields Nothing.
    ''' </summary>
    Private Function GetConfirmation(ByVal item As GDta.GDTAPersist.AbstractOrderItem) As GWSDTACommon.AbstractOrderItemConfirmation
        If item.GetType() Is GetType(GDta.GDTAPersist.OrderItem) Then
            Return Me.GetConfirmation(CType(item, GDta.GDTAPersist.OrderItem))
        ElseIf item.GetType() Is GetType(GDta.GDTAPersist.TicketOrderItem) Then
            Return Me.GetConfirmation(CType(item, GDta.GDTAPersist.TicketOrderItem))
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Copies the outcome fields the booking step set on the item. The contact id passes through
    ''' GetContactId, so anonymous contacts appear as empty.
    ''' </summary>
    Private Function GetConfirmation(ByVal orderItem As GDta.GDTAPersist.OrderItem) As GWSDTACommon.OrderItemConfirmation
        Return New GWSDTACommon.OrderItemConfirmation() With _
        {
            .ContactID = Me.GetContactId(orderItem.ContactId),
            .OrderItemID = orderItem.Id,
            .OrderError = New GWSDTACommon.OrderError(orderItem.SuccessfulFlag, orderItem.ErrorCode, orderItem.ErrorMessage),
            .ReservationNumber = orderItem.ReservationNumber
        }
    End Function
    ''' <summary>
    ''' The ticket order item entry carries no error of its own; each of its tickets has one.
    ''' </summary>
    Private Function GetConfirmation(ByVal ticketOrderItem As GDta.GDTAPersist.TicketOrderItem) As GWSDTACommon.TicketOrderItemConfirmation

        Dim toic As New GWSDTACommon.TicketOrderItemConfirmation
        With toic
            .ContactID = Me.GetContactId(ticketOrderItem.ContactId)
            .TicketOrderItemID = ticketOrderItem.Id

            Dim ticketItemConfirmations As New List(Of GWSDTACommon.TicketItemConfirmation)
            For Each ticketItem As GDta.GDTAPersist.TicketItem In ticketOrderItem.TicketItems
                ticketItemConfirmations.Add(Me.GetConfirmation(ticketItem))
            Next
            .TicketItemConfirmations = ticketItemConfirmations.ToArray()
        End With

        Return toic
    End Function
    Private Function GetConfirmation(ByVal ticketItem As GDta.GDTAPersist.TicketItem) As GWSDTACommon.TicketItemConfirmation
        Return New GWSDTACommon.TicketItemConfirmation() With _
        {
            .ContactID = Me.GetContactId(ticketItem.ContactId),
            .TicketItemID = ticketItem.Id,
            .OrderError = New GWSDTACommon.OrderError(ticketItem.SuccessfulFlag, ticketItem.ErrorCode, ticketItem.ErrorMessage),
            .ReservationNumber = ticketItem.ReservationNumber
        }
    End Function

    ''' <summary>
    ''' Converts the incoming order into a persistence order with main items and one level of sub
    ''' items. Sub items use their main's stored quantity as a multiplier: a main of quantity 3 with
    ''' a sub item sent as 2 stores the sub item as 6, the ratio that CancelSubItems divides back
    ''' out. Each contact is resolved through ContactWrapper against the shared list, so a person
    ''' who appears on the order and on several tickets gets one contact id.
    ''' </summary>
    Private Function GetPersistOrder(ByVal orderInfo As GWSDTACommon.OrderInformation, _
                                     ByRef contactWrappers As List(Of ContactWrapper)) As GDta.GDTAPersist.Order
        Dim order As New GDta.GDTAPersist.Order
        With order
            .Id = orderInfo.Order.Id
            .PaymentTransactionCode = orderInfo.Order.PaymentTransactionCode
            .VoucherNumber = orderInfo.Order.VoucherNumber
            .ConfirmationNumber = orderInfo.Order.ConfirmationNumber
            .DeliveryMode = Me.GetPersistDeliveryMode(orderInfo.Order)
            .Date = orderInfo.Order.Date
            ' A missing order contact yields the partner's anonymous contact id.
            Dim wContact As New ContactWrapper(orderInfo.Order.Contact, Me.session, contactWrappers)
            .ContactId = wContact.ContactId
            ' An empty CanceledId marks a booking; PersistCancelation writes cancellation orders
            ' with the original order id here.
            .CanceledId = ""

            ' Seller data is optional; without it, the seller fields are left unset.
            If Not orderInfo.Seller Is Nothing Then
                .TicketSellerId = orderInfo.Seller.TicketSellerID
                .TicketSellerName = orderInfo.Seller.TicketSellerName
            End If


            'Get order attributes
            If Not orderInfo.Order.Attributes Is Nothing Then
                For Each attribute As GWSDTACommon.Attribute In orderInfo.Order.Attributes
                    Dim persistAttribute As GDta.GDTAPersist.AbstractAttribute = Me.GetPersistAttribute(attribute)
                    If Not persistAttribute Is Nothing Then
                        .Attributes.Add(persistAttribute)
                    End If
                Next
            End If

            'Get order items
            For Each item As GWSDTACommon.OrderItem In orderInfo.Order.OrderItems
                ' Main items are converted with multiplier 1, so their quantity is stored as sent.
                Dim orderItem As GDta.GDTAPersist.AbstractOrderItem = Me.GetPersistOrderItem(item, 1, contactWrappers)
                .OrderItems.Add(orderItem)

                'Get sub items
                If Not item.OrderItems Is Nothing Then
                    For Each subItem As GWSDTACommon.OrderItem In item.OrderItems
                        ' Sub items use the main's already converted quantity as their multiplier.
                        orderItem.OrderItems.Add(Me.GetPersistOrderItem(subItem, orderItem.Quantity, contactWrappers))
                    Next
                End If
            Next
        End With

        Return order
    End Function

    ''' <summary>
    ''' Mail maps to Express and Pickup to Manual; an unspecified mode or any other value maps to
    ''' OtherDeliveryMode.
    ''' </summary>
    Private Function GetPersistDeliveryMode(ByVal order As GWSDTACommon.Order) As GDta.GDeclaration.EDeliveryMode
        If order.DeliveryModeSpecified Then
            Select Case order.DeliveryMode
                Case GWSDTACommon.DeliveryModeEnum.Mail
                    Return GDta.GDeclaration.EDeliveryMode.Express
                Case GWSDTACommon.DeliveryModeEnum.Pickup
                    Return GDta.GDeclaration.EDeliveryMode.Manual
            End Select
        End If
        Return GDta.GDeclaration.EDeliveryMode.OtherDeliveryMode
    End Function

    ''' <summary>
    ''' Creates an OrderItem or a TicketOrderItem according to the exact incoming type and copies
    ''' the common fields. IsOrderValid has already rejected PackageOrderItem and checked the
    ''' quantity range, so the CInt of the incoming quantity fits.
    ''' </summary>
    Private Function GetPersistOrderItem(ByVal orderItem As GWSDTACommon.OrderItem, _
                                         ByVal mainQuantity As Integer, _
                                         ByRef contactWrappers As List(Of ContactWrapper)) As GDta.GDTAPersist.AbstractOrderItem
        Dim oi As GDta.GDTAPersist.AbstractOrderItem = Nothing

        'Create item
        If orderItem.GetType() Is GetType(GWSDTACommon.OrderItem) Then
            oi = New GDta.GDTAPersist.OrderItem
        ElseIf orderItem.GetType() Is GetType(GWSDTACommon.TicketOrderItem) Then
            oi = New GDta.GDTAPersist.TicketOrderItem
        End If

        'Fill data
        With oi
            .Id = orderItem.Id
            .ProductId = orderItem.ProductId
            .ContactId = New ContactWrapper(orderItem.Contact, Me.session, contactWrappers).ContactId
            .ConsumerCategoryId = orderItem.ConsumerCategoryId
            .PriceCategoryId = orderItem.PriceCategoryId
            .Quantity = mainQuantity * CInt(orderItem.Quantity)    'Sub items quantity is multiplied by main quantity
            .TicketPrice = orderItem.UnitPrice.Amount
            .CurrencyCode = orderItem.UnitPrice.CurrencyCode.ToString()
            ' The order type decides in BookOrderItems whether the hook is called for this item.
            .OrderType = Me.GetPersistOrderType(orderItem.OrderType)
            .OperationType = GDta.GDeclaration.EOperationType.Other

            'Get order item attributes
            If Not orderItem.Attributes Is Nothing Then
                For Each attribute As GWSDTACommon.Attribute In orderItem.Attributes
                    Dim persistAttribute As GDta.GDTAPersist.AbstractAttribute = Me.GetPersistAttribute(attribute)
                    If Not persistAttribute Is Nothing Then
                        .Attributes.Add(persistAttribute)
                    End If
                Next
            End If
        End With

        ' Adds the ticket-specific fields and one stored ticket per incoming ticket;
        ' IsOrderItemValid has already required a non-empty ticket list.
        If oi.GetType() Is GetType(GDta.GDTAPersist.TicketOrderItem) Then
            Dim ticketOrderItem As GWSDTACommon.TicketOrderItem = CType(orderItem, GWSDTACommon.TicketOrderItem)
            With CType(oi, GDta.GDTAPersist.TicketOrderItem)
                .ValidFrom = ticketOrderItem.ValidFrom
                .ValidFromSpecified = ticketOrderItem.ValidFromSpecified
                .IsDepotTicket = ticketOrderItem.IsDepotTicket
                For Each ticketItem As GWSDTACommon.TicketItem In ticketOrderItem.TicketItems
                    .TicketItems.Add(Me.GetPersistTicketItem(ticketItem, contactWrappers))
                Next
            End With
        End If

        Return oi
    End Function

    ''' <summary>
    ''' Converts the attribute to the matching persisted type by the exact type of its value; binary
    ''' values also keep the attribute type id and the mime type. An empty key, a Nothing value or
    ''' an unsupported type is logged as a warning and returns Nothing. Every caller skips Nothing,
    ''' so one bad attribute never rejects an order.
    ''' </summary>
    Private Function GetPersistAttribute(ByVal attribute As GWSDTACommon.Attribute) As GDta.GDTAPersist.AbstractAttribute
        Dim persistAttribute As GDta.GDTAPersist.AbstractAttribute = Nothing

        With attribute
            If String.IsNullOrEmpty(attribute.Key) Then
                'Invalid attribute key
                Me.session.AddNewAuditLog(LogLevel.Warning, "Attribute key is empty")
                Return Nothing
            ElseIf attribute.Value Is Nothing Then
                'Invalid attribute value
                Me.session.AddNewAuditLog(LogLevel.Warning, "Attribute value is null")
                Return Nothing
            ElseIf .Value.GetType() Is GetType(GWSDTACommon.StringAttributeValue) Then
                'String
                persistAttribute = New GDta.GDTAPersist.StringAttribute(.Key, CType(.Value, GWSDTACommon.StringAttributeValue).Value)
            ElseIf .Value.GetType() Is GetType(GWSDTACommon.ImageAttributeValue) Then
                'Image
                persistAttribute = New GDta.GDTAPersist.ImageAttribute(.Key, CType(.Value, GWSDTACommon.ImageAttributeValue).Value.Data)
            ElseIf .Value.GetType() Is GetType(GWSDTACommon.IntAttributeValue) Then
                'Integer
                persistAttribute = New GDta.GDTAPersist.IntAttribute(.Key, CType(.Value, GWSDTACommon.IntAttributeValue).Value)
            ElseIf .Value.GetType() Is GetType(GWSDTACommon.LongAttributeValue) Then
                'Long
                persistAttribute = New GDta.GDTAPersist.LongAttribute(.Key, CType(.Value, GWSDTACommon.LongAttributeValue).Value)
            ElseIf .Value.GetType() Is GetType(GWSDTACommon.UnsignedLongAttributeValue) Then
                'Unsigned long
                persistAttribute = New GDta.GDTAPersist.ULongAttribute(.Key, CType(.Value, GWSDTACommon.UnsignedLongAttributeValue).Value)
            ElseIf .Value.GetType() Is GetType(GWSDTACommon.DateAttributeValue) Then
                'Date
                persistAttribute = New GDta.GDTAPersist.DateAttribute(.Key, CType(.Value, GWSDTACommon.DateAttributeValue).Value)
            ElseIf .Value.GetType() Is GetType(GWSDTACommon.DateTimeAttributeValue) Then
                'DateTime
                persistAttribute = New GDta.GDTAPersist.DateTimeAttribute(.Key, CType(.Value, GWSDTACommon.DateTimeAttributeValue).Value)
            ElseIf .Value.GetType() Is GetType(GWSDTACommon.BooleanAttributeValue) Then
                'Boolean
                persistAttribute = New GDta.GDTAPersist.BooleanAttribute(.Key, CType(.Value, GWSDTACommon.BooleanAttributeValue).Value)
            ElseIf .Value.GetType() Is GetType(GWSDTACommon.BinaryAttributeValue) Then
                'Binary
                Dim binaryValue As GWSDTACommon.BinaryAttributeValue = CType(.Value, GWSDTACommon.BinaryAttributeValue)
                persistAttribute = New GDta.GDTAPersist.BinaryAttribute(.Key, binaryValue.Value, .AttributeTypeId, binaryValue.Mimetype)
            ElseIf .Value.GetType() Is GetType(GWSDTACommon.DecimalAttributeValue) Then
                'Decimal
                persistAttribute = New GDta.GDTAPersist.DecimalAttribute(.Key, CType(.Value, GWSDTACommon.DecimalAttributeValue).Value)
            Else
                'AttributeValue not supported
                Me.session.AddNewAuditLog(LogLevel.Warning, String.Format("Attribute type ({0}) is not supported", attribute.Value.GetType().ToString()))
                Return Nothing
            End If
        End With

        Return persistAttribute
    End Function

    ''' <summary>
    ''' Keeps only the first identification. IsTicketItemValid requires exactly one unless the
    ''' ticket is booked without a data carrier; in that case there may be none, and Identification
    ''' stays Nothing. The photo comes from the resolved contact and is set only for B2C contacts.
    ''' </summary>
    Private Function GetPersistTicketItem(ByVal ticketItem As GWSDTACommon.TicketItem, ByRef contactWrappers As List(Of ContactWrapper)) As GDta.GDTAPersist.TicketItem
        Dim ti As New GDta.GDTAPersist.TicketItem
        Dim wContact As New ContactWrapper(ticketItem.Contact, Me.session, contactWrappers)
        With ti
            .Id = ticketItem.Id
            .Identification = Me.GetPersistIdentification(ticketItem.Identifications)
            .PermissionSerialNumber = ticketItem.PermissionSerialNumber
            .ContactId = wContact.ContactId
            .Photo = wContact.Photo

            'Get ticket item attributes
            If Not ticketItem.Attributes Is Nothing Then
                For Each attribute As GWSDTACommon.Attribute In ticketItem.Attributes
                    Dim persistAttribute As GDta.GDTAPersist.AbstractAttribute = Me.GetPersistAttribute(attribute)
                    If Not persistAttribute Is Nothing Then
                        .Attributes.Add(persistAttribute)
                    End If
                Next
            End If
        End With

        Return ti
    End Function

    Private Function GetPersistIdentification(ByVal identifications As GWSDTACommon.Identification()) As GDta.GDTAPersist.AbstractIdentification
        If identifications Is Nothing OrElse identifications.Length = 0 Then Return Nothing
        Return Me.GetPersistIdentification(identifications(0))
    End Function
    ''' <summary>
    ''' Code_128 keeps its symbology, and every other barcode symbology is stored as EAN_13;
    ''' validation admits only EAN and Code_128. A data carrier descriptor keeps its chip id, serial
    ''' number and Luhn number. Any other identification type, or Nothing, returns Nothing.
    ''' </summary>
    Protected Function GetPersistIdentification(ByVal identification As GWSDTACommon.Identification) As GDta.GDTAPersist.AbstractIdentification
        If identification Is Nothing Then Return Nothing
        If TypeOf identification Is GWSDTACommon.DataCarrierDescriptor Then
            Dim dcd As GWSDTACommon.DataCarrierDescriptor = CType(identification, GWSDTACommon.DataCarrierDescriptor)
            Return New GDta.GDTAPersist.DataCarrierDescriptor(dcd.ChipId, dcd.SerialNumber, dcd.LuhnNumber)
        ElseIf TypeOf identification Is GWSDTACommon.BarcodeIdentification Then
            Dim b As GWSDTACommon.BarcodeIdentification = CType(identification, GWSDTACommon.BarcodeIdentification)

            If b.Symbology = GWSDTACommon.BarcodeSymbologyEnum.Code_128 Then
                Return New GDta.GDTAPersist.BarcodeIdentification(b.Identificator, _
                                                                  GDta.GDTAPersist.BarcodeSymbologyEnum.CODE_128)
            Else
                Return New GDta.GDTAPersist.BarcodeIdentification(b.Identificator, _
                                                                  GDta.GDTAPersist.BarcodeSymbologyEnum.EAN_13)
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' TICKET_RESERVATION becomes Preorder, which BookOrderItems confirms without the hook;
    ''' PRODUCT_ORDER becomes Both; TICKET_PRODUCTION and any unlisted value become Postorder.
    ''' </summary>
    Private Function GetPersistOrderType(ByVal OrderType As GWSDTACommon.OrderTypeCode) As GDta.GDeclaration.EOrderType
        Select Case OrderType
            Case GWSDTACommon.OrderTypeCode.TICKET_RESERVATION
                Return GDta.GDeclaration.EOrderType.Preorder
            Case GWSDTACommon.OrderTypeCode.PRODUCT_ORDER
                Return GDta.GDeclaration.EOrderType.Both
            Case GWSDTACommon.OrderTypeCode.TICKET_PRODUCTION
                Return GDta.GDeclaration.EOrderType.Postorder
        End Select
        Return GDta.GDeclaration.EOrderType.Postorder
    End Function

    ''' <summary>
    ''' Rebuilds the confirmation from what was stored for an order booked earlier. It has the same
    ''' shape as GetOrderConfirmation but no audit line, so a repeated request gets the original
    ''' reservation numbers and outcomes.
    ''' </summary>
    Private Function GetAlreadyBookedOrderConfirmation(ByVal order As GDta.GDTAPersist.Order) As GWSDTACommon.OrderConfirmation
        Dim retour As New GDta.GCollectionGOrderItem
        Dim orderConfirmation As New GWSDTACommon.OrderConfirmation

        'Get data
        With orderConfirmation
            .OrderID = order.Id
            .TransactionContactID = Me.GetContactId(order.ContactId)

            'Get order items
            Dim orderItemConfirmations As New List(Of GWSDTACommon.AbstractOrderItemConfirmation)
            For Each orderItem As GDta.GDTAPersist.AbstractOrderItem In order.OrderItems
                orderItemConfirmations.Add(Me.GetAlreadyBookedOrderItemConfirmation(orderItem))
                For Each subOrderItem As GDta.GDTAPersist.AbstractOrderItem In orderItem.OrderItems
                    orderItemConfirmations.Add(Me.GetAlreadyBookedOrderItemConfirmation(subOrderItem))
                Next
            Next
            .OrderItemConfirmations = orderItemConfirmations.ToArray()
        End With

        Return orderConfirmation
    End Function

    ''' <summary>
    ''' Dispatches on the exact type; any other type leaves Nothing in the confirmation list.
    ''' </summary>
    Private Function GetAlreadyBookedOrderItemConfirmation(ByVal orderItem As GDta.GDTAPersist.AbstractOrderItem) As GWSDTACommon.AbstractOrderItemConfirmation
        Dim oic As GWSDTACommon.AbstractOrderItemConfirmation = Nothing
        If orderItem.GetType() Is GetType(GDta.GDTAPersist.TicketOrderItem) Then
            oic = Me.GetAlreadyBookedTicketOrderItemConfirmation(CType(orderItem, GDta.GDTAPersist.TicketOrderItem))
        ElseIf orderItem.GetType() Is GetType(GDta.GDTAPersist.OrderItem) Then
            oic = Me.GetAlreadyBookedOrderItemConfirmation(CType(orderItem, GDta.GDTAPersist.OrderItem))
        End If

        Return oic
    End Function
    Private Function GetAlreadyBookedOrderItemConfirmation(ByVal orderItem As GDta.GDTAPersist.OrderItem) As GWSDTACommon.OrderItemConfirmation
        Return New GWSDTACommon.OrderItemConfirmation() With _
        {
            .ContactID = Me.GetContactId(orderItem.ContactId),
            .OrderItemID = orderItem.Id,
            .ReservationNumber = orderItem.ReservationNumber,
            .OrderError = New GWSDTACommon.OrderError(orderItem.SuccessfulFlag, orderItem.ErrorCode, orderItem.ErrorMessage)
        }
    End Function
    Private Function GetAlreadyBookedTicketOrderItemConfirmation(ByVal orderItem As GDta.GDTAPersist.TicketOrderItem) As GWSDTACommon.TicketOrderItemConfirmation
        Dim toic As New GWSDTACommon.TicketOrderItemConfirmation
        With toic
            .ContactID = Me.GetContactId(orderItem.ContactId)
            .TicketOrderItemID = orderItem.Id

            Dim ticketItemConfirmations As New List(Of GWSDTACommon.TicketItemConfirmation)
            For Each ticketItem As GDta.GDTAPersist.TicketItem In orderItem.TicketItems
                ticketItemConfirmations.Add(Me.GetAlreadyBookedTicketItemConfirmation(ticketItem))
            Next
            .TicketItemConfirmations = ticketItemConfirmations.ToArray()
        End With

        Return toic
    End Function
    Private Function GetAlreadyBookedTicketItemConfirmation(ByVal ticketItem As GDta.GDTAPersist.TicketItem) As GWSDTACommon.TicketItemConfirmation
        Return New GWSDTACommon.TicketItemConfirmation() With _
        {
            .TicketItemID = ticketItem.Id,
            .ContactID = Me.GetContactId(ticketItem.ContactId),
            .OrderError = New GWSDTACommon.OrderError(ticketItem.SuccessfulFlag, ticketItem.ErrorCode, ticketItem.ErrorMessage),
            .ReservationNumber = ticketItem.ReservationNumber
        }
    End Function

    ''' <summary>
    ''' Returns the first error found, or success when all items pass, including an order with no
    ''' items. Each main item is checked by IsOrderItemValid, and a main ticket order item must
    ''' carry exactly as many tickets as its quantity: quantity 3 with 2 tickets fails with
    ''' InvalidTicketItemsCount. Sub items are checked the same way except for the ticket count. A
    ''' sub item that has sub items of its own fails with InvalidLinkDepth.
    ''' </summary>
    Protected Overridable Function IsOrderValid(ByVal orderInformation As GWSDTACommon.OrderInformation) As GWSDTACommon.OrderError
        Dim err As New GWSDTACommon.OrderError(True)
        For Each orderItem As GWSDTACommon.OrderItem In orderInformation.Order.OrderItems
            'Control order item and ignore additionnal ordering items (combo feature)
            err = Me.IsOrderItemValid(orderItem)
            If Not err.SuccessfulFlag Then
                Return err
                'Check if tickets count are equal to quantity count
            ElseIf TypeOf orderItem Is GWSDTACommon.TicketOrderItem AndAlso _
                   CInt(orderItem.Quantity) <> CType(orderItem, GWSDTACommon.TicketOrderItem).TicketItems.Length Then
                Return New GWSDTACommon.OrderError(False, Me.GetErrorInfo(ErrorCodeEnum.InvalidTicketItemsCount))
            ElseIf Not orderItem.OrderItems Is Nothing Then
                'Packages order item
                For Each additionalItem As GWSDTACommon.OrderItem In orderItem.OrderItems
                    err = Me.IsOrderItemValid(additionalItem)
                    If Not err.SuccessfulFlag Then
                        Return err
                    ElseIf Not additionalItem.OrderItems Is Nothing AndAlso additionalItem.OrderItems.Length > 0 Then
                        'Too complex link depth
                        Return New GWSDTACommon.OrderError(False, Me.GetErrorInfo(ErrorCodeEnum.InvalidLinkDepth))
                    End If
                Next
            End If
        Next

        Return err
    End Function

    ''' <summary>
    ''' Rejects package items outright. It then checks the quantity and, for ticket order items, a
    ''' non-empty ticket list whose tickets each pass IsTicketItemValid; the first failure wins.
    ''' </summary>
    Protected Overridable Function IsOrderItemValid(ByVal orderItem As GWSDTACommon.OrderItem) As GWSDTACommon.OrderError
        If TypeOf orderItem Is GWSDTACommon.PackageOrderItem Then
            'PackageOrderItem is not supported
            Return New GWSDTACommon.OrderError(False, Me.GetErrorInfo(ErrorCodeEnum.PackageOrderItemNotSupported))
        Else
            'Control quantity
            Dim errorInfo As GWSDTACommon.ErrorInformation = Me.IsQuantityValid(orderItem.Quantity)
            If Not errorInfo Is Nothing Then
                Return New GWSDTACommon.OrderError(False, errorInfo)
            End If
            If TypeOf orderItem Is GWSDTACommon.TicketOrderItem Then
                Dim ticketOrderItem As GWSDTACommon.TicketOrderItem = CType(orderItem, GWSDTACommon.TicketOrderItem)

                If ticketOrderItem.TicketItems Is Nothing OrElse ticketOrderItem.TicketItems.Length = 0 Then
                    'Ticket items list is null or empty
                    Return New GWSDTACommon.OrderError(False, Me.GetErrorInfo(ErrorCodeEnum.TicketItemsAreMissing))
                End If

                For Each ticketItem As GWSDTACommon.TicketItem In ticketOrderItem.TicketItems
                    Dim err As GWSDTACommon.OrderError = Me.IsTicketItemValid(ticketItem)
                    If Not err.SuccessfulFlag Then
                        Return err
                    End If
                Next
            End If
        End If
        Return New GWSDTACommon.OrderError(True)
    End Function
    ''' <summary>
    ''' Accepts 1 through Integer.MaxValue; 0 and, for example, 2147483648 return
    ''' QuantityValueNotSupported. Nothing means valid, and callers then convert with CInt without
    ''' overflow.
    ''' </summary>
    Protected Overridable Function IsQuantityValid(ByVal quantity As ULong) As GWSDTACommon.ErrorInformation
        If quantity = 0 Or quantity > Integer.MaxValue Or quantity < Integer.MinValue Then
            Return Me.GetErrorInfo(ErrorCodeEnum.QuantityValueNotSupported)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' A ticket booked without a data carrier passes with no identification check; any other ticket
    ''' needs exactly one identification, checked by IsIdentificationValid.
    ''' </summary>
    Protected Overridable Function IsTicketItemValid(ByVal ticketItem As GWSDTACommon.TicketItem) As GWSDTACommon.OrderError
        If ticketItem.IsBookingWithoutDatacarrier Then
            Return New GWSDTACommon.OrderError(True)
        ElseIf ticketItem.Identifications Is Nothing OrElse ticketItem.Identifications.Length <> 1 Then
            Return New GWSDTACommon.OrderError(False, Me.GetErrorInfo(ErrorCodeEnum.IdentificationNotSupported))
        Else
            Return Me.IsIdentificationValid(ticketItem.Identifications(0))
        End If
    End Function

    ''' <summary>
    ''' Barcodes pass only with EAN or Code_128 symbology; data carrier descriptors always pass;
    ''' every other identification type is rejected.
    ''' </summary>
    Private Function IsIdentificationValid(ByVal identification As GWSDTACommon.Identification) As GWSDTACommon.OrderError
        If TypeOf identification Is GWSDTACommon.BarcodeIdentification Then
            'Control symbology
            Return Me.IsBarcodeSymbologyValid(CType(identification, GWSDTACommon.BarcodeIdentification))
        ElseIf TypeOf identification Is GWSDTACommon.DataCarrierDescriptor Then
            Return New GWSDTACommon.OrderError(True)
        Else
            'Identification type not supported
            Return New GWSDTACommon.OrderError(False, Me.GetErrorInfo(ErrorCodeEnum.IdentificationNotSupported))
        End If
    End Function
    Private Function IsBarcodeSymbologyValid(ByVal barcodeIdentification As GWSDTACommon.BarcodeIdentification) As GWSDTACommon.OrderError
        Select Case barcodeIdentification.Symbology
            Case GWSDTACommon.BarcodeSymbologyEnum.EAN, GWSDTACommon.BarcodeSymbologyEnum.Code_128
                Return New GWSDTACommon.OrderError(True)
            Case Else
                Return New GWSDTACommon.OrderError(False, Me.GetErrorInfo(ErrorCodeEnum.IdentificationNotSupported))
        End Select
    End Function

    ''' <summary>
    ''' Builds a rejection that mirrors the incoming order, with every item and ticket carrying the
    ''' same error. The contact id is empty because no contact was resolved. Items are visited
    ''' recursively, including package sub items, so the caller sees one entry per item it sent.
    ''' </summary>
    Private Function GetRejectedOrderConfirmation(ByVal OrderInformation As GWSDTACommon.OrderInformation, ByVal orderError As GWSDTACommon.OrderError) As GWSDTACommon.OrderConfirmation
        Dim orderConfirmation As New GWSDTACommon.OrderConfirmation
        With orderConfirmation
            .OrderID = OrderInformation.Order.Id
            .TransactionContactID = ""

            Dim orderItemConfirmations As New List(Of GWSDTACommon.AbstractOrderItemConfirmation)
            ' An order with no item list yields a confirmation with an empty item list.
            If Not OrderInformation.Order.OrderItems Is Nothing Then
                For Each orderItem As GWSDTACommon.OrderItem In OrderInformation.Order.OrderItems
                    orderItemConfirmations.AddRange(Me.GetRejectedOrderItemConfirmations(orderItem, orderError))
                Next
            End If
            .OrderItemConfirmations = orderItemConfirmations.ToArray()
        End With

        Return orderConfirmation
    End Function

    Private Function GetRejectedOrderItemConfirmations(ByVal orderItem As GWSDTACommon.OrderItem, ByVal orderError As GWSDTACommon.OrderError) As GWSDTACommon.AbstractOrderItemConfirmation()
        Dim orderItemConfirmations As New List(Of GWSDTACommon.AbstractOrderItemConfirmation)

        'Add main order item
        orderItemConfirmations.Add(Me.GetRejectedOrderItemConfirmation(orderItem, orderError))

        'Add sub packages 
        If orderItem.GetType() Is GetType(GWSDTACommon.PackageOrderItem) Then
            With CType(orderItem, GWSDTACommon.PackageOrderItem)
                If Not .PackageOrderSubItems Is Nothing Then
                    For Each pOrderItem As GWSDTACommon.OrderItem In .PackageOrderSubItems
                        orderItemConfirmations.AddRange(Me.GetRejectedOrderItemConfirmations(pOrderItem, orderError))
                    Next
                End If
            End With
        End If

        'Add sub items
        If Not orderItem.OrderItems Is Nothing Then
            For Each sOrderItem As GWSDTACommon.OrderItem In orderItem.OrderItems
                orderItemConfirmations.AddRange(Me.GetRejectedOrderItemConfirmations(sOrderItem, orderError))
            Next
        End If

        Return orderItemConfirmations.ToArray()
    End Function
    ''' <summary>
    ''' Each rejected plain item and ticket still receives a freshly generated reservation number. A
    ''' ticket order item entry carries only its tickets' errors.
    ''' </summary>
    Private Function GetRejectedOrderItemConfirmation(ByVal orderItem As GWSDTACommon.OrderItem, ByVal orderError As GWSDTACommon.OrderError) As GWSDTACommon.AbstractOrderItemConfirmation
        If orderItem.GetType() Is GetType(GWSDTACommon.TicketOrderItem) Then
            'Create ticket order item confirmation
            Dim ticketOrderItem As GWSDTACommon.TicketOrderItem = CType(orderItem, GWSDTACommon.TicketOrderItem)
            Return New GWSDTACommon.TicketOrderItemConfirmation() With _
            {
                .TicketOrderItemID = ticketOrderItem.Id,
                .TicketItemConfirmations = Me.GetRejectedTicketItemConfirmations(ticketOrderItem.TicketItems, orderError)
            }
        End If

        'Create classic order item confirmation
        Return New GWSDTACommon.OrderItemConfirmation() With _
        {
            .OrderItemID = orderItem.Id,
            .OrderError = orderError,
            .ReservationNumber = GSynchronizer.GetNewReservationNumber()
        }
    End Function

    Private Function GetRejectedTicketItemConfirmations(ByVal ticketItems() As GWSDTACommon.TicketItem, ByVal orderError As GWSDTACommon.OrderError) As GWSDTACommon.TicketItemConfirmation()
        Dim ticketItemConfirmations As New List(Of GWSDTACommon.TicketItemConfirmation)

        If Not ticketItems Is Nothing Then
            For Each ticketItem As GWSDTACommon.TicketItem In ticketItems
                Dim ticketItemConfirmation As New GWSDTACommon.TicketItemConfirmation()
                With ticketItemConfirmation
                    .TicketItemID = ticketItem.Id
                    .OrderError = orderError
                    .ReservationNumber = GSynchronizer.GetNewReservationNumber()
                End With
                ticketItemConfirmations.Add(ticketItemConfirmation)
            Next
        End If

        Return ticketItemConfirmations.ToArray()
    End Function

    ''' <summary>
    ''' Core of the ticket overloads: it sets the code, the message and the access control
    ''' reservation number, and always draws a new reservation number. Calling it twice for one
    ''' ticket therefore replaces the number.
    ''' </summary>
    Private Sub SetConfirmation(ByVal ticketItem As GDta.GDTAPersist.TicketItem, ByVal errorCode As Integer, ByVal errorMessage As String, ByVal acReservationNumber As String)
        ticketItem.ErrorCode = errorCode
        ticketItem.ErrorMessage = errorMessage
        ticketItem.ACReservationNumber = acReservationNumber
        ticketItem.ReservationNumber = GSynchronizer.GetNewReservationNumber()
    End Sub
    ''' <summary>
    ''' Set ticket item reservation number, error code and error message
    ''' </summary>
    Protected Sub SetConfirmation(ByVal ticketItem As GDta.GDTAPersist.TicketItem, ByVal errorInfo As GWSDTACommon.ErrorInformation, ByVal acReservationNumber As String)
        Me.SetConfirmation(ticketItem, errorInfo.ErrorCode, errorInfo.ErrorMessage, acReservationNumber)
    End Sub
    ''' <summary>
    ''' Set ticket item reservation number, error code and error message
    ''' </summary>
    Protected Sub SetConfirmation(ByVal ticketItem As GDta.GDTAPersist.TicketItem, ByVal confirmation As GWSDTACommon.TicketItemConfirmation)
        Me.SetConfirmation(ticketItem, confirmation.OrderError.ErrorCode, confirmation.OrderError.ErrorMessage, confirmation.ReservationNumber)
    End Sub
    ''' <summary>
    ''' Leaves the access control reservation number empty; BookOrderItems uses this overload,
    ''' through SetConfirmations, for preorder tickets.
    ''' </summary>
    Protected Sub SetConfirmation(ByVal ticketItem As GDta.GDTAPersist.TicketItem, ByVal errorInfo As GWSDTACommon.ErrorInformation)
        Me.SetConfirmation(ticketItem, errorInfo.ErrorCode, errorInfo.ErrorMessage, "")
    End Sub
    ''' <summary>
    ''' Set order item reservation number, error code and error message
    ''' </summary>
    Protected Sub SetConfirmation(ByVal orderItem As GDta.GDTAPersist.OrderItem, ByVal errorInfo As GWSDTACommon.ErrorInformation)
        ' Draws a new reservation number on each call, like the ticket overloads.
        orderItem.ErrorCode = errorInfo.ErrorCode
        orderItem.ErrorMessage = errorInfo.ErrorMessage
        orderItem.ReservationNumber = GSynchronizer.GetNewReservationNumber()
    End Sub
    ''' <summary>
    ''' Set all order items' reservation number, error code and error message
    ''' </summary>
    Protected Sub SetConfirmations(ByVal ticketOrderItem As GDta.GDTAPersist.TicketOrderItem, ByVal errorInfo As GWSDTACommon.ErrorInformation)
        For Each ticketItem As GDta.GDTAPersist.TicketItem In ticketOrderItem.TicketItems
            Me.SetConfirmation(ticketItem, errorInfo)
        Next
    End Sub

    ''' <summary>
    ''' Reads the version number from the database and pairs it with a fixed second value.
    ''' </summary>
    Public Overridable Function GetVersion() As GWSDTACommon.Version Implements IContractorService.GetVersion
        Dim versionNumber As String = GDta.GGDta.GetVersion(Me.session.mdb)
        Me.session.AddNewAuditLog(LogLevel.Info, "Version sent")
        Return New GWSDTACommon.Version(versionNumber, "V9")
    End Function

    ''' <summary>
    ''' Loads the catalog stored for the partner contract and deserializes its XML text into the
    ''' service type. A missing catalog and a deserialization failure each throw a plain Exception
    ''' with a fixed message; the latter carries no inner exception.
    ''' </summary>
    Public Overridable Function GetProductCatalog() As GWSDTACommon.Catalog Implements IContractorService.GetProductCatalog
        'Get catalog
        Dim catalog As GWSDTACommon.Catalog = Nothing

        Dim persistCatalog As New GDta.GTicketCatalogue()
        If Not Me.session.pc.GetTicketCatalogue(Me.session.mdb, persistCatalog) Then
            Throw New Exception("Catalog not found")
        End If

        catalog = New GWSDTACommon.Catalog
        Try
            ' XmlSerializer reads the stored catalog text through a StringReader.
            Dim serial As New System.Xml.Serialization.XmlSerializer(GetType(GWSDTACommon.Catalog))
            Dim stringReader As New System.IO.StringReader(persistCatalog.Catalogue.Value)
            catalog = CType(serial.Deserialize(stringReader), GWSDTACommon.Catalog)
        Catch ex As Exception
            Throw New Exception("Deserialization failed")
        End Try
        Me.session.AddNewAuditLog(LogLevel.Info, "Catalog sent")

        'Return catalog
        Return catalog
    End Function

    ''' <summary>
    ''' Same pattern as GetProductCatalog, applied to the stored contractor data.
    ''' </summary>
    Public Overridable Function GetContractorData() As GWSDTACommon.Contractor Implements IContractorService.GetContractorData
        'Get contractor
        Dim contractor As GWSDTACommon.Contractor = Nothing

        Dim persistContractor As New GDta.GContractor()
        If Not Me.session.pc.GetContractor(Me.session.mdb, persistContractor) Then
            Throw New Exception("Contractor not found")
        End If

        contractor = New GWSDTACommon.Contractor()
        Try
            Dim serial As New System.Xml.Serialization.XmlSerializer(GetType(GWSDTACommon.Contractor))
            Dim stringReader As New System.IO.StringReader(persistContractor.Contractor.Value)
            contractor = CType(serial.Deserialize(stringReader), GWSDTACommon.Contractor)
        Catch ex As Exception
            Throw New Exception("Deserialization failed")
        End Try
        Me.session.AddNewAuditLog(LogLevel.Info, "Contractor sent")

        Return contractor
    End Function

    ''' <summary>
    ''' Blocks permissions through the hook. As in the identification calls, the success count is
    ''' inputs minus errors, and verbose lines are written for inputs whose serial number matches no
    ''' error.
    ''' </summary>
    Public Overridable Function BlockPermissions(ByVal BlockPermissionCallItems() As GWSDTACommon.BlockPermissionCallItem) As GWSDTACommon.PermissionError() Implements IContractorService.BlockPermissions
        Dim requestId As String = Guid.NewGuid().ToString()
        Me.session.TraceFromVendorFlow(requestId, BlockPermissionCallItems)
        Dim permissionErrors() As GWSDTACommon.PermissionError = Me.BlockPermissions_Implementation(requestId, BlockPermissionCallItems)
        Dim successCount As Integer = BlockPermissionCallItems.Length - permissionErrors.Length
        Me.session.TraceToVendorFlow(requestId, permissionErrors)

        'Log errors
        If permissionErrors.Length > 0 Then
            Me.session.TraceToVendorFlow(requestId, permissionErrors)
            For Each permissionErr As GWSDTACommon.PermissionError In permissionErrors
                Me.session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId("Blocking failed", permissionErr.PermissionSerialNumber, permissionErr.ErrorMessage))
            Next
        End If

        'Log success
        If GGlobal.LogMaker.IsValidLevel(LogLevel.Verbose) Then
            For Each blockPermissionCallItem As GWSDTACommon.BlockPermissionCallItem In BlockPermissionCallItems
                ' Skip error
                If Not permissionErrors.Any(Function(r) r.PermissionSerialNumber.ToString() = blockPermissionCallItem.PermissionSerialNumber.ToString()) Then
                    Me.session.Trace(LogLevel.Verbose, GLogMaker.GetStateWithId("Permission blocked", blockPermissionCallItem.PermissionSerialNumber))
                End If
            Next
        End If

        'Log finalization
        If successCount > 0 Then
            Me.session.AddNewAuditLog(LogLevel.Info, GLogMaker.GetStateWithCount("Blocking done", successCount))
        End If

        Return permissionErrors
    End Function

    ''' <summary>
    ''' Unblocking counterpart of BlockPermissions, matching errors to inputs by serial number
    ''' string.
    ''' </summary>
    Public Overridable Function UnblockPermissions(ByVal PermissionSerialNumbers() As String) As GWSDTACommon.PermissionError() Implements IContractorService.UnblockPermissions
        Dim requestId As String = Guid.NewGuid().ToString()
        Me.session.TraceFromVendorFlow(requestId, PermissionSerialNumbers)
        Dim permissionErrors() As GWSDTACommon.PermissionError = Me.UnblockPermissions_Implementation(requestId, PermissionSerialNumbers)
        Dim successCount As Integer = PermissionSerialNumbers.Length - permissionErrors.Length
        Me.session.TraceToVendorFlow(requestId, permissionErrors)

        'Log errors
        If permissionErrors.Length > 0 Then
            Me.session.TraceToVendorFlow(requestId, permissionErrors)
            For Each permissionErr As GWSDTACommon.PermissionError In permissionErrors
                Me.session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId("Unblocking failed", permissionErr.PermissionSerialNumber, permissionErr.ErrorMessage))
            Next
        End If

        'Log success
        If GGlobal.LogMaker.IsValidLevel(LogLevel.Verbose) Then
            For Each permissionSerialNumber As String In PermissionSerialNumbers
                'Skip error
                If Not permissionErrors.Any(Function(r) r.PermissionSerialNumber.ToString() = permissionSerialNumber) Then
                    Me.session.Trace(LogLevel.Verbose, GLogMaker.GetStateWithId("Permission unblocked", permissionSerialNumber))
                End If
            Next
        End If

        'Log finalization
        If successCount > 0 Then
            Me.session.AddNewAuditLog(LogLevel.Info, GLogMaker.GetStateWithCount("Unblocking done", successCount))
        End If

        Return permissionErrors
    End Function

End Class

#Region " ContactWrapper class "
Partial Public MustInherit Class GService
    ''' <summary>
    ''' Resolves one incoming contact to a contact id for the order being booked and records whether
    ''' the contact must be created or updated. Wrappers that need storing add themselves to the
    ''' shared list passed in, which PersistBooking later stores. The same list lets later wrappers
    ''' reuse an id resolved earlier in the same order, so each contact is written once.
    ''' </summary>
    Private Class ContactWrapper

        Private _contactId As String
        Private _contact As GDta.GContact = Nothing
        ''' <summary>
        ''' _addresses and _attributes stay Nothing when the incoming contact has none;
        ''' StoreAddresses and StoreAttributes then write nothing.
        ''' </summary>
        Private _addresses As List(Of GDta.GAddress)
        Private _attributes As List(Of GDta.GContactAttribute)
        ''' <summary>
        ''' Set only for wrappers that add themselves to the list; anonymous and reused contacts
        ''' keep the default value and are never stored.
        ''' </summary>
        Private _action As EAction
        Private Enum EAction
            EUpdateContact = 1
            ECreateContact
        End Enum

        ''' <summary>
        ''' No contact gives the partner's anonymous id and no stored contact. Otherwise the contact
        ''' is converted and matched against the earlier wrappers of this order; a match reuses that
        ''' id, and this wrapper is not added. Without a match, a contact lacking an external id, or
        ''' one whose stored record does not match, gets a newly generated id and is created. A
        ''' matching stored record is updated. The same new person on the order and on two tickets
        ''' is created once, and all three share one id.
        ''' </summary>
        Public Sub New(ByVal contact As GWSDTACommon.Contact, _
                       ByVal session As GSession, _
                       ByRef wrappers As List(Of ContactWrapper))
            If contact Is Nothing Then
                'No contact defined, set anonymous contact_id
                Me._contactId = session.partner.Anonymous_ContactID.Value
            Else
                'Contact defined, find or create it
                Me._contact = Me.GetNewContact(contact, session.partner)
                Dim foundContactId As String = Me.FindIdInList(Me._contact, wrappers)
                If foundContactId <> "" Then
                    'Found in wrappers list
                    Me._contactId = foundContactId
                Else
                    'Not found in wrappers list
                    If Me._contact.ContactID.Value = "" OrElse Not Me.IsContactExists(Me._contact, session.mdb) Then
                        'Create new contact
                        Me._contact.ContactID.Value = GSynchronizer.GetNewContactId(session.pc.Partner_CompanyCode, _
                                                                                    session.partner.CashDeskCode, _
                                                                                    session.mdb)
                        Me._contactId = Me._contact.ContactID.Value
                        Me._action = EAction.ECreateContact
                        Me._contact.UpdateNeeded.Value = False
                        wrappers.Add(Me)
                    Else
                        'Update existing contact
                        Me._contactId = Me._contact.ContactID.Value
                        Me._action = EAction.EUpdateContact
                        Me._contact.UpdateNeeded.Value = True
                        wrappers.Add(Me)
                    End If
                End If
            End If
        End Sub

        Public ReadOnly Property ContactId() As String
            Get
                Return Me._contactId
            End Get
        End Property

        ''' <summary>
        ''' Only B2C contacts carry a photo; in every other case, including anonymous contacts, the
        ''' result is Nothing.
        ''' </summary>
        Public ReadOnly Property Photo() As Byte()
            Get
                If Not Me._contact Is Nothing AndAlso TypeOf Me._contact Is GDta.GB2CContact Then
                    Return CType(Me._contact, GDta.GB2CContact).Photo
                Else
                    Return Nothing
                End If
            End Get
        End Property
        ''' <summary>
        ''' Runs inside PersistBooking's transaction. An update rewrites the contact, deletes all
        ''' its stored addresses and attributes and writes the incoming ones, so the stored set ends
        ''' up equal to what this order sent. A create inserts the contact, then its addresses and
        ''' attributes. Each step runs only while the previous ones succeeded.
        ''' </summary>
        Public Function Store(ByVal mdb As GBasic.GMDB) As Boolean
            Dim success As Boolean
            Select Case Me._action
                Case EAction.EUpdateContact
                    'Update contact
                    success = Me._contact.UpdateContactData(mdb, False)
                    If success Then success = Me._contact.DeleteAllAddresses(mdb, False)
                    If success Then success = Me._contact.DeleteAllAttributes(mdb, False)
                    If success Then success = Me.StoreAddresses(mdb)
                    If success Then success = Me.StoreAttributes(mdb)

                Case EAction.ECreateContact
                    'AddNew contact
                    success = Me._contact.AddNew(mdb, False)
                    If success Then success = Me.StoreAddresses(mdb)
                    If success Then success = Me.StoreAttributes(mdb)
            End Select

            Return success
        End Function

        ''' <summary>
        ''' Stamps each address with the contact's company code and id before inserting it, since
        ''' the id may have been generated after the address was built.
        ''' </summary>
        Private Function StoreAddresses(ByVal mdb As GBasic.GMDB) As Boolean
            If Not Me._addresses Is Nothing Then
                For Each address As GDta.GAddress In Me._addresses
                    address.Contact_CompanyCode.Value = Me._contact.CompanyCode.Value
                    address.Contact_ContactID.Value = Me._contact.ContactID.Value
                    If Not address.AddNew(mdb, False) Then
                        Return False
                    End If
                Next
            End If
            Return True
        End Function
        Private Function StoreAttributes(ByVal mdb As GBasic.GMDB) As Boolean
            If Not Me._attributes Is Nothing Then
                For Each attribute As GDta.GContactAttribute In Me._attributes
                    attribute.Contact_CompanyCode.Value = Me._contact.CompanyCode.Value
                    attribute.Contact_ContactID.Value = Me._contact.ContactID.Value
                    If Not attribute.AddNew(mdb, False) Then
                        Return False
                    End If
                Next
            End If
            Return True
        End Function

        ''' <summary>
        ''' Decides whether the stored contact with the same company code and contact id is the same
        ''' person. When both sides hold a GUID-shaped DTA contact id, the two must be equal.
        ''' Otherwise the contacts must be of the same kind and share the name for B2B and group
        ''' contacts, or the last name for B2C contacts. On False, the constructor creates a new
        ''' contact under a new id instead of overwriting the stored one.
        ''' </summary>
        Private Function IsContactExists(ByVal contact As GDta.GContact, ByVal mdb As GBasic.GMDB) As Boolean
            Dim existingContact As GDta.GContact = GDta.GContact.GetContact(contact.CompanyCode, contact.ContactID, mdb)

            'Check if contact exists
            If existingContact Is Nothing Then Return False

            Dim parsedGuid As Guid
            'Check if contacts have a DTAContact_ID
            If Not String.IsNullOrEmpty(existingContact.DTAContactID.Value) _
            And Guid.TryParse(existingContact.DTAContactID.Value, parsedGuid) _
            And Not String.IsNullOrEmpty(contact.DTAContactID.Value) _
            And Guid.TryParse(contact.DTAContactID.Value, parsedGuid) Then
                'Check if DTAContactId are equals
                Return existingContact.DTAContactID.Value = contact.DTAContactID.Value
            Else
                Dim itsTheGoodOne As Boolean = False
                'Control by comparing main infos of each type of contact
                If TypeOf existingContact Is GDta.GB2BContact AndAlso TypeOf contact Is GDta.GB2BContact Then
                    itsTheGoodOne = (CType(contact, GDta.GB2BContact).Name.Value = CType(existingContact, GDta.GB2BContact).Name.Value)
                ElseIf TypeOf existingContact Is GDta.GGroupContact AndAlso TypeOf contact Is GDta.GGroupContact Then
                    itsTheGoodOne = (CType(contact, GDta.GGroupContact).Name.Value = CType(existingContact, GDta.GGroupContact).Name.Value)
                ElseIf TypeOf existingContact Is GDta.GB2CContact AndAlso TypeOf contact Is GDta.GB2CContact Then
                    itsTheGoodOne = (CType(contact, GDta.GB2CContact).LastName.Value = CType(existingContact, GDta.GB2CContact).LastName.Value)
                End If
                Return itsTheGoodOne
            End If
        End Function

        ''' <summary>
        ''' Returns the id of the first earlier wrapper whose contact equals this one, or an empty
        ''' string, which the constructor treats as not found.
        ''' </summary>
        Private Function FindIdInList(ByVal contact As GDta.GContact, ByVal list As List(Of ContactWrapper)) As String
            For Each item As ContactWrapper In list
                If Me.IsContactEquals(contact, item._contact) Then
                    Return item._contact.ContactID.Value
                End If
            Next

            Return ""
        End Function

        ''' <summary>
        ''' Tests in this order: different runtime types never match; two GUID-shaped DTA contact
        ''' ids decide alone; a non-empty contact id on the first contact is compared with the
        ''' second's; otherwise the main fields of that contact kind are compared. For example, two
        ''' B2C contacts without ids match only when title, names, birth date, gender, nationality,
        ''' mailing flag and all contact channels agree.
        ''' </summary>
        Private Function IsContactEquals(ByVal contactA As GDta.GContact, ByVal contactB As GDta.GContact) As Boolean
            If contactA.GetType() IsNot contactB.GetType() Then Return False

            Dim parsedGuid As Guid

            If Not String.IsNullOrEmpty(contactA.DTAContactID.Value) _
            And Guid.TryParse(contactA.DTAContactID.Value, parsedGuid) _
            And Not String.IsNullOrEmpty(contactB.DTAContactID.Value) _
            And Guid.TryParse(contactB.DTAContactID.Value, parsedGuid) Then
                'DTAContactIDs are both identifiants
                Return contactA.DTAContactID.Value = contactB.DTAContactID.Value
            ElseIf contactA.ContactID.Value <> "" Then
                'Comparison by ContactID
                Return contactA.ContactID.Value = contactB.ContactID.Value
            Else
                'Comparison by full contact data
                If TypeOf contactA Is GDta.GB2BContact Then
                    Dim bc2B As GDta.GB2BContact = CType(contactB, GDta.GB2BContact)
                    Dim ba2B As GDta.GB2BContact = CType(contactA, GDta.GB2BContact)

                    'B2BContact comparison
                    Return ba2B.Name.Value = bc2B.Name.Value _
                    AndAlso ba2B.Description.Value = bc2B.Description.Value _
                    AndAlso ba2B.AdditionalName.Value = bc2B.AdditionalName.Value _
                    AndAlso ba2B.Iban.Value = bc2B.Iban.Value _
                    AndAlso ba2B.Unique_Id.Value = bc2B.Unique_Id.Value

                ElseIf TypeOf contactA Is GDta.GGroupContact Then
                    Dim bcG As GDta.GGroupContact = CType(contactB, GDta.GGroupContact)
                    Dim baG As GDta.GGroupContact = CType(contactA, GDta.GGroupContact)

                    'GroupContact comparison
                    Return baG.Name.Value = bcG.Name.Value _
                    AndAlso baG.Description.Value = bcG.Description.Value

                Else
                    Dim bc2C As GDta.GB2CContact = CType(contactB, GDta.GB2CContact)
                    Dim ba2C As GDta.GB2CContact = CType(Me._contact, GDta.GB2CContact)

                    'B2CContact comparison
                    Return ba2C.Title.Value = bc2C.Title.Value _
                    AndAlso ba2C.FirstName.Value = bc2C.FirstName.Value _
                    AndAlso ba2C.MiddleName.Value = bc2C.MiddleName.Value _
                    AndAlso ba2C.LastName.Value = bc2C.LastName.Value _
                    AndAlso ba2C.BirthDate.IsEgalTo(bc2C.BirthDate) _
                    AndAlso ba2C.Gender = bc2C.Gender _
                    AndAlso ba2C.Nationality.Value = bc2C.Nationality.Value _
                    AndAlso ba2C.AcceptsMailing.Value = bc2C.AcceptsMailing.Value _
                    AndAlso ba2C.Abbreviation.Value = bc2C.Abbreviation.Value _
                    AndAlso ba2C.Salutation.Value = bc2C.Salutation.Value _
                    AndAlso ba2C.Phone.Value = bc2C.Phone.Value _
                    AndAlso ba2C.MobilePhone.Value = bc2C.MobilePhone.Value _
                    AndAlso ba2C.Fax.Value = bc2C.Fax.Value _
                    AndAlso ba2C.EMail.Value = bc2C.EMail.Value _
                    AndAlso ba2C.Website.Value = bc2C.Website.Value

                End If
            End If
        End Function

        ''' <summary>
        ''' Builds the persistence contact for the exact incoming type, copies the common fields
        ''' and, as a side effect, fills this wrapper's address and attribute lists. Attributes with
        ''' an empty key are dropped.
        ''' </summary>
        Private Function GetNewContact(ByVal contact As GWSDTACommon.Contact, _
                                       ByVal partner As GDta.GPartner) As GDta.GContact
            Dim persistContact As GDta.GContact = Nothing

            If contact.GetType() Is GetType(GWSDTACommon.B2CContact) Then
                'B2CContact
                persistContact = New GDta.GB2CContact
                Dim sourceB2C As GWSDTACommon.B2CContact = CType(contact, GWSDTACommon.B2CContact)
                With CType(persistContact, GDta.GB2CContact)
                    .Title.Value = sourceB2C.Title
                    .FirstName.Value = sourceB2C.FirstName
                    .MiddleName.Value = sourceB2C.MiddleName
                    .LastName.Value = sourceB2C.LastName
                    .AdditionalFirstName.Value = sourceB2C.AdditionalFirstName
                    .AdditionalLastName.Value = sourceB2C.AdditionalLastName
                    .Gender = Me.GetGender(sourceB2C.Gender, sourceB2C.GenderSpecified)
                    .Nationality.Value = sourceB2C.Nationality.ToString()
                    .AcceptsMailing.Value = sourceB2C.AcceptsMailing
                    If sourceB2C.BirthDateSpecified Then
                        .BirthDate.Value = sourceB2C.BirthDate
                    End If
                    If Not sourceB2C.Photo Is Nothing Then
                        .Photo = sourceB2C.Photo.Data
                    End If

                    'Never send client code, the vendor does not need to control it
                    .ClientCode.Value = ""

                    'Default
                    .UpdateNeeded.Value = False
                End With

            ElseIf contact.GetType() Is GetType(GWSDTACommon.GroupContact) Then
                'GroupContact
                persistContact = New GDta.GGroupContact
                Dim sourceGroup As GWSDTACommon.GroupContact = CType(contact, GWSDTACommon.GroupContact)
                With CType(persistContact, GDta.GGroupContact)
                    .Name.Value = sourceGroup.Name
                    .Description.Value = sourceGroup.Description
                End With

            ElseIf contact.GetType() Is GetType(GWSDTACommon.B2BContact) Then
                'B2BContact
                persistContact = New GDta.GB2BContact
                Dim sourceB2B As GWSDTACommon.B2BContact = CType(contact, GWSDTACommon.B2BContact)
                With CType(persistContact, GDta.GB2BContact)
                    .Name.Value = sourceB2B.Name
                    .Description.Value = sourceB2B.Description
                    .AdditionalName.Value = sourceB2B.AdditionalName
                    .Iban.Value = sourceB2B.Iban
                    .Unique_Id.Value = sourceB2B.UID

                    'Default
                    .ContractCustomer_CompanyCode.Value = ""
                    .ContractCustomer_Code.Value = ""
                    .UpdateNeeded.Value = False
                End With
            End If

            With persistContact
                'Common
                .CompanyCode.Value = partner.CompanyCode.Value
                ' The caller's external id; when empty, the constructor treats the contact as new.
                .ContactID.Value = contact.externalContactId
                .Abbreviation.Value = contact.Abbreviation
                .Salutation.Value = contact.Salutation
                .Phone.Value = contact.Phone
                .MobilePhone.Value = contact.MobilePhone
                .Fax.Value = contact.Fax
                .EMail.Value = contact.Email
                .Website.Value = contact.WebSite
                ' The caller's own contact id, which IsContactEquals and IsContactExists compare
                ' first when both values parse as GUIDs.
                .DTAContactID.Value = contact.Id

                'Add addresses
                If Not contact.Addresses Is Nothing Then
                    Me._addresses = New List(Of GDta.GAddress)
                    For Each address As GWSDTACommon.Address In contact.Addresses
                        Me._addresses.Add(Me.GetNewAddress(address))
                    Next
                End If

                'Add attributes
                If Not contact.Attributes Is Nothing Then
                    Me._attributes = New List(Of GDta.GContactAttribute)
                    For Each attribute As GWSDTACommon.ContactAttribute In contact.Attributes
                        If (Not String.IsNullOrEmpty(attribute.AttributeKey)) Then
                            Me._attributes.Add(Me.GetNewAttribute(attribute))
                        End If
                    Next
                End If

            End With

            Return persistContact
        End Function

        ''' <summary>
        ''' Position is converted with CInt, and the country code is stored as its ToString text.
        ''' </summary>
        Private Function GetNewAddress(ByVal address As GWSDTACommon.Address) As GDta.GAddress
            Dim newAddress As New GDta.GAddress() With {.Position = CInt(address.Position)}
            newAddress.FirstAddress.Value = address.Address1stLine
            newAddress.SecondAddress.Value = address.Address2ndLine
            newAddress.ThirdAddress.Value = address.Address3rdLine
            newAddress.FourthAddress.Value = address.Address4thLine
            newAddress.City.Value = address.City
            newAddress.PostalCode.Value = address.ZipCode
            newAddress.Region.Value = address.RegionName
            newAddress.Country.Value = address.CountryCode.ToString()
            Return newAddress
        End Function

        Private Function GetNewAttribute(ByVal attribute As GWSDTACommon.ContactAttribute) As GDta.GContactAttribute
            Dim newAttribute As New GDta.GContactAttribute()
            newAttribute.AKey.Value = attribute.AttributeKey
            newAttribute.StringValue.Value = attribute.AttributeValue
            Return newAttribute
        End Function

        ''' <summary>
        ''' Without the Specified flag, the gender is Not_Defined whatever value was sent.
        ''' </summary>
        Private Function GetGender(ByVal gender As GWSDTACommon.GenderTypeEnum, ByVal genderSpecified As Boolean) As GDta.GDeclaration.EGender
            If Not genderSpecified Then
                Return GDta.GDeclaration.EGender.Not_Defined
            End If
            Select Case gender
                Case GWSDTACommon.GenderTypeEnum.Female
                    Return GDta.GDeclaration.EGender.Female
                Case GWSDTACommon.GenderTypeEnum.Male
                    Return GDta.GDeclaration.EGender.Male
            End Select
        End Function

        Private Function GetPhoto(ByVal contact As GWSDTACommon.Contact) As Byte()
            'Check contact type
            If contact.GetType() Is GetType(GWSDTACommon.B2CContact) AndAlso Not CType(contact, GWSDTACommon.B2CContact).Photo Is Nothing Then
                'Returns photo
                Return CType(contact, GWSDTACommon.B2CContact).Photo.Data
            End If

            'Photo not defined or contact type does not support photography
            Return Nothing
        End Function

    End Class
End Class
#End Region
