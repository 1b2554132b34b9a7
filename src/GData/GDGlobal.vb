' Lazily creates the shared GGData held in GGlobal.GDI, from the constructor or the first read of
' GD, and sets GGlobal.InitOK to False whenever it creates one; later reads reuse that instance.
Imports System.Runtime.InteropServices

<ProgIdAttribute("GDGlobal_NET.GDGlobal")>
Public Class GDGlobal

    Public Shared ReadOnly Property GD() As GGData
        Get
            If GGlobal.GDI Is Nothing Then GGlobal.GDI = New GGData : GGlobal.InitOK = False
            GD = GGlobal.GDI
        End Get
    End Property

    Private Sub Class_Initialize_Renamed()

        If (GGlobal.GDI Is Nothing) Then

            GGlobal.GDI = New GGData
            GGlobal.InitOK = False

        End If

    End Sub

    Sub New()

        MyBase.New()

        Class_Initialize_Renamed()

    End Sub

End Class
