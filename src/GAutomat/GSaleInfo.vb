' Runs the sale of one ticket product and its linked additional products, from validation through
' printing to writing the sale records. The constructor builds MainOpe and adds every non-optional
' link to LinkOpes. Optional links are added with ValidateAdditionalProduct. PrepareSale loads the
' printing formats, and ValidateSale fills each operation's GSOperation through PrepareEdit.
' StartIssuing queues one print request per ticket for each operation that prints, and the caller
' then polls UpdateIssuing until it reports OK or error. UpdateSale finally stores the quantities
' actually printed, their serial numbers and the other more-info records.
Option Strict Off
Option Explicit On

Imports System.IO
Imports GDevice
Imports GData
Imports GSale
Imports GBCard
Imports GACDTA

''' <summary>
''' One instance covers one product line of a sale. Between calls it keeps the print cursor
''' (EditOpes, NumEditSOpe, EditSaleOpe) and the last print error, so StartIssuing, UpdateIssuing
''' and GetPrintErrorDetail must be called on the same instance.
''' </summary>
Public Class GSaleInfo
    'General info to sale
    Friend ITick As GTicketInfo
    ''' <summary>
    ''' Read-status view taken from the price category. EditOperation reads it in the extension and
    ''' pay-later contexts to get the carrier id to check and the permission to update.
    ''' </summary>
    Friend KCview As ReadKCView

    ''' <summary>
    ''' The main product's operation. When the printer reports its tickets, it is the first to
    ''' receive serial numbers.
    ''' </summary>
    Friend MainOpe As GSaleOpeMain
    ''' <summary>
    ''' Linked operations, kept in insertion order. Mandatory links come first from the constructor,
    ''' then optional ones in the order they were validated. UpdateIssuing_ relies on this order to
    ''' map returned ticket codes to links.
    ''' </summary>
    Friend LinkOpes As List(Of GSaleOpeLink)
    ''' <summary>
    ''' Builds a new list on every call, with MainOpe first and then each link, so adding to the
    ''' result does not change LinkOpes.
    ''' </summary>
    Friend ReadOnly Property MainAndLinkOpes As List(Of GSaleOpe)
        Get
            Dim SaleOpe As GSaleOpe
            Dim Opes As New List(Of GSaleOpe)
            Opes.Add(MainOpe)
            For Each SaleOpe In LinkOpes
                Opes.Add(SaleOpe)
            Next
            Return Opes
        End Get
    End Property


    ''' <summary>
    ''' Card details copied in the constructor only in the EContextMagn context. In other contexts
    ''' CardNumber keeps its default, so AddMoreInfoCard writes no card records.
    ''' </summary>
    Friend OwnerCompanyCode As String
    Friend CardType As GData.GDeclaration.ECardType
    Friend CardNumber As String

    ''' <summary>
    ''' Client taken at construction. When it is Nothing, PrepareEdit leaves the client codes on the
    ''' operations unchanged.
    ''' </summary>
    Private Client As DallaBex.GClient

    'Get all price format tickets
    Private collPrintingFormats As New GBasic.GGenericCollection(Of GPrintingFormat)

    'For Edit operations
    Private EditSaleOpe As GSaleOpe
    ''' <summary>
    ''' A 1-based cursor into EditOpes, advanced by FindNextEditOperation. It holds -1 until
    ''' StartIssuing resets it through FindFirstEditOperation.
    ''' </summary>
    Private NumEditSOpe As Integer = -1
    ''' <summary>
    ''' Operations that print their own tickets, meaning those whose NumberOfPrinted is not -2. They
    ''' are printed one after another in list order.
    ''' </summary>
    Private EditOpes As List(Of GSaleOpe)


    'Print error / blocked keycards
    Private _lastPrintErrorCode As GDeclaration.EPrintError
    ''' <summary>
    ''' Serial numbers collected when a print error in DTA mode leads to revoking the keycards
    ''' already encoded for this sale.
    ''' </summary>
    Private _lastprintBlockedSerialNumbers As List(Of String)
    ''' <summary>
    ''' Serial number carried by the failing request. StartIssuing clears it to an empty string.
    ''' </summary>
    Private _lastprintErrorSerialNumber As String

    ''' <summary>
    ''' Last state returned by StartIssuing or UpdateIssuing.
    ''' </summary>
    Friend IssuingStatus As GDeclaration.EStatePrintTicket

    Public QualarixObject As Object
    ''' <summary>
    ''' Takes the ticket, its read-status view and the client. In the EContextMagn context it also
    ''' copies the card fields, then creates the main operation and the mandatory links. The local
    ''' card reference is dropped once its three values are copied.
    ''' </summary>
    Friend Sub New(ByVal IListTicket As GTicketInfo)
        Dim MoneticCard As GBCard.GMoneticCard

        ITick = IListTicket
        KCview = IListTicket.PriceCategory.KCView
        Client = UpgradeSupport.GGC.Client
        If ITick.Context = GDeclaration.EContext.EContextMagn Then
            MoneticCard = UpgradeSupport.GC.MPrivateCard.Card
            OwnerCompanyCode = MoneticCard.OwnerCompanyCode
            CardType = MoneticCard.CardType
            CardNumber = MoneticCard.CardNumber
            MoneticCard = Nothing
        End If
        MainOpe = New GSaleOpeMain(Me)
        LinkOpes = New List(Of GSaleOpeLink)
        ' Must run after MainOpe exists, because each link is built with a reference to MainOpe.
        CopyNotOptionalLinkTickets()
    End Sub

    ''' <summary>
    ''' Fills collPrintingFormats. EditOperation looks a format up there by ticket code plus usage,
    ''' so this call must succeed before StartIssuing. On failure the result converts to False.
    ''' </summary>
    Friend Function PrepareSale() As Boolean
        ' A False from GetPrintingFormats is logged and ends the call without a success result.
        If Not ITick.GetPrintingFormats(collPrintingFormats) Then
            GGlobal.LogGError("Error GetPrintingFormats.")
            Return Nothing
        End If
        Return True
    End Function

    ''' <summary>
    ''' Validation for an interactive sale. It sets the asked quantities, handles the optional
    ''' photo, then prepares the operations and registers this sale. A link added after this call
    ''' receives no QtyAsked from it.
    ''' </summary>
    Function ValidateSale(ByVal quantity As Short, ByVal photoFilename As String) As Boolean
        ' With dynamic pricing the price was computed for a given quantity, so a different
        ' quantity here is refused. For example, a price computed for 2 and a validation for 3 is
        ' logged and rejected.
        If GGlobal.bDTAMode And quantity <> ITick._LastQuantityCalculatePrice Then
            GGlobal.LogError("Validate Error: when Dynamic price is in use, quantity must be the same than CalculatePrice - old=" & ITick._LastQuantityCalculatePrice & " new=" & quantity)
            Return Nothing
        End If

        MainOpe.QtyAsked = quantity
        For Each SaleOpe As GSaleOpeLink In Me.LinkOpes
            ' Each link scales with the main quantity. With quantity 3 and a LinkQuantity of 2,
            ' that link asks for 6 tickets.
            SaleOpe.QtyAsked = (quantity * SaleOpe.LinkQuantity)
        Next

        ' The photo is attached to the main operation only. A failed copy stops validation before
        ' PrepareEdit runs, so the sale is not added to GGlobal.SaleInfos.
        If SetPhoto(MainOpe, photoFilename) = False Then
            Return Nothing
        End If

        ValidateSale_()

        Return True
    End Function

    ''' <summary>
    ''' Validation for an order item. Quantities and photos come from the order: the main one from
    ''' the given item, and each link from its own _OrderItem, with no scaling by LinkQuantity.
    ''' </summary>
    Friend Function ValidateSale(ByVal orderItem As GACDTA.GOrderItem) As Boolean
        Dim LinkOpe As GSaleOpeLink
        MainOpe.QtyAsked = orderItem.Operation.Quantity
        If SetPhoto(MainOpe, orderItem.PhotoPath) = False Then
            Return Nothing
        End If
        For Each LinkOpe In Me.LinkOpes
            ' Each link is expected to carry its own _OrderItem here, because its quantity and
            ' photo path are read from it.
            LinkOpe.QtyAsked = LinkOpe._OrderItem.Operation.Quantity
            If Not SetPhoto(LinkOpe, LinkOpe._OrderItem.PhotoPath) Then Return Nothing
        Next

        ValidateSale_()

        Return True
    End Function

    ''' <summary>
    ''' Records the photo name without its extension on the operation and copies the file into both
    ''' local photo folders. Returns False only when a copy throws.
    ''' </summary>
    Friend Function SetPhoto(ByVal saleOpe As GSaleOpe, ByVal photoFilename As String) As Boolean

        ' Nothing to do when no file is given or the operation has no photo more-info code. This
        ' counts as success so validation continues.
        If String.IsNullOrEmpty(photoFilename) Or String.IsNullOrEmpty(saleOpe.CodeMIPhoto) Then Return True

        Dim PhotoFile As New System.IO.FileInfo(photoFilename)
        ' Keeps the file name without its extension. For example, "pass01.jpg" becomes "pass01".
        ' KillPhotos and the more-info records later use this base name.
        saleOpe.PhotoFilename = PhotoFile.Name.Substring(0, PhotoFile.Name.Length - PhotoFile.Extension.Length)
        Try
            ' Existing files with the same name are overwritten. The second copy goes to the print
            ' folder, where KillPhotos later deletes it by base name.
            System.IO.File.Copy(photoFilename, System.IO.Path.Combine(UpgradeSupport.GB.GLocalPath, "Photo\" & PhotoFile.Name), True)
            System.IO.File.Copy(photoFilename, System.IO.Path.Combine(UpgradeSupport.GB.GLocalPath, "PRINT\PHOTO\" & PhotoFile.Name), True)
        Catch ex As Exception
            GGlobal.LogError("Copy photo filename failed: " & ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Shared end of both ValidateSale overloads.
    ''' </summary>
    Private Overloads Sub ValidateSale_()

        ' Fills every GSOperation from the ticket and links before the sale is registered.
        ' StartIssuing and UpdateSale depend on the quantities and NumberOfPrinted markers set
        ' here.
        PrepareEdit()

        ' Adds this instance to the global list of sales. Calling ValidateSale twice on the same
        ' instance adds it twice.
        GGlobal.SaleInfos.Add(Me)
    End Sub

    ''' <summary>
    ''' Adds an optional linked product to LinkOpes. Mandatory links are already present from the
    ''' constructor, so they are refused here, as is any product not returned by the ticket's
    ''' GetAdditionalProducts. Adding the same optional product twice creates two link operations.
    ''' </summary>
    Public Function ValidateAdditionalProduct(ByVal additionalProduct As GLinkTicketInfo) As Boolean

        ' Array.IndexOf compares by reference or Equals, so the caller must pass one of the
        ' objects returned by GetAdditionalProducts.
        If Array.IndexOf(ITick.GetAdditionalProducts(), additionalProduct) < 0 Then
            GGlobal.LogError("Cannot validate this additional product since it does not belong to the main product.")
            Return False

        End If
        If Not additionalProduct.LinkOptional Then
            GGlobal.LogError("Cannot validate this additional product since it's not an optional product.")
            Return False
        End If

        ' The new link starts with no QtyAsked, so it should be added before ValidateSale, which
        ' scales quantities and runs PrepareEdit.
        LinkOpes.Add(New GSaleOpeLink(additionalProduct, MainOpe))
        Return True
    End Function

    ''' <summary>
    ''' Marks the main operation as fully printed on an existing data carrier instead of printing,
    ''' and stores that carrier id as its only serial number.
    ''' </summary>
    Public Function DtaReloadAtGate(ByVal dataCarrierId As String) As Boolean
        ' An id without a dash gets the "01-" prefix. For example, "123456" becomes "01-123456",
        ' while "05-123456" is kept as it is.
        If Not dataCarrierId.Contains("-") Then
            dataCarrierId = "01-" + dataCarrierId
        End If

        ' Treating every asked ticket as printed makes UpdateSale record the full quantity.
        MainOpe.SOpe.RealNumberOfPrinted = MainOpe.QtyAsked
        ' The UTID array is replaced by a single slot, so AddMISerialNumber writes one CTNUM
        ' record with NumOrder 1.
        ReDim MainOpe._UTIDs(0)
        MainOpe._UTIDs(0) = dataCarrierId
        Return True
    End Function

    ''' <summary>
    ''' Starts printing. It resets the error details, locks the reserved order, builds the print
    ''' requests, then positions the cursor on the first operation that prints. The caller then
    ''' polls UpdateIssuing while EPrintingInProgress is returned.
    ''' </summary>
    Public Function StartIssuing() As GDeclaration.EStatePrintTicket

        ' Error details are reset on every start so GetPrintErrorDetail never reports a previous
        ' run.
        _lastPrintErrorCode = GDeclaration.EPrintError.ERSSuccess
        _lastprintErrorSerialNumber = ""
        _lastprintBlockedSerialNumbers = New List(Of String)

        ' When the reserved order cannot be locked, nothing is queued and the reason is kept as
        ' ERSReservedOrderLocked.
        If GCRMOrder.LockReservedOrder() = False Then
            _lastPrintErrorCode = GDeclaration.EPrintError.ERSReservedOrderLocked
            Return GDeclaration.EStatePrintTicket.EPrintingError
        End If

        ' In no-print mode no requests are queued, and UpdateIssuing_ later marks the quantities
        ' as printed without polling any device.
        If Not GGlobal.bNoPrint Then

            'Purchase -----------------------------------------------
            If MainOpe.Ticket.Printable.Value Then
                ' A zero main quantity returns OK at once, before any link request is queued and
                ' before the cursor is set.
                If MainOpe.QtyAsked = 0 Then
                    'In sale mode, it's possible to have 0 quantity
                    Return GDeclaration.EStatePrintTicket.EPrintingOK
                End If
                ' Builds one request per asked ticket. Links not printed apart are folded into
                ' these same requests by InfoToEdit.
                EditOperation(MainOpe)
            End If
            Dim Ope As GSaleOpeLink
            For Each Ope In LinkOpes
                ' Only links flagged to print apart get their own requests. The others ride on the
                ' main ticket.
                If Ope.AdditionalProduct._bPrintApart Then
                    EditOperation(Ope)
                End If
            Next
        End If

        ' When no operation prints its own tickets, the issue is complete right away.
        If Not FindFirstEditOperation() Then
            IssuingStatus = GDeclaration.EStatePrintTicket.EPrintingOK
            Return IssuingStatus
        Else
            IssuingStatus = GDeclaration.EStatePrintTicket.EPrintingInProgress
        End If
        Return IssuingStatus


    End Function

    ''' <summary>
    ''' Returns the error code, failing serial number and revoked serial numbers from the last
    ''' StartIssuing or UpdateIssuing.
    ''' </summary>
    Public Function GetPrintErrorDetail() As PrintErrorDetail
        Return New PrintErrorDetail(_lastPrintErrorCode, _lastprintErrorSerialNumber, _lastprintBlockedSerialNumbers)
    End Function

    ''' <summary>
    ''' One polling step. The reserved-order lock is renewed before each check, and a lost lock
    ''' reports an error without touching the request.
    ''' </summary>
    Public Function UpdateIssuing() As GDeclaration.EStatePrintTicket
        If GCRMOrder.LockReservedOrder() = False Then
            Return GDeclaration.EStatePrintTicket.EPrintingError
        End If
        IssuingStatus = UpdateIssuing_()
        Return IssuingStatus
    End Function

    ''' <summary>
    ''' Advances the print state machine by at most one ticket per call. It looks for the request of
    ''' the next expected ticket of the current operation and stores serial numbers when the request
    ''' succeeds. On success it moves the cursor, and on any unhandled status it rolls back and
    ''' reports an error.
    ''' </summary>
    Private Function UpdateIssuing_() As GDeclaration.EStatePrintTicket

        Dim Request As GRequest
        Dim SaleOpebase As GSOperation
        Dim RTicket As GDevice.GRTicketCode
        Dim Ope As GSaleOpe

        ' Without printing, every operation is treated as fully printed: the main one with its
        ' asked quantity, and each link that would print with its Quantity. Links marked -2 keep
        ' their count, and UpdateSale fills it from NumberOfPrintedTickets instead.
        If GGlobal.bNoPrint Then
            MainOpe.SOpe.RealNumberOfPrinted = MainOpe.QtyAsked
            Dim LinkOpe As GSaleOpeLink
            For Each LinkOpe In LinkOpes
                SaleOpebase = LinkOpe.SOpe
                If SaleOpebase.NumberOfPrinted <> -2 Then
                    SaleOpebase.RealNumberOfPrinted = SaleOpebase.Quantity
                End If
            Next
            Return GDeclaration.EStatePrintTicket.EPrintingOK
        End If

        ' No current operation means StartIssuing found nothing to print or the cursor has already
        ' passed the last one.
        If EditSaleOpe Is Nothing Then
            UpdateIssuing_ = GDeclaration.EStatePrintTicket.EPrintingOK
            Exit Function
        End If

        ' A short pause so that repeated polling does not query the device store in a tight loop.
        GGlobal.Sleep(100)

        SaleOpebase = EditSaleOpe.SOpe

        Request = New GDevice.GRequest
        ' Rebuilds the code of the next expected ticket with the same formula EditOperation used.
        ' For example, with two tickets already printed, the code for order 3 is looked up.
        Request.Code.Value = MakeRequestCode(SaleOpebase, SaleOpebase.RealNumberOfPrinted + 1)

        ' If the request is not yet visible for this cash desk and printer, printing is still in
        ' progress.
        If Not UpgradeSupport.GDev.FindRequestInProcess(UpgradeSupport.GSL.SCashState.CashDeskCode, Request.Code, EditSaleOpe.SSupport.Printer.LocalPrinterCode, EditSaleOpe.SSupport.Printer.DistantPrinterCode, Request) Then
            Return GDeclaration.EStatePrintTicket.EPrintingInProgress
        End If

        ' Serial numbers are stored only when the request succeeded and carries a non-empty serial
        ' number.
        If Request.Status = GDevice.GDeclaration.ERequestStatus.ERSSuccess And Request.SerialNumber.Value <> "" Then

            'Associate TDC Number to the codes
            If EditSaleOpe Is MainOpe Then
                ' A main-operation request carries its own ticket code, followed by the codes of
                ' the links folded into it. Each code is dispatched to its operation by position.
                For Each RTicket In Request.RTicketsCodes
                    Dim i As Integer = Request.RTicketsCodes.IndexOf(RTicket)

                    Ope = Nothing
                    ' Position 1 goes to MainOpe and position i goes to LinkOpes(i - 2). For
                    ' example, position 3 goes to LinkOpes(1). Positions past the end of LinkOpes
                    ' are ignored.
                    If i = 1 Then
                        Ope = MainOpe
                    ElseIf i - 2 < LinkOpes.Count Then
                        Ope = LinkOpes.Item(i - 2)
                    End If
                    If Not Ope Is Nothing Then
                        SaveUTID_UPID(Request, RTicket, Ope)
                    End If
                Next
            Else
                ' A link printed apart has its own request, so its ticket code at index 1 is saved
                ' against the current operation.
                If Request.RTicketsCodes.Count > 0 Then
                    SaveUTID_UPID(Request, Request.RTicketsCodes(1), EditSaleOpe)
                End If
            End If

            ' Runs for every successful request with a serial number, on the operation being
            ' printed.
            DoPhotoControl(Request, EditSaleOpe)

        End If

        ' Status handling. Intermediate states wait, an unknown card position is retried, success
        ' counts one ticket, and every other status is treated as a failure.
        Select Case Request.Status
            Case GDevice.GDeclaration.ERequestStatus.ERequestStatusAssignedSerialNumber, _
                GDevice.GDeclaration.ERequestStatus.ERequestStatusAssignedRTickets, GDevice.GDeclaration.ERequestStatus.ERequestStatusLockToPrint, _
                GDevice.GDeclaration.ERequestStatus.ERequestStatusSerialNumberRead, _
                GDevice.GDeclaration.ERequestStatus.ERequestStatusUnlockToPrint, GDevice.GDeclaration.ERequestStatus.ERequestStatusAssignedSerialNumberToRead, _
                GDevice.GDeclaration.ERequestStatus.ERSNone, GDevice.GDeclaration.ERequestStatus.ERSWait, GDevice.GDeclaration.ERequestStatus.EWriting, _
                GDevice.GDeclaration.ERequestStatus.Processing, GDevice.GDeclaration.ERequestStatus.InPrinting
                'OK wait end of status flow

            Case GDevice.GDeclaration.ERequestStatus.ERequestStatusBadCardPositionUnknown
                ' Putting the request back to the lock-to-print state and saving it lets the
                ' device retry the same ticket.
                Request.Status = GDevice.GDeclaration.ERequestStatus.ERequestStatusLockToPrint
                Request.UpdateInProcess()

            Case GDevice.GDeclaration.ERequestStatus.ERSSuccess
                'One ticket has been printed
                Request.DeleteInProcess()
                ' Counts one more printed ticket for the current operation. The next call then
                ' looks for the request of the following ticket.
                SaleOpebase.RealNumberOfPrinted = SaleOpebase.RealNumberOfPrinted + 1
                ' When the last ticket of this operation is printed, the cursor moves to the next
                ' operation. When there is none, the photos are removed and the whole issue
                ' reports OK.
                If SaleOpebase.RealNumberOfPrinted = SaleOpebase.Quantity Then
                    If Not FindNextEditOperation() Then
                        'Remove photos
                        KillPhotos()
                        Return GDeclaration.EStatePrintTicket.EPrintingOK
                    End If
                End If

            ' Every other status is a print failure. It is mapped to an error code, then sales and
            ' order state are rolled back and all pending requests of this cash desk are
            ' cancelled.
            Case Else
                Select Case Request.Status
                    Case GDevice.GDeclaration.ERequestStatus.EERequestStatusSingleUseMoneticCardCannotBePrinted, GDevice.GDeclaration.ERequestStatus.ERequestStatusSingleUseCardNotCompatible
                        _lastPrintErrorCode = GDeclaration.EPrintError.ERSDataCarrierNotAllowed
                    Case GDevice.GDeclaration.ERequestStatus.EERequestStatusStoredValueCardAlreadyCreated
                        _lastPrintErrorCode = GDeclaration.EPrintError.ERSSDExist
                    Case GDevice.GDeclaration.ERequestStatus.EERequestStatusNotAbleToRewriteOnSingleUseCard
                        _lastPrintErrorCode = GDeclaration.EPrintError.ERSSingleUse
                    Case GDevice.GDeclaration.ERequestStatus.ERequestStatusSCVCardNearlyEmpty
                        _lastPrintErrorCode = GDeclaration.EPrintError.ERSSDKCFull
                    Case GDevice.GDeclaration.ERequestStatus.EERequestStatusNotEnoughManagerAuthorization
                        _lastPrintErrorCode = GDeclaration.EPrintError.ERSNotEnoughAutorisation
                    Case GDevice.GDeclaration.ERequestStatus.ERSBadOrMissingKeycard
                        _lastPrintErrorCode = GDeclaration.EPrintError.ERSBadOrMissingKeycard
                    Case GDevice.GDeclaration.ERequestStatus.EERequestStatusKeycardIllegible
                        _lastPrintErrorCode = GDeclaration.EPrintError.ERSDamagedKeycard
                    Case GDevice.GDeclaration.ERequestStatus.EERequestStatusCodeCheckingFailed_KeycardTooFarFromAntenna
                        _lastPrintErrorCode = GDeclaration.EPrintError.ERSCodingFailedKeycardTooFarFromAntenna
                    Case Else
                        _lastPrintErrorCode = GDeclaration.EPrintError.UnknownError
                End Select
                _lastprintErrorSerialNumber = Request.SerialNumber.Value
                'Revoke permissions of all printed and risk keycards
                If GGlobal.bDTAMode AndAlso MainOpe.HasPrintableAdditionalProducts AndAlso Not GGlobal.IsReservation() Then
                    Dim linkope As GSaleOpeLink
                    ' A printable operation is revoked and its serial numbers move to the blocked
                    ' list. A non-printable one has its Quantity set to 0 instead.
                    If MainOpe.IsPrintable Then
                        GDTA.RevokePermissionAndBlockKeycard(MainOpe)
                        MainOpe.SOpe.RealNumberOfPrinted = 0
                        If Not MainOpe.UTIDs Is Nothing Then
                            _lastprintBlockedSerialNumbers.AddRange(MainOpe.UTIDs)
                            MainOpe._UTIDs = Nothing
                        End If
                    Else
                        ' Setting Quantity to 0 makes UpdateSale return early for the main product
                        ' without adding records.
                        MainOpe.SOpe.Quantity = 0
                    End If
                    For Each linkope In LinkOpes
                        If linkope.IsPrintable Then
                            GDTA.RevokePermissionAndBlockKeycard(linkope)
                            linkope.SOpe.RealNumberOfPrinted = 0
                            If Not linkope.UTIDs Is Nothing Then
                                _lastprintBlockedSerialNumbers.AddRange(linkope.UTIDs)
                                linkope._UTIDs = Nothing
                            End If
                        Else
                            linkope.SOpe.Quantity = 0
                        End If
                    Next
                End If
                ' Order state is updated after any rollback so it reflects the revised counts.
                GCRMOrder.UpdateReservedOrder()
                ' Records the number of the last ticket printed. For example, with NumFirstTicket
                ' 1200 and 2 printed, this is 1201. When the rollback above set the count to 0,
                ' this is NumFirstTicket - 1.
                GGlobal.SCSNumLastTicket = SaleOpebase.NumFirstTicket + SaleOpebase.RealNumberOfPrinted - 1
                GGlobal.LogError("Print error " & SaleOpebase.TicketCode.Value & SaleOpebase.Usage & " " & GRequest.GetStatus(Request.Status) & " " & Request.StatusText)
                ' Cancels every request whose name starts with this cash desk code and an
                ' underscore, which includes the remaining tickets of this sale.
                UpgradeSupport.GDev.CancelRequest(UpgradeSupport.GSL.SCashState.CashDeskCode.Value & "_*.*")
                ' The failed request is set to the unlock-to-print state and saved.
                Request.Status = GDevice.GDeclaration.ERequestStatus.ERequestStatusUnlockToPrint
                Request.UpdateInProcess()
                KillPhotos()
                Return GDeclaration.EStatePrintTicket.EPrintingError
        End Select

        UpdateIssuing_ = GDeclaration.EStatePrintTicket.EPrintingInProgress
    End Function

    ''' <summary>
    ''' Stores the serial number from a successful request at the slot of that ticket within the
    ''' operation. When a permission id is present, it also stores that id and a permission serial
    ''' number, falling back to the id. For order items it also fills the matching barcode entry.
    ''' </summary>
    Private Sub SaveUTID_UPID(ByVal request As GDevice.GRequest, ByVal rticket As GDevice.GRTicketCode, ByVal saleope As GSaleOpe)

        ' The slot is the request's control number minus the operation's first control number. For
        ' example, control 502 with NumControlTicket 500 gives slot 2.
        Dim index As Integer = request.GetControlNumber - saleope.SOpe.NumControlTicket

        ' Control numbers outside the operation's quantity are ignored, which keeps slots from 0
        ' to Quantity - 1.
        If index >= 0 And index < saleope.SOpe.Quantity Then
            ' ReDim Preserve grows the array up to this slot and keeps earlier values. Slots not
            ' yet filled remain Nothing, and AddMISerialNumber skips them.
            ReDim Preserve saleope._UTIDs(index)
            saleope._UTIDs(index) = request.SerialNumber.Value
            If Not String.IsNullOrEmpty(rticket.PermissionUPID) Then
                ReDim Preserve saleope._UPIDs(index)
                saleope._UPIDs(index) = rticket.PermissionUPID
                ' _PSRNMs is sized to the full quantity at once. Unlike the other arrays, it is
                ' not resized by later calls.
                If saleope._PSRNMs Is Nothing Then ReDim saleope._PSRNMs(saleope.SOpe.Quantity - 1)
                If Not String.IsNullOrEmpty(rticket.PermissionSerialNumber) Then
                    saleope._PSRNMs(index) = rticket.PermissionSerialNumber
                Else
                    saleope._PSRNMs(index) = rticket.PermissionUPID
                End If
            End If
            ' Only serial numbers starting with "12-" are copied to the order item, with those
            ' three characters removed. For example, "12-ABC" becomes "ABC".
            If Not saleope._OrderItem Is Nothing And request.SerialNumber.Value.StartsWith("12-") Then
                If saleope._OrderItem.BarcodeIds Is Nothing Then ReDim saleope._OrderItem.BarcodeIds(saleope.SOpe.Quantity - 1)
                If Not String.IsNullOrEmpty(rticket.PermissionUPID) Then
                    saleope._OrderItem.BarcodeIds(index).SerialNumber = request.SerialNumber.Value.Substring(3)
                    saleope._OrderItem.BarcodeIds(index).PermissionId = rticket.PermissionUPID
                End If
            End If
        End If

    End Sub

    Public Function GetStatusMainProduct() As GSaleOpeMain
        Return MainOpe
    End Function

    ''' <summary>
    ''' Called from the constructor to add every link that is not optional. Optional ones wait for
    ''' ValidateAdditionalProduct.
    ''' </summary>
    Private Sub CopyNotOptionalLinkTickets()
        Dim TicketLink As GLinkTicketInfo
        For Each TicketLink In ITick._LinkTickets
            If Not TicketLink._LinkOptional Then
                LinkOpes.Add(New GSaleOpeLink(TicketLink, MainOpe))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the list of operations that print their own tickets, with the main one first and
    ''' then links in order. It resets the cursor to 0 and moves to the first entry.
    ''' </summary>
    Private Function FindFirstEditOperation() As Boolean

        EditSaleOpe = Nothing
        NumEditSOpe = 0
        EditOpes = New List(Of GSaleOpe)
        ' -2 is the marker PrepareEdit sets for a main ticket that is not printable and for links
        ' that do not print apart. Such operations get no print requests of their own.
        If MainOpe.SOpe.NumberOfPrinted <> -2 Then
            EditOpes.Add(MainOpe)
        End If
        Dim LinkSaleOpe As GSaleOpeLink
        For Each LinkSaleOpe In LinkOpes
            If LinkSaleOpe.SOpe.NumberOfPrinted <> -2 Then
                EditOpes.Add(LinkSaleOpe)
            End If
        Next

        ' Returns False when EditOpes is empty. EditSaleOpe then stays Nothing.
        Return FindNextEditOperation()
    End Function

    ''' <summary>
    ''' Moves the 1-based cursor forward. For example, with 2 operations, the calls select items 0
    ''' and 1 and the third call returns False. EditSaleOpe keeps the last item after the end.
    ''' </summary>
    Private Function FindNextEditOperation() As Boolean
        NumEditSOpe = NumEditSOpe + 1
        If NumEditSOpe > EditOpes.Count Then
            Return False
        End If
        EditSaleOpe = EditOpes.Item(NumEditSOpe - 1)
        Return True

    End Function

    ''' <summary>
    ''' Deletes the local photo copies made by SetPhoto for the main operation and each link. Any
    ''' file error is ignored so cleanup never blocks the print result.
    ''' </summary>
    Private Sub KillPhotos()
        Dim PhotoFile As String
        Dim saleOpe As GSaleOpe
        For Each saleOpe In Me.MainAndLinkOpes
            PhotoFile = saleOpe.PhotoFilename
            If Not String.IsNullOrEmpty(PhotoFile) Then
                Try
                    ' Deletes every extension of the base name from the print folder.
                    For Each PrintPhotoFile As String In System.IO.Directory.GetFiles(UpgradeSupport.GB.GLocalPath & "\PRINT\PHOTO", PhotoFile & ".*")
                        System.IO.File.Delete(PrintPhotoFile)
                    Next
                    ' In the Photo folder only the .JPG name is deleted.
                    System.IO.File.Delete(UpgradeSupport.GB.GLocalPath & "\Photo\" & PhotoFile & ".JPG")
                Catch
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the sale once printing is done. Each operation's Quantity is replaced by the number
    ''' actually printed, amounts are recomputed, and each operation is added with its support,
    ''' serial numbers, photo, card, reservation and deposit records. Link operations point back to
    ''' the main one through MainInternalRef.
    ''' </summary>
    Friend Function UpdateSale(ByVal bVoucher As Boolean) As Boolean

        Dim SOpeInternalRef As Double
        SOpeInternalRef = GGlobal.MSale.GetSOpeInternalRef()

        Dim SaleOpebase As GSOperation

        Dim LinkTicket As GLinkTicketInfo

        Dim LinkSope As GSaleOpeLink

        With MainOpe.SOpe
            ' A voucher sale changes only the operation types, for the main product here and for
            ' the links below.
            If bVoucher Then
                .OperationType = GSale.GDeclaration.EOperation.EOpeSaleVoucher
            Else
                .OperationType = GSale.GDeclaration.EOperation.EOpeSale
            End If
            .InternalRef = SOpeInternalRef
            ' For a printed ticket the recorded quantity becomes what was really printed. A
            ' non-printed main product keeps its asked quantity.
            If .NumberOfPrinted <> -2 Then
                .Quantity = .RealNumberOfPrinted
                .NumberOfPrinted = .RealNumberOfPrinted
            End If
            ' For example, 2 printed at 30.0 gives an amount of 60.0, formatted in the main
            ' currency for the label.
            .Amount.Value = .Quantity * .TicketPrice.Value
            .CurrencyAmount.Value = .Amount.Value
            .Amountlabel.Value = UpgradeSupport.GD.MainCurrency.FormatCurr(.Amount.Value)
        End With

        ' When nothing was printed, no record is written and links are not processed. This still
        ' counts as success.
        If MainOpe.SOpe.Quantity = 0 Then Return True

        ' The main operation must be added first, because the records below attach to it.
        If Not MainOpe.SOpe.AddNew() Then Return False
        If Not AddSSaleSupport(MainOpe) Then Return False
        If Not AddMISerialNumber(MainOpe) Then Return False
        If Not AddMIPhoto(MainOpe) Then Return False

        If Not AddMoreInfoCard(MainOpe.SOpe) Then Return False
        AddMIReservation(MainOpe)

        ' The deposit line is added only for an operation flagged as having one.
        If MainOpe.bWithCaution Then
            If Not AddCaution(MainOpe) Then Return False
        End If

        'Parcours des LinkTickets pour créer les opérations liées

        For Each LinkSope In LinkOpes
            ' Each link gets its own internal ref plus the main ref, so the records stay grouped
            ' under the main operation.
            SaleOpebase = LinkSope.SOpe
            LinkTicket = LinkSope.AdditionalProduct
            With SaleOpebase
                If bVoucher Then
                    .OperationType = GSale.GDeclaration.EOperation.EOpeSaleLinkVoucher
                Else
                    .OperationType = GSale.GDeclaration.EOperation.EOpeSaleLink
                End If
                .InternalRef = GGlobal.MSale.GetSOpeInternalRef()
                .MainInternalRef = SOpeInternalRef
                ' Links marked -2 printed on the main ticket, so their quantity is taken from the
                ' link's own printed count rather than from RealNumberOfPrinted.
                If .NumberOfPrinted = -2 Then
                    .Quantity = LinkSope.NumberOfPrintedTickets
                ' A link that prints apart but had no ticket printed is skipped entirely, which
                ' includes any rollback by UpdateIssuing_.
                ElseIf .RealNumberOfPrinted = 0 Then
                    Continue For
                Else
                    .Quantity = .RealNumberOfPrinted
                    .NumberOfPrinted = .RealNumberOfPrinted
                    If LinkSope.bWithCaution Then
                        If Not AddCaution(LinkSope) Then Return Nothing
                    End If

                End If
                .Amount.Value = .TicketPrice.Value * .Quantity
                .CurrencyAmount.Value = .Amount.Value
                .Amountlabel.Value = UpgradeSupport.GD.MainCurrency.FormatCurr(.Amount.Value)
            End With
            If Not SaleOpebase.AddNew() Then Return Nothing

            If Not AddSSaleSupport(LinkSope) Then Return Nothing
            If Not AddMISerialNumber(LinkSope) Then Return Nothing
            If Not AddMIPhoto(LinkSope) Then Return Nothing
            AddMIReservation(LinkSope)

            ' Card more-info records are added only for mandatory links. Optional links get none.
            If Not LinkTicket._LinkOptional Then
                If Not AddMoreInfoCard(SaleOpebase) Then Return Nothing
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Adds a separate deposit operation next to the given one. It copies the sale context and
    ''' validity, uses the deposit ticket, price and tax rate, and takes the same quantity. It is
    ''' marked -2 so it has no print support.
    ''' </summary>
    Private Function AddCaution(ByVal saleOpe As GSaleOpe) As Boolean
        Dim SaleOpebase As GSOperation = saleOpe.SOpe

        Dim SaleOpebaseCaution As New GSOperation
        Dim Ticket As GData.GTicket

        Ticket = saleOpe._caution
        If Ticket Is Nothing Then Exit Function

        With SaleOpebaseCaution
            .InternalRef = GGlobal.MSale.GetSOpeInternalRef()
            ' For a link, the deposit points to the link's main operation. For a main operation,
            ' it points to that operation itself. CautionInternalRef always holds the operation it
            ' belongs to.
            If UpgradeSupport.GSL.IsLinkOperation(SaleOpebase.OperationType) Then
                .MainInternalRef = SaleOpebase.MainInternalRef
            Else
                .MainInternalRef = SaleOpebase.InternalRef
            End If
            .CautionInternalRef = SaleOpebase.InternalRef
            .NumFirstTicket = SaleOpebase.NumFirstTicket
            .Voucher.Value = GGlobal.NumVoucher.Value
            .CompanyCode.Value = SaleOpebase.CompanyCode.Value
            ' The deposit is recorded with the operation type that LinkToMainOperation returns for
            ' the source operation's type.
            .OperationType = UpgradeSupport.GSL.LinkToMainOperation(SaleOpebase.OperationType)
            .TransactionCode = SaleOpebase.TransactionCode
            .RealNumberOfPrinted = 0
            ' Marking printed and duplicate counts as -2 makes AddSSaleSupport-style logic treat
            ' this as a non-printed line.
            .NumberOfPrinted = -2
            .NumberOfDuplicate = -2
            .Deposit.Value = SaleOpebase.Deposit.Value
            .MainCurrencyCode.Value = SaleOpebase.MainCurrencyCode.Value
            .CurrencyCode.Value = SaleOpebase.CurrencyCode.Value
            .DiscountRate.Value = 0
            .ContractCustomerCode.Value = SaleOpebase.ContractCustomerCode.Value
            .ClientCompanyCode.Value = SaleOpebase.ClientCompanyCode.Value
            .ClientCode.Value = SaleOpebase.ClientCode.Value
            .OrderCompanyCode.Value = SaleOpebase.OrderCompanyCode.Value
            .OrderCode.Value = SaleOpebase.OrderCode.Value
            .PriceGroupCode.Value = SaleOpebase.PriceGroupCode.Value

            .TicketCode.Value = Ticket.Code.Value
            .TicketCompanyCode.Value = Ticket.CompanyCode.Value
            .TicketMinUnit = Ticket.MinUnit
            .Label.Value = Ticket.Label.Value
            .TicketLabel.Value = Ticket.Label.Value
            .StartValidityDate.Value = SaleOpebase.StartValidityDate.Value
            .EndValidityDate.Value = SaleOpebase.EndValidityDate.Value
            .Usage = Ticket.MinUnit
            .TicketPrice.Value = saleOpe._cautionPrice
            .CurrencyTicketPrice.Value = .TicketPrice.Value
            .TaxRate.Value = saleOpe._cautionTaxRate
            .LinkQuantity = 1
            ' For example, 3 tickets with a deposit of 5.0 give an amount of 15.0.
            .Quantity = SaleOpebase.Quantity
            .Amount.Value = .TicketPrice.Value * .Quantity
            .CurrencyAmount.Value = .Amount.Value
            .Amountlabel.Value = UpgradeSupport.GD.MainCurrency.FormatCurr(.Amount.Value)
        End With

        Return SaleOpebaseCaution.AddNew

    End Function

    ''' <summary>
    ''' Copies the customer photo to the shared control folder under a name built from the request
    ''' and its expiration date. This happens only when access control uses tickets and the request
    ''' has a serial number. Failures are traced but do not affect printing.
    ''' </summary>
    Private Sub DoPhotoControl(ByVal request As GDevice.GRequest, ByVal saleope As GSaleOpe)

        Dim PhotoFileName As String
        Dim PhotoFilePathName As String
        Dim DirPathControl As String
        Dim ExpirationDate As DateTime

        ' Other access-control types need no photo copy.
        If GSDControl.GAccessControl.CurrentAccessControlType <> GSDControl.GAccessControl.AccessControlTypeEnum.AccessControlTicket Then Exit Sub

        PhotoFilePathName = saleope.PhotoFilename
        If String.IsNullOrEmpty(PhotoFilePathName) Then Exit Sub

        PhotoFilePathName = UpgradeSupport.GB.GLocalPath & "\Photo\" & PhotoFilePathName & ".JPG"
        If request.SerialNumber.Value = "" Or Not ITick.HasPhoto Then Exit Sub


        ' Deposit requests take their expiration from the configured end date rather than from the
        ' ticket's stop validity.
        If request.IsDeposit Then
            ExpirationDate = UpgradeSupport.GD.GDConfig.EndDate.Value
        Else
            ExpirationDate = request.StopValidityDate.Value
        End If

        ' An empty name means no control photo is wanted for this request.
        PhotoFileName = UpgradeSupport.GD.PhotoFileName(request, ExpirationDate)
        If PhotoFileName = "" Then Exit Sub

        DirPathControl = UpgradeSupport.GD.GSharedPath & "\Photo\Control"
        UpgradeSupport.GB.MakeDirectory(DirPathControl)
        ' False means an existing control photo is not overwritten. The error text comes from the
        ' VB Err object.
        If Not UpgradeSupport.GB.CopyFile(PhotoFilePathName, DirPathControl & "\" & PhotoFileName, False) Then
            GGlobal.Trace(SelraLia.TraceLevel.Error, "DoPhotoControl: Error saving photo <" & DirPathControl & "> : " & Err.Description & ":" & CStr(Err.Number))
        End If

    End Sub

    ''' <summary>
    ''' Writes one more-info record per stored serial number, one per permission id and one per
    ''' permission serial number, under the codes "CTNUM", "UPID" and "PSRNM". NumOrder is the
    ''' ticket position plus 1. The first record that fails to add stops the method with False.
    ''' </summary>
    Private Function AddMISerialNumber(ByVal saleope As GSaleOpe) As Boolean

        Dim index As Integer

        If Not saleope._UTIDs Is Nothing Then
            Dim UTID As String
            ' Arrays grown slot by slot can have gaps, so empty entries are skipped, not written.
            For index = 0 To saleope._UTIDs.Length - 1
                UTID = saleope._UTIDs(index)
                If String.IsNullOrEmpty(UTID) Then Continue For
                Dim SSaleMoreInfo As New GSSaleMoreInfo
                With SSaleMoreInfo
                    .Code.Value = "CTNUM"
                    .Info.Value = UTID
                    ' NumOrder is 1-based. For example, slot 0 becomes order 1, matching the
                    ' ticket order used when printing.
                    .NumOrder = index + 1
                    .Quantity = 1
                    .Store.Value = True
                End With
                If Not saleope.SOpe.AddNewSSaleMoreInfo(SSaleMoreInfo) Then Return False
            Next
        End If

        If Not saleope._UPIDs Is Nothing Then
            Dim UPID As String
            For index = 0 To saleope._UPIDs.Length - 1
                UPID = saleope._UPIDs(index)
                If String.IsNullOrEmpty(UPID) Then Continue For
                Dim SSaleMoreInfo As New GSSaleMoreInfo
                With SSaleMoreInfo
                    .Code.Value = "UPID"
                    .Info.Value = UPID
                    .NumOrder = index + 1
                    .Quantity = 1
                    .Store.Value = True
                End With
                If Not saleope.SOpe.AddNewSSaleMoreInfo(SSaleMoreInfo) Then Return False
            Next
        End If
        If Not saleope._PSRNMs Is Nothing Then
            Dim PSRNM As String
            For index = 0 To saleope._PSRNMs.Length - 1
                PSRNM = saleope._PSRNMs(index)
                If String.IsNullOrEmpty(PSRNM) Then Continue For
                Dim SSaleMoreInfo As New GSSaleMoreInfo
                With SSaleMoreInfo
                    .Code.Value = "PSRNM"
                    .Info.Value = PSRNM
                    .NumOrder = index + 1
                    .Quantity = 1
                    .Store.Value = True
                End With
                If Not saleope.SOpe.AddNewSSaleMoreInfo(SSaleMoreInfo) Then Return False
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Copies the order item's attributes into sale more-info records, with one record per
    ''' attribute and its own NumOrder. No order item or no attributes is a success with nothing
    ''' written.
    ''' </summary>
    Private Function AddMIReservation(ByVal saleope As GSaleOpe) As Boolean


        ' OrElse stops at the first missing level, so Attributes is read only when _OrderItem
        ' exists.
        If saleope._OrderItem Is Nothing OrElse saleope._OrderItem.Attributes Is Nothing OrElse saleope._OrderItem.Attributes.Count = 0 Then Return True
        For Each attribute As DallaBex.GSMIOrder In saleope._OrderItem.Attributes
            Dim MoreInfo As GData.GMoreInfo = GData.GDataProxy.GetMoreInfo(attribute.MoreInfoCompanyCode, attribute.MoreInfoCode)
            If MoreInfo Is Nothing Then Continue For
            ' Attributes with unknown definitions, system-flagged ones and date-type ones are
            ' skipped. The same filter is used when printing in EditMoreInfoReservation.
            If Not MoreInfo.InfoSys.Value AndAlso MoreInfo.MIType <> GData.GDeclaration.EMoreInfoType.EMITDate Then
                Dim SSaleMoreInfo As New GSSaleMoreInfo
                With SSaleMoreInfo
                    .Code.Value = attribute.MoreInfoCode.Value
                    .Info.Value = attribute.Info.Value
                    .NumOrder = attribute.NumOrder
                    .Quantity = 1
                    .Store.Value = True
                End With
                If Not saleope.SOpe.AddNewSSaleMoreInfo(SSaleMoreInfo) Then Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Adds the same photo name once per ticket, with NumOrder from 1 to Quantity. Nothing is
    ''' written without a photo name or photo code.
    ''' </summary>
    Private Function AddMIPhoto(ByVal saleOpe As GSaleOpe) As Boolean
        Dim SaleOpebase As GSOperation = saleOpe.SOpe

        Dim CodeMI As String
        Dim PhotoFileName As String
        Dim NumOrder As Short

        CodeMI = saleOpe.CodeMIPhoto
        PhotoFileName = saleOpe.PhotoFilename
        ' Or evaluates both sides. PhotoFilename must therefore not be Nothing here, since = ""
        ' also treats Nothing as empty.
        If PhotoFileName = "" Or CodeMI = "" Then
            Return True
        End If

        ' Quantity is the final one set by UpdateSale. For example, 3 printed tickets give orders
        ' 1, 2 and 3.
        For NumOrder = 1 To SaleOpebase.Quantity
            Dim SSaleMoreInfo As New GSSaleMoreInfo
            With SSaleMoreInfo
                .Code.Value = CodeMI
                .Info.Value = PhotoFileName
                .NumOrder = NumOrder
                .Quantity = 1
                .Store.Value = True
            End With
            If Not SaleOpebase.AddNewSSaleMoreInfo(SSaleMoreInfo) Then Return False
        Next

        Return True
    End Function

    ''' <summary>
    ''' Adds one print-support record carrying the printer, support and paper source of the
    ''' operation. Its quantity is the number of tickets printed.
    ''' </summary>
    Private Function AddSSaleSupport(ByVal saleope As GSaleOpe) As Boolean

        Dim SaleOpebase As GSOperation = saleope.SOpe
        Dim SSaleSupport As New GSSaleSupport

        ' Operations that did not print on their own, marked -2, get no support record.
        If SaleOpebase.NumberOfPrinted = -2 Then Return True

        With SSaleSupport
            .NumOrder = 1
            ' UpdateSale has already set NumberOfPrinted to the real printed count, so both
            ' quantities reflect what came out of the printer.
            .Quantity = SaleOpebase.NumberOfPrinted
            .LocalPrinterCode = saleope.SSupport.Printer.LocalPrinterCode
            .DistantPrinterCode = saleope.SSupport.Printer.DistantPrinterCode
            .PrinterTypeCode = saleope.SSupport.Printer.PrinterTypeCode
            .SupportCode.Value = saleope.SSupport.Support.Code.Value
            .PaperSource = saleope.SSupport.PrinterSource.Value
            .Duplicate.Value = False
            .RealQuantityUsed = SaleOpebase.NumberOfPrinted
        End With

        Return SaleOpebase.AddNewSSaleSupport(SSaleSupport)

    End Function

    ''' <summary>
    ''' Fills the GSOperation of the main product and each link from the ticket, price group, client
    ''' and cash state. It sets the asked quantity, zero printed so far, and the -2 marker for
    ''' operations that do not print their own tickets.
    ''' </summary>
    Private Sub PrepareEdit()

        Dim LinkSope As GSaleOpeLink
        Dim LinkTicket As GLinkTicketInfo
        Dim SaleOpebase As GSOperation

        'Sale 
        '----
        GGlobal.SetContractCustomerAndVoucherToSOperation(MainOpe.SOpe)
        ' Contract customer, voucher and order data are applied before the explicit fields below.
        GCRMOrder.SetOrderToOperation(MainOpe.SOpe)
        SaleOpebase = MainOpe.SOpe
        With SaleOpebase
            .LinkQuantity = 0
            .Quantity = MainOpe.QtyAsked
            .RealNumberOfPrinted = 0
            ' A printable main ticket starts at 0 printed. A non-printable one is marked -2, so
            ' FindFirstEditOperation leaves it out.
            If MainOpe.Ticket.Printable.Value Then
                .NumberOfPrinted = 0
            Else
                .NumberOfPrinted = -2
            End If
            .NumberOfDuplicate = -2
            .CompanyCode.Value = GGlobal.MyCompany.Code.Value
            .OperationType = GSale.GDeclaration.EOperation.EOpeSale
            .TransactionCode = GGlobal.SOpeTransaction.TransactionCode
            .Deposit.Value = MainOpe.Product.Deposit
            .MainCurrencyCode.Value = UpgradeSupport.GD.MainCurrency.Code.Value
            .CurrencyCode.Value = UpgradeSupport.GD.MainCurrency.Code.Value
            .DiscountRate.Value = 0

            If Not Client Is Nothing Then
                .ClientCompanyCode.Value = Client.CompanyCode.Value
                .ClientCode.Value = Client.Code.Value
            End If
            .PriceGroupCode.Value = ITick._PriceGroup.Code.Value
            .TicketMinUnit = ITick._Ticket.MinUnit
            .TicketCode.Value = ITick._Ticket.Code.Value
            .Usage = ITick._Usage
            .TicketCompanyCode.Value = ITick._Ticket.CompanyCode.Value
            .TicketLabel.Value = ITick._Ticket.Label.Value
            ' In no-account mode a fixed one-day validity is used and the deposit flag is cleared,
            ' so no ticket date calculation runs.
            If GGlobal.bNoAccount Then
                .StartValidityDate.Value = #1/1/2010#
                .EndValidityDate.Value = #1/1/2010 11:59:00 PM#
                .Deposit.Value = False
            Else
                .StartValidityDate.Value = ITick._StartValidityDate.Value
                ITick._Ticket.CalculateStopValidityDateInPG(ITick._PriceGroup, .StartValidityDate, ITick._Usage, .EndValidityDate)
            End If
            UpgradeSupport.GD.FindTaxRate(.CompanyCode, ITick._Ticket.TaxCode, New GBasic.GBDate(Now), .TaxRate)
            ' The label shows only the start date when there is no end date or when both dates are
            ' equal. Otherwise it shows "start -> end".
            If .EndValidityDate.DateIsNull Or .StartValidityDate.Value = .EndValidityDate.Value Then
                .Label.Value = ITick._Ticket.Label.Value & vbCrLf & .StartValidityDate.DateFormatString
            Else
                .Label.Value = ITick._Ticket.Label.Value & vbCrLf & .StartValidityDate.DateFormatString & " -> " & .EndValidityDate.DateFormatString
            End If

            .TicketPrice.Value = CDbl(ITick._TicketPrice)
            .CurrencyTicketPrice.Value = .TicketPrice.Value
        End With

        'Lier provoque en GTI
        '-----------------

        For Each LinkSope In LinkOpes
            LinkTicket = LinkSope.AdditionalProduct
            SaleOpebase = LinkSope.SOpe

            GGlobal.SetContractCustomerAndVoucherToSOperation(LinkSope.SOpe)
            GCRMOrder.SetOrderToOperation(LinkSope.SOpe)
            With SaleOpebase
                ' Links keep their LinkQuantity so InfoToEdit can price them per main ticket.
                .LinkQuantity = LinkSope.LinkQuantity
                .Quantity = LinkSope.QtyAsked
                .CompanyCode.Value = GGlobal.MyCompany.Code.Value
                .OperationType = GSale.GDeclaration.EOperation.EOpeSaleLink
                .TransactionCode = GGlobal.SOpeTransaction.TransactionCode
                .RealNumberOfPrinted = 0
                ' Only links that print apart start at 0. The others are marked -2 and are printed
                ' on the main ticket.
                If LinkTicket._bPrintApart Then
                    .NumberOfPrinted = 0
                Else
                    .NumberOfPrinted = -2
                End If
                .NumberOfDuplicate = -2
                .Deposit.Value = LinkSope.AdditionalProduct.Deposit
                .MainCurrencyCode.Value = UpgradeSupport.GD.MainCurrency.Code.Value
                .CurrencyCode.Value = UpgradeSupport.GD.MainCurrency.Code.Value
                .DiscountRate.Value = 0

                If Not Client Is Nothing Then
                    .ClientCompanyCode.Value = Client.CompanyCode.Value
                    .ClientCode.Value = Client.Code.Value
                End If
                .PriceGroupCode.Value = ITick._PriceGroup.Code.Value
                .TicketCode.Value = LinkTicket._Ticket.Code.Value
                .TicketCompanyCode.Value = LinkTicket._Ticket.CompanyCode.Value
                .TicketMinUnit = LinkTicket._Ticket.MinUnit
                .Label.Value = LinkTicket._Ticket.Label.Value
                .TicketLabel.Value = LinkTicket._Ticket.Label.Value
                ' Links start on the main product's start date, and their end date is computed for
                ' their own ticket and usage.
                .StartValidityDate.Value = MainOpe.SOpe.StartValidityDate.Value
                .Usage = LinkTicket._Usage
                LinkTicket._Ticket.CalculateStopValidityDateInPG(ITick._PriceGroup, .StartValidityDate, .Usage, .EndValidityDate)
                .TicketPrice.Value = CDbl(LinkTicket._UnitPrice)
                .CurrencyTicketPrice.Value = .TicketPrice.Value
                UpgradeSupport.GD.FindTaxRate(.CompanyCode, LinkTicket._Ticket.TaxCode, New GBasic.GBDate(Now), .TaxRate)
            End With

        Next

    End Sub

    ''' <summary>
    ''' Queues one print request per asked ticket for the given operation. It reserves consecutive
    ''' ticket and control numbers, publishes the edit context read by the printing format, and sets
    ''' the discount rate from a discount price group. Each request is then built with its ticket
    ''' code, info and printer, and handed to the printing format.
    ''' </summary>
    Private Sub EditOperation(ByVal saleOpe As GSaleOpe)

        Dim NumOrder As Integer
        Dim SaleOpebase As GSOperation
        Dim CompanySale As GData.GCompany
        Dim PriceGroupSale As GData.GPriceGroup
        Dim PriceSale As GData.GPrice
        Dim PriceGroupPeriod As GData.GPeriodType
        Dim PrinterSale As GDevice.GPrinter
        Dim QuantitySale As Short
        Dim RequestToEdit As GDevice.GRequest
        Dim PrintFormat As GData.GPrintingFormat

        SaleOpebase = saleOpe.SOpe
        QuantitySale = saleOpe.QtyAsked

        PriceGroupSale = New GData.GPriceGroup
        PrinterSale = New GDevice.GPrinter
        CompanySale = New GData.GCompany

        'Numero du ticket
        SaleOpebase.NumFirstTicket = GGlobal.MSale.GetNumFirstTicket(QuantitySale)
        ' The numbers are reserved for the whole quantity at once. Ticket n of this operation uses
        ' NumFirstTicket + n - 1 and NumControlTicket + n - 1.
        SaleOpebase.NumControlTicket = GGlobal.MSale.GetNumControlTicket(QuantitySale)
        ' The properties ending in ToEdit are shared, so they must be set again before each
        ' request. Link operations also publish their main ticket.
        UpgradeSupport.GD.TicketToEdit = saleOpe.Ticket
        If TypeOf saleOpe Is GSaleOpeLink Then
            UpgradeSupport.GD.MainTicketToEdit.MinUnit = MainOpe.SOpe.Usage
            UpgradeSupport.GD.MainTicketToEdit.Code.Value = MainOpe.SOpe.TicketCode.Value
            UpgradeSupport.GD.MainTicketToEdit.Label.Value = MainOpe.SOpe.TicketLabel.Value
        End If

        UpgradeSupport.GD.CompanyToEdit.Value = UpgradeSupport.GSL.SCashState.CompanyCode.Value
        UpgradeSupport.GD.UserToEdit.Value = UpgradeSupport.GSL.SCashState.UserCode.Value
        UpgradeSupport.GD.CashDeskToEdit.Value = UpgradeSupport.GSL.SCashState.CashDeskCode.Value
        UpgradeSupport.GD.CashDeskModelToEdit.Value = UpgradeSupport.GSL.SCashState.CashDeskModelCode.Value
        UpgradeSupport.GD.UseTicketToEdit = SaleOpebase.Usage
        UpgradeSupport.GD.QuantitySaleToEdit = QuantitySale
        UpgradeSupport.GD.AccountingDateToEdit.Value = UpgradeSupport.GSL.SCashState.AccountingDate.Value
        ' Deposit tickets are edited with null validity dates.
        If SaleOpebase.Deposit.Value Then
            UpgradeSupport.GD.StartValidityDateToEdit.SetDateNull()
            UpgradeSupport.GD.StopValidityDateToEdit.SetDateNull()
        Else
            UpgradeSupport.GD.StartValidityDateToEdit.Value = SaleOpebase.StartValidityDate.Value
            UpgradeSupport.GD.StopValidityDateToEdit.Value = SaleOpebase.EndValidityDate.Value
        End If

        UpgradeSupport.GD.VoucherToEdit.Value = SaleOpebase.Voucher.Value
        UpgradeSupport.GD.OperationDateToEdit = SaleOpebase.OperationDate.Value
        UpgradeSupport.GD.OrderNumberToEdit = SaleOpebase.OrderCode.Value
        UpgradeSupport.GD.DiscountRateToEdit = 0

        ' Only a discount-type price group leads to a price lookup. The discount applies only when
        ' a period exists for the start date and the found price has a discount value.
        PriceGroupSale = GData.GDataProxy.GetPriceGroup(SaleOpebase.CompanyCode, SaleOpebase.PriceGroupCode)
        If PriceGroupSale IsNot Nothing AndAlso PriceGroupSale.PGType = GData.GDeclaration.EPriceGroupType.EPGDiscount Then
            PriceGroupPeriod = New GData.GPeriodType
            If PriceGroupSale.FindPeriodType(SaleOpebase.StartValidityDate, PriceGroupPeriod) Then
                PriceSale = New GData.GPrice
                If UpgradeSupport.GD.FindPrice(PriceGroupSale.CompanyCode, PriceGroupSale.Code, SaleOpebase.TicketCompanyCode, SaleOpebase.TicketCode, SaleOpebase.TicketMinUnit, PriceGroupPeriod.CompanyCode, PriceGroupPeriod.Calendar_Code, PriceGroupPeriod.Calendar_Type, PriceGroupPeriod.Code, UpgradeSupport.GD.MainCurrency.CompanyCode, UpgradeSupport.GD.MainCurrency.Code, PriceSale) Then
                    If Not PriceSale.DiscountPrice.DoubleIsNull Then
                        UpgradeSupport.GD.DiscountRateToEdit = PriceSale.DiscountPrice.Value
                    End If
                End If
            End If
        End If

        ' Settings shared by every ticket of this batch. Each request holds one ticket, which is
        ' why Quantity is set to 1.
        RequestToEdit = New GDevice.GRequest
        RequestToEdit.RequestType = GDevice.GDeclaration.ERequestType.ERTPrint
        RequestToEdit.CompanyCode.Value = GGlobal.MyCompany.Code.Value
        RequestToEdit.CashDeskCode.Value = UpgradeSupport.GSL.SCashState.CashDeskCode.Value
        RequestToEdit.CashDeskModelCode.Value = UpgradeSupport.GSL.SCashState.CashDeskModelCode.Value
        RequestToEdit.UserCode.Value = UpgradeSupport.GSL.SCashState.UserCode.Value
        RequestToEdit.StartValidityDate.Value = SaleOpebase.StartValidityDate.Value
        RequestToEdit.StopValidityDate.Value = SaleOpebase.EndValidityDate.Value
        RequestToEdit.IsDeposit = SaleOpebase.Deposit.Value
        RequestToEdit.Quantity = 1
        RequestToEdit.ContractCustomerCode.Value = SaleOpebase.ContractCustomerCode.Value


        ' Client values are cleared first, so a previous sale's client never appears on this
        ' ticket.
        UpgradeSupport.GD.ResetAllClientValues()

        ' An order item provides the client, if it has one. Otherwise the operation's client code,
        ' when set, is copied to the request and loaded for editing.
        If Not saleOpe._OrderItem Is Nothing Then
            If Not saleOpe._OrderItem.Client Is Nothing Then
                UpgradeSupport.GGC.UpdateClientInfoToEdit(saleOpe._OrderItem.Client)
            End If
        Else
            If SaleOpebase.ClientCode.Value <> "" Then
                RequestToEdit.ClientCode.Value = SaleOpebase.ClientCode.Value
                UpgradeSupport.GGC.UpdateClientInfoToEdit(SaleOpebase.CompanyCode, SaleOpebase.ClientCode)
            End If
        End If


        RequestToEdit.PriceGroupCode.Value = SaleOpebase.PriceGroupCode.Value
        ' The format key is the ticket code followed by the usage, the same form used for
        ' RequestToEdit.TicketCode below. PrepareSale must have loaded it.
        PrintFormat = Me.collPrintingFormats(SaleOpebase.TicketCode.Value & CStr(SaleOpebase.Usage))
        RequestToEdit.PrintingFormatCode.Value = PrintFormat.Code.Value
        RequestToEdit.LocalPrinterCode = saleOpe.SSupport.Printer.LocalPrinterCode
        RequestToEdit.DistantPrinterCode = saleOpe.SSupport.Printer.DistantPrinterCode

        ' For an extension or pay-later sale, the printer must find the existing carrier read
        ' earlier, whose id comes from KCview.
        If ITick.Context = GDeclaration.EContext.EContextExtension Or ITick.Context = GDeclaration.EContext.EContextPayLater Then
            RequestToEdit.SerialNumberToCheck.Value = KCview.ReadStatus.MyDataCarrierId.ToString()
        End If

        RequestToEdit.PaperSource = saleOpe.SSupport.PrinterSource.Value
        RequestToEdit.Support = New GBasic.GCodeAndCompany(saleOpe.SSupport.Support.Code.Value, saleOpe.SSupport.Support.CompanyCode.Value)

        ' For example, ticket code "T1" with usage 2 gives "T12".
        RequestToEdit.TicketCode.Value = SaleOpebase.TicketCode.Value & SaleOpebase.Usage.ToString

        ' Each pass rebuilds the same request object with one ticket code. RTicketsCodes is
        ' cleared first so codes from the previous ticket are not carried over.
        For NumOrder = 1 To QuantitySale

            RequestToEdit.DeleteAllRTicketsCodes()
            Dim RTicketCode As New GRTicketCode
            RTicketCode.TicketCode = RequestToEdit.TicketCode.Value
            RTicketCode.Price = SaleOpebase.TicketPrice.Value
            RTicketCode.StartValidity = SaleOpebase.StartValidityDate.Value
            RTicketCode.EndValidity = SaleOpebase.EndValidityDate.Value
            ' Order-item ticket items are taken by position. For example, ticket 2 uses
            ' TicketItems(1).
            If Not saleOpe._OrderItem Is Nothing AndAlso Not saleOpe._OrderItem.TicketItems Is Nothing Then
                RTicketCode.TicketItem = saleOpe._OrderItem.TicketItems(NumOrder - 1)
            End If
            ' The existing permission view overwrites fields of the ticket code for an extension.
            ' Pay-later also sets the unit count.
            If ITick.Context = GDeclaration.EContext.EContextExtension Then
                KCview.PermissionToBeExtended.PermissionView.UpdateRTicket(RTicketCode)
            ElseIf ITick.Context = GDeclaration.EContext.EContextPayLater Then
                KCview.PayLaterPermission.PermissionView.UpdateRTicket(RTicketCode)
                RTicketCode.NumberOfUnit = KCview.PayLaterData.PermissionNumberOfUnits
            End If
            RequestToEdit.RTicketsCodes.Add(RTicketCode)

            RequestToEdit.BatchNumOrder = NumOrder
            RequestToEdit.BatchQuantity = QuantitySale
            ' For example, with NumFirstTicket 1200, NumControlTicket 500 and NumOrder 2, these
            ' values are 1201 and 501.
            UpgradeSupport.GD.NumTicketToEdit = SaleOpebase.NumFirstTicket + NumOrder - 1
            UpgradeSupport.GD.NumControlTicketToEdit = SaleOpebase.NumControlTicket + NumOrder - 1
            If TypeOf saleOpe Is GSaleOpeLink Then
                ' A link ticket printed apart points to the control number of the main ticket with
                ' the same order. The main ticket points to itself.
                UpgradeSupport.GD.NumMainControlTicketToEdit = MainOpe.SOpe.NumControlTicket + NumOrder - 1
            Else
                UpgradeSupport.GD.NumMainControlTicketToEdit = UpgradeSupport.GD.NumControlTicketToEdit
            End If

            ' The same code formula is used by UpdateIssuing_ to find this request later.
            RequestToEdit.Code.Value = MakeRequestCode(SaleOpebase, NumOrder)

            ' Adds more-info and folded link codes and sets the printed price before the format
            ' prepares the request.
            InfoToEdit(RequestToEdit, saleOpe, NumOrder)

            ' The request is handed to the printing format, which does the actual queuing.
            PrintFormat.PrepareToEdit(RequestToEdit, False)

        Next

    End Sub

    ''' <summary>
    ''' Builds a request code from the fixed "999999-" prefix, the ticket number and the control
    ''' number of the given order. For example, NumFirstTicket 1200, NumControlTicket 500 and order
    ''' 3 give "999999-1202-502".
    ''' </summary>
    Private Function MakeRequestCode(ByRef SOpe As GSOperation, ByVal NumOrder As Integer) As String

        Dim RCode As String

        ' The numbers are added before being joined, because + binds tighter than &.
        RCode = "999999-" & SOpe.NumFirstTicket + NumOrder - 1 & "-" & SOpe.NumControlTicket + NumOrder - 1
        MakeRequestCode = RCode

    End Function

    ''' <summary>
    ''' Prepares one ticket's request. It adds reservation, photo and card more-info, folds in links
    ''' that do not print apart, and publishes the total printed price and its second-currency
    ''' version.
    ''' </summary>
    Private Sub InfoToEdit(ByVal request As GDevice.GRequest, ByVal saleope As GSaleOpe, ByVal numOrder As Integer)

        Dim SaleOpebase As GSOperation = saleope.SOpe
        Dim SaleMoreInfo As New GSSaleMoreInfo
        Dim InfoListItem As New GInfoListItem
        Dim Price As Double

        ' The price starts with the unit price plus any deposit. For example, 40.0 + 5.0 = 45.0.
        Price = SaleOpebase.TicketPrice.Value
        If saleope.bWithCaution Then
            Price += saleope.CautionPrice
        End If
        ' The link list and counters are reset per ticket, so each ticket lists only its own
        ' folded links.
        UpgradeSupport.GD.LinkTicketCodesToEdit = New List(Of GData.LinkTicketInfo)
        UpgradeSupport.GD.NumLinkTicketCodeToEdit = 1
        UpgradeSupport.GD.NumLinkTicketLabelToEdit = 1
        ' More-info from the previous ticket in the batch is cleared before this one's is added.
        request.DeleteAllRMoreInfos()
        EditMoreInfoReservation(request, saleope, numOrder)
        EditMoreInfoPhoto(request, saleope)
        ' Card more-info is added only in the EContextMagn context, where the constructor copied
        ' the card fields.
        If ITick.Context = GDeclaration.EContext.EContextMagn Then EditMoreInfoCard(request)

        'Links
        If SaleOpebase.OperationType = GSale.GDeclaration.EOperation.EOpeSale Then
            Dim LinkSaleOpe As GSaleOpeLink
            Dim LinkSaleOpeBase As GSOperation
            For Each LinkSaleOpe In LinkOpes
                LinkSaleOpeBase = LinkSaleOpe.SOpe
                ' Only links marked -2 are folded into a main-sale ticket. Links printed apart are
                ' left out here.
                If LinkSaleOpeBase.NumberOfPrinted = -2 Then

                    ' Folded links share the main ticket's numbers, because they print on the main
                    ' ticket.
                    LinkSaleOpeBase.NumFirstTicket = SaleOpebase.NumFirstTicket
                    LinkSaleOpeBase.NumControlTicket = SaleOpebase.NumControlTicket
                    ' For example, 45.0 plus a link of 2 × 10.0 gives a printed price of 65.0,
                    ' before any link deposit.
                    Price = Price + LinkSaleOpeBase.LinkQuantity * LinkSaleOpeBase.TicketPrice.Value
                    If LinkSaleOpe.bWithCaution Then
                        Price += LinkSaleOpe.CautionPrice
                    End If

                    Dim LinkInfo As New GData.LinkTicketInfo
                    LinkInfo.Code = LinkSaleOpeBase.TicketCode.Value
                    LinkInfo.CompanyCode = LinkSaleOpeBase.TicketCompanyCode.Value
                    LinkInfo.Label = LinkSaleOpeBase.TicketLabel.Value
                    LinkInfo.MinUnit = LinkSaleOpeBase.TicketMinUnit
                    LinkInfo.Usage = LinkSaleOpeBase.Usage
                    LinkInfo.Quantity = LinkSaleOpeBase.LinkQuantity
                    LinkInfo.UnitPrice = LinkSaleOpeBase.TicketPrice.Value
                    LinkInfo.TaxRate = LinkSaleOpeBase.TaxRate.Value
                    UpgradeSupport.GD.LinkTicketCodesToEdit.Add(LinkInfo)

                    Dim RTicketCode As New GRTicketCode
                    ' The link code is the ticket code followed by the trimmed usage. Str adds a
                    ' leading space for positive numbers, which Trim removes.
                    RTicketCode.TicketCode = LinkSaleOpeBase.TicketCode.Value & Trim(Str(LinkSaleOpeBase.Usage))
                    RTicketCode.StartValidity = LinkSaleOpeBase.StartValidityDate.Value
                    RTicketCode.EndValidity = LinkSaleOpeBase.EndValidityDate.Value
                    RTicketCode.Price = LinkSaleOpeBase.TicketPrice.Value
                    ' A folded link takes only its first ticket item, unlike the main ticket,
                    ' which takes one item per order.
                    If Not LinkSaleOpe._OrderItem Is Nothing AndAlso Not LinkSaleOpe._OrderItem.TicketItems Is Nothing AndAlso LinkSaleOpe._OrderItem.TicketItems.Count > 0 Then
                        RTicketCode.TicketItem = LinkSaleOpe._OrderItem.TicketItems(0)
                    End If
                    request.RTicketsCodes.Add(RTicketCode)

                    EditMoreInfoPhoto(request, LinkSaleOpe)
                    ' The attributes for this main ticket's links begin at (numOrder - 1) ×
                    ' LinkQuantity + 1. For example, main ticket 3 with LinkQuantity 2 selects
                    ' order 5.
                    EditMoreInfoReservation(request, LinkSaleOpe, (numOrder - 1) * LinkSaleOpe.LinkQuantity + 1)

                End If
            Next
        End If

        ' The total goes to PriceToEdit, while UnitPrice and TaxRate keep the operation's own
        ' values.
        UpgradeSupport.GD.PriceToEdit = Price
        UpgradeSupport.GD.UnitPrice = SaleOpebase.TicketPrice.Value
        UpgradeSupport.GD.TaxRate = SaleOpebase.TaxRate.Value
        If UpgradeSupport.GD.SecondCurrency IsNot Nothing Then
            Dim SecondPrice As Double
            ' The second-currency price is filled only when a second currency exists.
            UpgradeSupport.GD.MainCurrency.Convert(Price, UpgradeSupport.GD.SecondCurrency, SecondPrice)
            UpgradeSupport.GD.PriceEUROToEdit = UpgradeSupport.GD.SecondCurrency.FormatCurr(SecondPrice)
        End If
        UpgradeSupport.GD.ContractCustomerToEdit.Value = SaleOpebase.ContractCustomerCode.Value
        UpgradeSupport.GD.VoucherToEdit.Value = SaleOpebase.Voucher.Value
        UpgradeSupport.GD.PriceGroupToEdit.Value = SaleOpebase.PriceGroupCode.Value
    End Sub

    ''' <summary>
    ''' Adds the photo name under the operation's photo code. Nothing is added when the operation
    ''' has no photo code.
    ''' </summary>
    Private Sub EditMoreInfoPhoto(ByRef Request As GDevice.GRequest, ByVal saleope As GSaleOpe)
        If String.IsNullOrEmpty(saleope.CodeMIPhoto) Then Exit Sub
        Request.AddMoreInfo(GGlobal.UI.CompanyCode.Value, saleope.CodeMIPhoto, saleope.PhotoFilename)
    End Sub

    ''' <summary>
    ''' Adds to the request the order-item attributes whose NumOrder equals the given order. The
    ''' same unknown, system and date filters as AddMIReservation apply.
    ''' </summary>
    Private Sub EditMoreInfoReservation(ByVal request As GDevice.GRequest, ByVal saleope As GSaleOpe, ByVal numOrder As Integer)


        If Not saleope._OrderItem Is Nothing AndAlso Not saleope._OrderItem.Attributes Is Nothing Then
            For Each attribute As DallaBex.GSMIOrder In saleope._OrderItem.Attributes
                Dim MoreInfo As GData.GMoreInfo = GData.GDataProxy.GetMoreInfo(attribute.MoreInfoCompanyCode, attribute.MoreInfoCode)
                If MoreInfo Is Nothing Then Continue For
                If Not MoreInfo.InfoSys.Value AndAlso MoreInfo.MIType <> GData.GDeclaration.EMoreInfoType.EMITDate Then
                    ' Each ticket receives only its own attributes. For example, order 2 gets only
                    ' attributes numbered 2.
                    If attribute.NumOrder = numOrder Then
                        request.AddMoreInfo(attribute.Companycode.Value, attribute.MoreInfoCode.Value, attribute.Info.Value)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds the owner company, card type and card number to the request under the codes resolved
    ''' for each label.
    ''' </summary>
    Private Sub EditMoreInfoCard(ByVal Request As GDevice.GRequest)
        BasicEditMoreInfoCard(Request, "OwnerCompanyCode", OwnerCompanyCode)
        BasicEditMoreInfoCard(Request, "CardType", CStr(CardType))
        BasicEditMoreInfoCard(Request, "CardNumber", CardNumber)
    End Sub

    ''' <summary>
    ''' Resolves the more-info code for the label, then adds the value under the UI company code.
    ''' </summary>
    Private Sub BasicEditMoreInfoCard(ByRef Request As GDevice.GRequest, ByRef CardMoreInfo As String, ByRef Info As String)
        Dim CodeMoreInfo As New GBasic.GBString

        ' The label text is passed to GetMoreInfoCode, which fills CodeMoreInfo with the code used
        ' on the request.
        UpgradeSupport.GC.GetMoreInfoCode(CardMoreInfo, CodeMoreInfo)

        Request.AddMoreInfo(GGlobal.UI.CompanyCode.Value, CodeMoreInfo.Value, Info)
    End Sub

    ''' <summary>
    ''' Writes the three card fields once per ticket of the operation. Sales without a card number
    ''' are skipped with success.
    ''' </summary>
    Private Function AddMoreInfoCard(ByVal SOpe As GSOperation) As Boolean

        Dim NumOrder As Short

        ' CardNumber is set only in the EContextMagn context, so other contexts stop here.
        If CardNumber = "" Then Return True

        ' For example, a quantity of 2 gives six records, three with NumOrder 1 and three with
        ' NumOrder 2.
        For NumOrder = 1 To SOpe.Quantity
            Call BasicAddMoreInfoCard(SOpe, "OwnerCompanyCode", OwnerCompanyCode, NumOrder)
            Call BasicAddMoreInfoCard(SOpe, "CardType", CardType, NumOrder)
            Call BasicAddMoreInfoCard(SOpe, "CardNumber", CardNumber, NumOrder)
        Next
        Return True

    End Function

    ''' <summary>
    ''' Creates one card more-info record on the operation, with its code resolved from the label.
    ''' </summary>
    Private Function BasicAddMoreInfoCard(ByVal SOpe As GSOperation, ByVal CardMoreInfo As String, ByVal Info As String, ByVal NumOrder As Short) As Boolean

        Dim SSaleMoreInfo As New GSSaleMoreInfo

        UpgradeSupport.GC.GetMoreInfoCode(CardMoreInfo, SSaleMoreInfo.Code)

        ' No record is created when the label has no configured code.
        If SSaleMoreInfo.Code.Value = "" Then Return False

        With SSaleMoreInfo
            .Info.Value = Info
            .NumOrder = NumOrder
            .Quantity = 1
            .Store.Value = True
        End With

        Return SOpe.AddNewSSaleMoreInfo(SSaleMoreInfo)

    End Function


End Class
