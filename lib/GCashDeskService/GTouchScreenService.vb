Option Explicit On
Option Strict On

''' <summary>
''' The cash desk uses the touch screen when the machine's device settings say so (GDevice).
''' </summary>
Public Class GTouchScreenService
    Inherits Torvozo.Services.TouchScreenService

    Private Shared _myInstance As GTouchScreenService
    Public Shared ReadOnly Property MyInstance() As GTouchScreenService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GTouchScreenService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function GetTouchScreenRight() As Torvozo.Services.ValidationView
        Dim device As GDevice.GGDevice = New GDevice.GDevGlobal().GDev
        If Not device.Init() Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(device.TouchScreenIsUsed())
    End Function
End Class
