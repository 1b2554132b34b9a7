' Keeps the sort and filter state of one object list between calls and reports whether that state
' changed. SetSortDirection records each column's direction plus an increasing order number, and
' SortDirections rebuilds the ordered column-to-direction map from those two dictionaries only
' when flagged. SetFilters turns incoming filter views into per-kind dictionaries keyed by filter
' Id. Both setters only ever raise DataTableSortUpdated and DataTableFilterUpdated; the caller
' clears them through the properties once it has applied the new state.
Imports GBasic
Imports GBasic.GDeclaration
Imports Torvozo.Services

Friend Class ObjectPadHelper

    ''' <summary>
    ''' Filter dictionaries are keyed by filter Id, and SetFilters removes an Id from every other
    ''' kind when it stores or checks one, so an Id is held by at most one kind of filter.
    ''' </summary>
    Private ReadOnly _filtersFromString As New Dictionary(Of String, GBString)()
    Private ReadOnly _filtersFromInfoList As New Dictionary(Of String, GBString)()
    Private ReadOnly _filtersFromDate As New Dictionary(Of String, GBTimePeriod)()
    ''' <summary>
    ''' Numeric ranges are split into two dictionaries that SetFilters always fills or empties
    ''' together for the same Id.
    ''' </summary>
    Private ReadOnly _filtersFromDoubleStart As New Dictionary(Of String, GBDouble)()
    Private ReadOnly _filtersFromDoubleEnd As New Dictionary(Of String, GBDouble)()
    ''' <summary>
    ''' True when _sorts is stale and must be rebuilt before SortDirections returns it.
    ''' </summary>
    Private _updateSortDirections As Boolean = False
    ''' <summary>
    ''' Order number to column name; being sorted, it enumerates ascending, so lower numbers are the
    ''' earlier sort keys.
    ''' </summary>
    Private ReadOnly _sortOrders As New SortedDictionary(Of Integer, String)()
    ''' <summary>
    ''' Direction per column that currently has a sort; a column is removed here when its sort is
    ''' cleared.
    ''' </summary>
    Private ReadOnly _sortDirections As New Dictionary(Of String, ESortDirection)()
    ''' <summary>
    ''' Cache returned by SortDirections, filled in ascending order-number order.
    ''' </summary>
    Private ReadOnly _sorts As New Dictionary(Of String, ESortDirection)()

    Private _dataTableUpdateIsNeeded As Boolean = True
    Private _dataTable As New DataTable()
    Private _totalObjectsNumber As Integer
    Private _totalObjectsNumberUpdateIsNeeded As Boolean = True
    Private _filteredObjectsNumber As Integer
    Private _currentPageNumber As Integer

    ''' <summary>
    ''' Starts True so the first check after construction reports a change.
    ''' </summary>
    Private _dataTableSortUpdated As Boolean = True

    ''' <summary>
    ''' Starts True for the same reason as the sort flag.
    ''' </summary>
    Private _dataTableFilterUpdated As Boolean = True

    Public Property DataTableSortUpdated() As Boolean
        Get
            Return _dataTableSortUpdated
        End Get
        Set
            _dataTableSortUpdated = Value
        End Set
    End Property

    Public Property DataTableFilterUpdated() As Boolean
        Get
            Return _dataTableFilterUpdated
        End Get
        Set
            _dataTableFilterUpdated = Value
        End Set
    End Property

    Public ReadOnly Property SortDirections As Dictionary(Of String, ESortDirection)
        Get
            ' Rekonstruiere _sorts aus _sortDirections und _sortOrders
            If _updateSortDirections Then
                _sorts.Clear()
                ' Walks order numbers ascending, so columns are inserted in precedence order.
                For Each SortOrder As Integer In _sortOrders.Keys

                    ' A column listed under several order numbers writes the same key again rather
                    ' than adding a second entry.
                    _sorts(_sortOrders(SortOrder)) = _sortDirections(_sortOrders(SortOrder))

                Next
                _updateSortDirections = False
            End If
            Return _sorts
        End Get
    End Property

    Public ReadOnly Property StringColumnFilters As Dictionary(Of String, GBString)
        Get
            Return _filtersFromString
        End Get
    End Property

    Public ReadOnly Property InfoListColumnFilters As Dictionary(Of String, GBString)
        Get
            Return _filtersFromInfoList
        End Get
    End Property

    Public ReadOnly Property DateColumnFilters As Dictionary(Of String, GBTimePeriod)
        Get
            Return _filtersFromDate
        End Get
    End Property

    Public ReadOnly Property StartNumericColumnFilters As Dictionary(Of String, GBDouble)
        Get
            Return _filtersFromDoubleStart
        End Get
    End Property

    Public ReadOnly Property EndNumericColumnFilters As Dictionary(Of String, GBDouble)
        Get
            Return _filtersFromDoubleEnd
        End Get
    End Property

    Friend Sub New()

    End Sub

    Public Function SetSortDirection(columnName As String, sortDirection As SortEnum) As Boolean
        Dim highestNumber As Integer

        ' A nonzero value sets a direction (Asc, otherwise DESC); zero clears that column's sort.
        If sortDirection <> 0 Then
            _dataTableSortUpdated = True
            If sortDirection = SortEnum.Asc Then
                _sortDirections(columnName) = ESortDirection.ASC
            Else
                _sortDirections(columnName) = ESortDirection.DESC
            End If

            ' The new order number exceeds both the column count and every existing key, e.g.
            ' directions {A, B} with keys {3} gives 2, then 3 >= 2 raises it to 4, so the latest
            ' column always sorts last.
            highestNumber = _sortDirections.Count
            For Each SortOrder As Integer In _sortOrders.Keys
                If SortOrder >= highestNumber Then
                    highestNumber = SortOrder + 1
                End If
            Next
            _sortOrders(highestNumber) = columnName
        Else
            If _sortDirections.ContainsKey(columnName) Then
                _dataTableSortUpdated = True
                _sortDirections.Remove(columnName)
                ' Keys are copied to an array first because removing from the SortedDictionary
                ' while enumerating it would throw.
                For Each key As Integer In _sortOrders.Keys.ToArray()
                    If _sortOrders(key) = columnName Then
                        _sortOrders.Remove(key)
                    End If
                Next
            End If
        End If

        ' The flag may still be True from an earlier call the caller has not acknowledged, so the
        ' cache is invalidated whenever it is set.
        If _dataTableSortUpdated Then
            _sorts.Clear()
            _updateSortDirections = True
        Else
            _updateSortDirections = False
        End If

        ' Returns the accumulated flag, so True means changed since the caller last reset it, not
        ' necessarily in this call.
        Return _dataTableSortUpdated
    End Function

    Public Function SetFilters(filters As FilterView()) As Boolean

        ' A null or empty array wipes every stored filter, but the flag is raised only if
        ' something was actually stored.
        If (filters Is Nothing OrElse filters.Length = 0) AndAlso (_filtersFromString.Count > 0 OrElse _filtersFromInfoList.Count > 0 OrElse _filtersFromDate.Count > 0 OrElse _filtersFromDoubleStart.Count > 0 OrElse _filtersFromDoubleEnd.Count > 0) Then
            _dataTableFilterUpdated = True
            _filtersFromString.Clear()
            _filtersFromInfoList.Clear()
            _filtersFromDate.Clear()
            _filtersFromDoubleStart.Clear()
            _filtersFromDoubleEnd.Clear()
        End If

        ' Ids missing from a non-empty array keep whatever filter they had before.
        If filters IsNot Nothing AndAlso filters.Length > 0 Then

            For Each filter As FilterView In filters
                '...Datum
                If TypeOf filter Is DateRangeFilterView Then
                    Dim dateRangeFilter As DateRangeFilterView = CType(filter, DateRangeFilterView)

                    ' DateTime.MinValue and DateTime.MaxValue mean an open bound; only when both
                    ' are open is the date filter dropped.
                    If dateRangeFilter.MinValue <> DateTime.MinValue OrElse dateRangeFilter.MaxValue <> DateTime.MaxValue Then
                        _dataTableFilterUpdated = True
                        _filtersFromDate(filter.Id) = New GBTimePeriod(New GBDate(dateRangeFilter.MinValue), New GBDate(dateRangeFilter.MaxValue))
                    Else
                        ' The flag is raised here even when no date filter existed for this Id.
                        _dataTableFilterUpdated = True
                        _filtersFromDate.Remove(filter.Id)
                    End If

                    ' Clearing the other kinds lets a column switch filter type without leaving an
                    ' old condition behind.
                    If _filtersFromString.ContainsKey(filter.Id) Then
                        _dataTableFilterUpdated = True
                        _filtersFromString.Remove(filter.Id)
                    End If

                    If _filtersFromInfoList.ContainsKey(filter.Id) Then
                        _dataTableFilterUpdated = True
                        _filtersFromInfoList.Remove(filter.Id)
                    End If

                    If _filtersFromDoubleStart.ContainsKey(filter.Id) OrElse _filtersFromDoubleEnd.ContainsKey(filter.Id) Then
                        _dataTableFilterUpdated = True
                        _filtersFromDoubleStart.Remove(filter.Id)
                        _filtersFromDoubleEnd.Remove(filter.Id)
                    End If


                    '...Zahlen
                ElseIf TypeOf filter Is NumericRangeFilterView Then
                    Dim doubleFilter As NumericRangeFilterView = CType(filter, NumericRangeFilterView)

                    ' Int32.MinValue and Int32.MaxValue act as the open bounds; either bound
                    ' differing keeps both stored.
                    If doubleFilter.MinValue <> Int32.MinValue OrElse doubleFilter.MaxValue <> Int32.MaxValue Then
                        _dataTableFilterUpdated = True
                        _filtersFromDoubleStart(filter.Id) = New GBDouble(doubleFilter.MinValue)
                        _filtersFromDoubleEnd(filter.Id) = New GBDouble(doubleFilter.MaxValue)
                    Else
                        _dataTableFilterUpdated = True
                        _filtersFromDoubleStart.Remove(filter.Id)
                        _filtersFromDoubleEnd.Remove(filter.Id)
                    End If

                    If _filtersFromString.ContainsKey(filter.Id) Then
                        _dataTableFilterUpdated = True
                        _filtersFromString.Remove(filter.Id)
                    End If

                    If _filtersFromInfoList.ContainsKey(filter.Id) Then
                        _dataTableFilterUpdated = True
                        _filtersFromInfoList.Remove(filter.Id)
                    End If

                    If _filtersFromDate.ContainsKey(filter.Id) Then
                        _dataTableFilterUpdated = True
                        _filtersFromDate.Remove(filter.Id)
                    End If


                    '...ShortView
                ElseIf TypeOf filter Is ShortViewFilterView Then
                    Dim selectedView As ShortView = CType(filter, ShortViewFilterView).Value

                    If selectedView Is Nothing Then
                        If _filtersFromInfoList.ContainsKey(filter.Id) Then
                            _dataTableFilterUpdated = True
                            _filtersFromInfoList.Remove(filter.Id)
                        End If
                    ElseIf selectedView IsNot Nothing Then
                        ' Compares the stored code with the code derived from the selected view's
                        ' Id, so re-sending the same selection does not raise the flag.
                        If Not _filtersFromInfoList.ContainsKey(filter.Id) OrElse _filtersFromInfoList(filter.Id).Value <> GGBasic.GetCodeFromId(selectedView.Id).Value Then
                            _dataTableFilterUpdated = True
                            ' The "$NONE$" selection is stored as an empty GBString instead of a
                            ' looked-up code.
                            If selectedView.Id = "$NONE$" Then
                                _filtersFromInfoList(filter.Id) = New GBString()
                            Else
                                _filtersFromInfoList(filter.Id) = GGBasic.GetCodeFromId(selectedView.Id)
                            End If

                        End If
                    End If

                    If _filtersFromString.ContainsKey(filter.Id) Then
                        _dataTableFilterUpdated = True
                        _filtersFromString.Remove(filter.Id)
                    End If

                    If _filtersFromDoubleStart.ContainsKey(filter.Id) OrElse _filtersFromDoubleEnd.ContainsKey(filter.Id) Then
                        _dataTableFilterUpdated = True
                        _filtersFromDoubleStart.Remove(filter.Id)
                        _filtersFromDoubleEnd.Remove(filter.Id)
                    End If

                    If _filtersFromDate.ContainsKey(filter.Id) Then
                        _dataTableFilterUpdated = True
                        _filtersFromDate.Remove(filter.Id)
                    End If


                    '...String
                ElseIf TypeOf filter Is StringFilterView Then
                    Dim stringFilter As StringFilterView = CType(filter, StringFilterView)

                    ' Null or empty text removes the string filter; the flag is raised only if one
                    ' existed.
                    If String.IsNullOrEmpty(stringFilter.Value) Then
                        If _filtersFromString.ContainsKey(filter.Id) Then
                            _dataTableFilterUpdated = True
                            _filtersFromString.Remove(filter.Id)
                        End If
                    ElseIf Not String.IsNullOrEmpty(stringFilter.Value) Then
                        ' Stores the text only when it is new or differs from the stored value.
                        If Not _filtersFromString.ContainsKey(filter.Id) OrElse _filtersFromString(filter.Id).Value <> stringFilter.Value Then
                            _dataTableFilterUpdated = True
                            _filtersFromString(filter.Id) = New GBString(stringFilter.Value)
                        End If
                    End If


                    If _filtersFromInfoList.ContainsKey(filter.Id) Then
                        _dataTableFilterUpdated = True
                        _filtersFromInfoList.Remove(filter.Id)
                    End If

                    If _filtersFromDoubleStart.ContainsKey(filter.Id) OrElse _filtersFromDoubleEnd.ContainsKey(filter.Id) Then
                        _dataTableFilterUpdated = True
                        _filtersFromDoubleStart.Remove(filter.Id)
                        _filtersFromDoubleEnd.Remove(filter.Id)
                    End If

                    If _filtersFromDate.ContainsKey(filter.Id) Then
                        _dataTableFilterUpdated = True
                        _filtersFromDate.Remove(filter.Id)
                    End If
                End If
            Next

        End If

        ' Like the sort setter, returns the accumulated flag, which stays True until reset through
        ' DataTableFilterUpdated.
        Return _dataTableFilterUpdated

    End Function


End Class
