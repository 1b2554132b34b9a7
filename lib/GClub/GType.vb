''' <summary>
''' A club card: the units used today and in all.
''' </summary>
Public Class GType
    Inherits GBCard.GCardCard

    Public DayQuantity As Short
    Public TotQuantity As Short

    ''' <summary>
    ''' The units of the sale count for today and in all.
    ''' </summary>
    Public Overrides Sub Update(ByVal TicketUsage As Short, ByVal Usage As Short, ByVal Amount As Double, ByVal StartValidityDate As Date)
        DayQuantity += Usage
        TotQuantity += Usage
    End Sub

End Class

''' <summary>
''' The rules of a club card: at most MaxPerDay units a day and MaxQuantity in all (0: no limit).
''' </summary>
Public Class GManagementModel
    Inherits GBCard.GCardManagementModel

    Public MaxPerDay As Short
    Public MaxQuantity As Short

End Class
