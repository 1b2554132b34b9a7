''' <summary>
''' Plain data holder of public fields that pairs a GTicket with a link type, a price group company
''' and code, a quantity and several flags; it has no behavior.
''' </summary>
Public Class GLinkTicket

    Public PriceGroupCompanyCode As String
    Public PriceGroupCode As String

    Public Ticket As GTicket
    Public LinkTicketType As ELinkTicketType
    Public PrintedOnMainTicket As Boolean
    Public FreeLink As Boolean
    Public QuantityDeducted As Boolean
    Public LinkQuantity As Short
    Public MoreInfoLink As Boolean
    Public SupportUsed As Boolean

End Class
