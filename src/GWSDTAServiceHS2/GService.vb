' Exposes access-control operations (booking, cancelling, blocking, unblocking, consumption
' checks, permission lookup and online status) by overriding the base service's implementation
' hooks and forwarding each request to the Handshake server through a SaleManager and a
' per-company communication view. Each hook maps local identifications or persisted order data to
' server view objects via GetDatacarrierIdView, sends one server call per item, and times the call
' into the session trace. When flow logging is on, it also records the request and response
' traces. Server failures are usually collected into per-item error arrays rather than thrown.
' Only booking escalates to an exception, and only when every sent request failed with a socket
' error.
Imports GDta
Imports GWSDTAService

''' <summary>
''' Subclass whose overrides supply the Handshake-specific behaviour behind the base class's public
''' operations; all state used comes from the session passed to the constructor.
''' </summary>
Public Class GService
  Inherits GWSDTAService.GService

  '**************************************************************
  '* Unblockage
  '**************************************************************

  Public Sub New(ByVal session As GSession)
    MyBase.New(session)
  End Sub

  ''' <summary>
  ''' Unblocks each permission separately and returns only the failures, so an empty array means
  ''' every serial number was unblocked. A serial number with no traceable data carrier is reported
  ''' as PermissionImmutable and never reaches the server.
  ''' </summary>
  Protected Overrides Function UnblockPermissions_Implementation(ByVal requestId As String, ByVal PermissionSerialNumbers() As String) As GWSDTACommon.PermissionError()
    ' The communication view is chosen by the partner's company code and reused for every item in
    ' the loop.
    Dim comView As GDTASaleAPI.ACHandShake.AccessControlCommunicationView = GDataProxy.GetComView(session.partner.CompanyCode.Value)
    Dim manager As New GDTASaleAPI.ACHandShake.SaleManager

    Dim pErrList As New List(Of GWSDTACommon.PermissionError)
    Dim dataCarrier As GDTASaleAPI.DataCarrierIdView = Nothing

    For Each permissionSerialNumber As String In PermissionSerialNumbers
      ' GetDataCarrierFromPermission resets dataCarrier to Nothing before searching, so a stale
      ' carrier from the previous iteration is never reused.
      If Not GetDataCarrierFromPermission(permissionSerialNumber, dataCarrier) Then
        pErrList.Add(New GWSDTACommon.PermissionError(permissionSerialNumber, GetErrorInfo(ErrorCodeEnum.PermissionImmutable)))
        Continue For
      End If
      ' The stopwatch covers only the server call. The elapsed time is logged in seconds with two
      ' decimals and a culture-independent separator, so 1.234 s is written as "1.23s".
      Dim sw As Stopwatch = Stopwatch.StartNew
      Dim validation As GDTASaleAPI.ValidationView = manager.UnblockPermission(comView, dataCarrier, permissionSerialNumber)
      session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from Handshake server (duration={0:0.00}s)", sw.Elapsed.TotalSeconds))
      ' The permission serial number serves as the booker-side request id in both flow traces.
      TraceToBookerFlow(requestId, permissionSerialNumber, validation)
      TraceFromBookerFlow(requestId, permissionSerialNumber, validation)
      ' A false Value means the server refused; its own error code and message are passed through
      ' unchanged.
      If Not validation.Value Then
        pErrList.Add(New GWSDTACommon.PermissionError(permissionSerialNumber, validation.ErrorCode, validation.ErrorMessage))
      End If
    Next permissionSerialNumber

    Return pErrList.ToArray
  End Function

  ''' <summary>
  ''' Blocks each identification for a fixed window from now to one year later. The blocking message
  ''' comes from the item's reason when specified. Failures are returned per identification with the
  ''' server's error.
  ''' </summary>
  Protected Overrides Function BlockIdentifications_Implementation(ByVal requestId As String, ByVal BlockIdentificationCallItems() As GWSDTACommon.BlockIdentificationCallItem) As GWSDTACommon.IdentificationError()
    Dim comView As GDTASaleAPI.ACHandShake.AccessControlCommunicationView = GDataProxy.GetComView(session.partner.CompanyCode.Value)
    Dim manager As New GDTASaleAPI.ACHandShake.SaleManager

    Dim errList As New List(Of GWSDTACommon.IdentificationError)
    Dim identification As GDTASaleAPI.DataCarrierIdView
    For Each bif As GWSDTACommon.BlockIdentificationCallItem In BlockIdentificationCallItems
      ' The web identification is first converted to its persisted form and then to a server
      ' data-carrier view. An unsupported coding throws from GetDatacarrierIdView and aborts the
      ' whole batch.
      identification = GetDatacarrierIdView(GetPersistIdentification(bif.Identification))
      Dim sw As Stopwatch = Stopwatch.StartNew
      ' Now is read twice, so the end is one year after a moment slightly later than the start.
      Dim validation As GDTASaleAPI.ValidationView = manager.BlockDataCarrier(comView, identification, Now, Now.AddYears(1), GetBlockingMessage(bif))
      session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from Handshake server (duration={0:0.00}s)", sw.Elapsed.TotalSeconds))
      ' The data-carrier view's ToString stands in for the booker request id in the flow traces.
      TraceToBookerFlow(requestId, identification.ToString, validation)
      TraceFromBookerFlow(requestId, identification.ToString, validation)
      If Not validation.Value Then
        errList.Add(New GWSDTACommon.IdentificationError(bif.Identification, validation.ErrorCode, validation.ErrorMessage))
      End If
    Next bif

    Return errList.ToArray
  End Function

  ''' <summary>
  ''' Uses the reason's text when the caller set it, otherwise the fixed "Keycard blocked" message
  ''' for identification blocks.
  ''' </summary>
  Private Function GetBlockingMessage(ByVal bif As GWSDTACommon.BlockIdentificationCallItem) As String
    If bif.BlockingReasonSpecified Then
      Return bif.BlockingReason.ToString
    Else
      Return "Keycard blocked"
    End If
  End Function

  ''' <summary>
  ''' Blocks single permissions on their data carrier within a window clamped by
  ''' GetBlockingStartDate and GetBlockingEndDate. Serial numbers without a traceable carrier fail
  ''' with PermissionImmutable and are not sent.
  ''' </summary>
  Protected Overrides Function BlockPermissions_Implementation(ByVal requestId As String, ByVal BlockPermissionCallItems() As GWSDTACommon.BlockPermissionCallItem) As GWSDTACommon.PermissionError()
    Dim comView As GDTASaleAPI.ACHandShake.AccessControlCommunicationView = GDataProxy.GetComView(session.partner.CompanyCode.Value)
    Dim manager As New GDTASaleAPI.ACHandShake.SaleManager

    Dim pErrList As New List(Of GWSDTACommon.PermissionError)
    Dim dataCarrier As GDTASaleAPI.DataCarrierIdView = Nothing

    For Each bpci As GWSDTACommon.BlockPermissionCallItem In BlockPermissionCallItems
      If Not GetDataCarrierFromPermission(bpci.PermissionSerialNumber, dataCarrier) Then
        pErrList.Add(New GWSDTACommon.PermissionError(bpci.PermissionSerialNumber, GetErrorInfo(ErrorCodeEnum.PermissionImmutable)))
        Continue For
      End If
      Dim blockStartDate As Date = GetBlockingStartDate(bpci)
      Dim blockEndDate As Date = GetBlockingEndDate(bpci)
      Dim sw As Stopwatch = Stopwatch.StartNew
      Dim validation As GDTASaleAPI.ValidationView = manager.BlockPermission(comView, dataCarrier, bpci.PermissionSerialNumber, blockStartDate, blockEndDate, GetBlockingMessage(bpci))
      session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from Handshake server (duration={0:0.00}s)", sw.Elapsed.TotalSeconds))
      TraceToBookerFlow(requestId, bpci.PermissionSerialNumber, validation)
      TraceFromBookerFlow(requestId, bpci.PermissionSerialNumber, validation)
      If Not validation.Value Then
        pErrList.Add(New GWSDTACommon.PermissionError(bpci.PermissionSerialNumber, validation.ErrorCode, validation.ErrorMessage))
      End If
    Next bpci

    Return pErrList.ToArray
  End Function

  ''' <summary>
  ''' Permission-block overload of the message helper; its default text differs from the
  ''' identification-block one.
  ''' </summary>
  Private Function GetBlockingMessage(ByVal bpci As GWSDTACommon.BlockPermissionCallItem) As String
    If bpci.BlockingReasonSpecified Then
      Return bpci.BlockingReason.ToString
    Else
      Return "Perm. blocked"
    End If
  End Function

  ''' <summary>
  ''' Keeps the requested start only if it lies in the future. Otherwise, or when unspecified, the
  ''' block starts now. For example, a requested start of yesterday becomes now, while one of next
  ''' week is kept.
  ''' </summary>
  Private Function GetBlockingStartDate(ByVal blockPerm As GWSDTACommon.BlockPermissionCallItem) As Date
    If blockPerm.ValidityStartDateSpecified AndAlso blockPerm.ValidityStartDate > Now Then
      Return blockPerm.ValidityStartDate
    End If
    Return Now
  End Function

  ''' <summary>
  ''' Caps the block end at one year from now. A requested end six months ahead is kept, one two
  ''' years ahead becomes now plus one year, and an unspecified end also defaults to now plus one
  ''' year.
  ''' </summary>
  Private Function GetBlockingEndDate(ByVal blockPerm As GWSDTACommon.BlockPermissionCallItem) As Date
    If blockPerm.ValidityEndDateSpecified AndAlso blockPerm.ValidityEndDate < Now.AddYears(1) Then
      Return blockPerm.ValidityEndDate
    End If
    Return Now.AddYears(1)
  End Function

  ''' <summary>
  ''' Convenience overload for callers that only need the data carrier; the order item found along
  ''' the way is discarded.
  ''' </summary>
  Private Function GetDataCarrierFromPermission(ByVal permissionSerialNumber As String, ByRef dataCarrier As GDTASaleAPI.DataCarrierIdView) As Boolean
    Return GetDataCarrierFromPermission(permissionSerialNumber, Nothing, dataCarrier)
  End Function

  ''' <summary>
  ''' Returns True with the carrier of the first ticket item whose serial number matches and that
  ''' has an identification. It returns False when no ticket order item exists for the serial or no
  ''' matching item carries an identification.
  ''' </summary>
  Private Function GetDataCarrierFromPermission(ByVal permissionSerialNumber As String, ByRef ticketOrderItem As GDTAPersist.TicketOrderItem, ByRef dataCarrier As GDTASaleAPI.DataCarrierIdView) As Boolean
    dataCarrier = Nothing
    If Not GetOrderItemFromPermission(permissionSerialNumber, ticketOrderItem) Then
      Return False
    End If
    For Each ti As GDTAPersist.TicketItem In ticketOrderItem.TicketItems
      If ti.PermissionSerialNumber = permissionSerialNumber And ti.Identification IsNot Nothing Then
        dataCarrier = Me.GetDatacarrierIdView(ti.Identification)
        Return True
      End If
    Next
    Return False
  End Function

  '**************************************************************
  '* Order
  '**************************************************************

  Private Function GetOrderItemFromPermission(ByVal permissionSerialNumber As String, ByRef ticketOrderItem As GDTAPersist.TicketOrderItem) As Boolean
    Dim orderItem As GDTAPersist.AbstractOrderItem = GDTAPersist.AbstractOrderItem.RetrieveFromPermission(session.partner, permissionSerialNumber, GDeclaration.EOperationType.Sale, GDTAPersist.PersistenceDepthEnum.WithoutChild, session.mdb)
    If (orderItem Is Nothing) OrElse Not (TypeOf orderItem Is GDTAPersist.TicketOrderItem) Then
      Return False
    End If

    ticketOrderItem = CType(orderItem, GDTAPersist.TicketOrderItem)
    Return True
  End Function

  ''' <summary>
  ''' Confirms every ticket order item: unknown products get InvalidProduct, uncontrolled products
  ''' are confirmed OK without a server call, and controlled products lacking DTA properties get
  ''' InvalidForSale. Only the remaining items are booked on the server.
  ''' </summary>
  Protected Overrides Sub BookTicketOrderItems_Implementation(ByVal requestId As String, ByVal orderId As String, ByVal sellerId As String, ByVal orderItems As List(Of GDTAPersist.TicketOrderItem))
    ' Starts True and can only be cleared by BookTicketOrderItem. A success, a non-socket error or
    ' a thrown exception clears it.
    Dim allFailedWithSocketError As Boolean = True
    Dim nbRequestSent As Integer = 0

    For Each ti As GDTAPersist.TicketOrderItem In orderItems

      Dim pt As GDTAPersist.PublishedTicket = session.proxy.GetPublishedTicket(ti, GDTAPersist.PersistenceDepthEnum.WithoutChild)
      If pt Is Nothing Then
        SetConfirmations(ti, GetErrorInfo(ErrorCodeEnum.InvalidProduct))
      ElseIf Not pt.IsControlled Then
        SetConfirmations(ti, GetErrorInfo(ErrorCodeEnum.OK))
      ElseIf pt.Properties.Count = 0 Then
        SetConfirmations(ti, GetErrorInfo(ErrorCodeEnum.InvalidForSale))
      Else
        BookTicketOrderItem(requestId, sellerId, ti, pt, nbRequestSent, allFailedWithSocketError)
      End If

    Next ti

    ' Throws only if at least one request reached the server and all of them failed with a socket
    ' error. Two items both returning ConnectionRefused give nbRequestSent=2 with the flag still
    ' True, so the call throws. If every item was uncontrolled, nbRequestSent stays 0 and nothing
    ' is thrown.
    If nbRequestSent > 0 And allFailedWithSocketError Then
      Throw New Exception("Handshake server is not reachable")
    End If
  End Sub

  ''' <summary>
  ''' Books each ticket item of one order item and records a confirmation on every item. It updates
  ''' the caller's request counter and socket-failure flag by reference.
  ''' </summary>
  Private Sub BookTicketOrderItem(ByVal requestId As String, ByVal sellerId As String, ByVal ticketOrderItem As GDTAPersist.TicketOrderItem, ByVal pt As GDTAPersist.PublishedTicket, ByRef nbRequestSent As Integer, ByRef allFailedWithSocketError As Boolean)
    For Each tif As GDTAPersist.TicketItem In ticketOrderItem.TicketItems
      ' Items booked without identification are confirmed OK immediately and are neither sent nor
      ' counted.
      If tif.IsBookingWithoutIdentification Then
        SetConfirmation(tif, GetErrorInfo(ErrorCodeEnum.OK))
        Continue For
      End If
      Try
        Dim validation As GDTASaleAPI.ValidationView = BookTicketItem(sellerId, ticketOrderItem, tif, pt)
        ' Counted only after BookTicketItem returns; an exception skips the increment but still
        ' clears the socket flag in the Catch block.
        nbRequestSent += 1
        With validation
          TraceToBookerFlow(requestId, tif.Id, validation)
          TraceFromBookerFlow(requestId, tif.Id, validation)
          If .Value Then
            ' On success, the server's validation id is stored with the confirmation.
            SetConfirmation(tif, GetErrorInfo(ErrorCodeEnum.OK), .ValidationId)
            allFailedWithSocketError = False
          Else
            SetConfirmation(tif, New GWSDTACommon.ErrorInformation(.ErrorCode, .ErrorMessage))
            ' The flag stays True only while every failure so far has carried a socket error code.
            allFailedWithSocketError = allFailedWithSocketError AndAlso IsSocketErrorCode(.ErrorCode)
          End If
        End With
      Catch ex As Exception
        ' Any exception, including an unsupported identification or a missing serial counter,
        ' becomes an ExternalSystemError confirmation for this item alone, so the loop continues
        ' with the next one.
        SetConfirmation(tif, New GWSDTACommon.ErrorInformation(ErrorCodeEnum.ExternalSystemError, ex.Message))
        allFailedWithSocketError = False
      End Try
    Next tif
  End Sub

  ''' <summary>
  ''' Builds the server order-item view from the persisted order data and sends one booking request.
  ''' Validity starts at the order item's ValidFrom when specified, otherwise at now.
  ''' </summary>
  Private Function BookTicketItem(ByVal sellerId As String, ByVal ticketOrderItem As GDTAPersist.TicketOrderItem, ByVal ticketItem As GDTAPersist.TicketItem, ByVal pt As GDTAPersist.PublishedTicket) As GDTASaleAPI.ValidationView
    Dim comView As GDTASaleAPI.ACHandShake.AccessControlCommunicationView = GDataProxy.GetComView(session.partner.CompanyCode.Value)
    Dim manager As New GDTASaleAPI.ACHandShake.SaleManager

    Dim oiv As New GDTASaleAPI.OrderItemView
    With oiv
      .DatacarrierId = GetDatacarrierIdView(ticketItem.Identification)
      If ticketOrderItem.ValidFromSpecified Then
        .ValidityStartDate = ticketOrderItem.ValidFrom
      Else
        .ValidityStartDate = Now
      End If
      .DepositTicket = ticketOrderItem.IsDepotTicket
      ' The B2B customer code is empty when no partner B2B record matches the seller.
      .G7B2BCustomerId = GetB2BCode(sellerId)
      .G7PermissionId.CompanyCode = session.partner.CashDeskCompanyCode.Value
      .G7PermissionId.CashDeskCode = session.partner.CashDeskCode.Value
      ' A fresh counter value is drawn before the server call, so a refused booking still consumes
      ' a serial number.
      .G7PermissionId.SerialNumber = GetNewSerialNumber()
      .G7PermissionId.Upid = ticketItem.PermissionSerialNumber
      .Photo = ticketItem.Photo
      'mettre les DTA properties = publishedTicket.Properties
      'mettre les OrderItem Attributes et les DataCarrier Attributes
      For Each att As GDTAPersist.AbstractAttribute In ticketOrderItem.Attributes
        If TypeOf att Is GDTAPersist.StringAttribute And Not .Attributes.ExistItem(att.Key) Then
          .Attributes.Add(New GDTASaleAPI.StringPropertyView(att.Key, CType(att, GDTAPersist.StringAttribute).Value), att.Key)
        End If
      Next
      For Each att As GDTAPersist.AbstractAttribute In ticketItem.Attributes
        If TypeOf att Is GDTAPersist.StringAttribute And Not .Attributes.ExistItem(att.Key) Then
          .Attributes.Add(New GDTASaleAPI.StringPropertyView(att.Key, CType(att, GDTAPersist.StringAttribute).Value), att.Key)
        End If
      Next
      ' Every published property of the product is copied as a DTA property keyed by its own key.
      For Each pp As GDTAPersist.PublishedProperty In pt.Properties
        .DTAProperties.Add(New GDTASaleAPI.StringPropertyView(pp.Key, pp.Value), pp.Key)
      Next
    End With
    Dim sw As Stopwatch = Stopwatch.StartNew
    'validation 
    Dim resultView As GDTASaleAPI.ValidationView = manager.BookOrderItem(comView, oiv)
    session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from Handshake server (duration={0:0.00}s)", sw.Elapsed.TotalSeconds))
    Return resultView

  End Function


  ''' <summary>
  ''' Converts a persisted identification into the server's data-carrier view. Chip descriptors keep
  ''' their chip type, serial number and Luhn number with batch symbology. Barcodes get a serial
  ''' derived from the barcode string and a Luhn digit computed from it. Any other identification
  ''' type, or a barcode symbology other than CODE_128 or CODE_39, falls through to the exception.
  ''' </summary>
  Private Function GetDatacarrierIdView(ByVal Identification As GDTAPersist.AbstractIdentification) As GDTASaleAPI.DataCarrierIdView
    If TypeOf Identification Is GDTAPersist.DataCarrierDescriptor Then
      Dim dc As GDTAPersist.DataCarrierDescriptor = DirectCast(Identification, GDTAPersist.DataCarrierDescriptor)
      ' The chip id is converted to Integer first and then cast to the device chip-type enum.
      Return New GDTASaleAPI.DataCarrierIdView(CType(CInt(dc.ChipId), GDevice.GDeclaration.EChipType), dc.SerialNumber, dc.LuhnNumber.ToString, GDTASaleAPI.SymbologyEnum.Batch)
    ElseIf TypeOf Identification Is GDTAPersist.BarcodeIdentification Then
      Dim barcodeId As GDTAPersist.BarcodeIdentification = DirectCast(Identification, GDTAPersist.BarcodeIdentification)

      Dim serialNumber As String = GetBarcodeSerialNumber(barcodeId.Identificator)
      ' The check digit is recomputed from the derived serial number rather than read from the
      ' barcode.
      Dim luhnNumber As String = GBasic.GGBasic.LuhnCheck("12", serialNumber).ToString()
      Select Case barcodeId.Symbology
        Case GDTAPersist.BarcodeSymbologyEnum.CODE_128
          Return New GDTASaleAPI.DataCarrierIdView(GDevice.GDeclaration.EChipType.Barcode, serialNumber, luhnNumber, GDTASaleAPI.SymbologyEnum.Code128)
        Case GDTAPersist.BarcodeSymbologyEnum.CODE_39
          Return New GDTASaleAPI.DataCarrierIdView(GDevice.GDeclaration.EChipType.Barcode, serialNumber, luhnNumber, GDTASaleAPI.SymbologyEnum.Code39)
      End Select
    End If
    Throw New Exception(GetErrorInfo(ErrorCodeEnum.InvalidIdentificationCoding).ErrorMessage)
  End Function

  Private Function GetBarcodeSerialNumber(ByVal identificator As String) As String
    Dim barcodeId As GKDLibCS.Coding.Handshake.bm_HS2 = GKDLibCS.Coding.Handshake.bm_HS2.FromBarcodeString(identificator)
    ' Concatenates a zero-padded 3-digit cash-desk id and 7-digit ticket id. Cash desk 5 and
    ' ticket 1234 give "0050001234". Formatting pads but never truncates, so an id wider than its
    ' width lengthens the result.
    Return barcodeId.CashDeskID.ToString("000") & barcodeId.TicketID.ToString("0000000")
    'HS1: (int CashDeskID (3) + int TicketID (4)) * 10 (for Luhn number)
    'HS2: (int CashDeskID (3) + int TicketID (7)) 
  End Function

  ''' <summary>
  ''' Compares the server's integer error code with three socket error values; any other code counts
  ''' as a non-socket failure.
  ''' </summary>
  Private Shared Function IsSocketErrorCode(ByVal errorNumber As Integer) As Boolean
    Select Case errorNumber
      Case Net.Sockets.SocketError.ConnectionRefused, Net.Sockets.SocketError.TimedOut, Net.Sockets.SocketError.HostNotFound
        Return True
      Case Else
        Return False
    End Select
  End Function

  ''' <summary>
  ''' Takes the next value of the partner's serial-number counter. A result of -1 is treated as a
  ''' missing counter and raises an exception naming the key.
  ''' </summary>
  Private Function GetNewSerialNumber() As Integer
    Dim counterKey As String = GSynchronizer.GetSerialNumberCounterKey(session.partner)
    Dim serialNumber As Integer = GSynchronizer.GetNewCounterValue(counterKey, session.mdb)
    If serialNumber = -1 Then
      Throw New Exception("Counter value not found (" & counterKey & ")")
    End If
    Return serialNumber  '= Numeric Barcode Media
  End Function

  ''' <summary>
  ''' Looks up the B2B record for the partner and seller and returns its contract customer code, or
  ''' an empty string when none is found.
  ''' </summary>
  Private Function GetB2BCode(ByVal sellerId As String) As String
    Dim partnerB2B As New GPartnerB2B

    If Not partnerB2B.Find(session.partner.CompanyCode, session.partner.Code, New GBasic.GBString(sellerId), session.mdb) Then
      Return String.Empty
    End If
    Return partnerB2B.ContractCustomer_Code.Value
  End Function

  ''' <summary>
  ''' Cancels every ticket item of a controlled order item and returns only the server's refusals.
  ''' Non-controlled products return an empty array without any server call.
  ''' </summary>
  Protected Overrides Function CancelTicketOrderItem_Implementation(ByVal requestId As String, ByVal ticketOrderItem As GDTAPersist.TicketOrderItem) As GWSDTACommon.CancelationError()
    Dim comView As GDTASaleAPI.ACHandShake.AccessControlCommunicationView = GDataProxy.GetComView(session.partner.CompanyCode.Value)
    Dim manager As New GDTASaleAPI.ACHandShake.SaleManager

    Dim validation As GDTASaleAPI.ValidationView = Nothing
    Dim cErrList As New List(Of GWSDTACommon.CancelationError)

    ' A missing order item is rejected first, then the product is looked up. Uncontrolled products
    ' need no server call and return an empty error list.
    If ticketOrderItem Is Nothing Then
      ' A missing order item yields a single error with no item id or reservation number.
      Return New GWSDTACommon.CancelationError() {New GWSDTACommon.CancelationError(Nothing, Nothing, GetErrorInfo(ErrorCodeEnum.NoItemFoundWithId))}
    End If
    Dim pt As GDTAPersist.PublishedTicket = session.proxy.GetPublishedTicket(ticketOrderItem, GDTAPersist.PersistenceDepthEnum.WithoutChild)
    If pt Is Nothing Then
      ' When the product cannot be resolved, every ticket item is rejected with the same error via
      ' GetRejectedCancelation.
      Return GetRejectedCancelation(ticketOrderItem, GetErrorInfo(ErrorCodeEnum.InvalidProduct))
    End If

    If pt.IsControlled Then

      If pt.Properties.Count = 0 Then
        Return GetRejectedCancelation(ticketOrderItem, GetErrorInfo(ErrorCodeEnum.InvalidForSale))
      End If

      For Each tif As GDTAPersist.TicketItem In ticketOrderItem.TicketItems
        Dim oiv As New GDTASaleAPI.OrderItemView
        With oiv
          .DatacarrierId = GetDatacarrierIdView(tif.Identification)
          For Each pp As GDTAPersist.PublishedProperty In pt.Properties
            .DTAProperties.Add(New GDTASaleAPI.StringPropertyView(pp.Key, pp.Value), pp.Key)
          Next
          .ValidityStartDate = ticketOrderItem.ValidFrom
          .G7PermissionId.CompanyCode = session.partner.CashDeskCompanyCode.Value
          .G7PermissionId.CashDeskCode = session.partner.CashDeskCode.Value
          ' The stored reservation number is converted with CInt, which throws for non-numeric
          ' text. The exception is not caught in this method.
          .G7PermissionId.SerialNumber = CInt(tif.ACReservationNumber)
          .G7PermissionId.Upid = tif.PermissionSerialNumber
        End With
        Dim sw As Stopwatch = Stopwatch.StartNew
        validation = manager.CancelOrderItem(comView, oiv)
        session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from Handshake server (duration={0:0.00}s)", sw.Elapsed.TotalSeconds))
        TraceToBookerFlow(requestId, tif.Id, validation)
        TraceFromBookerFlow(requestId, tif.Id, validation)
        If Not validation.Value Then
          ' Each refusal keeps the ticket item id and reservation number so the caller can tell
          ' which item failed.
          cErrList.Add(New GWSDTACommon.CancelationError(tif.Id, tif.ACReservationNumber, validation.ErrorCode, validation.ErrorMessage))
        End If

      Next tif
    End If

    Return cErrList.ToArray
  End Function

  ''' <summary>
  ''' Builds one cancellation error per ticket item, all sharing the given error information.
  ''' </summary>
  Private Function GetRejectedCancelation(ByVal ticketOrderItem As GDTAPersist.TicketOrderItem, ByVal errInfo As GWSDTACommon.ErrorInformation) As GWSDTACommon.CancelationError()
    Dim cErrList As New List(Of GWSDTACommon.CancelationError)
    For Each tif As GDTAPersist.TicketItem In ticketOrderItem.TicketItems
      cErrList.Add(New GWSDTACommon.CancelationError(tif.Id, tif.ACReservationNumber, errInfo))
    Next
    Return cErrList.ToArray
  End Function

  '**************************************************************
  '* Information
  '**************************************************************

  Protected Overrides Function CheckOnlineStatus_Implementation(ByVal requestId As String) As GWSDTACommon.AccessLocationItem()
    Dim manager As New GDTASaleAPI.ACHandShake.SaleManager

    Dim AccessLocationItemList As New List(Of GWSDTACommon.AccessLocationItem)
    Dim sw As Stopwatch = Stopwatch.StartNew
    Dim locList As List(Of GDTASaleAPI.LocationStatusView) = manager.CheckOnlineDTALocations(GDataProxy.GetComView(session.partner.CompanyCode.Value))
    session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from Handshake server (duration={0:0.00}s)", sw.Elapsed.TotalSeconds))
    ' The location list is traced directly through the session, outside the IsFlowLog-guarded
    ' helpers used elsewhere.
    session.TraceFromBookerFlow(requestId, locList)
    If Not locList Is Nothing AndAlso locList.Count > 0 Then
      Dim accessLocationItem As New GWSDTACommon.AccessLocationItem
      accessLocationItem.AccessLoccationId = session.partner.CompanyCode.Value
      accessLocationItem.SystemOnlineFlag = locList(0).Status
      AccessLocationItemList.Add(accessLocationItem)
    End If

    Return AccessLocationItemList.ToArray
  End Function

  ''' <summary>
  ''' Probes each identifier with a cancel validation to infer consumption. Identifiers with an
  ''' unknown product, a product without DTA properties, or a non-numeric reservation id are only
  ''' audit-logged and skipped, so the result can be shorter than the input.
  ''' </summary>
  Protected Overrides Function CheckIdentifiersConsumptionStatus_Implementation(ByVal requestId As String, ByVal identifiers As List(Of GDTAPersist.ConsumptionIdentifier)) As GWSDTACommon.ConsumptionItem()
    Dim comView As GDTASaleAPI.ACHandShake.AccessControlCommunicationView = GDataProxy.GetComView(session.partner.CompanyCode.Value)

    Dim ciList As New List(Of GWSDTACommon.ConsumptionItem)
    Dim validation As GDTASaleAPI.ValidationView = Nothing
    Dim manager As New GDTASaleAPI.ACHandShake.SaleManager
    Dim reservationId As Integer

    Dim pt As GDTAPersist.PublishedTicket
    For Each ci As GDTAPersist.ConsumptionIdentifier In identifiers
      Dim itf As GDTAPersist.ConsumptionIdentifier = ci
      pt = session.proxy.GetPublishedTicket(itf.ProductId, itf.ConsumerCategoryId, itf.PriceCategoryId, GDTAPersist.PersistenceDepthEnum.WithoutChild)
      If pt Is Nothing Then
        session.AddNewAuditLog(LogLevel.Error, GetErrorInfo(ErrorCodeEnum.InvalidProduct).ErrorMessage)
        Continue For
      End If
      If pt.Properties.Count = 0 Then
        session.AddNewAuditLog(LogLevel.Error, GetErrorInfo(ErrorCodeEnum.InvalidForSale).ErrorMessage)
        Continue For
      End If
      ' TryParse overwrites reservationId on every pass, so no value carries over from a previous
      ' identifier.
      If Not Integer.TryParse(ci.ACReservationId, reservationId) Then
        session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId("Invalid numeric reservation number", ci.ACReservationId))
        Continue For
      End If
      Dim oiv As New GDTASaleAPI.OrderItemView
      With oiv
        .DatacarrierId = GetDatacarrierIdView(ci.Identification)
        For Each pp As GDTAPersist.PublishedProperty In pt.Properties
          .DTAProperties.Add(New GDTASaleAPI.StringPropertyView(pp.Key, pp.Value), pp.Key)
        Next
        .G7PermissionId.CompanyCode = session.partner.CashDeskCompanyCode.Value
        .G7PermissionId.CashDeskCode = session.partner.CashDeskCode.Value
        .G7PermissionId.SerialNumber = reservationId
        .G7PermissionId.Upid = ci.PermissionSerialNumber
      End With
      Dim sw As Stopwatch = Stopwatch.StartNew
      validation = manager.ValidateCancelOrderItem(comView, oiv)
      session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from Handshake server (duration={0:0.00}s)", sw.Elapsed.TotalSeconds))
      TraceToBookerFlow(requestId, ci.TicketItemId, validation)
      TraceFromBookerFlow(requestId, ci.TicketItemId, validation)
      ' A refused cancel validation is read as consumed and an accepted one as issued.
      ciList.Add(New GWSDTACommon.ConsumptionItem(itf.TicketItemId, itf.ReservationId, GetPermissionStatus(Not validation.Value)))
    Next ci
    Return ciList.ToArray
  End Function

  Private Function GetPermissionStatus(ByVal consumed As Boolean) As GWSDTACommon.PermissionStatusEnum
    If consumed Then
      Return GWSDTACommon.PermissionStatusEnum.Consumed
    End If
    Return GWSDTACommon.PermissionStatusEnum.Issued
  End Function

  ''' <summary>
  ''' Resolves a permission from the local order data, fetches its live state from the server and
  ''' combines both. It returns Nothing and writes an audit entry when the order item, carrier,
  ''' order, server answer or product is missing. When the server succeeds but supplies no
  ''' permission, it returns Nothing without a log entry.
  ''' </summary>
  Protected Overrides Function GetPermission_Implementation(ByVal requestId As String, ByVal permissionSerialNumber As String) As GWSDTACommon.Permission
    Dim dataCarrier As GDTASaleAPI.DataCarrierIdView = Nothing
    Dim ticketOrderItem As GDTAPersist.TicketOrderItem = Nothing
    Dim order As GDTAPersist.Order = Nothing
    Dim permission As GDTASaleAPI.PermissionView = Nothing
    Dim validationView As GDTASaleAPI.ValidationView = Nothing

    If Not GetDataCarrierFromPermission(permissionSerialNumber, ticketOrderItem, dataCarrier) OrElse Not GetOrderFromOrderItem(ticketOrderItem, order) Then
      session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId(GetErrorInfo(ErrorCodeEnum.PermissionImmutable).ErrorMessage, permissionSerialNumber))
      Return Nothing
    End If

    ' On failure the audit message uses the server's error text together with the serial number.
    If Not GetHandShakePermission(requestId, permissionSerialNumber, dataCarrier, validationView, permission) Then
      session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId(validationView.ErrorMessage, permissionSerialNumber))
      Return Nothing
    End If
    If permission Is Nothing Then
      Return Nothing
    End If

    ' The product is loaded with children here, unlike the booking paths.
    Dim pt As GDTAPersist.PublishedTicket = session.proxy.GetPublishedTicket(ticketOrderItem, GDTAPersist.PersistenceDepthEnum.WithChild)
    If pt Is Nothing Then
      session.AddNewAuditLog(LogLevel.Error, GetErrorInfo(ErrorCodeEnum.InvalidProduct).ErrorMessage)
      Return Nothing
    End If

    Return GetPermissionData(order, pt, permissionSerialNumber, permission)
  End Function

  ''' <summary>
  ''' Calls the server for one permission. The permission comes back through hshPermission and the
  ''' validation through validationView, so the caller can read the error text. The result is the
  ''' validation's Value.
  ''' </summary>
  Private Function GetHandShakePermission(ByVal requestId As String, ByVal permissionSerialNumber As String, ByVal dataCarrier As GDTASaleAPI.DataCarrierIdView, ByRef validationView As GDTASaleAPI.ValidationView, ByRef hshPermission As GDTASaleAPI.PermissionView) As Boolean
    Dim comView As GDTASaleAPI.ACHandShake.AccessControlCommunicationView = GDataProxy.GetComView(session.partner.CompanyCode.Value)
    Dim manager As New GDTASaleAPI.ACHandShake.SaleManager

    Dim sw As Stopwatch = Stopwatch.StartNew
    validationView = manager.GetPermission(comView, dataCarrier, permissionSerialNumber, hshPermission)
    session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from Handshake server (duration={0:0.00}s)", sw.Elapsed.TotalSeconds))
    TraceToBookerFlow(requestId, validationView)
    TraceFromBookerFlow(requestId, validationView)

    Return validationView.Value
  End Function

  ''' <summary>
  ''' Merges local and server data. The validity category comes from the product, usage and validity
  ''' dates come from the server, and ExpiryDate repeats ValidTo.
  ''' </summary>
  Private Function GetPermissionData(ByVal order As GDTAPersist.Order, ByVal publishedTicket As GDTAPersist.PublishedTicket, ByVal permissionSerialNumber As String, ByVal hshPermission As GDTASaleAPI.PermissionView) As GWSDTACommon.Permission
    Return New GWSDTACommon.Permission With {.SerialNumber = permissionSerialNumber, _
                                             .ValidityCategoryId = publishedTicket.ValidityCategoryId, _
                                             .IsUsed = hshPermission.PermissionUsed, _
                                             .ValidFrom = hshPermission.ValidFrom, _
                                             .ValidTo = hshPermission.ValidTo, _
                                             .ExpiryDate = hshPermission.ValidTo, _
                                             .HistoryList = GetPermissionHistoryList(order, permissionSerialNumber, hshPermission), _
                                             .ValueInfoList = GetValueInfoList(hshPermission)}
  End Function

  ''' <summary>
  ''' Reports the first purchased quantity that is positive, checking days, then points, then
  ''' minutes. Purchased 0 days and 10 points with 4 remaining gives one point entry of 10 purchased
  ''' and 4 remaining. When none is positive, it returns Nothing instead of an empty array.
  ''' </summary>
  Private Function GetValueInfoList(ByVal hshPermission As GDTASaleAPI.PermissionView) As GWSDTACommon.ValueInfo()
    Dim vInfoList As New List(Of GWSDTACommon.ValueInfo)
    Dim vInfo As New GWSDTACommon.ValueInfo
    Dim VPurchase As GWSDTACommon.Value
    Dim VRemaining As GWSDTACommon.Value

    If hshPermission.PurchasedDays > 0 Then
      VPurchase = New GWSDTACommon.Value(hshPermission.PurchasedDays, GWSDTACommon.ValueUnitEnum.Day)
      VRemaining = New GWSDTACommon.Value(hshPermission.RemainingDays, GWSDTACommon.ValueUnitEnum.Day)
      vInfoList.Add(New GWSDTACommon.ValueInfo(VPurchase, Nothing, VRemaining))
    ElseIf hshPermission.PurchasedPoints > 0 Then
      VPurchase = New GWSDTACommon.Value(hshPermission.PurchasedPoints, GWSDTACommon.ValueUnitEnum.Point)
      VRemaining = New GWSDTACommon.Value(hshPermission.RemainingPoints, GWSDTACommon.ValueUnitEnum.Point)
      vInfoList.Add(New GWSDTACommon.ValueInfo(VPurchase, Nothing, VRemaining))
    ElseIf hshPermission.PurchasedTime > 0 Then
      VPurchase = New GWSDTACommon.Value(hshPermission.PurchasedTime, GWSDTACommon.ValueUnitEnum.Minute)
      VRemaining = New GWSDTACommon.Value(hshPermission.RemainingTime, GWSDTACommon.ValueUnitEnum.Minute)
      vInfoList.Add(New GWSDTACommon.ValueInfo(VPurchase, Nothing, VRemaining))
    End If
    ' A non-zero count converts to True, so the array is returned only when an entry was added.
    If vInfoList.Count Then
      Return vInfoList.ToArray
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Starts the history with a sale entry stamped with the order's insert date, then adds one
  ''' passage entry per server transaction. Each passage entry carries a fixed English location
  ''' text.
  ''' </summary>
  Private Function GetPermissionHistoryList(ByVal order As GDTAPersist.Order, ByVal permissionSerialNumber As String, ByVal hshPermission As GDTASaleAPI.PermissionView) As GWSDTACommon.HistoryEntry()
    Dim hist As New List(Of GWSDTACommon.HistoryEntry)
    hist.Add(New GWSDTACommon.SalesHistoryEntry(permissionSerialNumber, GWSDTACommon.UsageEnum.Sale, order.InsertDate.Value))
    For Each t As GDTASaleAPI.TransactionView In hshPermission.colTransactions
      Dim entry As New GWSDTACommon.AccessHistoryEntry
      With entry
        .Id = t.TransactionId.ToString
        .Usage = GWSDTACommon.UsageEnum.Passage
        .UsageTime = t.TransactionDate
        .EnteredLocationName = New GWSDTACommon.LocalizedText() {New GWSDTACommon.LocalizedText() With {.LanguageCode = GWSDTACommon.LanguageCodeEnum.en, .Text = "Entered Location"}}
        hist.Add(entry)
      End With

    Next
    Return hist.ToArray
  End Function

  ''' <summary>
  ''' Loads the order owning the item with its children and reports whether one was found.
  ''' </summary>
  Private Function GetOrderFromOrderItem(ByRef ticketOrderItem As GDTAPersist.TicketOrderItem, ByRef order As GDTAPersist.Order) As Boolean
    order = GDTAPersist.Order.Retrieve(session.partner, ticketOrderItem, GDTAPersist.PersistenceDepthEnum.WithChild, session.mdb)
    Return Not (order Is Nothing)
  End Function

  ''' <summary>
  ''' Lists the server's permissions for an identification within the optional date range and
  ''' enriches each one with local order and product data. Permissions with no local order item, no
  ''' order or no product are audit-logged and skipped. An empty outcome returns Nothing, not an
  ''' empty array.
  ''' </summary>
  Protected Overrides Function GetPermissions_Implementation(ByVal requestId As String, ByVal identification As GWSDTACommon.Identification, ByVal StartDate As Date, ByVal StartDateSpecified As Boolean, ByVal EndDate As Date, ByVal EndDateSpecified As Boolean, ByVal OnlyValidOnes As Boolean) As GWSDTACommon.Permission()
    Dim hshPermissions As List(Of GDTASaleAPI.PermissionView) = Nothing
    Dim wsPermissions As New List(Of GWSDTACommon.Permission)
    Dim validationView As GDTASaleAPI.ValidationView = Nothing

    ' A missing identification is rejected before any server call.
    If identification Is Nothing Then
      session.AddNewAuditLog(LogLevel.Error, GetErrorInfo(ErrorCodeEnum.InvalidIdentificationCoding).ErrorMessage)
      Return Nothing
    End If

    If Not GetHandShakePermissions(requestId, identification, StartDate, StartDateSpecified, EndDate, EndDateSpecified, OnlyValidOnes, validationView, hshPermissions) Then
      session.AddNewAuditLog(LogLevel.Error, validationView.ErrorMessage)
      Return Nothing
    End If

    For Each hshPermission As GDTASaleAPI.PermissionView In hshPermissions
      Dim ticketOrderItem As GDTAPersist.TicketOrderItem = Nothing
      Dim order As GDTAPersist.Order = Nothing

      If Not GetOrderItemFromPermission(hshPermission.UPId, ticketOrderItem) OrElse Not GetOrderFromOrderItem(ticketOrderItem, order) Then
        session.AddNewAuditLog(LogLevel.Error, GLogMaker.GetStateWithId(GetErrorInfo(ErrorCodeEnum.PermissionImmutable).ErrorMessage, hshPermission.UPId))
        Continue For
      End If

      Dim pt As GDTAPersist.PublishedTicket = session.proxy.GetPublishedTicket(ticketOrderItem, GDTAPersist.PersistenceDepthEnum.WithChild)
      If pt Is Nothing Then
        session.AddNewAuditLog(LogLevel.Error, GetErrorInfo(ErrorCodeEnum.InvalidProduct).ErrorMessage)
        Continue For
      End If

      wsPermissions.Add(GetPermissionData(order, pt, hshPermission.UPId, hshPermission))
    Next hshPermission

    If wsPermissions.Count Then
      Return wsPermissions.ToArray
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Unspecified start or end dates are sent as Nothing rather than as the default dates passed in.
  ''' The permission list is returned by reference and the validation's Value is the result.
  ''' </summary>
  Private Function GetHandShakePermissions(ByVal requestId As String, ByVal identification As GWSDTACommon.Identification, ByVal startDate As Date, ByVal startDateSpecified As Boolean, ByVal endDate As Date, ByVal endDateSpecified As Boolean, ByVal onlyValidOnes As Boolean, ByRef validationView As GDTASaleAPI.ValidationView, ByRef hshPermissions As List(Of GDTASaleAPI.PermissionView)) As Boolean
    Dim comView As GDTASaleAPI.ACHandShake.AccessControlCommunicationView = GDataProxy.GetComView(session.partner.CompanyCode.Value)
    ' An unsupported identification coding throws here, before the server is contacted.
    Dim dataCarrier As GDTASaleAPI.DataCarrierIdView = Me.GetDatacarrierIdView(GetPersistIdentification(identification))
    Dim manager As New GDTASaleAPI.ACHandShake.SaleManager
    Dim sDate As GBasic.GBDate = Nothing
    If startDateSpecified Then
      sDate = New GBasic.GBDate(startDate)
    End If
    Dim eDate As GBasic.GBDate = Nothing
    If endDateSpecified Then
      eDate = New GBasic.GBDate(endDate)
    End If

    Dim sw As Stopwatch = Stopwatch.StartNew
    validationView = manager.GetPermissions(comView, dataCarrier, sDate, eDate, onlyValidOnes, hshPermissions)
    session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from Handshake server (duration={0:0.00}s)", sw.Elapsed.TotalSeconds))
    TraceToBookerFlow(requestId, validationView)
    TraceFromBookerFlow(requestId, validationView)

    Return validationView.Value
  End Function



  '**************************************************************
  '* Unblockage
  '**************************************************************

  Protected Overrides Function UnblockIdentifications_Implementation(ByVal requestId As String, ByVal identifications() As GWSDTACommon.Identification) As GWSDTACommon.IdentificationError()
    Dim comView As GDTASaleAPI.ACHandShake.AccessControlCommunicationView = GDataProxy.GetComView(session.partner.CompanyCode.Value)
    Dim manager As New GDTASaleAPI.ACHandShake.SaleManager

    Dim errList As New List(Of GWSDTACommon.IdentificationError)
    Dim identification As GDTASaleAPI.DataCarrierIdView
    For Each i As GWSDTACommon.Identification In identifications
      identification = Me.GetDatacarrierIdView(GetPersistIdentification(i))
      Dim sw As Stopwatch = Stopwatch.StartNew
      Dim validation As GDTASaleAPI.ValidationView = manager.UnblockDataCarrier(comView, identification)
      session.Trace(LogLevel.Info, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Got answer from Handshake server (duration={0:0.00}s)", sw.Elapsed.TotalSeconds))
      TraceToBookerFlow(requestId, identification.ToString, validation)
      TraceFromBookerFlow(requestId, identification.ToString, validation)
      If Not validation.Value Then
        errList.Add(New GWSDTACommon.IdentificationError(i, validation.ErrorCode, validation.ErrorMessage))
      End If
    Next i

    Return errList.ToArray
  End Function

  ''' <summary>
  ''' Writes the outgoing server trace only when flow logging is on; this overload passes the trace
  ''' unformatted.
  ''' </summary>
  Private Sub TraceToBookerFlow(ByVal requestId As String, ByVal validation As GDTASaleAPI.ValidationView)
    If session.IsFlowLog Then
      session.TraceToBookerFlow(requestId, validation.TraceSend)
    End If
  End Sub

  ''' <summary>
  ''' Overload with a booker request id; the outgoing trace is prefixed with an XML declaration by
  ''' FormatTrace.
  ''' </summary>
  Private Sub TraceToBookerFlow(ByVal requestId As String, ByVal bookerRequestId As String, ByVal validation As GDTASaleAPI.ValidationView)
    If session.IsFlowLog Then
      session.TraceToBookerFlow(requestId, bookerRequestId, FormatTrace(validation.TraceSend))
    End If
  End Sub

  ''' <summary>
  ''' Writes the server's response trace, formatted, only when flow logging is on.
  ''' </summary>
  Private Sub TraceFromBookerFlow(ByVal requestId As String, ByVal validation As GDTASaleAPI.ValidationView)
    If session.IsFlowLog Then
      session.TraceFromBookerFlow(requestId, FormatTrace(validation.TraceReceive))
    End If
  End Sub

  Private Sub TraceFromBookerFlow(ByVal requestId As String, ByVal bookerRequestId As String, ByVal validation As GDTASaleAPI.ValidationView)
    If session.IsFlowLog Then
      session.TraceFromBookerFlow(requestId, bookerRequestId, FormatTrace(validation.TraceReceive))
    End If
  End Sub

  ''' <summary>
  ''' Prepends a UTF-8 XML declaration line to the raw trace and ends each part with a line break.
  ''' </summary>
  Private Function FormatTrace(ByVal trace As String) As String
    Dim sz As New System.Text.StringBuilder
    sz.AppendLine("<?xml version=""1.0"" encoding=""utf-8""?>")
    sz.AppendLine(trace)
    Return sz.ToString
  End Function



End Class
