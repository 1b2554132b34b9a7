''' <summary>
''' The contract module GDCRide: its contracts are rows of the table Contract of its own database
''' (GData.GAbstractGDCComponent).
''' </summary>
Public Class GGDCRide
    Inherits GData.GAbstractGDCComponent
End Class
