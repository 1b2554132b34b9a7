Imports Torvozo.Services
Imports Torvozo.Helpers
Imports Torvozo.Internationalization

''' <summary>
''' Represent an action to be executed in the cash desk.
''' </summary>
Public Class GAction

	' Localizations
	Private Const _cLocalizationDomainAction As Integer = 12
	''' <summary>
	''' Action type labels live in message domain 12, and each message number is a value of
	''' LocalizationActionEnum.
	''' </summary>
	Private Shared Function FindActionMessage(ByVal localizationNumber As LocalizationActionEnum) As String
		Dim message As String = GGlobal.MyGMessage.FindMessage(_cLocalizationDomainAction, CInt(localizationNumber))
		' The catalogue answers a missing text with its key ("<catalogue> 12.<number>"): no text.
		If message.EndsWith(" " & _cLocalizationDomainAction & "." & CInt(localizationNumber)) Then Return String.Empty
		Return message
	End Function
	''' <summary>
	''' Other labels of this class live in message domain 32, numbered by LocalizationEnum.
	''' </summary>
	Private Const _cLocalizationDomain As Integer = 32
	Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
		Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
	End Function

	''' <summary>
	''' First segment of every stored key. IsGAction matches it without regard to case.
	''' </summary>
	Private Const _cActionIdTag As String = "ActionId"

	Private _actionPadAction As ActionPadActionEnum = ActionPadActionEnum.NoAction
	Private _referenceIds As New List(Of String)
	Private _priority As Integer = 0

	''' <summary>
	''' Create a new action
	''' </summary>
	Public Sub New()
		' Defaults to priority 0, NoAction and an empty reference list.
		Me.New(0, ActionPadActionEnum.NoAction, Nothing)
	End Sub

	''' <summary>
	''' Deserialize all action data from the Action itself.
	''' </summary>
	''' <remarks>This function revert the serialization process done in method UserTagTableKey 
	''' and UserTagTableValue.</remarks>
	Private Sub New(ByVal key As String, ByVal value As String)
		' Get all action data from the Key
		If Not String.IsNullOrEmpty(key) Then
			' The key holds the tag, the action name, the priority and a Guid, as built by
			' UserTagTableKey. Only positions 1 and 2 are read back, and the Guid is ignored.
			Dim splittedIds() As String = GData.GActionPad.SplitIds(key)
			If splittedIds IsNot Nothing AndAlso splittedIds.Length > 2 Then
				' Get the enum value from string value ( required for legacy )
				If Not EnumHelper.EnumTryParse(Of ActionPadActionEnum)(splittedIds(1), Me.ActionPadAction) Then
					' An action name that no longer exists in ActionPadActionEnum restores as
					' NoAction instead of failing.
					Me.ActionPadAction = ActionPadActionEnum.NoAction
				End If

				' An unparsable priority leaves 0, because TryParse returns zero on failure
				' and VB writes that back through the property.
				Integer.TryParse(splittedIds(2), Me.Priority)
			End If
		End If

		' Get Ids from value
		If Not String.IsNullOrEmpty(value) Then
			Dim splittedIds() As String = GData.GActionPad.SplitIds(value)
			If splittedIds IsNot Nothing AndAlso splittedIds.Length > 0 Then
				' Ids are kept in stored order. An empty value leaves the list empty.
				Me.ReferenceIds.AddRange(splittedIds)
			End If
		End If
	End Sub

	''' <summary>
	''' Create a new action.
	''' </summary>
	''' <param name="priority">Priority of the action</param>
	''' <param name="actionPadAction">The type of the action. Remark : this type is triggered by actionpad processing</param>
	''' <param name="referenceIds">Products or other ids generating the action</param>
	Public Sub New(ByVal priority As Integer, ByVal actionPadAction As ActionPadActionEnum, ByVal referenceIds As String())
		Me.Priority = priority
		Me.ActionPadAction = actionPadAction

		' Nothing gives an empty list. AddRange copies the elements, so later changes to the
		' caller's array are not seen.
		If referenceIds IsNot Nothing Then
			Me.ReferenceIds.AddRange(referenceIds)
		End If
	End Sub

	''' <summary>
	''' Gets/sets the actionpad action.
	''' </summary>
	Public Property ActionPadAction() As ActionPadActionEnum
		Get
			Return _actionPadAction
		End Get
		Set(ByVal value As ActionPadActionEnum)
			_actionPadAction = value
		End Set
	End Property

	''' <summary>
	''' Gets the reference ids list linked to the action.
	''' </summary>
	Public ReadOnly Property ReferenceIds() As List(Of String)
		Get
			' This is the live list. Changes made by callers show up in UserTagTableValue.
			Return _referenceIds
		End Get
	End Property

	''' <summary>
	''' Gets/sets the priority used to list actions.
	''' </summary>
	Public Property Priority() As Integer
		Get
			Return _priority
		End Get
		Set(ByVal value As Integer)
			_priority = value
		End Set
	End Property

	''' <summary>
	''' Gets the Key value stocked in the UserTagTable as a dictionary.
	''' </summary>
	''' <remarks>Serialize data contained in the action to store them as a dictionary.
	''' It allows a specific processing for the action's data</remarks>
	Public ReadOnly Property UserTagTableKey() As String
		Get
			' Add action data
			Return GData.GActionPad.AppendIds(New String() {_cActionIdTag, Me.ActionPadAction.ToString(), Me.Priority.ToString(), Guid.NewGuid().ToString()})
		End Get
	End Property

	''' <summary>
	''' Gets the Value stocked in the UserTagTable as a dictionary.
	''' </summary>
	Public ReadOnly Property UserTagTableValue() As String
		Get
			' Split back by the private constructor with SplitIds. UserTagTableKey adds a new
			' Guid on every read, so two actions with the same type and priority get distinct
			' keys.
			Return GData.GActionPad.AppendIds(ReferenceIds.ToArray())
		End Get
	End Property

	''' <summary>
	''' Tests if the provided Action is a GAction.
	''' </summary>
	Public Shared Function IsGAction(ByVal userTagTableKey As String) As Boolean
		' userTagTableKey must not be Nothing. More than two segments is the same test the
		' constructor uses before it reads the action and priority.
		Return userTagTableKey.ToLower().StartsWith(_cActionIdTag.ToLower()) AndAlso GData.GActionPad.SplitIds(userTagTableKey).Length > 2
	End Function

	''' <summary>
	''' Create a GAction from the provided UserTagTable data.
	''' </summary>
	Public Shared Function GetGAction(ByVal userTagTableKey As String, ByVal userTagTableValue As String) As GAction
		' This does not validate the key, so call IsGAction first. A foreign key gives
		' NoAction with priority 0, yet still takes reference ids from the value.
		Return New GAction(userTagTableKey, userTagTableValue)
	End Function

	''' <summary>
	''' Gets the label of the ActionPad action.
	''' </summary>
	Public Shared Function GetActionPadActionLabel(ByVal actionPadAction As ActionPadActionEnum) As String
		Dim localizedLabel As String = String.Empty

		' Attempt to find a message within the Enumerated values
		Dim locNumber As LocalizationActionEnum
		' LocalizationActionEnum has no NoAction member, so the shared None text is used.
		If actionPadAction = ActionPadActionEnum.NoAction Then
			localizedLabel = LocalizedText.None
		ElseIf EnumHelper.EnumTryParse(Of LocalizationActionEnum)(actionPadAction.ToString(), locNumber) Then
			' The match is by member name. An action that is missing from
			' LocalizationActionEnum, or renamed in only one enum, gets no message.
			localizedLabel = FindActionMessage(locNumber)
		End If

		' A missing or empty message falls back to the enum name, so the label is never empty.
		If String.IsNullOrEmpty(localizedLabel) Then
			Return actionPadAction.ToString()
		Else
			Return localizedLabel
		End If
	End Function

	''' <summary>
	''' Gets the reference id label
	''' </summary>
	Public Shared Function GetReferenceIdLabel(ByVal gAction As GAction, ByVal referenceId As String) As String
		' A case that finds nothing leaves the Select and returns referenceId itself.
		Select Case gAction.ActionPadAction
			Case ActionPadActionEnum.ShowActionPad
				' Get the actionpad label
				Dim actionpad As GData.GActionPad = GData.GDataProxy.GetActionPad(referenceId)

				If actionpad IsNot Nothing Then
					Return GGlobal.MyGData.GetLabel(actionpad)
				End If

			Case ActionPadActionEnum.ProcessKeyboardKey
				' Get the keyboardkey label
				Dim keyboardKey As GBasic.GKeyboardKey = GBasic.GKeyboardKey.GetKeyboardKeyFromKey(referenceId)

				If keyboardKey IsNot Nothing Then
					Return GGlobal.MyGData.GetLabel(keyboardKey)
				End If

			Case ActionPadActionEnum.SelectB2BCustomer, ActionPadActionEnum.ShowB2BCustomersActionPad, _
					ActionPadActionEnum.ShowB2BCustomersList, ActionPadActionEnum.ShowB2BCustomersObjectPad
				' Is ParentId or ChildId ?
				If GBasic.GGBasic.IsParentChildId(referenceId) Then
					' Parent/Child Id -> parent is an InfoListItem
					Dim parentInfoListItem As GData.GInfoListItem = GData.GDataProxy.GetInfoListItem(referenceId)
					' Unlike the other cases, a parent that is not found gives a localized
					' "none" text, not the raw id.
					If parentInfoListItem IsNot Nothing Then
						Return GGlobal.MyGData.GetLabel(parentInfoListItem)
					Else
						' Display a message when the parent is not found
						Return GAction.FindMessage(LocalizationEnum.NoneMessageInList)
					End If
				Else
					' A non parent/child id is taken as a contract customer id.
					Dim contractCustomer As GData.GContractCustomer = GData.GDataProxy.GetContractCustomer(referenceId)
					If contractCustomer IsNot Nothing Then
						Return GGlobal.MyGData.GetLabel(contractCustomer)
					End If
				End If

			Case ActionPadActionEnum.SelectPriceGroup, ActionPadActionEnum.ShowPriceCategoriesActionPad, _
					ActionPadActionEnum.ShowPriceCategoriesList, ActionPadActionEnum.ShowPriceCategoriesObjectPad
				Dim priceGroup As GData.GPriceGroup = GData.GDataProxy.GetPriceGroup(referenceId)

				If priceGroup IsNot Nothing Then
					Return GGlobal.MyGData.GetLabel(priceGroup)
				End If

			Case ActionPadActionEnum.SelectProduct, ActionPadActionEnum.ShowProductsActionPad, _
					ActionPadActionEnum.ShowProductsList, ActionPadActionEnum.ShowProductsObjectPad
				' Try as a Group
				Dim group As GData.GGroup = GData.GDataProxy.GetGroup(referenceId)

				' Groups are tried before tickets, so an id that matches both is shown as a
				' group.
				If group IsNot Nothing Then
					Return GGlobal.MyGData.GetLabel(group)
				Else
					' Try as a Ticket
					Dim ticket As GData.GTicket = GData.GDataProxy.GetTicket(referenceId)
					If ticket IsNot Nothing Then
						' The validity unit is decoded from the same reference id.
						Return GGlobal.MyGData.GetLabel(ticket, New Object() {GBasic.GGBasic.GetValidityUnitFromId(referenceId)})
					End If
				End If

			Case ActionPadActionEnum.SelectProductCategory, ActionPadActionEnum.ShowProductCategoriesActionPad, _
					ActionPadActionEnum.ShowProductCategoriesList, ActionPadActionEnum.ShowProductCategoriesObjectPad
				Dim productType As GData.GProductType = GData.GDataProxy.GetProductType(referenceId)

				If productType IsNot Nothing Then
					Return GGlobal.MyGData.GetLabel(productType)
				End If

			Case ActionPadActionEnum.SelectValidityCategory, ActionPadActionEnum.ShowValidityCategoriesActionPad, _
					ActionPadActionEnum.ShowValidityCategoriesList, ActionPadActionEnum.ShowValidityCategoriesObjectPad
				' The reference id carries the company code, the code and the validity unit,
				' and all three are needed for the lookup.
				Dim validity As GData.GValidity = GData.GDataProxy.GetValidity(GBasic.GGBasic.GetCompanyCodeFromId(referenceId), GBasic.GGBasic.GetCodeFromId(referenceId), GBasic.GGBasic.GetValidityUnitFromId(referenceId))

				If validity IsNot Nothing Then
					Return GGlobal.MyGData.GetLabel(validity, New Object() {GBasic.GGBasic.GetValidityUnitFromId(referenceId)})
				End If

			Case ActionPadActionEnum.SelectB2CCustomer, ActionPadActionEnum.SelectCustomerType, _
					ActionPadActionEnum.ShowB2CCustomersActionPad, ActionPadActionEnum.ShowB2CCustomersList
				' For B2C actions the reference id is a customer type id.
				Dim customerType As GData.GCustomerType = GData.GDataProxy.GetCustomerType(referenceId)

				If customerType IsNot Nothing Then
					Return GGlobal.MyGData.GetLabel(customerType)
				End If


			Case ActionPadActionEnum.PayBySpecifiedPaymentType, ActionPadActionEnum.SelectPaymentType, _
					ActionPadActionEnum.ShowPaymentTypesObjectPad
				Dim paymentType As GData.GPaymentType = GData.GDataProxy.GetPaymentType(referenceId)

				If paymentType IsNot Nothing Then
					Return GGlobal.MyGData.GetLabel(paymentType)
				End If


			Case ActionPadActionEnum.ProduceOrdersReports
				' Return the label according to the culture
				Select Case referenceId
					' Report ids are stored as ReportTypeEnum names. An unknown name falls
					' through to the raw id.
					Case ReportTypeEnum.Any.ToString
						Return GAction.FindMessage(LocalizationEnum.AllReports)

					Case ReportTypeEnum.ShiftReport.ToString
						Return GAction.FindMessage(LocalizationEnum.ShiftReport)

					Case ReportTypeEnum.OrderReport.ToString
						Return GAction.FindMessage(LocalizationEnum.OrderReport)


				End Select

		End Select

		' If no label is found, the identifier is returned.
		Return referenceId
	End Function

