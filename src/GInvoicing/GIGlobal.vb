''' <summary>
''' Lazily creates the shared GGInvoicing in GGlobal.GII and resets InitOK to False when it does, so
''' later accesses reuse the same instance.
''' </summary>
Public Class GIGlobal
	
	#If Not GWW Then 
	Private Sub Class_Initialize_Renamed()
		If GII Is Nothing Then 
			GII = New GGInvoicing
			InitOK = False
		End If
	End Sub
	#End If
	
	Public Shared ReadOnly Property GI() As GGInvoicing
		Get
			If GII Is Nothing Then GII = New GGInvoicing : InitOK = False
			GI = GII
		End Get
	End Property
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
End Class
