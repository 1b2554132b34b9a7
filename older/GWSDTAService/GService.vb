' Implements the contractor service operations on top of a shared GSession: booking orders,
' cancelling order and ticket items, blocking and unblocking permissions and identifications, and
' answering status, catalogue and version queries. Public entry points give each call a request
' id, write vendor-flow traces before and after, write audit log entries, and delegate the
' external work to MustOverride *_Implementation hooks that a subclass supplies. A booking runs
' from BookOrders to BookOrder, which validates, converts the request into persistence objects
' through ContactWrapper, books each item, stores everything and builds the confirmation. A
' cancellation runs from CancelItems or CancelTicketItems through per-item lookup, quantity and
' sub-item handling to StoreCancelation, which writes a new cancellation order. Work on each item
' or order runs under session.LockTransaction, and each stored order is written inside one
' session.mdb transaction.
Imports System.IO
Imports System.Xml.Serialization
Imports GWSDTACommon

''' <summary>
''' Abstract base for a contractor service. A subclass supplies every MustOverride hook and passes a
''' GSession to the constructor. The public operations are Overridable, so a subclass can replace a
''' whole operation, while the Private helpers stay shared by all operations.
''' </summary>
Public MustInherit Class GService
    Implements IContractorService

    ''' <summary>
    ''' Per-instance state used by every operation: tracing, audit logging, transaction locks, the
    ''' partner objects (partner, pc) and the database handle mdb. Only the constructor sets it, so
    ''' one instance serves one session.
    ''' </summary>
    Protected session As GSession

