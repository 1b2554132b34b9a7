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
