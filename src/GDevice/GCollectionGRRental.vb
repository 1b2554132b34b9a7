''' <summary>
''' Typed GBasic.GGenericCollection of GRRental items that declares only an empty constructor.
''' </summary>
Public Class GCollectionGRRental : Inherits GBasic.GGenericCollection(Of GRRental)

Public Sub New()
End Sub

End Class