#Region "Click&Collect"

    ''' <summary>
    ''' Hook for the external blocking call. It receives the generated request id so its own traces
    ''' can be matched with the caller's. It must return an array, empty when every item succeeds,
    ''' because the caller reads its Length.
    ''' </summary>
    Protected MustOverride Function BlockPermissions_Implementation(ByVal requestId As String, ByVal BlockPermissionCallItems() As BlockPermissionCallItem) As GWSDTACommon.PermissionError()
    ''' <summary>
    ''' Traces the incoming items under a new Guid, delegates to the hook, traces the result, writes
    ''' one error line per failed permission, and finally logs how many items did not fail. Example:
    ''' 5 items and 2 errors give two error lines and a "Blocking done" count of 3. With 2 items and
    ''' 2 errors no info line is written.
    ''' </summary>
    Public Overridable Function BlockPermissions(BlockPermissionCallItems() As BlockPermissionCallItem) As PermissionError() Implements IContractorService.BlockPermissions

        ' One Guid per call ties the from-vendor trace, the hook call and the to-vendor traces
        ' together.
        Dim requestId As String = Guid.NewGuid.ToString
        Dim errorCount As Integer

        session.TraceFromVendorFlow(requestId, BlockPermissionCallItems)
        Dim err() As PermissionError = BlockPermissions_Implementation(requestId, BlockPermissionCallItems)

        ' Despite its name this holds the number of items that did not fail: the request length
        ' minus the number of returned errors.
        errorCount = BlockPermissionCallItems.Length - err.Length

        'One trace by transaction
        session.TraceToVendorFlow(requestId, err)

        If err.Length > 0 Then
            'One trace by permission with error

            session.TraceToVendorFlow(requestId, err)

            'One log by permission with error
            For Each permissionError In err
                session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Error, GLogMaker.GetStateWithId("Blocking failed", permissionError.PermissionSerialNumber, permissionError.ErrorMessage))
            Next
        End If

        ' Written only when at least one item went through without an error.
        If errorCount > 0 Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, GLogMaker.GetStateWithCount("Blocking done", errorCount))
        End If

        Return err
    End Function

    ''' <summary>
    ''' Same contract as the blocking hook: it receives the request id and must return an array,
    ''' empty when all serial numbers were unblocked.
    ''' </summary>
    Protected MustOverride Function UnblockPermissions_Implementation(ByVal requestId As String, ByVal PermissionSerialNumbers() As String) As PermissionError()
    ''' <summary>
    ''' Follows the same flow as BlockPermissions, with serial numbers instead of call items. Each
    ''' error line names the failing serial number, and the closing info line gives the count of
    ''' serial numbers that did not fail.
    ''' </summary>
    Public Overridable Function UnblockPermissions(PermissionSerialNumbers() As String) As PermissionError() Implements IContractorService.UnblockPermissions

        Dim requestId As String = Guid.NewGuid.ToString
        Dim errorCount As Integer

        session.TraceFromVendorFlow(requestId, PermissionSerialNumbers)
        Dim err() As PermissionError = UnblockPermissions_Implementation(requestId, PermissionSerialNumbers)
        ' Number of serial numbers without an error. Example: 4 sent and 1 error logs "Unblocking
        ' done" with 3.
        errorCount = PermissionSerialNumbers.Length - err.Length
        session.TraceToVendorFlow(requestId, err)
        If err.Length > 0 Then
            'One trace by permission with error

            session.TraceToVendorFlow(requestId, err)

            'One log by permission with error
            For Each permissionError In err
                session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Error, GLogMaker.GetStateWithId("Unblocking failed", permissionError.PermissionSerialNumber, permissionError.ErrorMessage))
            Next
        End If
        If errorCount > 0 Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, GLogMaker.GetStateWithCount("Unblocking done", errorCount))
        End If
        Return err

    End Function

    ''' <summary>
    ''' Cancels order items one at a time, each under its own transaction lock keyed by OrderItemID.
    ''' An item whose lock cannot be taken is skipped, with no error entry and no count. Errors
    ''' returned by CancelItem and exceptions are collected, and an exception becomes an
    ''' UndefinedError rejection that echoes the request's id and reservation number. The result
    ''' holds only failures, so an empty array means every locked item was processed.
    ''' </summary>
    Public Overridable Function CancelItems(ItemIdentifiers() As ItemIdentifier) As CancelationError() Implements IContractorService.CancelItems

        Dim cancelationErrors As New List(Of CancelationError)
        Dim err As CancelationError
        Dim count As Integer = 0
        Dim [continue] As Boolean

        For Each itemIdentifier As ItemIdentifier In ItemIdentifiers

            ' Reset before the Try so that the Finally block unlocks only when this iteration
            ' actually got the lock, even if LockTransaction itself throws.
            [continue] = False
            Try
                [continue] = session.LockTransaction(itemIdentifier.OrderItemID)

                If [continue] Then

                    ' The whole request array is traced again under each item's own id.
                    session.TraceFromVendorFlow(itemIdentifier.OrderItemID, ItemIdentifiers)
                    err = CancelItem(itemIdentifier)
                    session.TraceToVendorFlow(itemIdentifier.OrderItemID, err)

                    ' A Nothing result counts as done. This includes a sub item request, which
                    ' CancelItem declines with only a warning.
                    If err Is Nothing Then
                        count += 1
                    Else
                        session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Error, GLogMaker.GetStateWithId("Cancellation failed", err.ItemId, err.ErrorMessage))
                        cancelationErrors.Add(err)
                    End If
                End If

            Catch ex As Exception
                ' CancelItem throws when StoreCancelation cannot persist, so this branch also
                ' covers database failures that happen after validation passed.
                session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Error, GLogMaker.GetStateWithId("Cancellation failed", itemIdentifier.OrderItemID), ex)
                cancelationErrors.Add(GetRejectedCancelation(itemIdentifier, GetErrorInfo(ErrorCodeEnum.UndefinedError)))
            Finally
                If [continue] Then
                    session.UnlockTransaction(itemIdentifier.OrderItemID)
                End If
            End Try

        Next

        If count > 0 Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, GLogMaker.GetStateWithCount("Cancellations done", count))
        End If

        Return cancelationErrors.ToArray

    End Function

    ''' <summary>
    ''' Applies a partial or full cancellation of one order item. It checks the quantity range,
    ''' loads the item and its order, declines sub items, rejects reservation mismatches, reduces
    ''' the item to the canceled quantity, cancels sub items in proportion, and stores the result.
    ''' Returns Nothing on success or for a declined sub item and a CancelationError for a
    ''' rejection. It throws when persistence fails.
    ''' </summary>
    Private Function CancelItem(itemIdentifier As ItemIdentifier) As CancelationError

        Dim err As CancelationError = Nothing
        Dim errInfo As ErrorInformation
        Dim orderItem As GDta.GDTAPersist.OrderItem = Nothing
        Dim order As GDta.GDTAPersist.Order = Nothing

        ' Rejects 0 and values above Integer.MaxValue before any lookup. This also keeps the later
        ' CInt conversions of the quantity in range.
        errInfo = IsQuantityValid(itemIdentifier.Quantity)
        If errInfo IsNot Nothing Then
            Return New CancelationError(itemIdentifier.OrderItemID, itemIdentifier.ReservationNumber, errInfo)
        End If

        ' The item id must belong to a plain order item of this partner, and its order must load
        ' as well.
        If Not GetCancelationData(itemIdentifier, order, orderItem) Then
            Return New CancelationError(itemIdentifier.OrderItemID, itemIdentifier.ReservationNumber, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId, itemIdentifier.OrderItemID))
        End If

        ' A sub item is cancelled only through its main item.
        If orderItem.IsSubItem Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, "Sub item can not be canceled separately")
            Return Nothing
        End If

        ' The id alone is not enough: the caller must also give the reservation number stored on
        ' the item.
        If orderItem.ReservationNumber <> itemIdentifier.ReservationNumber Then
            Return New CancelationError(itemIdentifier.OrderItemID, itemIdentifier.ReservationNumber, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithReservationId, itemIdentifier.ReservationNumber))
        End If

        ' Saved because CancelOrderItem overwrites Quantity with the canceled amount.
        Dim bookedQuantity As Integer = CInt(orderItem.Quantity)
        ' On a refusal (already canceled, or more than remains) nothing has been changed yet and
        ' no sub item is touched.
        If Not CancelOrderItem(orderItem, CInt(itemIdentifier.Quantity), err) Then Return err

        ' The sub item ratio is based on the booked quantity, so it is restored for this call.
        orderItem.Quantity = bookedQuantity
        ' Example: booked main quantity 2, stored sub quantity 4, cancel 1. The ratio 4 / 2 = 2,
        ' so 1 * 2 = 2 sub units are canceled.
        CancelSubItems(orderItem, CInt(itemIdentifier.Quantity))
        ' Set back to the canceled amount. StoreCancelationItem writes this value through
        ' UpdateCancelationData and keeps it on the new cancellation record.
        orderItem.Quantity = CInt(itemIdentifier.Quantity)

        StoreCancelation(order, orderItem)

        Return Nothing

    End Function

    ''' <summary>
    ''' Checks one item against its remaining quantity and, when the request is allowed, overwrites
    ''' Quantity with the canceled amount so that storage records that amount. Example: Quantity 5
    ''' and CanceledQuantity 2 leave 3, so a request for 3 passes (3 &gt; 3 is false) and a request
    ''' for 4 fails with CanceledQuantityTooHigh. On a refusal it returns False, sets err and leaves
    ''' the item unchanged.
    ''' </summary>
    Private Function CancelOrderItem(orderItem As GDta.GDTAPersist.OrderItem, canceledQuantity As Integer, ByRef err As CancelationError) As Boolean

        If orderItem.IsCanceled Then
            err = New CancelationError(orderItem.Id, orderItem.ReservationNumber, GetErrorInfo(ErrorCodeEnum.OrderItemAlreadyCancelled))
            Return False
        End If

        If canceledQuantity > orderItem.Quantity - orderItem.CanceledQuantity Then
            err = New CancelationError(orderItem.Id, orderItem.ReservationNumber, GetErrorInfo(ErrorCodeEnum.CanceledQuantityTooHigh))
            Return False
        End If

        orderItem.Quantity = canceledQuantity

        Return True

    End Function

    ''' <summary>
    ''' Loads the item by id for the session partner. TryCast turns an id that belongs to a ticket
    ''' order item into Nothing, so such an id is reported as not found. The order is then loaded
    ''' down to its order items. Returns True only when both exist. Both ByRef outputs are assigned
    ''' as far as the loading got.
    ''' </summary>
    Private Function GetCancelationData(itemIdentifier As ItemIdentifier, ByRef order As GDta.GDTAPersist.Order, ByRef orderItem As GDta.GDTAPersist.OrderItem) As Boolean
        Dim res As Boolean

        orderItem = TryCast(GDta.GDTAPersist.AbstractOrderItem.Retrieve(session.partner, itemIdentifier.OrderItemID, GDta.GDTAPersist.PersistenceDepthEnum.None, session.mdb), GDta.GDTAPersist.OrderItem)
        res = orderItem IsNot Nothing

        If res Then
            order = GDta.GDTAPersist.Order.Retrieve(session.partner, orderItem, GDta.GDTAPersist.PersistenceDepthEnum.UpToOrderItem, session.mdb)

            res = order IsNot Nothing
        End If

        Return res
    End Function

    ''' <summary>
    ''' Builds a rejection that echoes the request's own id and reservation number, for cases where
    ''' no stored item can be used.
    ''' </summary>
    Private Function GetRejectedCancelation(itemIdentifier As ItemIdentifier, errInfo As ErrorInformation) As CancelationError
        Return New CancelationError(itemIdentifier.OrderItemID, itemIdentifier.ReservationNumber, errInfo)
    End Function

    ''' <summary>
    ''' Ticket counterpart of CancelItems: one lock per TicketOrderItemID, and the request is
    ''' skipped without any entry when the lock is not obtained. A Nothing or empty result counts as
    ''' one done cancellation. Otherwise every returned error is added and logged. On an exception,
    ''' every ticket identifier in that request gets an UndefinedError entry through the array
    ''' overload of GetRejectedCancelation.
    ''' </summary>
    Public Overridable Function CancelTicketItems(TicketItemIdentifiers() As TicketItemIdentifier) As CancelationError() Implements IContractorService.CancelTicketItems

        Dim cancelationErrors As New List(Of CancelationError)
        Dim errs() As CancelationError
        Dim count As Integer = 0
        Dim [continue] As Boolean

        For Each ticketItemIdentifier As TicketItemIdentifier In TicketItemIdentifiers
            ' Reset each iteration so the Finally block unlocks only what this iteration locked.
            [continue] = False
            Try
                [continue] = session.LockTransaction(ticketItemIdentifier.TicketOrderItemID)

                If [continue] Then
                    session.TraceFromVendorFlow(ticketItemIdentifier.TicketOrderItemID, TicketItemIdentifiers)
                    errs = CancelTicketItemIdentifier(ticketItemIdentifier)
                    session.TraceToVendorFlow(ticketItemIdentifier.TicketOrderItemID, errs)

                    If errs Is Nothing OrElse errs.Length = 0 Then
                        count += 1
                    Else
                        cancelationErrors.AddRange(errs)
                        For Each err In errs
                            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Error, GLogMaker.GetStateWithId("Cancellation failed", err.ItemId, err.ErrorMessage))
                        Next
                    End If
                End If

            Catch ex As Exception
                session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Error, GLogMaker.GetStateWithId("Cancellation failed", ticketItemIdentifier.TicketOrderItemID), ex)
                cancelationErrors.AddRange(GetRejectedCancelation(ticketItemIdentifier, GetErrorInfo(ErrorCodeEnum.UndefinedError)))
            Finally
                If [continue] Then
                    session.UnlockTransaction(ticketItemIdentifier.TicketOrderItemID)
                End If
            End Try
        Next

        If count > 0 Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, GLogMaker.GetStateWithCount("Cancellations done", count))
        End If

        Return cancelationErrors.ToArray

    End Function

    ''' <summary>
    ''' Cancels the ticket items of one ticket order item. Loading requires that the request lists
    ''' every stored ticket item, and it narrows TicketItems to those not yet canceled. Ticket items
    ''' are canceled through the hook, and sub items are canceled in proportion to the number of
    ''' requested ticket items. The cancellation is stored only if at least one ticket item did not
    ''' fail, and the failed ones are removed first so they are not recorded as canceled.
    ''' </summary>
    Private Function CancelTicketItemIdentifier(ticketItemIdentifier As TicketItemIdentifier) As CancelationError()

        Dim errs As New List(Of CancelationError)
        Dim ticketOrderItem As GDta.GDTAPersist.TicketOrderItem = Nothing
        Dim order As GDta.GDTAPersist.Order = Nothing

        If Not GetCancelationData(ticketItemIdentifier, order, ticketOrderItem) Then

            ' Any lookup failure, including a stored ticket item missing from the request, rejects
            ' every identifier in the request with NoItemFoundWithId.
            Return GetRejectedCancelation(ticketItemIdentifier, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId, ticketItemIdentifier.TicketOrderItemID))

        End If

        If ticketOrderItem.IsSubItem Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, "Sub item can not be canceled separately")
            Return Nothing
        End If

        ' An empty list after GetCancelationData means every stored ticket item was already
        ' canceled. The request is then answered with no error.
        If ticketOrderItem.TicketItems.Count = 0 Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, GLogMaker.GetStateWithId("TicketItems are already canceled", ticketOrderItem.Id))
            Return Nothing
        End If

        errs.AddRange(CancelTicketOrderItem(ticketOrderItem))

        ' Here the main quantity read by CancelSubItems is the ticket order item's stored
        ' Quantity, unchanged. Example: main Quantity 2, 2 requested ticket items and a sub ticket
        ' order item of Quantity 4 give 2 * (4 / 2) = 4 sub ticket items.
        CancelSubItems(ticketOrderItem, ticketItemIdentifier.TicketItems.Length)

        ' Example: 3 ticket items with 1 error stores the other 2. With 3 errors nothing is stored
        ' and only the errors are returned.
        If errs.Count < ticketOrderItem.TicketItems.Count Then
            Dim errsTitleDic As System.Collections.Generic.Dictionary(Of String, CancelationError) = New System.Collections.Generic.Dictionary(Of String, CancelationError)

            'Contains all error items
            For Each err As CancelationError In errs
                ' Keyed by ticket item id. A second error with the same ItemId makes Add throw,
                ' and the caller then reports UndefinedError for the whole request.
                errsTitleDic.Add(err.ItemId, err)
            Next

            'For each ticketItem remove it if it is present into errorsList
            For Each ticketItem As GDta.GDTAPersist.TicketItem In ticketOrderItem.TicketItems.ToArray

                If errsTitleDic.ContainsKey(ticketItem.Id) Then
                    ticketOrderItem.TicketItems.Remove(ticketItem)
                End If
            Next

            StoreCancelation(order, ticketOrderItem)

        End If

        Return errs.ToArray

    End Function

    ''' <summary>
    ''' Chooses the ticket items to cancel externally: items that are not yet canceled, booked with
    ''' identification, carry an ACReservationNumber and are flagged successful. Items that fail the
    ''' last three tests are skipped without a log line and stay in the list, so a later
    ''' StoreCancelation processes them too. Only the chosen items reach the hook, by swapping
    ''' TicketItems for the call. Errors are rebuilt with the stored item's id and reservation
    ''' number, and errors that name an unknown id are dropped.
    ''' </summary>
    Private Function CancelTicketOrderItem(ticketOrderItem As GDta.GDTAPersist.TicketOrderItem) As CancelationError()

        Dim errList As New List(Of CancelationError)
        Dim toBeCanceledTicketItems As New List(Of GDta.GDTAPersist.TicketItem)
        Dim titlesList As New Dictionary(Of String, GDta.GDTAPersist.TicketItem)
        Dim errs() As CancelationError

        For Each ticketItem As GDta.GDTAPersist.TicketItem In ticketOrderItem.TicketItems
            If ticketItem.IsCanceled Then
                session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, GLogMaker.GetStateWithId("TicketItem is already canceled", ticketItem.Id))
            Else
                If ticketItem.IsBookingWithoutIdentification Then
                    Continue For
                End If

                If String.IsNullOrEmpty(ticketItem.ACReservationNumber) Then
                    Continue For
                End If

                If Not ticketItem.SuccessfulFlag Then
                    Continue For
                End If

                toBeCanceledTicketItems.Add(ticketItem)
                ' Indexed by id so that the hook's errors can be matched back to the stored ticket
                ' item.
                titlesList.Add(ticketItem.Id, ticketItem)
            End If
        Next

        If toBeCanceledTicketItems.Count > 0 Then

            Dim savedTicketItems As List(Of GDta.GDTAPersist.TicketItem) = ticketOrderItem.TicketItems

            ' The hook sees only the chosen items. The full list is put back afterwards, so the
            ' caller's later filtering and storing work on every item.
            ticketOrderItem.TicketItems = toBeCanceledTicketItems

            ' The ticket order item id is passed as the request id.
            errs = CancelTicketOrderItem_Implementation(ticketOrderItem.Id, ticketOrderItem)

            If errs IsNot Nothing Then
                For Each err In errs
                    'Copy the error with the ticket item id and reservation number
                    If titlesList.ContainsKey(err.ItemId) Then
                        Dim ticketItem As GDta.GDTAPersist.TicketItem = titlesList.Item(err.ItemId)
                        errList.Add(New CancelationError(ticketItem.Id, ticketItem.ReservationNumber, err.ErrorCode, err.ErrorMessage))
                        ticketItem = Nothing
                    End If
                Next
            End If

            ticketOrderItem.TicketItems = savedTicketItems
        End If

        Return errList.ToArray
    End Function

    ''' <summary>
    ''' Must cancel the ticket items currently in ticketOrderItem.TicketItems and return errors
    ''' whose ItemId equals a ticket item Id. Nothing is accepted and means no errors.
    ''' </summary>
    Protected MustOverride Function CancelTicketOrderItem_Implementation(requestId As String, ticketOrderItem As GDta.GDTAPersist.TicketOrderItem) As CancelationError()

    ''' <summary>
    ''' Loads the ticket order item and its order like the order item overload does, then requires
    ''' that every stored ticket item id appears in the request, so one unlisted stored item fails
    ''' the whole lookup. Request entries that match no stored item are ignored. TicketItems is
    ''' replaced by the items not yet canceled. Example: stored A and B with B canceled, request A
    ''' and B: TicketItems becomes [A]. With a request for A alone the lookup fails.
    ''' </summary>
    Private Function GetCancelationData(ticketItemIdentifier As TicketItemIdentifier, ByRef order As GDta.GDTAPersist.Order, ByRef ticketOrderItem As GDta.GDTAPersist.TicketOrderItem) As Boolean

        Dim res As Boolean

        ticketOrderItem = TryCast(GDta.GDTAPersist.AbstractOrderItem.Retrieve(session.partner, ticketItemIdentifier.TicketOrderItemID, GDta.GDTAPersist.PersistenceDepthEnum.None, session.mdb), GDta.GDTAPersist.TicketOrderItem)

        res = ticketOrderItem IsNot Nothing

        If res Then

            order = GDta.GDTAPersist.Order.Retrieve(session.partner, ticketOrderItem, GDta.GDTAPersist.PersistenceDepthEnum.UpToOrderItem, session.mdb)

            res = order IsNot Nothing
        End If

        If res Then
            Dim ticketIdentifiers As New Dictionary(Of String, TicketIdentifier)

            'Add the identifier to the dictionary
            For Each ticketIdentifier In ticketItemIdentifier.TicketItems
                ' A TicketItemID listed twice makes Add throw, which CancelTicketItems turns into
                ' UndefinedError for the whole request.
                ticketIdentifiers.Add(ticketIdentifier.TicketItemID, ticketIdentifier)
            Next

            Dim ticketItems As New List(Of GDta.GDTAPersist.TicketItem)

            'Search for missing TicketItem
            For Each ticketItem In ticketOrderItem.TicketItems

                ' The check comes before the IsCanceled skip, so even canceled stored items must
                ' be named in the request.
                If Not ticketIdentifiers.ContainsKey(ticketItem.Id) Then
                    Return False
                End If

                If ticketItem.IsCanceled Then
                    Continue For
                End If

                ticketItems.Add(ticketItem)
            Next

            ticketOrderItem.TicketItems = ticketItems

        End If

        Return res

    End Function

    ''' <summary>
    ''' Carries a main item cancellation over to its sub items. Each sub item's share is
    ''' canceledQuantity times the rounded ratio of its quantity to the main quantity. Order sub
    ''' items go through CancelOrderItem, and refused ones are removed from mainItem.OrderItems so
    ''' that StoreCancelation skips them. Ticket sub items are narrowed to their first not yet
    ''' canceled ticket items and canceled through CancelTicketOrderItem. All errors are logged as
    ''' warnings and returned.
    ''' </summary>
    Private Function CancelSubItems(mainItem As GDta.GDTAPersist.AbstractOrderItem, canceledQuantity As Integer) As CancelationError()

        Dim cancelationErrors As New List(Of CancelationError)
        Dim subCanceledQuantity As Integer
        Dim err As CancelationError
        Dim refusedItems As New List(Of GDta.GDTAPersist.AbstractOrderItem)

        For Each orderOrTicketOrderItem As GDta.GDTAPersist.AbstractOrderItem In mainItem.OrderItems

            ' The ratio sub.Quantity / main.Quantity is a Double that CInt rounds half to
            ' even, so 5 / 2 = 2.5 becomes 2. mainItem.Quantity is read as it stands now. On
            ' the order item path, CancelItem restores the booked quantity for this call.
            subCanceledQuantity = canceledQuantity * CInt(orderOrTicketOrderItem.Quantity / mainItem.Quantity)

            If TypeOf orderOrTicketOrderItem Is GDta.GDTAPersist.OrderItem Then


                'OrderItem
                Dim orderItem As GDta.GDTAPersist.OrderItem = DirectCast(orderOrTicketOrderItem, GDta.GDTAPersist.OrderItem)

                err = Nothing

                ' On success CancelOrderItem has already set the sub item's Quantity to its share,
                ' and StoreCancelationItem later records that value.
                If Not CancelOrderItem(orderItem, subCanceledQuantity, err) Then
                    cancelationErrors.Add(err)
                    refusedItems.Add(orderItem)
                End If


            ElseIf TypeOf orderOrTicketOrderItem Is GDta.GDTAPersist.TicketOrderItem Then

                'TicketOrderItem
                Dim ticketOrderItem As GDta.GDTAPersist.TicketOrderItem = DirectCast(orderOrTicketOrderItem, GDta.GDTAPersist.TicketOrderItem)
                ' Holds the ticket items chosen for this sub item, taken in list order.
                Dim toBeCanceledTicketItems As New List(Of GDta.GDTAPersist.TicketItem)

                'Add to list a count of TicketItem equals to subCanceledQuantity
                For Each copyTicketItem As GDta.GDTAPersist.TicketItem In ticketOrderItem.TicketItems
                    If copyTicketItem.IsCanceled Then Continue For
                    toBeCanceledTicketItems.Add(copyTicketItem)
                    ' Stops once the share is reached. Example: 4 ticket items, the first already
                    ' canceled, and a share of 2 choose the second and third.
                    If toBeCanceledTicketItems.Count = subCanceledQuantity Then Exit For
                Next

                ' The narrowed list stays on the sub item, so StoreCancelation later stores only
                ' these ticket items.
                ticketOrderItem.TicketItems = toBeCanceledTicketItems

                If toBeCanceledTicketItems.Count < subCanceledQuantity Then
                    'Not enough TicketItems can be canceled
                    session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, GLogMaker.GetStateWithExpected("Not enough cancelable additionnal ticket items can be found", toBeCanceledTicketItems.Count.ToString, subCanceledQuantity.ToString))
                End If

                cancelationErrors.AddRange(CancelTicketOrderItem(ticketOrderItem))

            End If
        Next

        ' Refused sub order items are not stored as cancellations.
        For Each refusedItem As GDta.GDTAPersist.AbstractOrderItem In refusedItems
            mainItem.OrderItems.Remove(refusedItem)
        Next

        'Log cancellation error
        For Each cancelationError As CancelationError In cancelationErrors
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, GLogMaker.GetStateWithId("Cancellation of sub item failed", cancelationError.ItemId, cancelationError.ErrorMessage))
        Next

        Return cancelationErrors.ToArray

    End Function

    ''' <summary>
    ''' Persists one cancellation in a single database transaction. It marks the booked item and
    ''' each remaining sub item as canceled in the database, turns the in-memory objects into new
    ''' cancellation records, and adds the order again as a new order that holds only this item. The
    ''' first failure stops the following steps, and the outcome is passed to EndTransaction. A
    ''' failure is logged and thrown.
    ''' </summary>
    Private Sub StoreCancelation(order As GDta.GDTAPersist.Order, item As GDta.GDTAPersist.AbstractOrderItem)

        Dim result As Boolean = True

        session.mdb.BeginTransaction()

        ' The main item goes first. If it fails, no sub item and no order is written.
        result = StoreCancelationItem(item)

        'SubItems
        If result Then
            For Each subItem As GDta.GDTAPersist.AbstractOrderItem In item.OrderItems
                result = StoreCancelationItem(subItem)
                ' Stops at the first sub item that fails. The order insert is then skipped.
                If Not result Then Exit For
            Next
        End If

        If result Then
            With order
                ' The booked order's id moves to CanceledId before a fresh Guid replaces Id, so
                ' the cancellation order points back to the booked order.
                .CanceledId = .Id
                .Id = Guid.NewGuid.ToString
                .Date = Now
                ' Other items of the booked order are left out of this cancellation order.
                .OrderItems.Clear()
                .OrderItems.Add(item)
            End With

            result = GDta.GDTAPersist.Order.AddNew(session.partner, session.pc, order, session.mdb, False)
        End If

        session.mdb.EndTransaction(result)
        ' A persistence failure is audit-logged and thrown. The caller reports it as an
        ' UndefinedError for the item.
        If Not result Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Error, String.Format("Persistence failed {0} {1}", GGlobal.GB.Error.message.Message, GGlobal.GB.Error.System))
            Throw New Exception("Persistence failed")
        End If
    End Sub

    ''' <summary>
    ''' Records the cancellation on the stored rows, then rewrites the in-memory item as a new
    ''' cancellation record: fresh Guid ids, Pending integration status, Cancellation operation
    ''' type, and a negated TicketPrice (25 becomes -25). For an order item, UpdateCancelationData
    ''' receives the current Quantity, which by now is the canceled amount. Returns False at the
    ''' first failed update and leaves the remaining objects unchanged.
    ''' </summary>
    Private Function StoreCancelationItem(ByRef item As GDta.GDTAPersist.AbstractOrderItem) As Boolean

        Dim result As Boolean = True

        'Update item data (cancelation information)
        If TypeOf item Is GDta.GDTAPersist.OrderItem Then

            Dim orderItem As GDta.GDTAPersist.OrderItem = DirectCast(item, GDta.GDTAPersist.OrderItem)

            If Not GDta.GDTAPersist.OrderItem.UpdateCancelationData(session.partner, orderItem.Id, orderItem.Quantity, session.mdb, False) Then
                Return False
            End If

            ' The new record starts with no canceled quantity of its own, and its error fields are
            ' set to OK.
            orderItem.CanceledQuantity = 0
            orderItem.ErrorCode = GetErrorInfo(ErrorCodeEnum.OK).ErrorCode
            orderItem.ErrorMessage = GetErrorInfo(ErrorCodeEnum.OK).ErrorMessage
            orderItem = Nothing
        ElseIf TypeOf item Is GDta.GDTAPersist.TicketOrderItem Then

            For Each ticketItem As GDta.GDTAPersist.TicketItem In DirectCast(item, GDta.GDTAPersist.TicketOrderItem).TicketItems
                ' Each stored ticket item is updated by its id before the in-memory object gets a
                ' new id below.
                If Not GDta.GDTAPersist.TicketItem.UpdateCancelationData(session.partner, ticketItem.Id, session.mdb, False) Then
                    Return False
                End If

                With ticketItem
                    ' A new id and IsCanceled = False make the in-memory ticket item a fresh entry
                    ' that is not itself flagged as canceled.
                    .Id = Guid.NewGuid.ToString
                    .IsCanceled = False
                    .ErrorCode = GetErrorInfo(ErrorCodeEnum.OK).ErrorCode
                    .ErrorMessage = GetErrorInfo(ErrorCodeEnum.OK).ErrorMessage
                End With
            Next

        End If

        With item
            .Id = Guid.NewGuid.ToString
            .IntegrationStatus = GDta.GDeclaration.EIntegrationStatus.EIntStatus_Pending
            .OperationType = GDta.GDeclaration.EOperationType.EOperationType_Cancellation
            ' Example: a booked TicketPrice of 12.50 is stored as -12.50 on the cancellation
            ' record.
            .TicketPrice = -.TicketPrice
        End With

        Return result

    End Function

    ''' <summary>
    ''' One rejection per ticket identifier in the request, each echoing its id and reservation
    ''' number. An empty TicketItems list gives an empty array.
    ''' </summary>
    Private Function GetRejectedCancelation(ticketItemIdentifier As TicketItemIdentifier, errInfo As ErrorInformation) As CancelationError()

        Dim errList As New List(Of CancelationError)

        For Each ticketIdentifier In ticketItemIdentifier.TicketItems
            errList.Add(New CancelationError(ticketIdentifier.TicketItemID, ticketIdentifier.ReservationNumber, errInfo))
        Next

        Return errList.ToArray

    End Function

    ''' <summary>
    ''' The serial number also serves as the request id for both traces and for the hook. A Nothing
    ''' permission is returned to the caller unchanged and only logged as not found.
    ''' </summary>
    Public Overridable Function GetPermission(permissionSerialNumber As String) As Permission Implements IContractorService.GetPermission

        session.TraceFromVendorFlow(permissionSerialNumber, permissionSerialNumber)

        Dim permission As Permission = GetPermission_Implementation(permissionSerialNumber, permissionSerialNumber)

        session.TraceToVendorFlow(permissionSerialNumber, permission)

        If permission Is Nothing Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, GLogMaker.GetStateWithId("No permission found", permissionSerialNumber))
        Else
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, GLogMaker.GetStateWithId("Permission sent", permissionSerialNumber))
        End If

        Return permission

    End Function

    ''' <summary>
    ''' Receives the serial number twice: as the request id and as the value to look up.
    ''' </summary>
    Protected MustOverride Function GetPermission_Implementation(requestId As String, PermissionSerialNumber As String) As Permission

    ''' <summary>
    ''' Only Identification is traced on the way in. The date bounds, their Specified flags and
    ''' OnlyValidOnes go straight to the hook. Nothing and empty results are both logged as not
    ''' found and returned unchanged.
    ''' </summary>
    Public Overridable Function GetPermissions(Identification As Identification, StartDate As Date, StartDateSpecified As Boolean, EndDate As Date, EndDateSpecified As Boolean, OnlyValidOnes As Boolean) As Permission() Implements IContractorService.GetPermissions

        Dim requestId As String = Guid.NewGuid.ToString
        session.TraceFromVendorFlow(requestId, Identification)

        Dim permissions() As Permission = GetPermissions_Implementation(requestId, Identification, StartDate, StartDateSpecified, EndDate, EndDateSpecified, OnlyValidOnes)

        session.TraceToVendorFlow(requestId, permissions)

        If permissions Is Nothing OrElse permissions.Length = 0 Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, "No permission found")
        Else
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, GLogMaker.GetStateWithCount("Permissions sent", permissions.Length))
        End If

        Return permissions

    End Function

    Protected MustOverride Function GetPermissions_Implementation(requestId As String, Identification As Identification, StartDate As Date, StartDateSpecified As Boolean, EndDate As Date, EndDateSpecified As Boolean, OnlyValidOnes As Boolean) As Permission()

    ''' <summary>
    ''' Same flow as UnblockPermissions for identifications. Each error line names
    ''' Identification.ToString. The hook must return an array because its Length is read, and the
    ''' closing info line counts the identifications without an error.
    ''' </summary>
    Public Overridable Function UnblockIdentifications(Identifications() As Identification) As IdentificationError() Implements IContractorService.UnblockIdentifications

        Dim err() As IdentificationError
        Dim errorCount As Integer

        Dim requestId As String = Guid.NewGuid.ToString
        session.TraceFromVendorFlow(requestId, Identifications)
        err = UnblockIdentifications_Implementation(requestId, Identifications)
        ' Count of identifications that did not fail. Example: 3 sent and no error logs
        ' "Unblocking done" with 3.
        errorCount = Identifications.Length - err.Length
        session.TraceToVendorFlow(requestId, err)

        If err.Length > 0 Then
            'One trace by transaction
            session.TraceToVendorFlow(requestId, err)

            'One log by item with error
            For Each identificationError In err
                session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Error, GLogMaker.GetStateWithId("Unblocking failed", identificationError.Identification.ToString, identificationError.ErrorMessage))
            Next

        End If

        If errorCount > 0 Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, GLogMaker.GetStateWithCount("Unblocking done", errorCount))
        End If

        Return err

    End Function

    Protected MustOverride Function UnblockIdentifications_Implementation(requestId As String, Identifications() As Identification) As IdentificationError()

    ''' <summary>
    ''' Same flow as BlockPermissions for identification call items. Each error line names the
    ''' failing identification, and the info line counts the items that did not fail. The hook must
    ''' return an array, empty on full success.
    ''' </summary>
    Public Overridable Function BlockIdentifications(BlockIdentificationCallItems() As BlockIdentificationCallItem) As IdentificationError() Implements IContractorService.BlockIdentifications

        Dim err() As IdentificationError
        Dim errorCount As Integer

        Dim requestId As String = Guid.NewGuid.ToString
        session.TraceFromVendorFlow(requestId, BlockIdentificationCallItems)
        err = BlockIdentifications_Implementation(requestId, BlockIdentificationCallItems)
        errorCount = BlockIdentificationCallItems.Length - err.Length
        session.TraceToVendorFlow(requestId, err)

        If err.Length > 0 Then
            'One trace by identification with error
            session.TraceToVendorFlow(requestId, err)

            'One log by identification with error
            For Each identificationError In err
                session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Error, GLogMaker.GetStateWithId("Blocking failed", identificationError.Identification.ToString, identificationError.ErrorMessage))
            Next

        End If

        If errorCount > 0 Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, GLogMaker.GetStateWithCount("Blocking done", errorCount))
        End If

        Return err

    End Function

    Protected MustOverride Function BlockIdentifications_Implementation(requestId As String, BlockIdentificationCallItems() As BlockIdentificationCallItem) As IdentificationError()

    ''' <summary>
    ''' Answers a consumption status for each requested ticket item. An item without an
    ''' ACReservationId of its own is checked through its main identifier when its integration
    ''' succeeded and the main identifier has one. Everything else is answered locally. The
    ''' identifiers to check are collected without duplicates in ti, sent to the hook in one call,
    ''' and the answers are matched back through titleToReservatioId. Locally answered items are
    ''' appended first, so the result order can differ from the request order.
    ''' </summary>
    Public Overridable Function CheckOrderConsumptionStatus(ConsumptionIdentifierList() As ConsumptionIdentifier) As ConsumptionItem() Implements IContractorService.CheckOrderConsumptionStatus

        Dim res As New List(Of ConsumptionItem)
        Dim requestId As String = Guid.NewGuid.ToString
        ' Keyed by the ticket item id that is actually checked, so a main identifier shared by
        ' several sub items is sent only once.
        Dim ti As New Dictionary(Of String, GDta.GDTAPersist.ConsumptionIdentifier)
        Dim toBeTreateds As New List(Of GDta.GDTAPersist.ConsumptionIdentifier)
        Dim checkStatuses() As ConsumptionItem
        ' Maps each queued ticket item id to the id whose answer applies to it: its own id, or its
        ' main identifier's ticket item id.
        Dim titleToReservatioId As New Dictionary(Of String, String)

        session.TraceFromVendorFlow(requestId, ConsumptionIdentifierList)

        For Each consumptionIdentifier As ConsumptionIdentifier In ConsumptionIdentifierList
            Dim identifier As GDta.GDTAPersist.ConsumptionIdentifier = GDta.GDTAPersist.ConsumptionIdentifier.Retrieve(session.partner, consumptionIdentifier.TicketItemId, session.mdb)

            ' An unknown ticket item is answered OK after a warning, not rejected.
            If identifier Is Nothing Then
                session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, GLogMaker.GetStateWithId(GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId).ErrorMessage, consumptionIdentifier.TicketItemId))
                res.Add(New ConsumptionItem(consumptionIdentifier.TicketItemId, consumptionIdentifier.ReservationId, PermissionStatusEnum.OK))
                Continue For
            End If

            ' A known item under a different reservation is answered notOK.
            If identifier.ReservationId <> consumptionIdentifier.ReservationId Then
                session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, GLogMaker.GetStateWithId(GetErrorInfo(ErrorCodeEnum.NoItemFoundWithReservationId).ErrorMessage, consumptionIdentifier.ReservationId))
                res.Add(New ConsumptionItem(consumptionIdentifier.TicketItemId, consumptionIdentifier.ReservationId, PermissionStatusEnum.notOK))
                Continue For
            End If

            With identifier
                If Not String.IsNullOrEmpty(.ACReservationId) Then
                    titleToReservatioId(.TicketItemId) = .TicketItemId
                    ti(identifier.TicketItemId) = identifier
                    toBeTreateds.Add(identifier)
                Else
                    If .IntegrationStatus = GDta.GDeclaration.EIntegrationStatus.EIntStatus_Success Then
                        If .MainIdentifier IsNot Nothing Then
                            If Not String.IsNullOrEmpty(.MainIdentifier.ACReservationId) Then
                                ' Example: sub item S with main M, where M has an ACReservationId,
                                ' maps S to M. M's answer is later copied to S.
                                titleToReservatioId(.TicketItemId) = .MainIdentifier.TicketItemId
                                ti(.MainIdentifier.TicketItemId) = .MainIdentifier
                                toBeTreateds.Add(identifier)
                            Else
                                res.Add(GetNotControlledConsumptionStatus(identifier))
                            End If
                        Else
                            res.Add(GetNotControlledConsumptionStatus(identifier))
                        End If
                    Else
                        res.Add(GetNotControlledConsumptionStatus(identifier))
                    End If

                End If
            End With
        Next

        ' The hook is not called at all when no identifier needs an external check.
        If ti.Count > 0 Then

            Dim l As New List(Of GDta.GDTAPersist.ConsumptionIdentifier)(ti.Values)

            checkStatuses = CheckIdentifiersConsumptionStatus_Implementation(requestId, l)

            'Make a dictionary of the check statuses
            Dim dic As New Dictionary(Of String, ConsumptionItem)

            ' A Nothing answer is treated like an empty one, so every queued item then falls into
            ' the not-found branch below.
            If checkStatuses IsNot Nothing Then
                For Each checkStatus As ConsumptionItem In checkStatuses
                    dic(checkStatus.TicketItemId) = checkStatus
                Next
            End If

            'For each ticket item with identifier create the consumptionitem status
            For Each identifier As GDta.GDTAPersist.ConsumptionIdentifier In toBeTreateds
                With identifier
                    ' An id the hook did not answer is treated as OK after a warning.
                    If dic.ContainsKey(titleToReservatioId(.TicketItemId)) Then
                        res.Add(New ConsumptionItem(.TicketItemId, .ReservationId, (dic(titleToReservatioId(.TicketItemId))).Permission))
                    Else
                        session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, GLogMaker.GetStateWithId(GetErrorInfo(ErrorCodeEnum.TicketConsumptionNotFound).ErrorMessage, titleToReservatioId(.TicketItemId)))
                        res.Add(New ConsumptionItem(.TicketItemId, .ReservationId, PermissionStatusEnum.OK))
                    End If
                End With
            Next

        End If

        session.TraceToVendorFlow(requestId, res)
        session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, GLogMaker.GetStateWithCount("Status sent", res.Count))
        Return res.ToArray

    End Function

    ''' <summary>
    ''' Gives the status of items that are not checked externally, taken only from the stored
    ''' integration status. Pending and Success give OK; Failed and any other value give notOK.
    ''' </summary>
    Private Function GetNotControlledConsumptionStatus(identifier As GDta.GDTAPersist.ConsumptionIdentifier) As ConsumptionItem

        With identifier
            Select Case .IntegrationStatus
                Case GDta.GDeclaration.EIntegrationStatus.EIntStatus_Pending
                    'The booking has already been done but the response is not stored
                    Return New ConsumptionItem(.TicketItemId, .ReservationId, PermissionStatusEnum.OK)
                Case GDta.GDeclaration.EIntegrationStatus.EIntStatus_Failed
                    Return New ConsumptionItem(.TicketItemId, .ReservationId, PermissionStatusEnum.notOK)
                Case GDta.GDeclaration.EIntegrationStatus.EIntStatus_Success
                    Return New ConsumptionItem(.TicketItemId, .ReservationId, PermissionStatusEnum.OK)
                Case Else
                    Return New ConsumptionItem(.TicketItemId, .ReservationId, PermissionStatusEnum.notOK)
            End Select
        End With

    End Function

    Protected MustOverride Function CheckIdentifiersConsumptionStatus_Implementation(requestId As String, identifiers As List(Of GDta.GDTAPersist.ConsumptionIdentifier)) As ConsumptionItem()

    ''' <summary>
    ''' Writes no from-vendor trace because the call has no input. The hook must return an array.
    ''' When every location is online the log says online; when none is online a warning says
    ''' offline; a mix gives plain info. An empty array takes the first branch, because 0 equals its
    ''' length.
    ''' </summary>
    Public Overridable Function CheckOnlineStatus() As AccessLocationItem() Implements IContractorService.CheckOnlineStatus

        Dim requestId As String = Guid.NewGuid.ToString
        Dim accessLocations() As AccessLocationItem = CheckOnlineStatus_Implementation(requestId)
        Dim nbOnline As Integer


        session.TraceToVendorFlow(requestId, accessLocations)

        nbOnline = 0
        For Each accessLocation As AccessLocationItem In accessLocations
            If accessLocation.SystemOnlineFlag Then
                nbOnline += 1
            End If
        Next

        If nbOnline = accessLocations.Length Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, "Status sent, system is online")
        ElseIf nbOnline = 0 Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, "Status sent, system is offline")
        Else
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, "Status sent")
        End If

        Return accessLocations

    End Function
    Protected MustOverride Function CheckOnlineStatus_Implementation(requestId As String) As AccessLocationItem()

    ''' <summary>
    ''' Books each order under a lock named from the contract code value, a hyphen and the order id,
    ''' for example the code followed by "-1001" for order 1001. BookOrderItems passes the same id
    ''' to the hook. An order whose lock is not obtained, or whose booking throws, produces no
    ''' confirmation, and an exception is only logged as a warning. Returns Nothing rather than an
    ''' empty array when no confirmation was produced.
    ''' </summary>
    Public Overridable Function BookOrders(OrderInformations() As OrderInformation) As OrderConfirmation() Implements IContractorService.BookOrders

        Dim res As New List(Of OrderConfirmation)
        Dim transactionId As String
        Dim [continue] As Boolean

        For Each orderInformation As OrderInformation In OrderInformations

            transactionId = session.pc.Contract_Code.Value & "-" & orderInformation.Order.Id
            ' Reset per order so that the Finally block unlocks only a lock this iteration
            ' obtained.
            [continue] = False
            Try
                [continue] = session.LockTransaction(transactionId)

                If [continue] Then

                    session.TraceFromVendorFlow(transactionId, orderInformation)

                    Dim confirmation As OrderConfirmation = BookOrder(orderInformation)

                    session.TraceToVendorFlow(transactionId, confirmation)

                    res.Add(confirmation)
                End If

            Catch ex As Exception
                session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, GLogMaker.GetStateWithId("Transaction failed", orderInformation.Order.Id), ex)
            Finally
                If [continue] Then
                    session.UnlockTransaction(transactionId)
                End If
            End Try

        Next


        If res.Count = 0 Then
            Return Nothing
        Else
            Return res.ToArray
        End If

    End Function

    ''' <summary>
    ''' An order id already stored for this pc is answered from the stored data without booking
    ''' again. Otherwise the order is validated, converted into persistence objects together with
    ''' its contacts, booked item by item, stored and confirmed. Booking comes before storing so
    ''' that the stored items carry the error codes and reservation numbers set during booking. If
    ''' storing then throws, BookOrders logs the exception and returns no confirmation for this
    ''' order.
    ''' </summary>
    Private Function BookOrder(orderInformation As OrderInformation) As OrderConfirmation
        Dim orderError As OrderError
        Dim contactWrappers As New List(Of ContactWrapper)
        Dim order As GDta.GDTAPersist.Order
        Dim existingOrder As GDta.GDTAPersist.Order = GDta.GDTAPersist.Order.Retrieve(session.pc, orderInformation.Order.Id, GDta.GDTAPersist.PersistenceDepthEnum.None, session.mdb)

        If existingOrder IsNot Nothing Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, GLogMaker.GetStateWithId("Transaction already booked", orderInformation.Order.Id))
            Return GetAlreadyBookedOrderConfirmation(existingOrder)
        End If

        orderError = IsOrderValid(orderInformation)

        ' Validation stops at the first error, and that single error is copied to every item of
        ' the rejected confirmation.
        If Not orderError.SuccessfulFlag Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Error, GLogMaker.GetStateWithId("Transaction rejected", orderInformation.Order.Id, orderError.ErrorMessage))
            Return GetRejectedOrderConfirmation(orderInformation, orderError)
        End If

        order = GetPersistOrder(orderInformation, contactWrappers)

        ' Sub items are placed next to their main items so that each one is confirmed or booked on
        ' its own.
        BookOrderItems(order.Id, GetSellerId(orderInformation), GetFlatOrderItems(order))

        StoreData(order, contactWrappers)

        Return GetOrderConfirmation(order)
    End Function

    ''' <summary>
    ''' Writes every new or changed contact, then the order, in one database transaction. The first
    ''' failure stops the remaining writes, and the result is passed to EndTransaction. On failure
    ''' the error is written with session.Trace and an exception is thrown, which BookOrders
    ''' catches.
    ''' </summary>
    Private Sub StoreData(order As GDta.GDTAPersist.Order, contactWrappers As List(Of ContactWrapper))
        Dim persisted As Boolean = True

        session.mdb.BeginTransaction()

        For Each contactWrapper In contactWrappers
            persisted = contactWrapper.Store(session.mdb)
            If Not persisted Then
                Exit For
            End If
        Next

        If persisted Then
            persisted = GDta.GDTAPersist.Order.AddNew(session.partner, session.pc, order, session.mdb, False)
        End If

        session.mdb.EndTransaction(persisted)

        If Not persisted Then
            session.Trace(GDta.GDeclaration.ELogType.ELog_Error, String.Format("Persistence failed {0} {1}", GGlobal.GB.Error.message.Message, GGlobal.GB.Error.System))

            Throw New Exception("Persistence failed")
        End If
    End Sub

    ''' <summary>
    ''' Builds the confirmation from the stored order, two levels deep, with the anonymous contact
    ''' id blanked by GetContactId. Each ticket item and each plain order item that is not
    ''' successful adds one to the error count. The audit log says "Transaction done" when none
    ''' failed, and otherwise "Transaction failed" with the message of the last failure found.
    ''' </summary>
    Private Function GetOrderConfirmation(order As GDta.GDTAPersist.Order) As OrderConfirmation
        Dim numberOfErrors As Integer = 0
        Dim numberOfItems As Integer = 0
        Dim lastErrorMessage As String = ""

        Dim confirmation As New OrderConfirmation

        With confirmation
            .TransactionContactID = GetContactId(order.ContactId)
            .OrderID = order.Id

            Dim orderItemConfirmations As New List(Of AbstractOrderItemConfirmation)

            For Each orderItem As GDta.GDTAPersist.AbstractOrderItem In order.OrderItems
                orderItemConfirmations.Add(GetConfirmation(orderItem))
                For Each subItem As GDta.GDTAPersist.AbstractOrderItem In orderItem.OrderItems
                    orderItemConfirmations.Add(GetConfirmation(subItem))
                Next
            Next

            .OrderItemConfirmations = orderItemConfirmations.ToArray
        End With


        ' Ticket order items are judged by their ticket items, not by the ticket order item
        ' itself.
        For Each abstractConfirmation In confirmation.OrderItemConfirmations

            If TypeOf abstractConfirmation Is TicketOrderItemConfirmation Then
                'It's a TicketOrderItemConfirmation
                Dim ticketOrderItemConfirmation As TicketOrderItemConfirmation = CType(abstractConfirmation, TicketOrderItemConfirmation)

                For Each ticketItemConfirmation In ticketOrderItemConfirmation.TicketItemConfirmations

                    If Not ticketItemConfirmation.OrderError.SuccessfulFlag Then
                        numberOfErrors += 1
                        lastErrorMessage = ticketItemConfirmation.OrderError.ErrorMessage
                    End If
                    numberOfItems += 1
                Next

            ElseIf TypeOf abstractConfirmation Is OrderItemConfirmation Then
                'It's an OrderItemConfirmation
                Dim orderItemConfirmation As OrderItemConfirmation = CType(abstractConfirmation, OrderItemConfirmation)

                If Not orderItemConfirmation.OrderError.SuccessfulFlag Then
                    numberOfErrors += 1
                    lastErrorMessage = orderItemConfirmation.OrderError.ErrorMessage
                End If
                numberOfItems += 1

            End If
        Next

        If numberOfErrors = 0 Then
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, GLogMaker.GetStateWithId("Transaction done", order.Id))
        Else
            session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Error, GLogMaker.GetStateWithId("Transaction failed", order.Id, lastErrorMessage))
        End If

        Return confirmation
    End Function

    ''' <summary>
    ''' Sorts the flattened items. Plain order items, and ticket order items whose order type is
    ''' Change_In or BE, are confirmed OK locally with new reservation numbers. Every other ticket
    ''' order item is collected and sent to the hook in one call, using the same transaction id
    ''' format as the lock in BookOrders.
    ''' </summary>
    Private Sub BookOrderItems(orderId As String, sellerId As String, orderItems As List(Of GDta.GDTAPersist.AbstractOrderItem))

        Dim ticketOrderItems As New List(Of GDta.GDTAPersist.TicketOrderItem)

        For Each orderItem As GDta.GDTAPersist.AbstractOrderItem In orderItems
            ' An exact type comparison, so only the plain OrderItem class takes this branch. Any
            ' other item reaches the order type checks and is cast to TicketOrderItem.
            If orderItem.GetType Is GetType(GDta.GDTAPersist.OrderItem) Then
                SetConfirmation(DirectCast(orderItem, GDta.GDTAPersist.OrderItem), GetErrorInfo(ErrorCodeEnum.OK))
            ElseIf orderItem.OrderType = GDta.GDeclaration.EOrderType.EOrderType_Change_In Then
                SetConfirmations(DirectCast(orderItem, GDta.GDTAPersist.TicketOrderItem), GetErrorInfo(ErrorCodeEnum.OK))
            ElseIf orderItem.OrderType = GDta.GDeclaration.EOrderType.EOrderType_BE Then
                SetConfirmations(DirectCast(orderItem, GDta.GDTAPersist.TicketOrderItem), GetErrorInfo(ErrorCodeEnum.OK))
            ElseIf orderItem.GetType Is GetType(GDta.GDTAPersist.TicketOrderItem) Then
                ticketOrderItems.Add(DirectCast(orderItem, GDta.GDTAPersist.TicketOrderItem))
            End If

        Next

        If ticketOrderItems.Count > 0 Then
            Dim transactionId As String = session.pc.Contract_Code.Value & "-" & orderId
            BookTicketOrderItems_Implementation(transactionId, orderId, sellerId, ticketOrderItems)
        End If

    End Sub

    ''' <summary>
    ''' Must book the given ticket order items. Confirmations are later read back from each ticket
    ''' item's SuccessfulFlag, error fields and reservation number, which the SetConfirmation
    ''' overloads fill.
    ''' </summary>
    Protected MustOverride Sub BookTicketOrderItems_Implementation(requestId As String, orderId As String, sellerId As String, orderItems As List(Of GDta.GDTAPersist.TicketOrderItem))

    ''' <summary>
    ''' Lists each main item followed by its direct sub items. Deeper levels are not visited;
    ''' IsOrderValid rejects orders that have them.
    ''' </summary>
    Private Function GetFlatOrderItems(order As GDta.GDTAPersist.Order) As List(Of GDta.GDTAPersist.AbstractOrderItem)
        Dim orderItems As New List(Of GDta.GDTAPersist.AbstractOrderItem)
        For Each orderItem In order.OrderItems
            orderItems.Add(orderItem)
            For Each subOrderItem In orderItem.OrderItems
                orderItems.Add(subOrderItem)
            Next
        Next
        Return orderItems
    End Function

    ''' <summary>
    ''' A B2B contact's "G7B2BCODE" attribute wins. Otherwise, including when that attribute's value
    ''' is empty, the seller's TicketSellerID is used, so Seller must be set in that case.
    ''' </summary>
    Private Function GetSellerId(orderInfo As OrderInformation) As String

        Dim sellerId As String = ""

        With orderInfo.Order
            If .Contact IsNot Nothing Then
                If TypeOf .Contact Is B2BContact Then
                    If .Contact.Attributes IsNot Nothing Then
                        For Each attribute As ContactAttribute In .Contact.Attributes
                            If attribute.AttributeKey = "G7B2BCODE" Then
                                sellerId = attribute.AttributeValue
                                Exit For
                            End If
                        Next

                    End If
                End If
            End If
        End With

        If String.IsNullOrEmpty(sellerId) Then
            sellerId = orderInfo.Seller.TicketSellerID
        End If

        Return sellerId

    End Function

    ''' <summary>
    ''' Chooses the overload by exact runtime type. Any other type gives Nothing.
    ''' </summary>
    Private Function GetConfirmation(item As GDta.GDTAPersist.AbstractOrderItem) As AbstractOrderItemConfirmation
        If item.GetType Is GetType(GDta.GDTAPersist.OrderItem) Then
            Return GetConfirmation(DirectCast(item, GDta.GDTAPersist.OrderItem))
        ElseIf item.GetType Is GetType(GDta.GDTAPersist.TicketOrderItem) Then
            Return GetConfirmation(DirectCast(item, GDta.GDTAPersist.TicketOrderItem))
        End If
        Return Nothing
    End Function

    Private Function GetConfirmation(orderItem As GDta.GDTAPersist.OrderItem) As OrderItemConfirmation
        Dim confirmation As New OrderItemConfirmation

        With confirmation
            .ContactID = GetContactId(orderItem.ContactId)
            .OrderItemID = orderItem.Id
            .OrderError = New OrderError(orderItem.SuccessfulFlag, orderItem.ErrorCode, orderItem.ErrorMessage)
            .ReservationNumber = orderItem.ReservationNumber
        End With

        Return confirmation
    End Function

    ''' <summary>
    ''' One ticket item confirmation per stored ticket item, in list order.
    ''' </summary>
    Private Function GetConfirmation(ticketOrderItem As GDta.GDTAPersist.TicketOrderItem) As TicketOrderItemConfirmation
        Dim confirmation As New TicketOrderItemConfirmation

        With confirmation
            .ContactID = GetContactId(ticketOrderItem.ContactId)
            .TicketOrderItemID = ticketOrderItem.Id
            Dim ticketItemConfirmations As New List(Of TicketItemConfirmation)

            For Each ticketItem As GDta.GDTAPersist.TicketItem In ticketOrderItem.TicketItems
                ticketItemConfirmations.Add(GetConfirmation(ticketItem))
            Next

            .TicketItemConfirmations = ticketItemConfirmations.ToArray
        End With

        Return confirmation
    End Function

    Private Function GetConfirmation(ticketItem As GDta.GDTAPersist.TicketItem) As TicketItemConfirmation
        Dim confirmation As New TicketItemConfirmation

        With confirmation
            .ContactID = GetContactId(ticketItem.ContactId)
            .TicketItemID = ticketItem.Id
            .OrderError = New OrderError(ticketItem.SuccessfulFlag, ticketItem.ErrorCode, ticketItem.ErrorMessage)
            .ReservationNumber = ticketItem.ReservationNumber
        End With
        Return confirmation
    End Function

    ''' <summary>
    ''' Converts the incoming order into a persistence order. The order's contact and the contacts
    ''' of items and ticket items all go through ContactWrapper with the shared contactWrappers
    ''' list, so a contact that appears several times is stored once and reused by id. Attributes
    ''' that cannot be converted are skipped. Main items get mainQuantity 1 and sub items their main
    ''' item's quantity, so stored sub quantities are totals.
    ''' </summary>
    Private Function GetPersistOrder(orderInfo As OrderInformation, ByRef contactWrappers As List(Of ContactWrapper)) As GDta.GDTAPersist.Order
        Dim order As GDta.GDTAPersist.Order = New GDta.GDTAPersist.Order
        Dim attribute As GDta.GDTAPersist.AbstractAttribute
        With order
            .Id = orderInfo.Order.Id
            .PaymentTransactionCode = orderInfo.Order.PaymentTransactionCode
            .VoucherNumber = orderInfo.Order.VoucherNumber
            .ConfirmationNumber = orderInfo.Order.ConfirmationNumber
            .DeliveryMode = GetPersistDeliveryMode(orderInfo.Order)
            .Date = orderInfo.Order.Date
            ' The order-level contact is the first one registered in the shared list.
            .ContactId = New ContactWrapper(orderInfo.Order.Contact, session, contactWrappers).ContactId
            ' Left empty for a booked order. Only cancellation orders carry the id of the order
            ' they cancel.
            .CanceledId = ""

            If orderInfo.Seller IsNot Nothing Then
                .TicketSellerId = orderInfo.Seller.TicketSellerID
                .TicketSellerName = orderInfo.Seller.TicketSellerName
            End If

            If orderInfo.Order.Attributes IsNot Nothing Then
                For Each attr As GWSDTACommon.Attribute In orderInfo.Order.Attributes
                    attribute = GetPersistAttribute(attr)
                    If attribute IsNot Nothing Then
                        .Attributes.Add(attribute)
                    End If
                Next
            End If

            Dim orderItem As GDta.GDTAPersist.AbstractOrderItem
            Dim subOrderItem As GDta.GDTAPersist.AbstractOrderItem

            For Each xmlOrderItem As OrderItem In orderInfo.Order.OrderItems
                orderItem = GetPersistOrderItem(xmlOrderItem, 1, contactWrappers)
                .OrderItems.Add(orderItem)

                If xmlOrderItem.OrderItems IsNot Nothing Then
                    For Each xmlSubOrderItem As OrderItem In xmlOrderItem.OrderItems
                        ' Example: main quantity 3 and a sub item of quantity 2 store 6 for the
                        ' sub item. CancelSubItems later recovers 6 / 3 = 2 per canceled unit.
                        subOrderItem = GetPersistOrderItem(xmlSubOrderItem, orderItem.Quantity, contactWrappers)

                        orderItem.OrderItems.Add(subOrderItem)

                    Next
                End If


            Next

        End With

        Return order
    End Function

    ''' <summary>
    ''' A mode that is not specified, or not one of the two handled values, maps to Empty.
    ''' </summary>
    Private Function GetPersistDeliveryMode(order As Order) As GDta.GDeclaration.EDeliveryMode

        If order.DeliveryModeSpecified Then

            Select Case order.DeliveryMode
                Case DeliveryModeEnum.QRCodeOnMobile
                    Return GDta.GDeclaration.EDeliveryMode.EDeliveryMode_QRCode

                Case DeliveryModeEnum.PaperTicket
                    Return GDta.GDeclaration.EDeliveryMode.EDeliveryMode_Print
            End Select

        End If

        Return GDta.GDeclaration.EDeliveryMode.EDeliveryMode_Empty
    End Function

    ''' <summary>
    ''' Creates the persistence object that matches the exact incoming type and copies the common
    ''' fields, with Quantity multiplied by mainQuantity and the unit price as TicketPrice. For
    ''' ticket order items it also copies validity data and adds one persistence ticket item per
    ''' incoming ticket item. It depends on IsOrderValid having accepted the item first.
    ''' </summary>
    Private Function GetPersistOrderItem(orderItem As OrderItem, mainQuantity As Integer, ByRef contactWrappers As List(Of ContactWrapper)) As GDta.GDTAPersist.AbstractOrderItem
        Dim persistOrderItem As GDta.GDTAPersist.AbstractOrderItem = Nothing
        Dim attribute As GDta.GDTAPersist.AbstractAttribute

        If orderItem.GetType Is GetType(OrderItem) Then
            persistOrderItem = New GDta.GDTAPersist.OrderItem
        ElseIf orderItem.GetType Is GetType(TicketOrderItem) Then
            persistOrderItem = New GDta.GDTAPersist.TicketOrderItem
        End If

        With persistOrderItem
            .Id = orderItem.Id
            .ProductId = orderItem.ProductId
            .ContactId = New ContactWrapper(orderItem.Contact, session, contactWrappers).ContactId
            .ConsumerCategoryId = orderItem.ConsumerCategoryId
            .PriceCategoryId = orderItem.PriceCategoryId
            ' CInt on the ULong stays in range because IsQuantityValid rejected values above
            ' Integer.MaxValue.
            .Quantity = mainQuantity * CInt(orderItem.Quantity)
            .TicketPrice = orderItem.UnitPrice.Amount
            .CurrencyCode = orderItem.UnitPrice.CurrencyCode.ToString
            .OrderType = GetPersistOrderType(orderItem.OrderType)
            .OperationType = GDta.GDeclaration.EOperationType.EOperationType_Booked

            If orderItem.Attributes IsNot Nothing Then
                For Each attr As GWSDTACommon.Attribute In orderItem.Attributes
                    attribute = GetPersistAttribute(attr)
                    If attribute IsNot Nothing Then
                        .Attributes.Add(attribute)
                    End If
                Next
            End If
        End With


        If persistOrderItem.GetType Is GetType(GDta.GDTAPersist.TicketOrderItem) Then
            Dim ticketOrderItem As TicketOrderItem = DirectCast(orderItem, TicketOrderItem)

            With DirectCast(persistOrderItem, GDta.GDTAPersist.TicketOrderItem)
                .ValidFrom = ticketOrderItem.ValidFrom
                .ValidFromSpecified = ticketOrderItem.ValidFromSpecified
                .IsDepotTicket = ticketOrderItem.IsDepotTicket

                For Each ticketItem As TicketItem In ticketOrderItem.TicketItems
                    .TicketItems.Add(GetPersistTicketItem(ticketItem, contactWrappers))
                Next
            End With

        End If

        Return persistOrderItem
    End Function

    ''' <summary>
    ''' Maps an incoming attribute to the persistence attribute class for its exact value type. An
    ''' empty key, a null value and an unsupported type are logged as warnings and return Nothing,
    ''' which every caller skips. Only the binary variant keeps AttributeTypeId and the MIME type.
    ''' </summary>
    Private Function GetPersistAttribute(attribute As GWSDTACommon.Attribute) As GDta.GDTAPersist.AbstractAttribute
        Dim attr As GDta.GDTAPersist.AbstractAttribute = Nothing

        With attribute

            If String.IsNullOrEmpty(attribute.Key) Then
                session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, "Attribute key is empty")
                Return Nothing
            End If

            If attribute.Value Is Nothing Then
                session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, "Attribute value is null")
                Return Nothing
            End If

            If .Value.GetType Is GetType(StringAttributeValue) Then
                Dim atv As StringAttributeValue = DirectCast(.Value, StringAttributeValue)
                Return New GDta.GDTAPersist.StringAttribute(.Key, atv.Value)
            ElseIf .Value.GetType Is GetType(ImageAttributeValue) Then
                Dim atv As ImageAttributeValue = DirectCast(.Value, ImageAttributeValue)
                Return New GDta.GDTAPersist.ImageAttribute(.Key, atv.Value.Data)
            ElseIf .Value.GetType Is GetType(IntAttributeValue) Then
                Dim atv As IntAttributeValue = DirectCast(.Value, IntAttributeValue)
                Return New GDta.GDTAPersist.IntAttribute(.Key, atv.Value)
            ElseIf .Value.GetType Is GetType(LongAttributeValue) Then
                Dim atv As LongAttributeValue = DirectCast(.Value, LongAttributeValue)
                Return New GDta.GDTAPersist.LongAttribute(.Key, atv.Value)
            ElseIf .Value.GetType Is GetType(UnsignedLongAttributeValue) Then
                Dim atv As UnsignedLongAttributeValue = DirectCast(.Value, UnsignedLongAttributeValue)
                Return New GDta.GDTAPersist.ULongAttribute(.Key, atv.Value)
            ElseIf .Value.GetType Is GetType(DateAttributeValue) Then
                Dim atv As DateAttributeValue = DirectCast(.Value, DateAttributeValue)
                Return New GDta.GDTAPersist.DateAttribute(.Key, atv.Value)
            ElseIf .Value.GetType Is GetType(DateTimeAttributeValue) Then
                Dim atv As DateTimeAttributeValue = DirectCast(.Value, DateTimeAttributeValue)
                Return New GDta.GDTAPersist.DateTimeAttribute(.Key, atv.Value)
            ElseIf .Value.GetType Is GetType(BooleanAttributeValue) Then
                Dim atv As BooleanAttributeValue = DirectCast(.Value, BooleanAttributeValue)
                Return New GDta.GDTAPersist.BooleanAttribute(.Key, atv.Value)
            ElseIf .Value.GetType Is GetType(BinaryAttributeValue) Then
                Dim atv As BinaryAttributeValue = DirectCast(.Value, BinaryAttributeValue)
                Return New GDta.GDTAPersist.BinaryAttribute(.Key, atv.Value, .AttributeTypeId, atv.Mimetype)
            End If

        End With

        session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Warning, String.Format("Attribute type ({0}) is not supported", attribute.Value.GetType.ToString))
        Return Nothing

    End Function

    ''' <summary>
    ''' A single ContactWrapper supplies both the contact id and, for B2C contacts, the photo.
    ''' </summary>
    Private Function GetPersistTicketItem(ticketItem As TicketItem, ByRef contactWrappers As List(Of ContactWrapper)) As GDta.GDTAPersist.TicketItem
        Dim persistTicketItem As New GDta.GDTAPersist.TicketItem
        Dim contactWrapper As ContactWrapper = New ContactWrapper(ticketItem.Contact, session, contactWrappers)
        Dim attribute As GDta.GDTAPersist.AbstractAttribute

        With persistTicketItem
            .Id = ticketItem.Id
            .Identification = GetPersistIdentification(ticketItem.Identifications)
            .PermissionSerialNumber = ticketItem.PermissionSerialNumber
            .ContactId = contactWrapper.ContactId
            .Photo = contactWrapper.Photo

            If ticketItem.Attributes IsNot Nothing Then
                For Each attr As GWSDTACommon.Attribute In ticketItem.Attributes
                    attribute = GetPersistAttribute(attr)
                    If attribute IsNot Nothing Then
                        .Attributes.Add(attribute)
                    End If
                Next
            End If

        End With
        Return persistTicketItem
    End Function

    ''' <summary>
    ''' Only the first identification is kept. IsTicketItemValid allows exactly one when
    ''' identification is required.
    ''' </summary>
    Private Function GetPersistIdentification(identifications As Identification()) As GDta.GDTAPersist.AbstractIdentification

        If identifications Is Nothing OrElse identifications.Length = 0 Then
            Return Nothing
        End If

        Return GetPersistIdentification(identifications(0))

    End Function

    ''' <summary>
    ''' Protected so that implementations can convert identifications they receive. Nothing, and any
    ''' type other than a data carrier descriptor or a barcode, give Nothing.
    ''' </summary>
    Protected Function GetPersistIdentification(identification As Identification) As GDta.GDTAPersist.AbstractIdentification

        If identification Is Nothing Then
            Return Nothing
        End If

        If TypeOf identification Is DataCarrierDescriptor Then
            Dim id As DataCarrierDescriptor = DirectCast(identification, DataCarrierDescriptor)
            Return New GDta.GDTAPersist.DataCarrierDescriptor(id.ChipId, id.SerialNumber, id.LuhnNumber)
        ElseIf TypeOf identification Is BarcodeIdentification Then
            Dim id As BarcodeIdentification = DirectCast(identification, BarcodeIdentification)
            Return New GDta.GDTAPersist.BarcodeIdentification(id.Identificator)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' orderRegular and any unknown code both map to a regular order.
    ''' </summary>
    Private Function GetPersistOrderType(OrderType As OrderTypeCode) As GDta.GDeclaration.EOrderType

        Select Case OrderType
            Case OrderTypeCode.orderAsChangeIn
                Return GDta.GDeclaration.EOrderType.EOrderType_Change_In
            Case OrderTypeCode.orderByExchange
                Return GDta.GDeclaration.EOrderType.EOrderType_BE
            Case OrderTypeCode.orderRegular
                Return GDta.GDeclaration.EOrderType.EOrderType_Order
            Case Else
                'Default
                Return GDta.GDeclaration.EOrderType.EOrderType_Order
        End Select

    End Function

#Region "AlreadyBooked"
    ''' <summary>
    ''' Rebuilds the confirmation of an order that is already stored, two levels deep, from its
    ''' stored flags, error codes and reservation numbers. No booking and no summary log entry
    ''' happen here.
    ''' </summary>
    Private Function GetAlreadyBookedOrderConfirmation(order As GDta.GDTAPersist.Order) As OrderConfirmation

        Dim collOrderItem As New GDta.GCollectionGOrderItem
        Dim confirmation As New OrderConfirmation

        With confirmation
            .OrderID = order.Id
            .TransactionContactID = GetContactId(order.ContactId)
            Dim orderItemConfirmations As New List(Of AbstractOrderItemConfirmation)

            For Each orderItem As GDta.GDTAPersist.AbstractOrderItem In order.OrderItems
                orderItemConfirmations.Add(GetAlreadyBookedOrderItemConfirmation(orderItem))

                For Each subOrderItem As GDta.GDTAPersist.AbstractOrderItem In orderItem.OrderItems
                    orderItemConfirmations.Add(GetAlreadyBookedOrderItemConfirmation(subOrderItem))
                Next

            Next
            .OrderItemConfirmations = orderItemConfirmations.ToArray
        End With

        Return confirmation
    End Function

    ''' <summary>
    ''' Chooses by exact runtime type. Any other type gives Nothing.
    ''' </summary>
    Private Function GetAlreadyBookedOrderItemConfirmation(orderItem As GDta.GDTAPersist.AbstractOrderItem) As AbstractOrderItemConfirmation
        Dim confirmation As AbstractOrderItemConfirmation = Nothing
        If orderItem.GetType Is GetType(GDta.GDTAPersist.TicketOrderItem) Then
            confirmation = GetAlreadyBookedTicketOrderItemConfirmation(DirectCast(orderItem, GDta.GDTAPersist.TicketOrderItem))
        ElseIf orderItem.GetType Is GetType(GDta.GDTAPersist.OrderItem) Then
            confirmation = GetAlreadyBookedOrderItemConfirmation(DirectCast(orderItem, GDta.GDTAPersist.OrderItem))
        End If
        Return confirmation
    End Function

    Private Function GetAlreadyBookedOrderItemConfirmation(orderItem As GDta.GDTAPersist.OrderItem) As OrderItemConfirmation
        Dim confirmation As New OrderItemConfirmation

        With confirmation
            .ContactID = GetContactId(orderItem.ContactId)
            .OrderItemID = orderItem.Id
            .ReservationNumber = orderItem.ReservationNumber
            .OrderError = New OrderError(orderItem.SuccessfulFlag, orderItem.ErrorCode, orderItem.ErrorMessage)
        End With

        Return confirmation
    End Function

    Private Function GetAlreadyBookedTicketOrderItemConfirmation(orderItem As GDta.GDTAPersist.TicketOrderItem) As TicketOrderItemConfirmation
        Dim confirmation As New TicketOrderItemConfirmation

        With confirmation
            .ContactID = GetContactId(orderItem.ContactId)
            .TicketOrderItemID = orderItem.Id
            Dim ticketItemConfirmations As New List(Of TicketItemConfirmation)

            For Each ticketItem As GDta.GDTAPersist.TicketItem In orderItem.TicketItems
                ticketItemConfirmations.Add(GetAlreadyBookedTicketItemConfirmation(ticketItem))
            Next

            .TicketItemConfirmations = ticketItemConfirmations.ToArray
        End With

        Return confirmation
    End Function

    Private Function GetAlreadyBookedTicketItemConfirmation(ticketItem As GDta.GDTAPersist.TicketItem) As TicketItemConfirmation
        Dim confirmation As New TicketItemConfirmation

        With confirmation
            .TicketItemID = ticketItem.Id
            .ContactID = GetContactId(ticketItem.ContactId)
            .OrderError = New OrderError(ticketItem.SuccessfulFlag, ticketItem.ErrorCode, ticketItem.ErrorMessage)
            .ReservationNumber = ticketItem.ReservationNumber
        End With

        Return confirmation
    End Function
#End Region

    ''' <summary>
    ''' Checks the order before anything is stored and returns the first failing check, or success;
    ''' an order with no items passes. The rules: each item passes IsOrderItemValid; a ticket order
    ''' item has exactly Quantity ticket items; each sub item is valid and has no sub items of its
    ''' own; and a sub ticket order item has main quantity times its own quantity ticket items.
    ''' </summary>
    Protected Overridable Function IsOrderValid(orderInformation As OrderInformation) As OrderError

        Dim err As New OrderError(True)

        For Each orderOrTicketOrderItem In orderInformation.Order.OrderItems
            err = IsOrderItemValid(orderOrTicketOrderItem)
            If Not err.SuccessfulFlag Then Return err
            ' TicketItems can be read here because IsOrderItemValid has already rejected a missing
            ' or empty list. Example: Quantity 3 with 2 ticket items gives
            ' InvalidTicketItemsCount.
            If TypeOf orderOrTicketOrderItem Is TicketOrderItem AndAlso CInt(orderOrTicketOrderItem.Quantity) <> DirectCast(orderOrTicketOrderItem, TicketOrderItem).TicketItems.Length Then
                Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.InvalidTicketItemsCount))
            End If

            If orderOrTicketOrderItem.OrderItems IsNot Nothing Then
                For Each orderItem In orderOrTicketOrderItem.OrderItems
                    err = IsOrderItemValid(orderItem)
                    If Not err.SuccessfulFlag Then Return err
                    ' Only one level of sub items is allowed.
                    If orderItem.OrderItems IsNot Nothing AndAlso orderItem.OrderItems.Length > 0 Then Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.InvalidLinkDepth))
                    If TypeOf orderItem Is TicketOrderItem Then
                        ' Example: main Quantity 2 and sub Quantity 3 require 6 ticket items on
                        ' the sub item. With 5, the result is InvalidSubQuantity.
                        If CInt(orderOrTicketOrderItem.Quantity) * CInt(orderItem.Quantity) <> DirectCast(orderItem, TicketOrderItem).TicketItems.Length Then
                            Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.InvalidSubQuantity))
                        End If
                    Else
                        'It's an OrderItem and no check is necessary
                    End If
                Next
            End If

        Next

        Return err
    End Function

    ''' <summary>
    ''' Rejects package items and quantities out of range. A ticket order item must carry at least
    ''' one ticket item, and each of them must pass IsTicketItemValid. Overridable so that an
    ''' implementation can add its own rules.
    ''' </summary>
    Protected Overridable Function IsOrderItemValid(orderItem As OrderItem) As OrderError

        If TypeOf orderItem Is PackageOrderItem Then
            Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.PackageOrderItemNotSupported))
        End If

        Dim errInfo As ErrorInformation = IsQuantityValid(orderItem.Quantity)

        If errInfo IsNot Nothing Then
            Return New OrderError(False, errInfo)
        End If

        If TypeOf orderItem Is TicketOrderItem Then

            Dim ticketOrderItem As TicketOrderItem = DirectCast(orderItem, TicketOrderItem)

            If ticketOrderItem.TicketItems Is Nothing OrElse ticketOrderItem.TicketItems.Length = 0 Then
                Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.TicketItemsAreMissing))
            End If

            Dim err As OrderError
            For Each ticketItem In ticketOrderItem.TicketItems
                err = IsTicketItemValid(ticketItem)
                If Not err.SuccessfulFlag Then Return err
            Next

        End If

        Return New OrderError(True)
    End Function

    ''' <summary>
    ''' Accepts 1 through Integer.MaxValue. 0 and 2147483648 or more give QuantityValueNotSupported.
    ''' Decimal lets the ULong be compared exactly with the Integer bounds. Returns Nothing when the
    ''' value is valid.
    ''' </summary>
    Protected Overridable Function IsQuantityValid(quantity As ULong) As ErrorInformation

        If New Decimal(quantity) = 0 Or New Decimal(quantity) > Integer.MaxValue Or New Decimal(quantity) < Integer.MinValue Then
            Return GetErrorInfo(ErrorCodeEnum.QuantityValueNotSupported)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Unless the ticket item is booked without a data carrier, it needs exactly one
    ''' identification, and that identification must be a data carrier descriptor or a barcode.
    ''' </summary>
    Protected Overridable Function IsTicketItemValid(ticketItem As TicketItem) As OrderError

        If Not ticketItem.IsBookingWithoutDatacarrier Then
            If ticketItem.Identifications Is Nothing OrElse ticketItem.Identifications.Length <> 1 Then
                Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.IdentificationNotSupported))
            End If

            If TypeOf ticketItem.Identifications(0) IsNot DataCarrierDescriptor And TypeOf ticketItem.Identifications(0) IsNot BarcodeIdentification Then
                Return New OrderError(False, GetErrorInfo(ErrorCodeEnum.IdentificationNotSupported))
            End If
        End If


        Return New OrderError(True)
    End Function

#Region "orderError Confirmation"
    ''' <summary>
    ''' Every item, sub item and ticket item in the request receives the same validation error.
    ''' TransactionContactID stays empty because no contact was stored.
    ''' </summary>
    Private Function GetRejectedOrderConfirmation(OrderInformation As OrderInformation, orderError As OrderError) As OrderConfirmation

        Dim confirmation As New OrderConfirmation

        With confirmation
            .OrderID = OrderInformation.Order.Id
            .TransactionContactID = ""

            Dim orderItemConfirmations As New List(Of AbstractOrderItemConfirmation)

            If OrderInformation.Order.OrderItems IsNot Nothing Then
                For Each orderItem In OrderInformation.Order.OrderItems
                    orderItemConfirmations.AddRange(GetRejectedOrderItemConfirmations(orderItem, orderError))
                Next
            End If
            .OrderItemConfirmations = orderItemConfirmations.ToArray

        End With

        Return confirmation

    End Function

    ''' <summary>
    ''' Walks package sub items and ordinary sub items recursively to any depth, so even items that
    ''' broke the depth rule are answered.
    ''' </summary>
    Private Function GetRejectedOrderItemConfirmations(orderItem As OrderItem, orderError As OrderError) As AbstractOrderItemConfirmation()

        Dim orderItemConfirmations As New List(Of AbstractOrderItemConfirmation)

        orderItemConfirmations.Add(GetRejectedOrderItemConfirmation(orderItem, orderError))

        If orderItem.GetType Is GetType(PackageOrderItem) Then
            With DirectCast(orderItem, PackageOrderItem)
                If .PackageOrderSubItems IsNot Nothing Then
                    For Each subOrderItem In .PackageOrderSubItems
                        orderItemConfirmations.AddRange(GetRejectedOrderItemConfirmations(subOrderItem, orderError))
                    Next
                End If
            End With
        End If

        If orderItem.OrderItems IsNot Nothing Then
            For Each subOrderItem In orderItem.OrderItems
                orderItemConfirmations.AddRange(GetRejectedOrderItemConfirmations(subOrderItem, orderError))
            Next
        End If

        Return orderItemConfirmations.ToArray

    End Function

    ''' <summary>
    ''' A ticket order item carries the error on each of its ticket items; any other item carries it
    ''' on itself. Every rejected order item and ticket item still receives a newly generated
    ''' reservation number.
    ''' </summary>
    Private Function GetRejectedOrderItemConfirmation(orderItem As OrderItem, orderError As OrderError) As AbstractOrderItemConfirmation

        Dim confirmation As AbstractOrderItemConfirmation

        If orderItem.GetType Is GetType(TicketOrderItem) Then
            Dim ticketOrderItem As TicketOrderItem = DirectCast(orderItem, TicketOrderItem)
            confirmation = New TicketOrderItemConfirmation
            With DirectCast(confirmation, TicketOrderItemConfirmation)
                .TicketOrderItemID = ticketOrderItem.Id
                .TicketItemConfirmations = GetRejectedTicketItemConfirmations(ticketOrderItem.TicketItems, orderError)
            End With
        Else
            confirmation = New OrderItemConfirmation

            With DirectCast(confirmation, OrderItemConfirmation)
                .OrderItemID = orderItem.Id
                .OrderError = orderError
                .ReservationNumber = GSynchronizer.GetNewReservationNumber()
            End With
        End If

        Return confirmation

    End Function

    Private Function GetRejectedTicketItemConfirmations(ticketItems() As TicketItem, orderError As OrderError) As TicketItemConfirmation()

        Dim ticketItemConfirmations As New List(Of TicketItemConfirmation)

        If ticketItems IsNot Nothing Then

            Dim ticketItemConfirmation As TicketItemConfirmation

            For Each ticketItem In ticketItems
                ticketItemConfirmation = New TicketItemConfirmation
                With ticketItemConfirmation
                    .TicketItemID = ticketItem.Id
                    .OrderError = orderError
                    .ReservationNumber = GSynchronizer.GetNewReservationNumber()
                End With
                ticketItemConfirmations.Add(ticketItemConfirmation)
            Next

        End If

        Return ticketItemConfirmations.ToArray

    End Function
