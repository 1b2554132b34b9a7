' Cash-desk product service whose rights are first decided by GProductService and then narrowed.
' Its object pad lists the tickets of the current cash desk in pages of 50, using the filters and
' sort directions held in _objectPadHelper and an optional list of limited ids. SetFilters,
' SetSortDirection and SetLimitation only record state and mark the cached DataTable stale.
' GetDataTable then refills that one table instance and marks the total count stale. Column lists,
' default sort columns and the filtered count are read from what the last GetDataTable call
' produced, so that call should come first.
Imports Torvozo.Services
Imports Torvozo.ConfiguratorServices

Public Class GProductServiceForCashDesk
    Inherits ProductService

    Private Enum LocalizationEnum
        NullLoginIsNotAllowed = 0
        NullProductIsNotAllowed = 1
        ObjectManagementFunctionNotAllowed = 3
        NoneMessageInFilterItem = 4
    End Enum

    ''' <summary>
    ''' Messages for this class come from domain 30, separate from the other product services.
    ''' </summary>
    Private Const _cLocalizationDomain As Integer = 30
    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
    End Function

#Region "Constructor"

    Private Shared _myInstance As GProductServiceForCashDesk

    Public Shared ReadOnly Property MyInstance() As GProductServiceForCashDesk
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GProductServiceForCashDesk()
            End If
            Return _myInstance
        End Get
    End Property

    ''' <summary>
    ''' The "none" filter label is looked up once here and reused in every filter list built later.
    ''' </summary>
    Private Sub New()
        _noneMessageInFilterItem = FindMessage(LocalizationEnum.NoneMessageInFilterItem)
    End Sub

#End Region

#Region "ProductService Members"

#Region "Ids"


#End Region
#Region "Logical Rights"

    ''' <summary>
    ''' GProductService is asked first, and any refusal it returns is passed back unchanged. For
    ''' example, PrintProvided comes back as False with no message. Of the functions it grants, only
    ''' LimitationProvided and RefreshProvided remain allowed here. FilterSetProvided, for instance,
    ''' is refused with this class's not-allowed message.
    ''' </summary>
    Public Overrides Function GetObjectPadRight(login As LoginView, [function] As ObjectPadFunctionEnum) As ValidationView
        Dim validation As ValidationView = GProductService.MyInstance.GetObjectPadRight(login, [function])
        ' A Nothing result from the base check is not treated as a refusal.
        If Not validation Is Nothing AndAlso Not validation.Value Then
            Return validation
        End If
        If login Is Nothing Then
            Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
        End If
        Select Case [function]
            Case ObjectPadFunctionEnum.LimitationProvided, ObjectPadFunctionEnum.RefreshProvided
                Return New ValidationView(True)
            Case Else
                Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
        End Select
    End Function

    ''' <summary>
    ''' Even when GProductService grants Display, Update or Delete, this method ends by refusing, so
    ''' no object function is granted on the cash desk.
    ''' </summary>
    Public Overrides Function GetObjectRight(login As LoginView, shortObject As ShortView, [function] As ObjectFunctionEnum) As ValidationView
        Dim validation As ValidationView = GProductService.MyInstance.GetObjectRight(login, shortObject, [function])
        If Not validation Is Nothing AndAlso Not validation.Value Then
            Return validation
        End If
        If login Is Nothing Then
            Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
        End If
        If shortObject Is Nothing Then
            Return New ValidationView(False, FindMessage(LocalizationEnum.NullProductIsNotAllowed))
        End If
        Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
    End Function

