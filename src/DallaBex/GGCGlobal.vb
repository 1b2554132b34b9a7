' Gives access to the shared GGlobal.GGCI, creating it on first construction and then setting
' GGlobal.InitOk to False.
Option Strict Off
Option Explicit On

Public Class GGCGlobal
	
	Public ReadOnly Property GGC() As GDallaBex
		Get
			GGC = GGlobal.GGCI
		End Get
	End Property
	
	Private Sub Class_Initialize_Renamed()
		If GGlobal.GGCI Is Nothing Then
			GGlobal.GGCI = New GDallaBex
			GGlobal.InitOk = False
		End If
	End Sub
	
	Public Sub New()
		Class_Initialize_Renamed()
	End Sub
End Class
