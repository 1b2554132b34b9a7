' Serves price categories, read as price groups from GGlobal.MyGData, to an object pad. It gives
' rights, full and short views, and a paged, filtered and sorted table. SetFilters,
' SetSortDirection and SetLimitation only change the pad state and mark the cached table stale,
' and GetDataTable reloads it on its next call. The filtered count comes from that reload, and the
' total count is queried again on the first unfiltered request after each reload. The single
' shared instance holds this pad state for every caller. The cash-desk and inventory variants call
' its rights checks first.
Imports Torvozo.ConfiguratorServices
Imports Torvozo.Services

Public Class GPriceCategoryService
	Inherits PriceCategoryService

	Private Const _cLocalizationDomain As Integer = 26

	Private Shared _myInstance As GPriceCategoryService
	''' <summary>
	''' Keeps the current column filters and sort directions that are passed to every table and page
	''' query.
	''' </summary>
	Private ReadOnly _objectPadHelper As New ObjectPadHelper
	''' <summary>
	''' Set by the three setters and cleared only after a successful reload.
	''' </summary>
	Private _dataTableUpdateIsNeeded As Boolean
	''' <summary>
	''' One table is cleared and refilled in place, so a reference returned earlier shows each later
	''' reload.
	''' </summary>
	Private _dataTable As New DataTable
	Private _totalObjectsNumber As Integer
	''' <summary>
	''' Set on every reload so that the total count is queried again lazily.
	''' </summary>
	Private _totalObjectsNumberUpdateIsNeeded As Boolean
	Private _filteredObjectsNumber As Integer
	Private _currentPageNumber As Integer
	Private _noneMessageInFilterItem As String
	''' <summary>
	''' Nothing means the pad is not limited to particular price categories.
	''' </summary>
	Private _limitationIds As GBasic.GCollectionGBString = Nothing

#Region "Options (localized)"
	Private Enum LocalizationEnum
		NoneMessageInFilterItem
		NullLoginIsNotAllowed
		NullPriceCategoryIsNotAllowed
		''' <summary>
		''' Pinned to message 4 of the domain, while the other members take 0 to 2.
		''' </summary>
		ObjectManagementFunctionNotAllowed = 4
	End Enum

	Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
		Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
	End Function
