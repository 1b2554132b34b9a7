' Provides the touch-screen service registered for the inventory role, which refuses touch-screen
' use on every request.
Option Explicit On
Option Strict On

Imports Torvozo.Services
Public Class GTouchScreenService
	Inherits TouchScreenService

	Private Enum LocalizationEnum As Integer
		TouchScreenIsNotAllowed
	End Enum

	Private Const _cLocalizationDomain As Integer = 5

	Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
		Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
	End Function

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

       ''' <summary>
       ''' The answer is fixed: a failed ValidationView carrying the localized
       ''' TouchScreenIsNotAllowed text from this class's message domain.
       ''' </summary>
       Public Overrides Function GetTouchScreenRight() As ValidationView
           Return New ValidationView(False, FindMessage(LocalizationEnum.TouchScreenIsNotAllowed))
       End Function

   End Class
