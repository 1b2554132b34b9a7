' Hands out through GU a single shared GGUI kept in GUII, created by the first GUIGlobal
' constructed, which also sets InitOK to False.
Option Strict Off
Option Explicit On
Public Class GUIGlobal


    Public ReadOnly Property GU() As GGUI
        Get
            GU = GUII
        End Get
    End Property

    Private Sub Class_Initialize_Renamed()
        If GUII Is Nothing Then
            GUII = New GGUI
            InitOK = False
        End If
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
