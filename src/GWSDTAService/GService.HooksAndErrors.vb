' Holds the shared pieces of the service: the session that every operation reads its partner,
' contract, database and logging from, the abstract back-end hooks a derived class supplies, and
' the numeric error codes with their messages. The public operations trace and log around each
' hook, pass a request id into it and turn the codes here into ErrorInformation values returned to
' callers. The constructor must set the session before any operation runs, since the operations
' read it throughout.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Xml.Serialization

Partial Public Class GService
    ''' <summary>
    ''' Set once by the constructor and never replaced here. It gives access to the partner, the
    ''' partner contract (pc), the database handle (mdb), transaction locks and the trace and audit
    ''' logs.
    ''' </summary>
    Protected session As GSession

    ''' <summary>
    ''' Back-end hooks implemented by a derived class. Each receives a request id chosen by the
    ''' calling public method. That id is a new GUID for most calls, the permission serial number
    ''' for GetPermission and the ticket order item id for cancellations, so traces and back-end
    ''' calls can be matched.
    ''' </summary>
    Protected MustOverride Function CancelTicketOrderItem_Implementation(ByVal requestId As String, ByVal ticketOrderItem As GDta.GDTAPersist.TicketOrderItem) As GWSDTACommon.CancelationError()
    Protected MustOverride Function GetPermission_Implementation(ByVal requestId As String, ByVal PermissionSerialNumber As String) As GWSDTACommon.Permission
    Protected MustOverride Function GetPermissions_Implementation(ByVal requestId As String, ByVal Identification As GWSDTACommon.Identification, ByVal StartDate As Date, ByVal StartDateSpecified As Boolean, ByVal EndDate As Date, ByVal EndDateSpecified As Boolean, ByVal OnlyValidOnes As Boolean) As GWSDTACommon.Permission()
    ''' <summary>
    ''' The wrappers compute successes as input count minus returned error count and read Length
    ''' directly. So this hook and the three other blocking hooks must return an empty array, not
    ''' Nothing, when everything succeeds.
    ''' </summary>
    Protected MustOverride Function UnblockIdentifications_Implementation(ByVal requestId As String, ByVal Identifications() As GWSDTACommon.Identification) As GWSDTACommon.IdentificationError()
    Protected MustOverride Function BlockIdentifications_Implementation(ByVal requestId As String, ByVal BlockIdentificationCallItems() As GWSDTACommon.BlockIdentificationCallItem) As GWSDTACommon.IdentificationError()
    ''' <summary>
    ''' Receives each controlled identifier only once: a sub item linked to a main is replaced by
    ''' its main before the call. The returned items are matched back by TicketItemId.
    ''' </summary>
    Protected MustOverride Function CheckIdentifiersConsumptionStatus_Implementation(ByVal requestId As String, ByVal identifiers As List(Of GDta.GDTAPersist.ConsumptionIdentifier)) As GWSDTACommon.ConsumptionItem()
    Protected MustOverride Function CheckOnlineStatus_Implementation(ByVal requestId As String) As GWSDTACommon.AccessLocationItem()
    ''' <summary>
    ''' Has no return value, so the derived class reports each ticket's outcome by writing it onto
    ''' the passed items. The caller then stores those same objects and reads their SuccessfulFlag,
    ''' ErrorCode and ErrorMessage for the confirmation. The request id is the contract code, a
    ''' hyphen and the order id.
    ''' </summary>
    Protected MustOverride Sub BookTicketOrderItems_Implementation(ByVal requestId As String, ByVal orderId As String, ByVal sellerId As String, ByVal orderItems As List(Of GDta.GDTAPersist.TicketOrderItem))
    Protected MustOverride Function BlockPermissions_Implementation(ByVal requestId As String, ByVal BlockPermissionCallItems() As GWSDTACommon.BlockPermissionCallItem) As GWSDTACommon.PermissionError()
    Protected MustOverride Function UnblockPermissions_Implementation(ByVal requestId As String, ByVal PermissionSerialNumbers() As String) As GWSDTACommon.PermissionError()

    ''' <summary>
    ''' The numeric values reach callers through ErrorInformation, so changing a value changes what
    ''' clients receive. The texts come from GetErrorInfo.
    ''' </summary>
    Protected Enum ErrorCodeEnum
        OK = 0
        ''' <summary>
        ''' Has no case of its own in GetErrorInfo and so gets the generic Else message.
        ''' </summary>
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
        TicketItemAlreadyProduced = 30
        ' Answers of the access control back ends (370, HS2).
        ExternalOrderItem = 31
        PermissionImmutable = 32
        InvalidProduct = 33
        InvalidForSale = 34
        ExternalSystemError = 35
        InvalidIdentificationCoding = 36
        PriceChanged = 37
    End Enum

    ''' <summary>
    ''' Shortcut for a message without an item id; the empty id skips the id decoration.
    ''' </summary>
    Protected Function GetErrorInfo(ByVal errorCode As ErrorCodeEnum) As GWSDTACommon.ErrorInformation
        Return Me.GetErrorInfo(errorCode, "")
    End Function
    ''' <summary>
    ''' Maps a code to its fixed English message and, when an id is given, lets GLogMaker embed it.
    ''' OK returns early with the message "OK" and ignores any id. Codes without a case, including
    ''' UndefinedError, fall to the Else text but keep their own numeric code.
    ''' </summary>
    Protected Function GetErrorInfo(ByVal errorCode As ErrorCodeEnum, ByVal id As String) As GWSDTACommon.ErrorInformation
        Dim message As String
        Select Case errorCode
            Case ErrorCodeEnum.OK
                Return New GWSDTACommon.ErrorInformation(ErrorCodeEnum.OK, "OK")

            Case ErrorCodeEnum.NotSupportedFeature
                message = "This feature is not supported"
            Case ErrorCodeEnum.InvalidTicketItemsCount
                message = "Invalid ticket items count"
            Case ErrorCodeEnum.IdentificationNotSupported
                message = "Identification is missing or not supported"
            Case ErrorCodeEnum.QuantityValueNotSupported
                message = "Quantity value is not supported"
            Case ErrorCodeEnum.QuantityUnitNotSupported
                message = "Quantity unit is not supported"
            Case ErrorCodeEnum.InvalidLinkDepth
                message = "Invalid link depth"
            Case ErrorCodeEnum.PackageOrderItemNotSupported
                message = "PackageOrderItem is not supported"
            Case ErrorCodeEnum.PublishedTicketNotFound
                message = "PublishedTicket is not found"
            Case ErrorCodeEnum.PublishedPropertyIsMissing
                message = "PublishedProperty is not found"
            Case ErrorCodeEnum.NoItemFoundWithPermissionId
                message = "No item found with the given permission id"
            Case ErrorCodeEnum.NoItemFoundWithId
                message = "No item found with the given id"
            Case ErrorCodeEnum.NoItemFoundWithReservationId
                message = "No item found with the given reservation number"
            Case ErrorCodeEnum.OrderItemAlreadyCancelled
                message = "OrderItem is already cancelled"
            Case ErrorCodeEnum.TicketItemAlreadyCancelled
                message = "TicketItem is already cancelled"
            Case ErrorCodeEnum.CanceledQuantityTooHigh
                message = "Canceled quantity is too high"
            Case ErrorCodeEnum.SubItemCanNotbeCancelled
                message = "Sub item can not be cancelled separately"
            Case ErrorCodeEnum.InvalidSubQuantity
                message = "Invalid sub-quantity for the given main quantity"
            Case ErrorCodeEnum.TicketItemsAreMissing
                message = "Ticket items list is null or empty"
            Case ErrorCodeEnum.TicketConsumptionNotFound
                message = "Ticket consumption could not be found"
            Case ErrorCodeEnum.TicketItemAlreadyProduced
                message = "Ticket already produced"
            Case ErrorCodeEnum.ExternalOrderItem
                message = "Order item can not be booked in the access control"
            Case ErrorCodeEnum.PermissionImmutable
                message = "Permission can not be changed"
            Case ErrorCodeEnum.InvalidProduct
                message = "Product is not valid"
            Case ErrorCodeEnum.InvalidForSale
                message = "Product is not valid for sale"
            Case ErrorCodeEnum.ExternalSystemError
                message = "Access control error"
            Case ErrorCodeEnum.InvalidIdentificationCoding
                message = "Identification coding is not valid"
            Case ErrorCodeEnum.PriceChanged
                message = "Price has changed"
            Case Else
                message = "Undefined error message"
        End Select

        If Not String.IsNullOrEmpty(id) Then
            message = GLogMaker.GetStateWithId(message, id)
        End If

        Return New GWSDTACommon.ErrorInformation(errorCode, message)
    End Function

    ''' <summary>
    ''' Confirmations show an empty contact id instead of the partner's anonymous contact id, which
    ''' ContactWrapper assigns to items that arrive without a contact. Any other id, including an
    ''' empty one, is returned unchanged.
    ''' </summary>
    Private Function GetContactId(ByVal contactId As String) As String
        'Replace anonymous contact id by empty string
        If contactId = Me.session.partner.Anonymous_ContactID.Value Then
            Return ""
        End If
        Return contactId
    End Function


    ''' <summary>
    ''' Stores the session used by every operation of this instance.
    ''' </summary>
    Public Sub New(ByVal session As GSession)
        Me.session = session
    End Sub

End Class
