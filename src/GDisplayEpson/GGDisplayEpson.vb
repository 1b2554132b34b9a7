' Drives a two-line serial customer display through an MSComm port. Init must succeed before
' output reaches the device: it opens the port, then clears the screen and sends a setup sequence.
' Display and Clear both go through Send, which does nothing while the port object is Nothing.
' Dispose clears the screen and releases the port.
Option Explicit On

Imports MSCommLib
Imports GBasic.GDeclaration
Imports Microsoft.VisualBasic.Compatibility


Public Class GGDisplayEpson
	Inherits GDevice.GDisplayDriver

	'Épson D60-411-1192 CFL
	Public InitOK As Boolean

	Private MyMScomm As New MSComm

	Public Sub New(ByVal Display As GDevice.GDisplay)
		MyBase.New(Display)
	End Sub

	Public Overrides Function Init() As Boolean
		' Once InitOK is set, later calls return True without reopening the port.
		If InitOK Then
			Init = True
			Exit Function
		Else
			If Not GBasicGBGlobal_definst.GB.Init(True, "", "") Then
				Init = False
				Exit Function
			End If
		End If

		On Error GoTo Error_Renamed

		If MyMScomm Is Nothing Then MyMScomm = New MSComm
		With MyMScomm
			' The port number is read from the fourth character of Param onward, so "COM2" gives
			' port 2.
			.CommPort = CShort(Mid(m_Display.Param, 4))
			.Settings = "9600,n,8,1"
			.PortOpen = True
		End With

		Me.Clear()

		' initialise
		Send(Chr(31) & "C" & vbNullChar)

		InitOK = True
		Init = True
		Exit Function

Error_Renamed:
		GBasicGBGlobal_definst.GB.Error.InitWithString("Erreur lors de l'initialisation de l'afficheur Epson", EErrorLevel.EInfo, "GGDCitizen", "Init", m_Display.Param, Err.Description, Err.Number, "")
		MyMScomm = Nothing
		' MyMScomm is Nothing here, so later Send calls are silently skipped.
		Init = False
	End Function

	Public Overrides Sub Dispose()
		ClosePort()
		GC.SuppressFinalize(Me)
	End Sub

	Private Sub ClosePort()
		If Not MyMScomm Is Nothing Then
			If MyMScomm.PortOpen Then
				' The screen is cleared while the port is still open, so the display is left
				' blank.
				Me.Clear()
				MyMScomm.PortOpen = False
			End If
			MyMScomm = Nothing
		End If
	End Sub

	Public Overrides Function Clear() As Boolean
		Me.Send(vbFormFeed)
		Clear = True
	End Function

	Public Overrides Function Display(ByVal Line1 As String, ByVal Line2 As String) As Boolean
		Me.Send(vbFormFeed)
		' Each line is padded to 20 characters: "!" fills left to right, so "Total" gets 15
		' trailing spaces, while Line2 is right-aligned, so "9.99" gets 16 leading spaces.
		Me.Send(ConvertToAscii(VB6.Format(Line1, "!@@@@@@@@@@@@@@@@@@@@") & VB6.Format(Line2, "@@@@@@@@@@@@@@@@@@@@")))
		Display = True
	End Function

	Public Sub Send(ByVal s As String)
		If MyMScomm Is Nothing Then Exit Sub
		Try
			MyMScomm.Output = s
		Catch ex As System.Exception
			GBasicGBGlobal_definst.GB.Error.InitWithString("GGDisplayEpson Send Error", EErrorLevel.EInfo, "GGDisplayEpson", "Send", m_Display.Param, ex.ToString, 0, "")
		End Try
	End Sub

	Private Function ConvertToAscii(ByVal st As String) As String
		st = st.Replace(Chr(160), " "c)
		st = st.Replace("€"c, "E"c)
		Dim s2 As String = st
		CharToOem(st, s2)
		ConvertToAscii = s2
	End Function

	' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Définitions Win API
	' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' user32 CharToOemA, done by .NET: the text in the display's code page (PC437), one char per byte.
	Private Function CharToOem(ByVal lpszSrc As String, ByRef lpszDst As String) As Integer
		' Each character becomes its PC437 byte, and Latin-1 turns each byte back into exactly one
		' char.
		lpszDst = System.Text.Encoding.GetEncoding(28591).GetString(System.Text.Encoding.GetEncoding(437).GetBytes(lpszSrc))
		Return 1
	End Function

End Class

Module UpgradeSupport
	
	Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
	Friend GDeviceGDevGlobal_definst As New GDevice.GDevGlobal
	
End Module