#End Region

    ''' <summary>
    ''' Each call generates a new ReservationNumber, so a second call for the same ticket item
    ''' replaces the first number.
    ''' </summary>
    Private Sub SetConfirmation(ticketItem As GDta.GDTAPersist.TicketItem, errorCode As Integer, errorMessage As String, acReservationNumber As String)
        With ticketItem
            .ErrorCode = errorCode
            .ErrorMessage = errorMessage
            .ACReservationNumber = acReservationNumber
            .ReservationNumber = GSynchronizer.GetNewReservationNumber()
        End With
    End Sub

    Protected Sub SetConfirmation(ticketItem As GDta.GDTAPersist.TicketItem, errorInfo As ErrorInformation, acReservationNumber As String)
        SetConfirmation(ticketItem, errorInfo.ErrorCode, errorInfo.ErrorMessage, acReservationNumber)
    End Sub

    ''' <summary>
    ''' The confirmation's ReservationNumber is stored as the ACReservationNumber, which
    ''' CancelTicketOrderItem later requires before it cancels externally.
    ''' </summary>
    Protected Sub SetConfirmation(ticketItem As GDta.GDTAPersist.TicketItem, confirmation As TicketItemConfirmation)
        SetConfirmation(ticketItem, confirmation.OrderError.ErrorCode, confirmation.OrderError.ErrorMessage, confirmation.ReservationNumber)
    End Sub

    ''' <summary>
    ''' With an empty AC reservation number, CancelTicketOrderItem later leaves this ticket item out
    ''' of the external cancellation.
    ''' </summary>
    Protected Sub SetConfirmation(ticketItem As GDta.GDTAPersist.TicketItem, errorInfo As ErrorInformation)
        SetConfirmation(ticketItem, errorInfo.ErrorCode, errorInfo.ErrorMessage, "")
    End Sub

    ''' <summary>
    ''' Generates a fresh reservation number for the order item on every call.
    ''' </summary>
    Protected Sub SetConfirmation(orderItem As GDta.GDTAPersist.OrderItem, errorInfo As ErrorInformation)
        With orderItem
            .ErrorCode = errorInfo.ErrorCode
            .ErrorMessage = errorInfo.ErrorMessage
            .ReservationNumber = GSynchronizer.GetNewReservationNumber()
        End With
    End Sub

    ''' <summary>
    ''' Applies the same result to every ticket item of the ticket order item.
    ''' </summary>
    Protected Sub SetConfirmations(ticketOrderItem As GDta.GDTAPersist.TicketOrderItem, errorInfo As ErrorInformation)
        For Each ticketItem As GDta.GDTAPersist.TicketItem In ticketOrderItem.TicketItems
            SetConfirmation(ticketItem, errorInfo)
        Next
    End Sub

    ''' <summary>
    ''' Pairs the database version read through GGDta with the fixed service version string "V9_1".
    ''' </summary>
    Public Overridable Function GetVersion() As GWSDTACommon.Version Implements IContractorService.GetVersion

        Dim dbVersion As String = GDta.GGDta.GetVersion(session.mdb)
        session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, "Version sent")
        Return New GWSDTACommon.Version(dbVersion, "V9_1")

    End Function

    ''' <summary>
    ''' Reads the stored catalogue for the partner and deserializes its XML text into a Catalog. A
    ''' missing catalogue or malformed XML raises an exception with a fixed message, and the
    ''' underlying exception is not passed on.
    ''' </summary>
    Public Overridable Function GetProductCatalog() As Catalog Implements IContractorService.GetProductCatalog

        Dim res As Boolean = True
        Dim catalog As Catalog = Nothing
        Dim GTC As New GDta.GTicketCatalogue

        res = session.pc.GetTicketCatalogue(session.mdb, GTC)

        If Not res Then Throw New Exception("Catalog not found")

        catalog = New Catalog

        'Convert to catalog
        Try
            Dim serializer As New XmlSerializer(GetType(Catalog))
            Dim sr As New StringReader(GTC.Catalogue.Value)
            catalog = DirectCast(serializer.Deserialize(sr), Catalog)
        Catch ex As Exception
            Throw New Exception("Deserialization failed")
        End Try

        session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, "Catalog sent")

        Return catalog

    End Function

    ''' <summary>
    ''' Same pattern as GetProductCatalog for the contractor record: load, deserialize, log, and
    ''' throw an exception with a fixed message on either failure.
    ''' </summary>
    Public Overridable Function GetContractorData() As Contractor Implements IContractorService.GetContractorData

        Dim res As Boolean = True
        Dim contractor As Contractor = Nothing
        Dim contractorTemp As New GDta.GContractor

        res = session.pc.GetContractor(session.mdb, contractorTemp)

        If Not res Then Throw New Exception("Contractor not found")

        contractor = New Contractor
        Try
            Dim xs As New XmlSerializer(GetType(Contractor))
            Dim sr As New StringReader(contractorTemp.Contractor.Value)
            contractor = DirectCast(xs.Deserialize(sr), Contractor)
        Catch ex As Exception
            Throw New Exception("Deserialization failed")
        End Try

        session.AddNewAuditLog(GDta.GDeclaration.ELogType.ELog_Info, "Contractor sent")

        Return contractor

    End Function

