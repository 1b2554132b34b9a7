' Plain data holder for one rental entry of a request, with no behaviour.
Imports GBasic
Imports GKDLibCS

Public Class GRRental

    Public Division As Short
    ' Addition information for rental
    Public DivisionState As Coding.Rental.DIVISION_STATE
    Public ArticleCode As Integer
    Public Stick As Boolean
    Public TicketCode As String

End Class
