''' <summary>
''' Gives access to the shared BririRix.GGlobal.GGEXPI instance. The constructor creates that
''' instance only while it is Nothing, and in that case sets GGlobal.InitOK to False.
''' </summary>
Public Class BririRixGlobal
    Public ReadOnly Property GGEXP() As GBririRix
        Get
            GGEXP = BririRix.GGlobal.GGEXPI
        End Get
    End Property
    Private Sub Class_Initialize_Renamed()
        If BririRix.GGlobal.GGEXPI Is Nothing Then
            BririRix.GGlobal.GGEXPI = New GBririRix
            GGlobal.InitOK = False
        End If
    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
End Class
