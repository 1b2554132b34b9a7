''' <summary>
''' Typed GBasic.GGenericCollection of GDevPaper items that adds no members of its own.
''' </summary>
Public Class GCollectionGDevPaper : Inherits GBasic.GGenericCollection(Of GDevPaper)

End Class
