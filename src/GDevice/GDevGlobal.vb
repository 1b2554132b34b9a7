Public Class GDevGlobal

    Public ReadOnly Property GDev() As GGDevice
        Get
            Return GDevI
        End Get
    End Property

    ''' <summary>
    ''' Creates the shared GDevI only if none exists yet, so every instance hands out the same
    ''' object.
    ''' </summary>
    Public Sub New()
        If GDevI Is Nothing Then
            GDevI = New GGDevice
        End If
    End Sub

End Class

''' <summary>
''' GDevGlobal as a global object: callers write GDevice.GDev without making a GDevGlobal.
''' </summary>
Public Module GDevGlobalObject
    Public ReadOnly Property GDev() As GGDevice
        Get
            Return New GDevGlobal().GDev
        End Get
    End Property
End Module
