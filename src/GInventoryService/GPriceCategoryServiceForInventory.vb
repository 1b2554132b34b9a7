' Narrows price-category rights for an inventory login. GPriceCategoryService.MyInstance is asked
' first, and its refusal is returned unchanged. The cashier's SGDPriceGroup and SGDPriceGroupUpd
' rights, read through HelperModule.GetGCashier, then decide each pad function and object
' function.
Imports Torvozo.ConfiguratorServices
Imports Torvozo.Services

Public Class GPriceCategoryServiceForInventory
	Inherits PriceCategoryService

	''' <summary>
	''' Paired with LocalizationEnum values 0, 1 and 3 when messages are looked up.
	''' </summary>
	Private Const _cLocalizationDomain As Integer = 28

	Private Shared _myInstance As GPriceCategoryServiceForInventory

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

	Public Shared ReadOnly Property MyInstance() As GPriceCategoryServiceForInventory
		Get
			If _myInstance Is Nothing Then
				_myInstance = New GPriceCategoryServiceForInventory
			End If
			Return _myInstance
		End Get
	End Property

	Private Sub New()
	End Sub

	Public Overrides Function GetObjectPadRight(ByVal login As LoginView, ByVal [function] As ObjectPadFunctionEnum) As ValidationView
		' A failed base check is returned unchanged, so the base's silent refusal of configuration
		' functions comes first.
		Dim validation As ValidationView = GPriceCategoryService.MyInstance.GetObjectPadRight(login, [function])
		If validation IsNot Nothing AndAlso Not validation.Value Then
			Return validation
		End If

		If login Is Nothing Then
			Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
		End If

		Dim gCashier As GData.GCashier = HelperModule.GetGCashier(login.UserId)
		' SGDPriceGroup is required before any pad function is considered.
		If gCashier Is Nothing OrElse Not gCashier.Allow("SGDPriceGroup") Then
			Return New ValidationView(False, HelperModule.GetExceptionString)
		End If

		Select Case [function]
			' These functions need only SGDPriceGroup. For example, a cashier without
			' SGDPriceGroupUpd may still show a specific page.
			Case ObjectPadFunctionEnum.GetCurrentPage, ObjectPadFunctionEnum.CreateNewObject, ObjectPadFunctionEnum.DisplaySpecificPage
				Return New ValidationView(True)
			' These functions also need SGDPriceGroupUpd. For example, the same cashier without
			' SGDPriceGroupUpd is refused the next page.
			Case ObjectPadFunctionEnum.CountData, ObjectPadFunctionEnum.DisplayNextPage, ObjectPadFunctionEnum.DisplayPreviousPage
				If Not gCashier.Allow("SGDPriceGroupUpd") Then
					Return New ValidationView(False, HelperModule.GetExceptionString)
				End If
				Return New ValidationView(True)
			' Pad functions the base allows but not listed here, such as DisplayNextPage without
			' the update right, are refused before this point. Any function not listed above is
			' refused here.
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

		Dim gCashier As GData.GCashier = HelperModule.GetGCashier(login.UserId)
		' Both rights are required for every object function, before the function itself is
		' checked.
		If gCashier Is Nothing OrElse Not gCashier.Allow("SGDPriceGroup") OrElse Not gCashier.Allow("SGDPriceGroupUpd") Then
			Return New ValidationView(False, HelperModule.GetExceptionString)
		End If

		Select Case [function]
			' Add, Delete and Update are allowed once both rights are held, and any other object
			' function is refused with the localized message.
			Case ObjectFunctionEnum.Add, ObjectFunctionEnum.Delete, ObjectFunctionEnum.Update
				Return New ValidationView(True)
			Case Else
				Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
		End Select
	End Function

End Class
