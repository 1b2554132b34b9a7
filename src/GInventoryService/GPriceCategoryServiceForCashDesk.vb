' Narrows price-category rights for a cash-desk login. GPriceCategoryService.MyInstance is asked
' first and any refusal it gives is returned unchanged. After that, only GetCurrentPage and
' CreateNewObject pad functions are allowed, and every object function is refused.
Imports Torvozo.ConfiguratorServices
Imports Torvozo.Services

Public Class GPriceCategoryServiceForCashDesk
	Inherits PriceCategoryService

	''' <summary>
	''' Paired with LocalizationEnum values 0, 1 and 3 when messages are looked up.
	''' </summary>
	Private Const _cLocalizationDomain As Integer = 27

	Private Shared _myInstance As GPriceCategoryServiceForCashDesk

#Region "Options (localized)"
	Private Enum LocalizationEnum
		NullLoginIsNotAllowed
		NullPriceCategoryIsNotAllowed
		ObjectManagementFunctionNotAllowed = 3
	End Enum

	Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
		Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
	End Function
#End Region

	Public Shared ReadOnly Property MyInstance() As GPriceCategoryServiceForCashDesk
		Get
			If _myInstance Is Nothing Then
				_myInstance = New GPriceCategoryServiceForCashDesk
			End If
			Return _myInstance
		End Get
	End Property

	Private Sub New()
	End Sub

	Public Overrides Function GetObjectPadRight(ByVal login As LoginView, ByVal [function] As ObjectPadFunctionEnum) As ValidationView
		' A failed base check, such as a null login or a configuration function, is returned
		' unchanged.
		Dim validation As ValidationView = GPriceCategoryService.MyInstance.GetObjectPadRight(login, [function])
		If validation IsNot Nothing AndAlso Not validation.Value Then
			Return validation
		End If

		If login Is Nothing Then
			Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
		End If

		' Counting and page moves, which the base service allows, are refused here with the
		' localized message.
		Select Case [function]
			Case ObjectPadFunctionEnum.GetCurrentPage, ObjectPadFunctionEnum.CreateNewObject
				Return New ValidationView(True)
			Case Else
				Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
		End Select
	End Function

	Public Overrides Function GetObjectRight(ByVal login As LoginView, ByVal shortObject As ShortView, ByVal [function] As ObjectFunctionEnum) As ValidationView
		Dim validation As ValidationView = GPriceCategoryService.MyInstance.GetObjectRight(login, shortObject, [function])
		If validation IsNot Nothing AndAlso Not validation.Value Then
			Return validation
		End If

		If login Is Nothing Then
			Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
		End If

		If shortObject Is Nothing Then
			Return New ValidationView(False, FindMessage(LocalizationEnum.NullPriceCategoryIsNotAllowed))
		End If

		' Every object function is refused, including Add, Delete and Update, which the base
		' service allows.
		Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
	End Function

End Class