#End Region

	Public Shared ReadOnly Property MyInstance() As GPriceCategoryService
		Get
			If _myInstance Is Nothing Then
				_myInstance = New GPriceCategoryService
			End If
			Return _myInstance
		End Get
	End Property

	Private Sub New()
		' The localized text is read once, when the single instance is built.
		_noneMessageInFilterItem = FindMessage(LocalizationEnum.NoneMessageInFilterItem)
	End Sub

	Public Overrides Function GetObjectPadRight(ByVal login As LoginView, ByVal [function] As ObjectPadFunctionEnum) As ValidationView
		If login Is Nothing Then
			Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
		End If

		' Reading, counting, paging and CreateNewObject are allowed for any login. The two
		' configuration functions are refused without a message, and anything else is refused with
		' one.
		Select Case [function]
			Case ObjectPadFunctionEnum.GetCurrentPage, ObjectPadFunctionEnum.CountData, ObjectPadFunctionEnum.DisplayNextPage _
				 , ObjectPadFunctionEnum.DisplayPreviousPage, ObjectPadFunctionEnum.DisplaySpecificPage, ObjectPadFunctionEnum.CreateNewObject
				Return New ValidationView(True)
			Case ObjectPadFunctionEnum.ChangeConfiguration, ObjectPadFunctionEnum.DeleteConfiguration
				Return New ValidationView(False)
			Case Else
				Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
		End Select
	End Function

	''' <summary>
	''' Any login may Add, Delete or Update a non-Nothing price category.
	''' </summary>
	Public Overrides Function GetObjectRight(ByVal login As LoginView, ByVal shortObject As ShortView, ByVal [function] As ObjectFunctionEnum) As ValidationView
		If login Is Nothing Then
			Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
		End If

		If shortObject Is Nothing Then
			Return New ValidationView(False, FindMessage(LocalizationEnum.NullPriceCategoryIsNotAllowed))
		End If

		Select Case [function]
			Case ObjectFunctionEnum.Add, ObjectFunctionEnum.Delete, ObjectFunctionEnum.Update
				Return New ValidationView(True)
			Case Else
				Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
		End Select
	End Function

	Public Overrides Function GetFullView(ByVal login As LoginView, ByVal id As String) As BaseView
		' The id is split into a company code and a code by the GGBasic helpers. The result is
		' Nothing for an empty id or a price group that is not found.
		If String.IsNullOrEmpty(id) Then Return Nothing
		' FindPriceGroup fills this object when it returns True.
		Dim gPriceGroup As New GData.GPriceGroup

		If GGlobal.MyGData.FindPriceGroup(GBasic.GGBasic.GetCompanyCodeFromId(id), GBasic.GGBasic.GetCodeFromId(id), gPriceGroup) Then
			Return HelperModule.GetPriceCategoryFrom(gPriceGroup)
		End If
		Return Nothing
	End Function

	Public Overrides Function GetShortView(ByVal login As LoginView, ByVal id As String) As ShortView
		If String.IsNullOrEmpty(id) Then Return Nothing
		' The short view takes the id, internal reference and string representation from the full
		' price category view.
		Dim priceCategoryView As PriceCategoryView = HelperModule.GetPriceCategoryView(login, id)
		If priceCategoryView IsNot Nothing Then
			Return New ShortView(priceCategoryView.Id, priceCategoryView.InternalReference, priceCategoryView.StringRepresentation)
		End If
		Return Nothing
	End Function

	Public Overrides Function GetDataTable(ByVal login As LoginView, ByVal currentPageNumber As Integer) As System.Data.DataTable
		' The cached table is reused unless filters, sort or limitation changed or another page is asked for.
		If Not _dataTableUpdateIsNeeded AndAlso currentPageNumber = _currentPageNumber Then
			Return _dataTable
		End If
		' Any reload invalidates the cached total count.
		_totalObjectsNumberUpdateIsNeeded = True
		_dataTable.Clear()
		' The query uses the company from the login, the cash desk's code, the current filters and
		' sort, the page and the limitation ids.
		If GGlobal.MyGData.UpdatePriceGroupPadTable(GBasic.GGBasic.GetCompanyCodeFromId(login.CompanyId), GGInventoryService.MyInstance.CashDesk.Code, _objectPadHelper.StringColumnFilters, _objectPadHelper.SortDirections,
													currentPageNumber, _dataTable, _filteredObjectsNumber, _limitationIds) Then
			' Page and freshness are recorded only on success, so a failed load empties the table,
			' zeroes the filtered count and is retried on the next call.
			_currentPageNumber = currentPageNumber
			_dataTableUpdateIsNeeded = False
		Else
			_dataTable.Clear()
			_filteredObjectsNumber = 0
		End If

		Return _dataTable
	End Function

	Public Overrides Function GetObjectsQuantity(ByVal login As LoginView, ByVal filtered As Boolean) As Integer
		' The filtered count is the value from the last GetDataTable call, with no new query.
		If filtered Then
			Return _filteredObjectsNumber
		Else
			If Not _totalObjectsNumberUpdateIsNeeded Then Return _totalObjectsNumber
			_totalObjectsNumber = GGlobal.MyGData.GetTotalPriceGroupsNumber(GBasic.GGBasic.GetCompanyCodeFromId(login.CompanyId))
			_totalObjectsNumberUpdateIsNeeded = False
			Return _totalObjectsNumber
		End If
	End Function

	''' <summary>
	''' Pages hold 50 objects and there is at least one page. For example, 0 objects give 1 page,
	''' 100 give 2 pages and 101 give 3 pages.
	''' </summary>
	Public Overrides Function GetPagesQuantity(ByVal login As LoginView) As Integer
		If GetObjectsQuantity(login, True) = 0 Then Return 1

		If GetObjectsQuantity(login, True) Mod 50 = 0 Then
			Return GetObjectsQuantity(login, True) \ 50
		End If
		Return GetObjectsQuantity(login, True) \ 50 + 1
	End Function

	Public Overrides Function GetPageFromObject(ByVal login As LoginView, ByVal objectId As String) As Integer
		' -1 is returned for an empty id. Otherwise the page is computed with the same filters,
		' sort and limitation as the table.
		If String.IsNullOrEmpty(objectId) Then Return -1

		Return GGlobal.MyGData.GetPriceGroupsPadPage(GBasic.GGBasic.GetCompanyCodeFromId(login.CompanyId), GGInventoryService.MyInstance.CashDesk.Code, _objectPadHelper.StringColumnFilters, _objectPadHelper.SortDirections, objectId, _limitationIds)
	End Function

	''' <summary>
	''' Columns are taken from the last loaded table, so the result depends on GetDataTable having
	''' run. The last argument is True only for the column named "MyCode".
	''' </summary>
	Public Overrides Function GetColumnsToDisplay() As ColumnToDisplayView()
		If _dataTable Is Nothing OrElse _dataTable.Columns Is Nothing Then Return Nothing

		Dim columnToDisplayViews As New List(Of ColumnToDisplayView)

		For Each dataColumn As DataColumn In _dataTable.Columns
			columnToDisplayViews.Add(New ColumnToDisplayView(dataColumn.ColumnName, dataColumn.Caption, dataColumn.DataType, Nothing, dataColumn.ColumnName = "MyCode"))
		Next

		Return columnToDisplayViews.ToArray
	End Function

	Public Overrides Function SetLimitation(ByVal login As LoginView, ByVal limitation As ObjectPadLimitationView) As ValidationView
		' Every call clears the previous limitation and forces a reload, even when the new
		' limitation is rejected.
		_limitationIds = Nothing
		_dataTableUpdateIsNeeded = True

		' Ids are kept only from a PriceCategoryLimitationView whose LimitationType is a
		' PriceCategoryLimitationEnum and whose id list is non-empty. Any other input leaves the
		' pad unlimited, yet still returns success.
		If limitation IsNot Nothing AndAlso TypeOf limitation Is PriceCategoryLimitationView AndAlso TypeOf limitation.LimitationType Is PriceCategoryLimitationEnum AndAlso limitation.LimitationIds IsNot Nothing AndAlso limitation.LimitationIds.Length > 0 Then
			_limitationIds = New GBasic.GCollectionGBString
			For Each limitationId As String In limitation.LimitationIds
				_limitationIds.Add(New GBasic.GBString(limitationId))
			Next
		End If

		Return New ValidationView(True)
	End Function

	Public Overrides Function SetSortDirection(ByVal columnName As String, ByVal sortDirection As SortEnum) As ValidationView
		' A reload is forced only when the helper reports that the sort actually changed.
		If _objectPadHelper.SetSortDirection(columnName, sortDirection) Then
			_dataTableUpdateIsNeeded = True
		End If
		Return New ValidationView(True)
	End Function

	Public Overrides Function SetFilters(ByVal login As LoginView, ByVal filters() As FilterView) As ValidationView
		' A reload is forced only when the helper reports that the filters actually changed.
		If _objectPadHelper.SetFilters(filters) Then
			_dataTableUpdateIsNeeded = True
		End If
		Return New ValidationView(True)
	End Function

End Class
