' Decides which preference pad functions and preference object changes an inventory login may
' perform. Both checks first ask GPreferenceService.MyInstance and pass on its refusal unchanged.
' After that they require the cashier to hold both SCDIPreference and SCDIPreferenceUpdate. Unlike
' the cash-desk variant, there is no sale-profile configuration check and no difference by
' preference level.
Imports Torvozo.ConfiguratorServices
Imports Torvozo.Services

Public Class GPreferenceServiceForInventory
	Inherits PreferenceService

	''' <summary>
	''' Paired with LocalizationEnum values 0 to 3, in declaration order, when messages are looked
	''' up.
	''' </summary>
	Private Const _cLocalizationDomain As Integer = 21

	Private Shared _myInstance As GPreferenceServiceForInventory

#Region "Options (localized)"
	Private Enum LocalizationEnum
		NullLoginIsNotAllowed
		NotPreferenceObject
		ObjectManagementFunctionNotAllowed
		DisplayCurrentPreferenceNotAllowed
	End Enum

	Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
		Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
	End Function
#End Region

	''' <summary>
	''' The constructor is private, so the only instance comes from MyInstance.
	''' </summary>
	Private Sub New()
	End Sub

	Public Shared ReadOnly Property MyInstance() As GPreferenceServiceForInventory
		Get
			If _myInstance Is Nothing Then
				_myInstance = New GPreferenceServiceForInventory
			End If
			Return _myInstance
		End Get
	End Property

	Public Overrides Function GetObjectPadRight(ByVal login As LoginView, ByVal [function] As ObjectPadFunctionEnum) As ValidationView
		Dim validation As ValidationView = GPreferenceService.MyInstance.GetObjectPadRight(login, [function])
		' A failed base check is returned unchanged. A Nothing or successful result continues to
		' the inventory rules.
		If validation IsNot Nothing AndAlso Not validation.Value Then
			Return validation
		End If

		Select Case [function]
			' The pad functions the base service allows (named as the base names them), given by the
			' cashier's rights. Every other pad function is refused with the localized message.
			Case ObjectPadFunctionEnum.New, ObjectPadFunctionEnum.ObjectDuplication, ObjectPadFunctionEnum.ObjectUpdate _
				 , ObjectPadFunctionEnum.ObjectDeletion, ObjectPadFunctionEnum.Export
				' This check comes before the cashier lookup, which reads login.UserId.
				If login Is Nothing Then
					Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
				End If

				Dim gCashier As GData.GCashier = HelperModule.GetGCashier(login.UserId)
				' Both rights are required. A cashier holding only SCDIPreference is refused with
				' the text from HelperModule.GetExceptionString.
				If gCashier IsNot Nothing AndAlso _
	               (gCashier.Allow("SCDIPreference") AndAlso _
	                 gCashier.Allow("SCDIPreferenceUpdate")) Then
					Return New ValidationView(True)
				Else
					Return New ValidationView(False, HelperModule.GetExceptionString)
				End If
			Case Else
				Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
		End Select
	End Function

	Public Overrides Function GetObjectRight(ByVal login As LoginView, ByVal shortObject As ShortView, ByVal [function] As ObjectFunctionEnum) As ValidationView
		Dim validation As ValidationView = GPreferenceService.MyInstance.GetObjectRight(login, shortObject, [function])
		If validation IsNot Nothing AndAlso Not validation.Value Then
			Return validation
		End If

		Select Case [function]
			Case ObjectFunctionEnum.Add, ObjectFunctionEnum.Delete, ObjectFunctionEnum.Update
				If login Is Nothing Then
					Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
				End If

				Dim fullView As BaseView = Nothing
				' The full view is loaded only for a non-empty id, so a missing short object or an
				' empty id skips the type check.
				If shortObject IsNot Nothing AndAlso Not String.IsNullOrEmpty(shortObject.Id) Then
					fullView = PreferenceServiceManager.MyInstance.GetFullView(login, shortObject.Id)
				End If
				' An object found under the id that is not a PreferenceView is refused before any
				' rights are read.
				If fullView IsNot Nothing AndAlso TypeOf fullView IsNot PreferenceView Then
					Return New ValidationView(False, FindMessage(LocalizationEnum.NotPreferenceObject))
				End If

				Dim gCashier As GData.GCashier = HelperModule.GetGCashier(login.UserId)
				' The same two rights decide every level, because the preference's level is never
				' read here.
				If gCashier IsNot Nothing AndAlso _
	               (gCashier.Allow("SCDIPreference") AndAlso _
	                 gCashier.Allow("SCDIPreferenceUpdate")) Then
					Return New ValidationView(True)
				Else
					Return New ValidationView(False, HelperModule.GetExceptionString)
				End If
			' Object functions other than Add, Delete and Update are refused with the localized
			' message.
			Case Else
				Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
		End Select
	End Function

End Class
