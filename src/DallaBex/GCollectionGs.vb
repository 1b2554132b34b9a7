' Declares typed collection classes for GClient, GLimitCriteria, GOrder, GPaymentOrder and
' GSOOrder. Each inherits all behaviour from GBasic.GGenericCollection.
Option Strict Off
Option Explicit On

''' <summary>
''' The parameterless constructor only calls the base constructor.
''' </summary>
Public Class GCollectionGClient
    Inherits GBasic.GGenericCollection(Of GClient)
	
	
	Public Sub New()
        MyBase.New()
    End Sub
End Class
Public Class GCollectionGLimitCriteria
    Inherits GBasic.GGenericCollection(Of GLimitCriteria)
	
	
	Public Sub New()
        MyBase.New()
    End Sub
End Class
Public Class GCollectionGOrder
    Inherits GBasic.GGenericCollection(Of GOrder)


    Public Sub New()
        MyBase.New()
    End Sub
End Class
Public Class GCollectionGPaymentOrder
    Inherits GBasic.GGenericCollection(Of GPaymentOrder)


    Public Sub New()
        MyBase.New()
    End Sub
End Class
Public Class GCollectionGSOOrder
    Inherits GBasic.GGenericCollection(Of GSOOrder)


    Public Sub New()
        MyBase.New()
    End Sub
End Class