#Region "LocalizationNumber"

#Region "ActionPadActionEnum in Domain 12"
	''' <summary>
	''' Member names must match ActionPadActionEnum names, and each value is a message number in
	''' domain 12. Changing a value points the label to another message.
	''' </summary>
	Private Enum LocalizationActionEnum
		' Public ActionPad action
		SwitchActionPad = 0
		SwitchToMainActionPad = 1
		ProcessKeyboardKey = 2
		CloseWindow = 3

		' B2C customer
		ShowB2CCustomersObjectPad = 100
		ShowB2CCustomersList = 101
		ShowB2CCustomersActionPad = 102
		SelectB2CCustomer = 103
		ShowSelectedB2CCustomerOnButton = 104

		ShowB2CCustomerFromDataCarrier = 105

		ShowFamilyMembersObjectPad = 108
		ShowSelectedFamilyOnButton = 109

		' Orders
		ShowOrdersObjectPad = 110
		SelectOrder = 111
		ShowProducedOrdersObjectPad = 112
		ShowPendingOrdersObjectPad = 113
		ProduceOrdersReports = 114
		ShowGroupWizard = 115
		ShowOrdersOfB2c = 116

		' Payment
		ShowPayments = 300
		ShowPaymentTypesObjectPad = 310
		ShowPaymentTypesActionPad = 312
		SelectPaymentType = 313
		ShowSelectedPaymentTypeOnButton = 314

		PayBySpecifiedPaymentType = 330
		PayByCash = 331
		PayByCreditCard = 332
		OpenCashDrawer = 340


		' Transaction
		ShowShiftHistory = 400
		ChangeB2BCustomerInOperation = 410
		ChangeAttributesInOperation = 411
		PrintDuplicateOfOperation = 412
		PrintReducedInvoiceOfTransaction = 413
		PrintInvoiceOfTransaction = 414
		BalancePaymentsInTransaction = 415

		' Sales tracking
		ShowSalesTrackingObjectPad = 440

		' Reports
		ShowReports = 500
		ShowDataCarrierViewFromLastUsedMedium = 600
		ShowDataCarrierViewFromAvailableMedia = 601
		ShowDataCarrierViewFromUserCapture = 602

		ReadAndSelectDataCarrier = 603


		' Inventory
		RecycleInSeries = 700
		RecycleDataCarriers = 701

		' Configuration
		ModifyCurrentPreferences = 710
		ShowPreferencesObjectPad = 711
		ShowCashDeskPreferences = 712

		' Supervisor
		ConnectAsSupervisor = 720
		LaunchApplicationWithPath = 730
		UpdateFirmware = 740
		UpdateSoftware = 741

		' About and help
		ShowAboutBox = 750
		ShowHelp = 751

		' Trace
		ShowTraceData = 760

		MailTo = 770

		ReconnectServer = 780

		' Cashdesk configuration
		ShowOnLineConfiguration = 800
		ShowAutoLogonConfiguration = 810
		ShowIssuingConfiguration = 820
		ShowTransactionConfiguration = 830
		ShowTraceConfiguration = 840
		ShowEMailConfiguration = 850
		ShowReceiptConfiguration = 860
		ShowFiscalPrinterConfiguration = 870
		ShowPaymentTerminalConfiguration = 880
		ShowCustomerDisplayConfiguration = 890

		' Generic printing
		PrintVariableTextOnTicket = 900

		' Production
		StartProduction = 1000
		StopProduction = 1001

		' B2B customer
		ShowB2BCustomersObjectPad = 1010
		ShowB2BCustomersList = 1011
		ShowB2BCustomersActionPad = 1012
		SelectB2BCustomer = 1013
		ShowSelectedB2BCustomerOnButton = 1014

		' Catalogs
		ShowCatalogsObjectPad = 1020
		ShowCatalogsList = 1021
		ShowCatalogsActionPad = 1022
		SelectCatalog = 1023
		ShowSelectedCatalogOnButton = 1024

		' Price categories
		ShowPriceCategoriesObjectPad = 1030
		ShowPriceCategoriesList = 1031
		ShowPriceCategoriesActionPad = 1032
		SelectPriceCategory = 1033
		ShowSelectedPriceCategoryOnButton = 1034

		' Product categories
		ShowProductCategoriesObjectPad = 1040
		ShowProductCategoriesList = 1041
		ShowProductCategoriesActionPad = 1042
		SelectProductCategory = 1043
		ShowSelectedProductCategoryOnButton = 1044

		' Validity categories
		ShowValidityCategoriesObjectPad = 1050
		ShowValidityCategoriesList = 1051
		ShowValidityCategoriesActionPad = 1052
		SelectValidityCategory = 1053
		ShowSelectedValidityCategoryOnButton = 1054

		' Customer categories
		ShowConsumerCategoriesObjectPad = 1060
		ShowConsumerCategoriesList = 1061
		ShowConsumerCategoriesActionPad = 1062
		SelectConsumerCategory = 1063
		ShowSelectedConsumerCategoryOnButton = 1064

		' Products
		ShowProductsObjectPad = 1070
		ShowProductsList = 1071
		ShowProductsActionPad = 1072
		SelectProduct = 1073
		ShowSelectedProductOnButton = 1074

		' Product from categories
		ShowProductsObjectPadFromCategories = 1080
		ShowProductsListFromCategories = 1081
		ShowProductsActionPadFromCategories = 1082

		' Tickets from categories
		ShowTicketsObjectPadFromCategories = 1090
		ShowTicketsListFromCategories = 1091
		ShowTicketsActionPadFromCategories = 1092
		ShowSelectedTicketOnButton = 1093

		' Packages from categories
		ShowPackagesObjectPadFromCategories = 1100
		ShowPackagesListFromCategories = 1101
		ShowPackagesActionPadFromCategories = 1102
		ShowSelectedPackageOnButton = 1103

		' Merchandises from categories
		ShowMerchandisesObjectPadFromCategories = 1110
		ShowMerchandisesListFromCategories = 1111
		ShowMerchandisesActionPadFromCategories = 1112
		ShowSelectedMerchandiseOnButton = 1113

		' Validation
		SetValidityStartDateToTomorrow = 1121
		SetValidityStartDateToSpecific = 1122
		SetDeposit = 1123
		SetValidityStartTimeToSpecific = 1124

		' Special favorite pads
		ShowFavoriteCustomPad = 1130

		'reserved keys
		SetFrontalFeedingPosition = 1140

		SetPreferredTicketMediaToKeycard = 1141
		SetPreferredTicketMediaToBarcode = 1142
		SetPreferredTicketMediaToSwatch = 1143

		CancelManually = 1150
		CancelTickets = 1151

		' Validation
		AddCurrentProductOperation = 1160
		AddCurrentPaymentOperation = 1161
	End Enum

#End Region

#Region "Localization in Domain 32"
	''' <summary>
	''' Values are implicit (0 to 3). Inserting a member shifts the message number of every
	''' member after it.
	''' </summary>
	Private Enum LocalizationEnum
		NoneMessageInList = 0
		AllReports
		ShiftReport
		OrderReport
	End Enum

#End Region

#End Region

End Class
