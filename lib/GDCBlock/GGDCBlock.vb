''' <summary>
''' The contract module GDCBlock: its contracts are rows of the table Contract of its own database
''' (GData.GAbstractGDCComponent).
''' </summary>
Public Class GGDCBlock
    Inherits GData.GAbstractGDCComponent
End Class
