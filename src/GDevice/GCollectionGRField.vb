''' <summary>
''' Typed GBasic.GGenericCollection of GRField items that declares only an empty constructor.
''' </summary>
Public Class GCollectionGRField : Inherits GBasic.GGenericCollection(Of GRField)

Public Sub New()
End Sub

End Class