#Region "returns DTAError"
    ''' <summary>
    ''' These numbers are returned to callers as ErrorCode, so changing a value changes what callers
    ''' receive. UndefinedError has no message case and gets the default text.
    ''' </summary>
    Protected Enum ErrorCodeEnum
        OK = 0
        UndefinedError = 10
        NotSupportedFeature = 11
        InvalidTicketItemsCount = 12
        IdentificationNotSupported = 13
        InvalidLinkDepth = 14
        QuantityValueNotSupported = 15
        QuantityUnitNotSupported = 16
        PackageOrderItemNotSupported = 17
        PublishedTicketNotFound = 18
        PublishedPropertyIsMissing = 19
        NoItemFoundWithPermissionId = 20
        NoItemFoundWithReservationId = 21
        NoItemFoundWithId = 22
        OrderItemAlreadyCancelled = 23
        TicketItemAlreadyCancelled = 24
        CanceledQuantityTooHigh = 25
        SubItemCanNotbeCancelled = 26
        InvalidSubQuantity = 27
        TicketItemsAreMissing = 28
        TicketConsumptionNotFound = 29
    End Enum

    Protected Function GetErrorInfo(errorCode As ErrorCodeEnum) As ErrorInformation
        Return GetErrorInfo(errorCode, "")
    End Function

    ''' <summary>
    ''' OK returns at once with the text "OK" and ignores id. Every other code gets a fixed English
    ''' text, with id added through GLogMaker.GetStateWithId when it is not empty.
    ''' </summary>
    Protected Function GetErrorInfo(errorCode As ErrorCodeEnum, id As String) As ErrorInformation
        Dim errorMessage As String

        Select Case errorCode
            Case ErrorCodeEnum.OK
                Return New ErrorInformation(CInt(errorCode), "OK")
            Case ErrorCodeEnum.NotSupportedFeature
                errorMessage = "This feature is not supported"
            Case ErrorCodeEnum.InvalidTicketItemsCount
                errorMessage = "Invalid ticket items count"
            Case ErrorCodeEnum.IdentificationNotSupported
                errorMessage = "Identification is missing or not supported"
            Case ErrorCodeEnum.QuantityValueNotSupported
                errorMessage = "Quantity value is not supported"
            Case ErrorCodeEnum.QuantityUnitNotSupported
                errorMessage = "Quantity unit is not supported"
            Case ErrorCodeEnum.InvalidLinkDepth
                errorMessage = "Invalid link depth"
            Case ErrorCodeEnum.PackageOrderItemNotSupported
                errorMessage = "PackageOrderItem is not supported"
            Case ErrorCodeEnum.PublishedTicketNotFound
                errorMessage = "PublishedTicket is not found"
            Case ErrorCodeEnum.PublishedPropertyIsMissing
                errorMessage = "PublishedProperty is not found"
            Case ErrorCodeEnum.NoItemFoundWithPermissionId
                errorMessage = "No item found with the given permission id"
            Case ErrorCodeEnum.NoItemFoundWithId
                errorMessage = "No item found with the given id"
            Case ErrorCodeEnum.NoItemFoundWithReservationId
                errorMessage = "No item found with the given reservation number"
            Case ErrorCodeEnum.OrderItemAlreadyCancelled
                errorMessage = "OrderItem is already cancelled"
            Case ErrorCodeEnum.TicketItemAlreadyCancelled
                errorMessage = "TicketItem is already cancelled"
            Case ErrorCodeEnum.CanceledQuantityTooHigh
                errorMessage = "Canceled quantity is too high"
            Case ErrorCodeEnum.SubItemCanNotbeCancelled
                errorMessage = "Sub item can not be cancelled separately"
            Case ErrorCodeEnum.InvalidSubQuantity
                errorMessage = "Invalid sub-quantity for the given main quantity"
            Case ErrorCodeEnum.TicketItemsAreMissing
                errorMessage = "Ticket items list is null or empty"
            Case ErrorCodeEnum.TicketConsumptionNotFound
                errorMessage = "Ticket consumption could not be found"
            Case Else
                errorMessage = "Undefined error message"
        End Select

        If Not String.IsNullOrEmpty(id) Then
            errorMessage = GLogMaker.GetStateWithId(errorMessage, id)
        End If

        Return New ErrorInformation(CInt(errorCode), errorMessage)
    End Function

    ''' <summary>
    ''' The anonymous contact id, which is stored for requests without a contact, is reported to
    ''' callers as an empty string.
    ''' </summary>
    Private Function GetContactId(contactId As String) As String
        If contactId = session.partner.Anonymous_ContactID.Value Then
            Return ""
        End If
        Return contactId
    End Function

    ''' <summary>
    ''' Protected helpers for implementations: they look up the published ticket for a product,
    ''' consumer category and price category through pc and return it through the ByRef pt, together
    ''' with the lookup's success flag.
    ''' </summary>
    Protected Function GetPublishedTicket(ticketOrderItem As GDta.GDTAPersist.TicketOrderItem, ByRef pt As GDta.GPublishedTicket) As Boolean
        With ticketOrderItem
            Return GetPublishedTicket(.ProductId, .ConsumerCategoryId, .PriceCategoryId, pt)
        End With
    End Function

    Protected Function GetPublishedTicket(productId As String, consumerCategoryId As String, priceCategoryId As String, ByRef pt As GDta.GPublishedTicket) As Boolean
        Return session.pc.GetPublishedTicket(New GBasic.GBString(productId), New GBasic.GBString(consumerCategoryId), New GBasic.GBString(priceCategoryId), session.mdb, pt)
    End Function


    ''' <summary>
    ''' Holds one converted contact of an order, with its addresses and attributes, and decides
    ''' whether it must be created or updated. Construction registers the wrapper in the order's
    ''' shared list unless an equal contact is already there. StoreData then calls Store on each
    ''' registered wrapper inside the order transaction.
    ''' </summary>
    Private Class ContactWrapper

        Private _contactId As String
        Private _contact As GDta.GContact = Nothing
        Private _addresses As List(Of GDta.GAddress)
        Private _attributes As List(Of GDta.GContactAttribute)
        ''' <summary>
        ''' Stays 0 for wrappers that are not registered, which matches neither Case in Store.
        ''' </summary>
        Private _action As EAction

        ''' <summary>
        ''' A Nothing contact uses the partner's anonymous contact id and registers nothing.
        ''' Otherwise the contact is converted and matched first against the wrappers already
        ''' registered for this order, then against the database.
        ''' </summary>
        Public Sub New(contact As GWSDTACommon.Contact, session As GSession, ByRef wrappers As List(Of ContactWrapper))
            If contact Is Nothing Then
                _contactId = session.partner.Anonymous_ContactID.Value
            Else
                Dim contactWrapper As String
                _contact = GetNewContact(contact, session.partner)
                contactWrapper = FindIdInList(_contact, wrappers)
                ' An equal contact already registered for this order supplies its id. This wrapper
                ' is not registered, so that contact is stored only once.
                If contactWrapper <> "" Then
                    _contactId = contactWrapper
                Else
                    ' A new id is generated when the request gives no external id, or when the
                    ' stored contact under that id does not match. A mismatch therefore creates a
                    ' separate contact rather than updating the stored one.
                    If _contact.ContactID.Value = "" OrElse Not IsContactExists(_contact, session.mdb) Then
                        _contact.ContactID.Value = GSynchronizer.GetNewContactId(session.pc.Partner_CompanyCode, session.partner.CashDeskCode, session.mdb)
                        _contactId = _contact.ContactID.Value
                        _action = EAction.ECreateContact
                        _contact.UpdateNeeded.Value = False
                        wrappers.Add(Me)
                    Else
                        _contactId = _contact.ContactID.Value
                        _action = EAction.EUpdateContact
                        _contact.UpdateNeeded.Value = True
                        wrappers.Add(Me)
                    End If
                End If
            End If
        End Sub

        Public ReadOnly Property ContactId As String
            Get
                Return _contactId
            End Get
        End Property

        ''' <summary>
        ''' Only B2C contacts carry a photo. Anonymous contacts and other kinds give Nothing.
        ''' </summary>
        Public ReadOnly Property Photo As Byte()
            Get
                If _contact IsNot Nothing AndAlso TypeOf _contact Is GDta.GB2CContact Then
                    Return CType(_contact, GDta.GB2CContact).Photo
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Create inserts the contact, then its addresses and attributes. Update rewrites the
        ''' contact data, deletes all stored addresses and attributes, and inserts the new ones.
        ''' Each step runs only if the previous one succeeded, and the transaction in StoreData
        ''' decides the final outcome.
        ''' </summary>
        Public Function Store(mdb As GBasic.GMDB) As Boolean
            Dim res As Boolean

            Select Case _action
                Case EAction.ECreateContact
                    res = _contact.AddNew(mdb, False)
                    If res Then
                        res = StoreAddresses(mdb)
                    End If
                    If res Then
                        res = StoreAttributes(mdb)
                    End If

                Case EAction.EUpdateContact

                    res = _contact.UpdateContactData(mdb, False)
                    If res Then
                        res = _contact.DeleteAllAddresses(mdb, False)
                    End If
                    If res Then
                        res = _contact.DeleteAllAttributes(mdb, False)
                    End If
                    If res Then
                        res = StoreAddresses(mdb)
                    End If
                    If res Then
                        res = StoreAttributes(mdb)
                    End If

            End Select
            Return res
        End Function

        ''' <summary>
        ''' The foreign keys are set at store time because the contact id may have been generated
        ''' after conversion. Returns False at the first failed insert.
        ''' </summary>
        Private Function StoreAddresses(mdb As GBasic.GMDB) As Boolean
            Dim result As Boolean

            If _addresses IsNot Nothing Then
                For Each address In _addresses
                    address.Contact_CompanyCode.Value = Me._contact.CompanyCode.Value
                    address.Contact_ContactID.Value = Me._contact.ContactID.Value
                    result = address.AddNew(mdb, False)
                    If Not result Then Return False
                Next
            End If

            Return True
        End Function

        Private Function StoreAttributes(mdb As GBasic.GMDB) As Boolean
            Dim result As Boolean

            If _attributes IsNot Nothing Then
                For Each attribute In _attributes
                    attribute.Contact_CompanyCode.Value = Me._contact.CompanyCode.Value
                    attribute.Contact_ContactID.Value = Me._contact.ContactID.Value
                    result = attribute.AddNew(mdb, False)
                    If Not result Then Return False
                Next
            End If

            Return True
        End Function

        ''' <summary>
        ''' Looks up the stored contact by company code and id. When both sides have a 36-character
        ''' DTAContactID, the length of a hyphenated Guid string, those ids decide. Otherwise they
        ''' match only when both are the same kind and share Name (B2B, group) or LastName (B2C);
        ''' any other pairing does not match.
        ''' </summary>
        Private Function IsContactExists(contact As GDta.GContact, mdb As GBasic.GMDB) As Boolean

            Dim contactExists As GDta.GContact
            contactExists = GDta.GContact.GetContact(contact.CompanyCode, contact.ContactID, mdb)

            If contactExists Is Nothing Then
                Return False
            End If

            If Not String.IsNullOrEmpty(contactExists.DTAContactID.Value) And contactExists.DTAContactID.Value.Length = 36 And Not String.IsNullOrEmpty(contact.DTAContactID.Value) And contact.DTAContactID.Value.Length = 36 Then
                'Compare id
                Return contactExists.DTAContactID.Value = contact.DTAContactID.Value
            Else
                Dim isEqual As Boolean = False
                If TypeOf contactExists Is GDta.GB2BContact AndAlso TypeOf contact Is GDta.GB2BContact Then
                    'Compare Name
                    isEqual = CType(contact, GDta.GB2BContact).Name.Value = CType(contactExists, GDta.GB2BContact).Name.Value
                ElseIf TypeOf contactExists Is GDta.GGroupContact AndAlso TypeOf contact Is GDta.GGroupContact Then
                    'Compare Name
                    isEqual = CType(contact, GDta.GGroupContact).Name.Value = CType(contactExists, GDta.GGroupContact).Name.Value
                ElseIf TypeOf contactExists Is GDta.GB2CContact AndAlso TypeOf contact Is GDta.GB2CContact Then
                    'Compare LastName
                    isEqual = CType(contact, GDta.GB2CContact).LastName.Value = CType(contactExists, GDta.GB2CContact).LastName.Value
                End If
                Return isEqual
            End If
        End Function

        ''' <summary>
        ''' Returns the contact id of the first registered wrapper whose contact equals the given
        ''' one, or an empty string.
        ''' </summary>
        Private Function FindIdInList(contact As GDta.GContact, list As List(Of ContactWrapper)) As String

            For Each contactWrapper As ContactWrapper In list
                If IsContactEquals(contact, contactWrapper._contact) Then
                    Return contactWrapper._contact.ContactID.Value
                End If
            Next

            Return ""
        End Function

        ''' <summary>
        ''' Equality within one order. The runtime types must be the same; then DTAContactID decides
        ''' when both are 36 characters long; otherwise the external ContactID decides when the
        ''' first contact has one; otherwise the fields are compared one by one for the contact's
        ''' kind.
        ''' </summary>
        Private Function IsContactEquals(contactA As GDta.GContact, contactB As GDta.GContact) As Boolean
            If contactA.GetType IsNot contactB.GetType Then
                Return False
            End If

            'By DTAContactID
            If Not String.IsNullOrEmpty(contactA.DTAContactID.Value) And contactA.DTAContactID.Value.Length = 36 And Not String.IsNullOrEmpty(contactB.DTAContactID.Value) And contactB.DTAContactID.Value.Length = 36 Then
                Return contactA.DTAContactID.Value = contactB.DTAContactID.Value
            End If

            'By G7ContactID if not empty else other fields
            If contactA.ContactID.Value <> "" Then
                ' Example: A has external id "X" and B has none, so they differ. Only A's id is
                ' tested for emptiness.
                Return contactA.ContactID.Value = contactB.ContactID.Value
            Else
                If TypeOf contactA Is GDta.GB2BContact Then
                    Dim gContactBWrapper As GDta.GB2BContact
                    Dim gContactB As GDta.GB2BContact

                    gContactBWrapper = CType(contactB, GDta.GB2BContact)
                    gContactB = CType(contactA, GDta.GB2BContact)

                    If gContactB.Name.Value <> gContactBWrapper.Name.Value Then Return False
                    If gContactB.Description.Value <> gContactBWrapper.Description.Value Then Return False
                    If gContactB.AdditionalName.Value <> gContactBWrapper.AdditionalName.Value Then Return False

                    If gContactB.Iban.Value <> gContactBWrapper.Iban.Value Then Return False

                    If gContactB.Unique_Id.Value <> gContactBWrapper.Unique_Id.Value Then Return False

                ElseIf TypeOf contactA Is GDta.GGroupContact Then
                    Dim gContactBWrapper As GDta.GGroupContact
                    Dim gContactB As GDta.GGroupContact

                    gContactBWrapper = CType(contactB, GDta.GGroupContact)
                    gContactB = CType(contactA, GDta.GGroupContact)

                    If gContactB.Name.Value <> gContactBWrapper.Name.Value Then Return False
                    If gContactB.Description.Value <> gContactBWrapper.Description.Value Then Return False

                Else

                    Dim gContactBWrapper As GDta.GB2CContact
                    Dim gContactB As GDta.GB2CContact

                    gContactBWrapper = CType(contactB, GDta.GB2CContact)
                    gContactB = CType(_contact, GDta.GB2CContact)

                    If gContactB.Title.Value <> gContactBWrapper.Title.Value Then Return False
                    If gContactB.FirstName.Value <> gContactBWrapper.FirstName.Value Then Return False
                    If gContactB.MiddleName.Value <> gContactBWrapper.MiddleName.Value Then Return False
                    If gContactB.LastName.Value <> gContactBWrapper.LastName.Value Then Return False

                    If Not gContactB.BirthDate.IsEgalTo(gContactBWrapper.BirthDate) Then Return False
                    If gContactB.Gender <> gContactBWrapper.Gender Then Return False
                    If gContactB.Nationality.Value <> gContactBWrapper.Nationality.Value Then Return False

                    If gContactB.AcceptsMailing.Value <> gContactBWrapper.AcceptsMailing.Value Then Return False

                    If gContactB.Abbreviation.Value <> gContactBWrapper.Abbreviation.Value Then Return False

                    If gContactB.Salutation.Value <> gContactBWrapper.Salutation.Value Then Return False

                    If gContactB.Phone.Value <> gContactBWrapper.Phone.Value Then Return False

                    If gContactB.MobilePhone.Value <> gContactBWrapper.MobilePhone.Value Then Return False

                    If gContactB.Fax.Value <> gContactBWrapper.Fax.Value Then Return False

                    If gContactB.EMail.Value <> gContactBWrapper.EMail.Value Then Return False

                    If gContactB.Website.Value <> gContactBWrapper.Website.Value Then Return False

                End If

                Return True

            End If

        End Function

        ''' <summary>
        ''' Builds the persistence contact for the exact incoming type and copies the fields that
        ''' all kinds share. ContactID receives the external id and DTAContactID the request's own
        ''' contact id. Addresses and attributes are converted into this wrapper's lists for Store,
        ''' and attributes with an empty key are dropped.
        ''' </summary>
        Private Function GetNewContact(contact As Contact, partner As GDta.GPartner) As GDta.GContact
            Dim newContact As GDta.GContact = Nothing

            'Conversion GetType
            If contact.GetType Is GetType(B2CContact) Then
                newContact = New GDta.GB2CContact
                Dim xcontact As B2CContact = DirectCast(contact, B2CContact)

                With DirectCast(newContact, GDta.GB2CContact)
                    .Title.Value = xcontact.Title
                    .FirstName.Value = xcontact.FirstName
                    .MiddleName.Value = xcontact.MiddleName
                    .LastName.Value = xcontact.LastName
                    .AdditionalFirstName.Value = xcontact.AdditionalFirstName
                    .AdditionalLastName.Value = xcontact.AdditionalLastName
                    .Gender = GetGender(xcontact.Gender, xcontact.GenderSpecified)
                    ' The nationality is stored as the text of its value.
                    .Nationality.Value = xcontact.Nationality.ToString
                    .AcceptsMailing.Value = xcontact.AcceptsMailing
                    If xcontact.BirthDateSpecified Then
                        .BirthDate.Value = xcontact.BirthDate
                    End If
                    If xcontact.Photo IsNot Nothing Then
                        .Photo = xcontact.Photo.Data
                    End If
                    .ClientCode.Value = ""
                    .UpdateNeeded.Value = False
                End With

            ElseIf contact.GetType Is GetType(GroupContact) Then
                newContact = New GDta.GGroupContact

                Dim xcontact As GroupContact = DirectCast(contact, GroupContact)

                With DirectCast(newContact, GDta.GGroupContact)
                    .Name.Value = xcontact.Name
                    .Description.Value = xcontact.Description
                End With

            ElseIf contact.GetType Is GetType(B2BContact) Then
                newContact = New GDta.GB2BContact

                Dim xcontact As B2BContact = DirectCast(contact, B2BContact)

                With DirectCast(newContact, GDta.GB2BContact)
                    .Name.Value = xcontact.Name
                    .Description.Value = xcontact.Description
                    .AdditionalName.Value = xcontact.AdditionalName
                    .Iban.Value = xcontact.Iban
                    .Unique_Id.Value = xcontact.UID
                    .ContractCustomer_CompanyCode.Value = ""
                    .ContractCustomer_Code.Value = ""
                    .UpdateNeeded.Value = False
                End With
            End If

            With newContact
                .CompanyCode.Value = partner.CompanyCode.Value
                .ContactID.Value = contact.externalContactId
                .Abbreviation.Value = contact.Abbreviation
                .Salutation.Value = contact.Salutation
                .Phone.Value = contact.Phone
                .MobilePhone.Value = contact.MobilePhone
                .Fax.Value = contact.Fax
                .EMail.Value = contact.Email
                .Website.Value = contact.WebSite
                .DTAContactID.Value = contact.Id
            End With


            If contact.Addresses IsNot Nothing Then
                _addresses = New List(Of GDta.GAddress)
                For Each wsAddress In contact.Addresses
                    _addresses.Add(GetNewAddress(wsAddress))
                Next
            End If

            If contact.Attributes IsNot Nothing Then
                _attributes = New List(Of GDta.GContactAttribute)
                For Each wsAttributes In contact.Attributes
                    If Not String.IsNullOrEmpty(wsAttributes.AttributeKey) Then
                        _attributes.Add(GetNewAttribute(wsAttributes))
                    End If
                Next
            End If
            Return newContact
        End Function

        ''' <summary>
        ''' Copies one incoming address, with the country stored as the text of its code. The
        ''' contact keys are added later by StoreAddresses.
        ''' </summary>
        Private Function GetNewAddress(address As Address) As GDta.GAddress
            Dim newAddress As New GDta.GAddress

            With newAddress
                .Position = CInt(address.Position)
                .FirstAddress.Value = address.Address1stLine
                .SecondAddress.Value = address.Address2ndLine
                .ThirdAddress.Value = address.Address3rdLine
                .FourthAddress.Value = address.Address4thLine
                .City.Value = address.City
                .PostalCode.Value = address.ZipCode
                .Region.Value = address.RegionName
                .Country.Value = address.CountryCode.ToString()
            End With

            Return newAddress
        End Function

        Private Function GetNewAttribute(attribute As ContactAttribute) As GDta.GContactAttribute
            Dim newAttribute As New GDta.GContactAttribute

            With newAttribute
                .AKey.Value = attribute.AttributeKey
                .StringValue.Value = attribute.AttributeValue
            End With

            Return newAttribute
        End Function

        ''' <summary>
        ''' An unspecified gender maps to unknown, and Female and Male map directly. Any other
        ''' specified value matches no Case, so the function returns EGender's default value.
        ''' </summary>
        Private Function GetGender(gender As GWSDTACommon.GenderTypeEnum, genderSpecified As Boolean) As GDta.GDeclaration.EGender
            If Not genderSpecified Then
                Return GDta.GDeclaration.EGender.EGender_UnknownOrUnset
            End If

            Select Case gender

                Case GenderTypeEnum.Female
                    Return GDta.GDeclaration.EGender.EGender_Female

                Case GenderTypeEnum.Male
                    Return GDta.GDeclaration.EGender.EGender_Male

            End Select

        End Function

        Private Function GetPhoto(contact As Contact) As Byte()

            If contact.GetType Is GetType(B2CContact) Then
                With DirectCast(contact, B2CContact)
                    If .Photo IsNot Nothing Then
                        Return .Photo.Data
                    End If
                End With
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Values start at 1, so a wrapper that was never given an action keeps 0 and matches
        ''' neither action.
        ''' </summary>
        Private Enum EAction
            EUpdateContact = 1
            ECreateContact = 2
        End Enum
    End Class
#End Region
#End Region


    ''' <summary>
    ''' The session passed here is kept for the instance's lifetime and used by every operation.
    ''' </summary>
    Public Sub New(ByVal session As GSession)
        Me.session = session
    End Sub
End Class
