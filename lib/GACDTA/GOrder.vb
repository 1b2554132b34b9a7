Namespace GACDTA

    ''' <summary>
    ''' Why a reserved order can't be sold; the numbers are those of the kiosk's
    ''' GetReservationsStatus, which hands them on as they are.
    ''' </summary>
    Public Enum GetOrderError
        Success = 0
        NoExist = 1
        Canceled = 2
        AlreadyProduced = 3
        NotPrintable = 4
        ContactNotB2C = 5
        TooComplex = 6
        ProductNotFound = 7
        ConsumerCategoryNotFound = 8
        EmptyReservedOrder = 9
        NegativeQuantity = 10
        UnconsistantQuantity = 11
        InvalidConfirmationNumber = 12
    End Enum

    ''' <summary>
    ''' A reserved order fetched from the DTA sales service (GAccessControlDTA.GetReservation):
    ''' ErrorCode Success and its items, or the reason it can't be sold.
    ''' </summary>
    Public Class GOrder
        Public OrderId As String
        Public ErrorCode As GetOrderError
        Public OrderItems As New List(Of GOrderItem)
    End Class

    ''' <summary>
    ''' One item of a reserved order as a cash-desk sale operation: the ticket, price group and
    ''' usage sold, its holder with photo, its more-info attributes, the linked items sold with
    ''' it, and once issued the barcodes written on its tickets.
    ''' </summary>
    Public Class GOrderItem
        Public OrderItemId As String
        Public Operation As DallaBex.GSOOrder
        Public Client As DallaBex.GClient
        Public PhotoPath As String
        Public PriceGroup As GData.GPriceGroup
        Public Ticket As GData.GTicket
        Public TicketUsage As Short
        Public Attributes As List(Of DallaBex.GSMIOrder)
        Public LinkedOperations As List(Of GOrderItem)
        Public TicketItems As List(Of GDevice.GTicketItem)
        Public BarcodeIds As GBarcodeId()
    End Class

    ''' <summary>
    ''' The barcode serial number printed on one ticket of an order item and the permission it
    ''' carries.
    ''' </summary>
    Public Structure GBarcodeId
        Public SerialNumber As String
        Public PermissionId As String
    End Structure

End Namespace
