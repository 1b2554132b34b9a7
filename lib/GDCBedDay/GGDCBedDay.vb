''' <summary>
''' The contract module GDCBedDay: its contracts are rows of the table Contract of its own database
''' (GData.GAbstractGDCComponent).
''' </summary>
Public Class GGDCBedDay
    Inherits GData.GAbstractGDCComponent
End Class