#End Region
#Region "Get"

    ''' <summary>
    ''' The id is split into company code, code and validity unit to look up a ticket, which
    ''' GetProductFrom turns into the returned view. An empty id, or a ticket that is not found,
    ''' gives Nothing.
    ''' </summary>
    Public Overrides Function GetFullView(login As LoginView, id As String) As BaseView
        If String.IsNullOrEmpty(id) Then
            Return Nothing
        End If
        Dim ticket As GData.GTicket = New GData.GTicket()
        If GGlobal.MyGData.FindTicket(GBasic.GGBasic.GetCompanyCodeFromId(id), GBasic.GGBasic.GetCodeFromId(id), GBasic.GGBasic.GetValidityUnitFromId(id), ticket) Then
            Return GetProductFrom(ticket)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The short view keeps only the product view's id, internal reference and string
    ''' representation. It is Nothing when the id is empty or no product view is found.
    ''' </summary>
    Public Overrides Function GetShortView(login As LoginView, id As String) As ShortView
        If String.IsNullOrEmpty(id) Then
            Return Nothing
        End If
        Dim productView As ProductView = GetProductView(login, id)
        If productView Is Nothing Then
            Return Nothing
        Else
            Return New ShortView(productView.Id, productView.InternalReference, productView.StringRepresentation)
        End If
    End Function

#End Region
#Region "ObjectPad"

    Private ReadOnly _objectPadHelper As ObjectPadHelper = New ObjectPadHelper()
    ''' <summary>
    ''' Set by the filter, sort and limitation setters, and cleared only after a successful refill.
    ''' </summary>
    Private _dataTableUpdateIsNeeded As Boolean
    Private _dataTable As DataTable = New DataTable()
    Private _totalObjectsNumber As Integer
    ''' <summary>
    ''' Set on every refill attempt, so that the next unfiltered count asks for a fresh total.
    ''' </summary>
    Private _totalObjectsNumberUpdateIsNeeded As Boolean
    Private _filteredObjectsNumber As Integer
    ''' <summary>
    ''' Page number that the cached table currently holds.
    ''' </summary>
    Private _currentPageNumber As Integer

    Private _noneMessageInFilterItem As String
    ''' <summary>
    ''' Filter lists cached by column name. Nothing in this class removes entries, so a list stays
    ''' as it was first built.
    ''' </summary>
    Private _filterItems As Dictionary(Of String, ShortView()) = New Dictionary(Of String, ShortView())
    ''' <summary>
    ''' Nothing means no limitation is applied.
    ''' </summary>
    Private _limitationIds As GBasic.GCollectionGBString = Nothing

    Public Overrides Function GetDataTable(login As LoginView, currentPageNumber As Integer) As DataTable
        ' The same table instance is returned from cache until sort, filters or limitation change
        ' or another page is asked for.
        If Not _dataTableUpdateIsNeeded AndAlso currentPageNumber = _currentPageNumber Then
            Return _dataTable
        End If
        ' The total count is marked stale whenever a refill is attempted, whether or not the
        ' refill succeeds.
        _totalObjectsNumberUpdateIsNeeded = True
        ' The same DataTable instance is emptied and refilled, so callers holding it see the new
        ' rows.
        _dataTable.Clear()
        ' The query uses the login's company, the cash desk code, the helper's filters and sort
        ' directions, the page number and the limitation ids. The table and the filtered-count
        ' field are handed to it.
        If GGlobal.MyGData.UpdateTicketPadTable(GBasic.GGBasic.GetCompanyCodeFromId(login.CompanyId), GGInventoryService.MyInstance.CashDesk.Code, _objectPadHelper.StringColumnFilters, _objectPadHelper.InfoListColumnFilters, _objectPadHelper.StartNumericColumnFilters, _objectPadHelper.EndNumericColumnFilters, _objectPadHelper.SortDirections, currentPageNumber, _dataTable, _filteredObjectsNumber, _limitationIds) Then
            _currentPageNumber = currentPageNumber
            _dataTableUpdateIsNeeded = False
        Else
            ' On failure the table is left empty with a count of 0. The stale flag and page number
            ' are left as they were, so the next call tries again.
            _dataTable.Clear()
            _filteredObjectsNumber = 0
        End If
        Return _dataTable
    End Function

    ''' <summary>
    ''' The filtered count is whatever the last GetDataTable call left. The total is queried again
    ''' only when a refill has marked it stale, and otherwise the stored value is reused.
    ''' </summary>
    Public Overrides Function GetObjectsQuantity(login As LoginView, filtered As Boolean) As Integer
        If filtered Then
            Return _filteredObjectsNumber
        End If
        If Not _totalObjectsNumberUpdateIsNeeded Then
            Return _totalObjectsNumber
        End If
        _totalObjectsNumber = GGlobal.MyGData.GetTotalTicketsNumber(GBasic.GGBasic.GetCompanyCodeFromId(login.CompanyId))
        _totalObjectsNumberUpdateIsNeeded = False
        Return _totalObjectsNumber
    End Function

    ''' <summary>
    ''' Pages hold 50 rows, and an empty result still counts as one page. For example, 120 rows give
    ''' 120 \ 50 + 1 = 3 pages, and 100 rows give 2.
    ''' </summary>
    Public Overrides Function GetPagesQuantity(login As LoginView) As Integer
        If GetObjectsQuantity(login, True) = 0 Then
            Return 1
        End If
        If GetObjectsQuantity(login, True) Mod 50 = 0 Then
            Return GetObjectsQuantity(login, True) \ 50
        Else
            Return GetObjectsQuantity(login, True) \ 50 + 1
        End If
    End Function

    ''' <summary>
    ''' An empty id gives -1. Otherwise the data layer locates the page using the same filters, sort
    ''' directions and limitation as GetDataTable, so the answer matches the pages it serves.
    ''' </summary>
    Public Overrides Function GetPageFromObject(login As LoginView, objectId As String) As Integer
        If String.IsNullOrEmpty(objectId) Then
            Return -1
        End If
        Return GGlobal.MyGData.GetTicketsPadPage(GBasic.GGBasic.GetCompanyCodeFromId(login.CompanyId), GGInventoryService.MyInstance.CashDesk.Code, _objectPadHelper.StringColumnFilters, _objectPadHelper.InfoListColumnFilters, _objectPadHelper.StartNumericColumnFilters, _objectPadHelper.EndNumericColumnFilters, _objectPadHelper.SortDirections, objectId, _limitationIds)
    End Function

    ''' <summary>
    ''' Columns are described from the last filled table. The last argument is True only for the
    ''' MyCode column.
    ''' </summary>
    Public Overrides Function GetColumnsToDisplay() As ColumnToDisplayView()
        If _dataTable Is Nothing OrElse _dataTable.Columns Is Nothing Then
            Return Nothing
        End If
        Dim columnsToDisplay As List(Of ColumnToDisplayView) = New List(Of ColumnToDisplayView)()
        For Each column As DataColumn In _dataTable.Columns
            columnsToDisplay.Add(New ColumnToDisplayView(column.ColumnName, column.Caption, column.DataType, Nothing, column.ColumnName = "MyCode"))
        Next
        Return columnsToDisplay.ToArray()
    End Function

    ''' <summary>
    ''' Any call first drops the previous limitation, marks the table stale and then reports
    ''' success. Ids are kept only for a ProductLimitationView with a non-empty id list. For
    ''' example, ids "A" and "B" become a collection of two GBString items, while a Nothing
    ''' limitation leaves the pad unlimited.
    ''' </summary>
    Public Overrides Function SetLimitation(login As LoginView, limitation As ObjectPadLimitationView) As ValidationView
        _limitationIds = Nothing
        _dataTableUpdateIsNeeded = True
        If Not limitation Is Nothing AndAlso TypeOf limitation Is ProductLimitationView AndAlso TypeOf limitation.LimitationType Is ProductLimitationEnum AndAlso Not limitation.LimitationIds Is Nothing AndAlso limitation.LimitationIds.Length > 0 Then
            _limitationIds = New GBasic.GCollectionGBString()
            For Each limitedId As String In limitation.LimitationIds
                _limitationIds.Add(New GBasic.GBString(limitedId))
            Next
        End If
        Return New ValidationView(True)
    End Function

#End Region
#Region "Sort"

    ''' <summary>
    ''' The table is refilled only if the helper reports that the sort actually changed. The result
    ''' is success either way.
    ''' </summary>
    Public Overrides Function SetSortDirection(columnName As String, sortDirection As SortEnum) As ValidationView
        If _objectPadHelper.SetSortDirection(columnName, sortDirection) Then
            _dataTableUpdateIsNeeded = True
        End If
        Return New ValidationView(True)
    End Function

    ''' <summary>
    ''' Name and Ticket_Usage are proposed descending, in the table's column order. If neither
    ''' column exists, the result is an empty array.
    ''' </summary>
    Public Overrides Function GetDefaultColumnsToSort() As SortView()
        If _dataTable Is Nothing OrElse _dataTable.Columns Is Nothing Then
            Return Nothing
        End If
        Dim defaultColumnsToSort As List(Of SortView) = New List(Of SortView)()
        For Each column As DataColumn In _dataTable.Columns
            If column.ColumnName = "Name" OrElse column.ColumnName = "Ticket_Usage" Then
                defaultColumnsToSort.Add(New SortView(column.ColumnName, SortEnum.Desc))
            End If
        Next
        Return defaultColumnsToSort.ToArray()
    End Function

#End Region
#Region "Filter"

    ''' <summary>
    ''' A null login gives Nothing, and a cached list is returned as is. Only the three category
    ''' columns are supported. Each item's id is formatted from its suffix and code, with the code
    ''' as reference and the label as text. A "$NONE$" entry is appended last. Unsupported columns
    ''' and empty lists give Nothing and are not cached, so they are rebuilt on the next call.
    ''' </summary>
    Public Overrides Function GetFilterItems(login As LoginView, columnName As String) As ShortView()
        If login Is Nothing Then
            Return Nothing
        End If
        If _filterItems.ContainsKey(columnName) Then
            Return _filterItems(columnName)
        End If
        If Not _filterItems.ContainsKey(columnName) Then
            Dim itemList As GBasic.GItemList = Nothing
            Select Case columnName
                Case "ProductCategoryLabel"
                    itemList = GData.GProductType.MakeItemListWithoutCode(HelperModule.GetGCompany(login.CompanyId), False)
                Case "CustomerCategoryLabel"
                    itemList = GData.GCustomerType.MakeItemListWithoutCode(HelperModule.GetGCompany(login.CompanyId), False)
                Case "ValidityCategoryLabel"
                    itemList = GData.GUnit.MakeItemListWithoutCode(HelperModule.GetGCompany(login.CompanyId), False)
            End Select
            If Not itemList Is Nothing Then
                Dim shortObjects As List(Of ShortView) = New List(Of ShortView)
                For Each item As GBasic.GItem In itemList
                    If Not item Is Nothing Then
                        shortObjects.Add(New ShortView(GBasic.GGBasic.FormatId(New GBasic.GBString(item.Suffix), New GBasic.GBString(item.Code)), item.Code, item.Label))
                    End If
                Next
                If shortObjects.Count > 0 Then
                    shortObjects.Add(New ShortView("$NONE$", _noneMessageInFilterItem, _noneMessageInFilterItem))
                    _filterItems(columnName) = shortObjects.ToArray()
                    Return _filterItems(columnName)
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The table is marked stale only when the helper reports that the filters changed. The result
    ''' is success either way.
    ''' </summary>
    Public Overrides Function SetFilters(login As LoginView, filters As FilterView()) As ValidationView
        If _objectPadHelper.SetFilters(filters) Then
            _dataTableUpdateIsNeeded = True
        End If
        Return New ValidationView(True)
    End Function

#End Region
#End Region

End Class
