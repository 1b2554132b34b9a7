Imports System.ComponentModel

Imports GBasic

Imports Torvozo.Services
Imports TorvoZo.Windows.Forms
Imports TorvoZo.Resources
Imports Torvozo.Helpers.ExtensionsMethods

''' <summary>
''' Lists the ActionPad rows of the current company as a single page with no navigation. Every
''' rights check goes through the cashier of the login.
''' </summary>
Public Class GObjectPadActionPad
    Inherits ObjectPadManager

#Region "1. Localization methods"
    Private Const _cDomain As Integer = 4

    Private Enum LocalizationEnum
        Code
        Label
        System
        NewActionPad
        NewActionPadDescription
        Yes
        No
    End Enum

    Private Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        Return MyGMessage.FindMessage(_cDomain, localizationNumber)
    End Function
#End Region

#Region "2. Attributes"
    ''' <summary>
    ''' Kept for the lifetime of the manager and first opened in the constructor.
    ''' </summary>
    Private ReadOnly _connection As New Odbc.OdbcConnection("DSN=" & MyGData.DSN & ";UID=" & MyGBasic.UserName & ";PWD=" & MyGBasic.Password)
    Private _objectTable As New DataTable               'Table with the data to display
    Private _selectedIds As New ArrayList
    Private _boldIds As New ArrayList
    Private _focusedId As String = String.Empty
    Private _focusedObject As IStorableObject = Nothing
    Private _totalObjectsNumber As Integer              'Number of records in the table
    Private _filteredObjectsNumber As Integer = 0       'Number of records in the table that satisfy the filter condition
    Private _currentPage As Integer = 1                 'Current page of the list to display
    Private _filterString As String                     'Current filter string
    Private _selectClause As String                     'Base select clause
    Private _fromClause As String                       'Base from clause
    Private _baseWhereClause As String                  'Base where clause
    Private _yesMessage As String = String.Empty
    Private _noMessage As String = String.Empty
    Private _cashier As New GData.GCashier
    Private _propertySheetAsModalDialog As Boolean
    Private _dialogFilter As FilterDialogBase = Nothing
#End Region


#Region "5. Initializations"


    ''' <summary>
    ''' The constructor loads the rows immediately, so the connection and the current company must
    ''' be usable before construction.
    ''' </summary>
    Public Sub New(ByVal login As LoginView, _
                   ByVal propertySheetAsModalDialog As Boolean)
        MyBase.New()

        _cashier = GetGCashier(login.UserId)

        _propertySheetAsModalDialog = propertySheetAsModalDialog

        'Building base select clause
        _selectClause = " SELECT '" & GGBasic.FormatId(New GBasic.GBString("' + RTRIM([CompanyCode]) + '"), New GBasic.GBString("' + RTRIM([Code])")) & " AS [UniqueId], [Code], [Label], [IsSystem]"

        'Building base from clause
        _fromClause = " FROM [ActionPad]"

        'Building base where clause
        _baseWhereClause = " WHERE [CompanyCode] " & GGInventoryService.MyInstance.Company.Code.VBtoSQLEgal

        'Opening connection
        _connection.Open()

        ' An empty filter means the first load applies only the company restriction.
        _filterString = String.Empty


        'Defining the table to display
        _objectTable.Columns.Add("UniqueId", GetType(String))
        _objectTable.Columns.Add("Code", GetType(String))
        _objectTable.Columns.Add("Label", GetType(String))
        _objectTable.Columns.Add("IsSystem", GetType(Boolean))
        ' These messages must be loaded before the computed column below, because its expression
        ' embeds them as literals. The filter dialog reuses them.
        _yesMessage = FindMessage(LocalizationEnum.Yes)
        _noMessage = FindMessage(LocalizationEnum.No)
        ' Computed column that turns IsSystem into the localized yes/no text used for display and
        ' filtering.
        _objectTable.Columns.Add("IsSystemToDisplay", GetType(String), "IIf(IsSystem, '" & _yesMessage & "', '" & _noMessage & "')")
        'Fill the table: base select with no filters
        UpdateDataTable(_filterString)
    End Sub

#End Region

#Region "6. Properties"
    ''' <summary>
    ''' Name of the column of the _objectTable, used as primary key
    ''' </summary>
    Public Overrides ReadOnly Property ObjectIdProperty() As String
        Get
            ' Must match the UniqueId alias in the select clause. GetObject splits this value back
            ' into company and code.
            Return "UniqueId"
        End Get
    End Property

    ''' <summary>
    ''' Get the table to display
    ''' </summary>
    Public Overrides ReadOnly Property ObjectTable() As DataTable
        Get
            Return _objectTable
        End Get
    End Property

    ''' <summary>
    ''' Indicate if the massive edition service is allowed
    ''' </summary>
    Public Overrides ReadOnly Property IsMassiveEditionAllowed() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Get the total number of items
    ''' </summary>
    Public Overrides ReadOnly Property TotalObjectsNumber() As Integer
        Get
            Return _totalObjectsNumber
        End Get
    End Property

    ''' <summary>
    ''' Get the number of items that satisfy the filter condition
    ''' </summary>
    Public Overrides ReadOnly Property FilteredObjectsNumber() As Integer
        Get
            Return _filteredObjectsNumber
        End Get
    End Property

    ''' <summary>
    ''' Get the number of the current page
    ''' </summary>
    Public Overrides ReadOnly Property CurrentPage() As Integer
        Get
            ' Always 1 because the list is not paged; see TotalPagesNumber.
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Get/set the unique identifier of focused object 
    ''' </summary>
    Public Overrides Property FocusedId() As Object
        Get
            Return _focusedId
        End Get
        Set(ByVal value As Object)
            ' A non-Nothing value is stored as its string and Nothing becomes the empty id.
            ' Raising the change also reloads FocusedObject through OnFocusedIdChanged.
            If ((value Is Nothing) AndAlso (_focusedId.Length > 0)) OrElse (_focusedId.CompareTo(value) <> 0) Then
                If value Is Nothing Then
                    _focusedId = String.Empty
                Else
                    _focusedId = value.ToString
                End If
                OnFocusedIdChanged(EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get/set the unique identifiers of selected objects 
    ''' </summary>
    Public Overrides Property SelectedIds() As Object()
        Get
            Return _selectedIds.ToArray
        End Get
        Set(ByVal value As Object())
            ' Replaces the whole selection, and Nothing clears it. The change event is raised even
            ' when the content is the same.
            _selectedIds.Clear()
            If value IsNot Nothing Then
                _selectedIds.AddRange(value)
            End If
            MyBase.OnSelectedIdsChanged(EventArgs.Empty)
        End Set
    End Property

    ''' <summary>
    ''' Get/set the unique identifiers of bold objects 
    ''' </summary>
    Public Overrides Property BoldIds() As Object()
        Get
            Return _boldIds.ToArray
        End Get
        Set(ByVal value As Object())
            _boldIds.Clear()
            If value IsNot Nothing Then
                _boldIds.AddRange(value)
            End If
            MyBase.OnBoldIdsChanged(EventArgs.Empty)
        End Set
    End Property

    ''' <summary>
    ''' Indicate if the add service is allowed
    ''' </summary>
    Public Overrides ReadOnly Property AddEnabled() As Boolean
        Get
            Return _cashier.Allow("SCDIActionPadUpdate")
        End Get
    End Property

    ''' <summary>
    ''' Indicate if the duplicate service is allowed
    ''' </summary>
    Public Overrides ReadOnly Property DuplicateEnabled() As Boolean
        Get
            ' Duplicating works from exactly one selected pad.
            Return _cashier.Allow("SCDIActionPadUpdate") _
                    AndAlso _selectedIds IsNot Nothing _
                    AndAlso _selectedIds.Count = 1
        End Get
    End Property

    ''' <summary>
    ''' Indicate if the delete service is allowed
    ''' </summary>
    Public Overrides ReadOnly Property DeleteEnabled() As Boolean
        Get
            ' Requires the update right. System pads can then be deleted only by admins or super
            ' admins, which is the same rule GActionPadHolder.Delete enforces.
            If FocusedObject IsNot Nothing AndAlso TypeOf FocusedObject Is GActionPadHolder Then
                If _cashier.Allow("SCDIActionPadUpdate") Then
                    Return _cashier.IsAdmin() OrElse _cashier.IsSuperAdmin() OrElse Not CType(FocusedObject, GActionPadHolder).IsSystem
                End If
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Indicate if the navigation is allowed
    ''' </summary>
    Public Overrides ReadOnly Property IsNavigationAllowed() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Get the total number of pages
    ''' </summary>
    Public Overrides ReadOnly Property TotalPagesNumber() As Integer
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Gets the focused object
    ''' </summary>
    Public Overrides ReadOnly Property FocusedObject() As IStorableObject
        Get
            Return _focusedObject
        End Get
    End Property

    Public Overrides ReadOnly Property HandledTypes() As TypeDisplay()
        Get
            Return New TypeDisplay() {GActionPadHolder.TypeDisplay}
        End Get
    End Property

    Public Overrides ReadOnly Property MyTypeDisplay() As TypeDisplay
        Get
            Return GActionPadHolder.TypeDisplay
        End Get
    End Property


#End Region

#Region "7. Methods"

    ''' <summary>
    ''' The focused object is reloaded from the database before listeners are notified, so handlers
    ''' see the object for the new id.
    ''' </summary>
    Protected Overrides Sub OnFocusedIdChanged(ByVal e As System.EventArgs)
        _focusedObject = GetObject(FocusedId)
        MyBase.OnFocusedIdChanged(e)
    End Sub

    ''' <summary>
    ''' Get the columns in display order
    ''' </summary>
    Public Overrides Function GetColumnsToDisplay() As ColumnDisplay()
        Return New ColumnDisplay() {New ColumnDisplay("Code", FindMessage(LocalizationEnum.Code)), _
                                    New ColumnDisplay("Label", FindMessage(LocalizationEnum.Label)), _
                                    New ColumnDisplay("IsSystemToDisplay", FindMessage(LocalizationEnum.System))}
    End Function

    ''' <summary>
    ''' Get the default columns sorted 
    ''' </summary>
    Public Overrides Function GetDefaultColumnsToSort() As ColumnSort()
        Return New ColumnSort() {New ColumnSort("Code", ListSortDirection.Ascending)}
    End Function

    ''' <summary>
    ''' Gets the object with the given identifier
    ''' </summary>
    ''' <param name="id">Unique identifier of the searched object</param>
    ''' <returns>The required object or nothing if the object does not exist</returns>
    Public Overrides Function GetObject(ByVal id As Object) As TorvoZo.Windows.Forms.IStorableObject
        ' Returns Nothing for an empty id or when no row matches. The holder gets admin rights
        ' when the cashier is admin or super admin.
        If id IsNot Nothing AndAlso Not String.IsNullOrEmpty(id.ToString) Then
            Dim actionPad As New GData.GActionPad()
            If actionPad.Find(GGBasic.GetCompanyCodeFromId(id.ToString).Value, GGBasic.GetCodeFromId(id.ToString).Value) Then
                'produce the holder using the found object (table ActionPad is handled by Configurator and Inventory but 
                'to not modify program we construct a GActionPadHolder based on a GActionPadse to maintain the existing code
                'so if a InventoryActionPad (IsSystem = nothing) or Admin or SuperAdmin force an empty is system tagged
                Return New GActionPadHolder(actionPad, _cashier.IsAdmin() OrElse _cashier.IsSuperAdmin())
            End If
        End If
        Return Nothing
    End Function

    Public Overrides Function GetPropertySheetControl(ByVal id As Object, _
                 ByRef propertySheetSize As System.Drawing.Size) As PropertySheetControl
        ' Fixed sheet size in pixels.
        propertySheetSize = New Size(1048, 668)

        ' An unknown or empty id opens the sheet on a new, unsaved pad built by AddNewObject.
        Dim obj As IStorableObject = GetObject(id)
        If obj Is Nothing Then
            Dim holder As GActionPadHolder = CType(AddNewObject(GetType(GActionPadHolder)), GActionPadHolder)
            Return New PropertySheetActionPad(Me, _propertySheetAsModalDialog, holder, _cashier)
        End If
        Return New PropertySheetActionPad(Me, Me._propertySheetAsModalDialog, CType(Me.GetObject(id.ToString), GActionPadHolder), _cashier)
    End Function

    ''' <summary>
    ''' objectType is not read; the result is always an action pad. Code and label are localized
    ''' placeholders, and IsSystem follows the cashier's admin status.
    ''' </summary>
    Public Overrides Function AddNewObject(ByVal objectType As Type) As IStorableObject
        Dim actionPadToAdd As New GData.GActionPad
        With actionPadToAdd
            .CompanyCode = GGInventoryService.MyInstance.Company.Code
            .Code.Value = FindMessage(LocalizationEnum.NewActionPad)
            .IsSystem.Value = _cashier.IsAdmin() OrElse _cashier.IsSuperAdmin()
            .XMLDescription = "Empty" 'Server Panels dosen't run if attribute XmlModelDescription is nothing
            .Label.Value = FindMessage(LocalizationEnum.NewActionPadDescription)
        End With
        Return New GActionPadHolder(actionPadToAdd, _cashier.IsAdmin() OrElse _cashier.IsSuperAdmin)
    End Function

    Public Overrides Sub RefreshData()
        UpdateDataTable(_filterString)
    End Sub

    Public Overrides Function GetFilterDialog(columnName As String) As FilterDialogBase
        Select Case columnName
            Case "IsSystemToDisplay"
                ' The dialog is cached and rebuilt only when it is absent, of another type or
                ' disposed. The previous instance is disposed first.
                If (_dialogFilter Is Nothing) OrElse (Not TypeOf _dialogFilter Is ObjectFilterDialog) OrElse (CType(_dialogFilter, ObjectFilterDialog)).IsDisposed Then
                    If _dialogFilter IsNot Nothing Then
                        _dialogFilter.Dispose()
                    End If
                    _dialogFilter = New ObjectFilterDialog
                    ' Maps True and False to the same yes/no texts shown in IsSystemToDisplay.
                    CType(_dialogFilter, ObjectFilterDialog).FillValues(New Object() {New OneToOneRelationStruct(True, _yesMessage), _
                                                                                     New OneToOneRelationStruct(False, _noMessage)}, False)
                End If
                Return _dialogFilter
            Case Else
                Return Nothing
        End Select
    End Function

    'Update the data table
    Private Sub UpdateDataTable(ByVal filter As String)
        ' Raised before the reload. The refreshed event at the end is not raised if the query
        ' throws.
        OnObjectTableRefreshing(EventArgs.Empty)

        Dim whereClause As String
        Dim ownedConnection As Boolean = False

        'Opening connection
        If _connection.State <> ConnectionState.Open Then
            _connection.Open()
            ownedConnection = True
        End If

        ' The total count applies only the company restriction, while the fill below also applies
        ' the filter, so TotalObjectsNumber is at least FilteredObjectsNumber.
        Try

            'Defining the where clause
            whereClause = _baseWhereClause

            'Updating total number of records
            _totalObjectsNumber = CInt(New Odbc.OdbcCommand(GBasic.GMDB.ConvertSQL("SELECT COUNT(*)" & _
                                                            _fromClause & _
                                                            _baseWhereClause), _connection).ExecuteScalar())

            'Clear the table 
            ObjectTable.BeginInit()
            ObjectTable.BeginLoadData()
            ObjectTable.Clear()

            'Building the query to run 
            Dim sqlString As String = _selectClause
            sqlString = sqlString & _fromClause

            ' The filter string is appended as an SQL condition after the company restriction.
            If _filterString <> String.Empty Then
                whereClause = whereClause & " AND " & _filterString
            End If
            sqlString = sqlString & whereClause

            ' Ordering by Code matches the default sort column.
            sqlString = sqlString & " ORDER BY [Code]"

            _objectTable.Clear()

            'Fill the table with items satisfy the filter
            Dim dataAdapter As New Odbc.OdbcDataAdapter(GBasic.GMDB.ConvertSQL(sqlString), _connection)
            ' Fill returns the number of rows added, which becomes the filtered count.
            _filteredObjectsNumber = dataAdapter.Fill(_objectTable)

            ObjectTable.EndLoadData()
            ObjectTable.EndInit()

        Finally
            If Not ownedConnection Then
                _connection.Close()
            End If
        End Try

        'Notifying as the working data table is refreshed
        OnObjectTableRefreshedChanged(EventArgs.Empty)
    End Sub

#End Region

End Class
