''' <summary>
''' The contract module GDCComm: its contracts are rows of the table Contract of its own database
''' (GData.GAbstractGDCComponent).
''' </summary>
Public Class GGDCComm
    Inherits GData.GAbstractGDCComponent
End Class
