''' <summary>
''' Id and version pair held by GRTicketCode.TicketItem; the empty constructor leaves both unset.
''' </summary>
Public Class GTicketItem

    Public Id As String
    Public Version As Integer

    Public Sub New(ByVal id As String, ByVal ver As Integer)

        Me.Id = id
        Version = ver

    End Sub
    Public Sub New()
    End Sub

End Class
