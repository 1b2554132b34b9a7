''' <summary>
''' Typed GBasic.GGenericCollection of GRBackground items that adds no members of its own.
''' </summary>
Public Class GCollectionGRBackground : Inherits GBasic.GGenericCollection(Of GRBackground)

End Class
