' Decides which preference pad functions and preference object changes a cash-desk login may
' perform, and finds the preference that applies to a login. Each rights check first asks
' GPreferenceService.MyInstance and returns its refusal unchanged. Only when that check passes, or
' returns Nothing, does it apply its own rules, which read the cashier's rights through
' HelperModule.GetGCashier. GetCurrentPreference looks for a preference at user level, then at
' sale-profile level, then at cash-desk level, and returns the first one found. The single
' instance is created on the first read of MyInstance.
Imports Torvozo.ConfiguratorServices
Imports Torvozo.Services

Public Class GPreferenceServiceForCashDesk
	Inherits PreferenceService
	''' <summary>
	''' Passed with each LocalizationEnum value to GGlobal.MyGMessage.FindMessage. The enum members
	''' take 0, 1 and 2 in declaration order, so reordering them changes which message is shown.
	''' </summary>
	Private Const _cLocalizationDomain As Integer = 22

	Private Shared _myInstance As GPreferenceServiceForCashDesk

#Region "Options (localized)"
	Private Enum LocalizationEnum
		NullLoginIsNotAllowed
		NotPreferenceObject
		ObjectManagementFunctionNotAllowed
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

	Public Shared ReadOnly Property MyInstance() As GPreferenceServiceForCashDesk
		Get
			If _myInstance Is Nothing Then
				_myInstance = New GPreferenceServiceForCashDesk
			End If
			Return _myInstance
		End Get
	End Property

	Public Overrides Function GetObjectPadRight(ByVal login As LoginView, ByVal [function] As ObjectPadFunctionEnum) As ValidationView
		Dim validation As ValidationView = GPreferenceService.MyInstance.GetObjectPadRight(login, [function])
		' A failed base check is returned as it is. A Nothing or successful result goes on to the
		' cash-desk rules below.
		If validation IsNot Nothing AndAlso Not validation.Value Then
			Return validation
		End If

		Select Case [function]
			Case ObjectPadFunctionEnum.New, ObjectPadFunctionEnum.ObjectDuplication, ObjectPadFunctionEnum.ObjectUpdate _
				 , ObjectPadFunctionEnum.ObjectDeletion, ObjectPadFunctionEnum.Export
				' This check comes before the cashier lookup, which needs login.UserId.
				If login Is Nothing Then
					Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
				End If
				
				' When the sale profile includes inventory, they are refused with no message.
				If GGlobal.MyGData.GDConfig.SaleProfileWithInventory.Value Then
					Return New ValidationView(False)					
				End If
				
				' A cashier needs SSSaleConfiguration plus at least one of the three update
				' rights. For example, holding SSSaleConfiguration and SSUserConfigurationUpd
				' allows all five pad functions, while holding SSSaleConfiguration alone refuses
				' them.
				Dim gCashier As GData.GCashier = HelperModule.GetGCashier(login.UserId)
				If gCashier IsNot Nothing AndAlso _
	               (gCashier.Allow("SSSaleConfiguration") AndAlso _
	                 (gCashier.Allow("SSCashDeskConfigurationUpd") OrElse _
	                  gCashier.Allow("SSCashDeskModelConfigurationUpd") OrElse _
	                  gCashier.Allow("SSUserConfigurationUpd"))) Then
					Return New ValidationView(True)	
				Else
					Return New ValidationView(False, HelperModule.GetExceptionString)
				End If
			' Every other pad function, including page display and counting, is refused with the
			' localized message.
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

				' The full view is loaded only for a non-empty id. With a Nothing short object or
				' an empty id it stays Nothing, passes the type check and leaves the level at
				' CashDesk.
				Dim fullView As BaseView = Nothing
				If shortObject IsNot Nothing AndAlso Not String.IsNullOrEmpty(shortObject.Id) Then
					fullView = PreferenceServiceManager.MyInstance.GetFullView(login, shortObject.Id)
				End If
				' An object found under the id that is not a PreferenceView is refused before any
				' rights are read.
				If fullView IsNot Nothing AndAlso TypeOf fullView IsNot PreferenceView Then
					Return New ValidationView(False, FindMessage(LocalizationEnum.NotPreferenceObject))
				End If

				Dim level As SettingsLevelEnum = SettingsLevelEnum.CashDesk
				If fullView IsNot Nothing Then
					level = DirectCast(fullView, PreferenceView).Level
				End If

				' SSSaleConfiguration is required at every level, before the level-specific right
				' is checked.
				Dim gCashier As GData.GCashier = HelperModule.GetGCashier(login.UserId)
				If gCashier Is Nothing OrElse Not gCashier.Allow("SSSaleConfiguration") Then
					Return New ValidationView(False, HelperModule.GetExceptionString)
				End If

				' Each level needs its own update right: CashDesk needs
				' SSCashDeskConfigurationUpd, SaleProfile needs SSCashDeskModelConfigurationUpd,
				' and User needs SSUserConfigurationUpd. Any other level keeps True, so
				' SSSaleConfiguration alone is enough for it.
				Dim isAllowed As Boolean = True
				If level = SettingsLevelEnum.CashDesk Then
					isAllowed = gCashier.Allow("SSCashDeskConfigurationUpd")
				End If

				If level = SettingsLevelEnum.SaleProfile Then
					isAllowed = gCashier.Allow("SSCashDeskModelConfigurationUpd")
				End If

				If level = SettingsLevelEnum.User Then
					isAllowed = gCashier.Allow("SSUserConfigurationUpd")
				End If

				If Not isAllowed Then
					Return New ValidationView(False, HelperModule.GetExceptionString)
				End If
				Return New ValidationView(True)
			Case Else
				Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
		End Select
	End Function

	Public Overrides Function GetCurrentPreference(ByVal login As LoginView) As PreferenceView
		Dim preferenceView As PreferenceView = Nothing

		' With no login there is no user id to look up, so only the cash-desk preference is
		' considered.
		If login Is Nothing Then
			preferenceView = GPreferenceService.MyInstance.FindExistingPreferenceView(SettingsLevelEnum.CashDesk, Nothing)
		Else
			preferenceView = GPreferenceService.MyInstance.FindExistingPreferenceView(SettingsLevelEnum.User, login.UserId)
			' The sale-profile step is skipped when GGInventoryService has no sale-profile
			' connection id.
			If preferenceView Is Nothing AndAlso Not String.IsNullOrEmpty(GGInventoryService.MyInstance.SaleProfileConnectionId) Then
				preferenceView = GPreferenceService.MyInstance.FindExistingPreferenceView(SettingsLevelEnum.SaleProfile, GGInventoryService.MyInstance.SaleProfileConnectionId)
			End If

			If preferenceView Is Nothing Then
				preferenceView = GPreferenceService.MyInstance.FindExistingPreferenceView(SettingsLevelEnum.CashDesk, Nothing)
			End If
		End If

		' Nothing when no level has an existing preference.
		Return preferenceView
	End Function

End Class
