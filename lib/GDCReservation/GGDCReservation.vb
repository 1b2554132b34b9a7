''' <summary>
''' The contract module GDCReservation: its contracts are rows of the table Contract of its own database
''' (GData.GAbstractGDCComponent).
''' </summary>
Public Class GGDCReservation
    Inherits GData.GAbstractGDCComponent
End Class
