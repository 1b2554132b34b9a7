''' <summary>
''' Data for one ticket code of a request. GRequest.GetPoolNumber reads DomainNumber from the item
''' at index 1. TicketCode starts empty, not Nothing.
''' </summary>
Public Class GRTicketCode

    Public TicketCode As String = String.Empty
    Public StartValidity As Date
    Public EndValidity As Date
    Public Price As Double
    Public NumberOfUnit As Integer
    Public PermissionType As Integer
    Public PermissionUPID As String
    Public PermissionSerialNumber As String
    Public OrderItemId As String
    Public DomainNumber As Integer
    Public TicketItem As GTicketItem

End Class
