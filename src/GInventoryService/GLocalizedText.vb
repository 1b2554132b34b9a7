Option Explicit On
Option Strict On
Option Infer Off
Imports Torvozo.Internationalization
Imports Torvozo.Helpers

''' <summary>
''' Represents the mechanism permitting to have a single object with multiple properties linked to ITextCodeObject objects by language. 
''' </summary>
Friend Class GLocalizedText
	''' <summary>
	''' A new instance uses AboveMinimum and an empty string, never Nothing.
	''' </summary>
	Private _language As LocalizedCultureEnum = LocalizedCultureEnum.AboveMinimum
	Public Sub New()
		Me.New(LocalizedCultureEnum.AboveMinimum, String.Empty)
	End Sub

	Public Sub New(ByVal language As LocalizedCultureEnum, ByVal value As String)
		Me.Language = language
		Me.Value = value
	End Sub

	Public Property Language() As LocalizedCultureEnum
		Get
			Return _language
		End Get
		Set(ByVal value As LocalizedCultureEnum)
			_language = value
		End Set
	End Property

	Private _value As String = String.Empty
	Public Property Value() As String
		Get
			Return _value
		End Get
		Set(ByVal value As String)
			' This setter does not check for Nothing. Value is Nothing only when a caller
			' passes Nothing.
			_value = value
		End Set
	End Property
End Class
