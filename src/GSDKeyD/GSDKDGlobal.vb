''' <summary>
''' Exposes the shared GGSDKeyD instance, creating it on the first construction, when it also sets
''' GGlobal.InitOK to False.
''' </summary>
Public Class GSDKDGlobal
    Public ReadOnly Property GSDKD() As GGSDKeyD
        Get
            Return GGlobal.GSDKDI
        End Get
    End Property

    Private Sub Class_Initialize_Renamed()
        If GGlobal.GSDKDI Is Nothing Then
            GGlobal.GSDKDI = New GGSDKeyD
            GGlobal.InitOK = False
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
