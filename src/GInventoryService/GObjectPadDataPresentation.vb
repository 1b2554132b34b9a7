' Supplies the object pad with the data presentation records of the current company and hands the
' focused row to a property sheet for editing. The constructor builds the SQL parts, opens the
' ODBC connection, defines a DataTable with UniqueId, DataType and a computed DataTypeName column,
' and loads it through UpdateDataTable, which RefreshData also calls. Each UniqueId value is the
' composite key that GetObject splits to find a GDataPresentation and wrap it in a
' GDataPresentationHolder. Setting FocusedId triggers that lookup and caches the result as
' FocusedObject. Adding, duplicating, deleting, mass editing and navigation all report as
' disabled, and paging is fixed at one page.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.Odbc

Imports GData
Imports SelraLia
Imports GBasic
Imports TorvoZo
Imports TorvoZo.Windows.Forms
Imports TorvoZo.Services
Imports TorvoZo.Resources
Imports TorvoZo.Resources.CashDeskServices
Imports TorvoZo.Windows.Forms.GridControls

Public Class GObjectPadDataPresentation
	Inherits ObjectPadManager

#Region "Localization"

	''' <summary>
	''' Message domain for the column caption and the type names shown in the list.
	''' </summary>
	Private Const _cDomain As Integer = 15

	''' <summary>
	''' DataType is 0 and the names that follow take 1 to 8 in declaration order; these are message
	''' numbers, separate from the data type values the computed column tests.
	''' </summary>
	Private Enum LocalizationEnum
		DataType = 0

		ProductCategoriesPresentation
		ConsumerCategoriesPresentation
		ValidityCategoriesPresentation
		PriceCategoriesPresentation
		ProductsPresentation
		B2BCustomersPresentation
		PaymentTypesPresentation
		SaleProfilesPresentation
	End Enum
	Private Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
		Return GGlobal.MyGMessage.FindMessage(_cDomain, localizationNumber)
	End Function

#End Region

#Region "Private members"

	''' <summary>
	''' Built once per manager from the data source name and the logged-in user's credentials;
	''' UpdateDataTable opens it again whenever it is not open.
	''' </summary>
	Private ReadOnly _connection As OdbcConnection = New OdbcConnection("DSN=" & GGlobal.MyGData.DSN & ";UID=" & GGlobal.MyGBasic.UserName & ";PWD=" & GGlobal.MyGBasic.Password)

	' Band table
	Private _objectTable As DataTable = New DataTable()

	''' <summary>
	''' The getters return these lists as new arrays, so callers cannot change the stored ids
	''' through them.
	''' </summary>
	Private _selectedIds As ArrayList = New ArrayList()
	Private _boldIds As ArrayList = New ArrayList()
	Private _focusedId As String = String.Empty

	''' <summary>
	''' Result of GetObject for the focused id, renewed in OnFocusedIdChanged; Nothing when no
	''' record matches or the id is empty.
	''' </summary>
	Private _focusedObject As IStorableObject = Nothing

	' Information relative to the total objects list of this manager (IDataPresentationType) 
	Private _totalObjectsNumber As Integer

	' Information relative to the object list of this manager (IDataPresentationType) 
	'   filtered row with global filter and header filter
	Private _filteredObjectsNumber As Integer = 0
	Private _currentPage As Integer = 1

	' Information relative to the filtering
	Private _filterString As String

	' Parts of the SQL statement
	Private _selectClause As String
	Private _fromClause As String
	Private _baseWhereClause As String

	' The constants which represent the presentation types.
	Private _productCategoriesPresentation As String = String.Empty
	Private _consumerCategoriesPresentation As String = String.Empty
	Private _validityCategoriesPresentation As String = String.Empty
	Private _priceCategoriesPresentation As String = String.Empty
	Private _productsPresentation As String = String.Empty
	Private _b2bCustomersPresentation As String = String.Empty
	Private _paymentTypesPresentation As String = String.Empty
	Private _saleProfilesPresentation As String = String.Empty

	''' <summary>
	''' Replaced in the constructor by the cashier of the login's user and passed to each property
	''' sheet created.
	''' </summary>
	Private _cashier As New GData.GCashier
	Private _propertySheetAsModalDialog As Boolean
#End Region

#Region "Constructor"

	''' <summary>
	''' The order matters: the SQL parts must exist before UpdateDataTable runs at the end, and the
	''' type names must be loaded before the computed column expression is built from them.
	''' </summary>
	Public Sub New(ByVal login As LoginView, ByVal propertySheetAsModalDialog As Boolean)
		' Set the hosting cashier value.
		Me._cashier = HelperModule.GetGCashier(login.UserId)

		' Set the PropertySheetAsModalDialog value.
		Me._propertySheetAsModalDialog = propertySheetAsModalDialog

		' Set the parts of the SQL statement
		Me._selectClause = " SELECT '" & GGBasic.FormatId(New GBString("' + RTRIM([CompanyCode]) + '"), New GBString("' + RTRIM([DataType])")) & " AS [UniqueId], [DataType]"
		' The select clause builds UniqueId inside SQL by passing FormatId fragments that close
		' and reopen a string literal around RTRIM of each key column, so each row id has the same
		' layout that GetObject splits and the holder's UniqueId produces. The base where clause
		' limits every query to the current company.
		Me._fromClause = " FROM [DataPresentation]"
		Me._baseWhereClause = " WHERE [CompanyCode] " & GInventoryService.GGInventoryService.MyInstance.Company.Code.VBtoSQLEgal

		' open the odbc connection
		Me._connection.Open()

		Me._filterString = String.Empty

		'   Now build the schema of the data table
		'	the only band 

		'	Columns of the band
		Me._objectTable.Columns.Add("UniqueId", GetType(String))
		' DataType stays in the table only so the computed DataTypeName column can derive from it;
		' the grid shows the name, not the number.
		Me._objectTable.Columns.Add("DataType", GetType(Torvozo.ConfiguratorServices.DataPresentationTypeEnum))

		' The constants which represent the presentation types.
		Me._productCategoriesPresentation = FindMessage(LocalizationEnum.ProductCategoriesPresentation)
		Me._consumerCategoriesPresentation = FindMessage(LocalizationEnum.ConsumerCategoriesPresentation)
		Me._validityCategoriesPresentation = FindMessage(LocalizationEnum.ValidityCategoriesPresentation)
		Me._priceCategoriesPresentation = FindMessage(LocalizationEnum.PriceCategoriesPresentation)
		Me._productsPresentation = FindMessage(LocalizationEnum.ProductsPresentation)
		Me._b2bCustomersPresentation = FindMessage(LocalizationEnum.B2BCustomersPresentation)
		Me._paymentTypesPresentation = FindMessage(LocalizationEnum.PaymentTypesPresentation)
		Me._saleProfilesPresentation = FindMessage(LocalizationEnum.SaleProfilesPresentation)

		Dim expression As String = String.Empty

		' The messages must be loaded before this point because they are written into the
		' expression as literals, each quote doubled. Values 0 to 6 map to product, consumer,
		' validity and price categories, products, B2B customers and payment types. Any other
		' value shows as sale profiles.
		expression = "IIf(DataType = 0, '" & _productCategoriesPresentation.Replace("'", "''") & "',"
		expression += " IIf(DataType = 1, '" & _consumerCategoriesPresentation.Replace("'", "''") & "',"
		expression += " IIf(DataType = 2, '" & _validityCategoriesPresentation.Replace("'", "''") & "',"
		expression += " IIf(DataType = 3, '" & _priceCategoriesPresentation.Replace("'", "''") & "',"
		expression += " IIf(DataType = 4, '" & _productsPresentation.Replace("'", "''") & "',"
		expression += " IIf(DataType = 5, '" & _b2bCustomersPresentation.Replace("'", "''") & "',"
		expression += " IIf(DataType = 6, '" & _paymentTypesPresentation.Replace("'", "''") & "', '" & _saleProfilesPresentation.Replace("'", "''") & "')))))))"

		' An expression column is computed by the table itself for each row, so the name is never
		' read from the query; for example a row with DataType 3 shows the price categories text.
		Me._objectTable.Columns.Add("DataTypeName", GetType(String), expression)

		' First load uses the empty filter set above.
		UpdateDataTable(Me._filterString)
	End Sub

#End Region

#Region "Public Members"

	''' <summary>
	''' Names the column whose values serve as ids for GetObject, FocusedId and the selection lists.
	''' </summary>
	Public Overrides ReadOnly Property ObjectIdProperty() As String
		Get
			Return "UniqueId"
		End Get
	End Property

	Public Overrides ReadOnly Property ObjectTable() As DataTable
		Get
			Return Me._objectTable
		End Get
	End Property

	Public Overrides ReadOnly Property IsMassiveEditionAllowed() As Boolean
		Get
			Return False
		End Get
	End Property

	' Information relative to the total objects list of this manager
	Public Overrides ReadOnly Property TotalObjectsNumber() As Integer
		Get
			Return Me._totalObjectsNumber
		End Get
	End Property

	' Information relative to the object list of this manager
	'   filtered row with global filter and header filter
	Public Overrides ReadOnly Property FilteredObjectsNumber() As Integer
		Get
			Return Me._filteredObjectsNumber
		End Get
	End Property

	''' <summary>
	''' Paging is not used: the page is always 1, matching a TotalPagesNumber of 1.
	''' </summary>
	Public Overrides ReadOnly Property CurrentPage() As Integer
		Get
			Return 1
		End Get
	End Property

	Public Overrides Property FocusedId() As Object
		Get
			Return Me._focusedId
		End Get
		Set(ByVal Value As Object)
			' A new id is stored and OnFocusedIdChanged raised when it compares unequal to the
			' current one; Nothing is stored as an empty string.
			If ((Value Is Nothing) AndAlso (Me._focusedId.Length > 0)) OrElse (Me._focusedId.CompareTo(Value) <> 0) Then
				If Value Is Nothing Then
					Me._focusedId = String.Empty
				Else
					Me._focusedId = CStr(Value)
				End If
				Me.OnFocusedIdChanged(EventArgs.Empty)
			End If
		End Set
	End Property

	Public Overrides Property SelectedIds() As Object()
		Get
			Return Me._selectedIds.ToArray
		End Get
		Set(ByVal Value As Object())
			' The setter always replaces the whole list and raises the change event, even for an
			' identical set; Nothing leaves the list empty.
			Me._selectedIds.Clear()
			If Not (Value Is Nothing) Then
				Me._selectedIds.AddRange(Value)
			End If
			MyBase.OnSelectedIdsChanged(EventArgs.Empty)
		End Set
	End Property

	Public Overrides Property BoldIds() As Object()
		Get
			Return Me._boldIds.ToArray
		End Get
		Set(ByVal Value As Object())
			Me._boldIds.Clear()
			If Not (Value Is Nothing) Then
				Me._boldIds.AddRange(Value)
			End If
			MyBase.OnBoldIdsChanged(EventArgs.Empty)
		End Set
	End Property

	''' <summary>
	''' Rows come only from existing records: the pad offers no add, duplicate or delete, only
	''' editing.
	''' </summary>
	Public Overrides ReadOnly Property AddEnabled() As Boolean
		Get
			Return False
		End Get
	End Property

	Public Overrides ReadOnly Property DuplicateEnabled() As Boolean
		Get
			Return False
		End Get
	End Property
	Public Overrides ReadOnly Property DeleteEnabled() As Boolean
		Get
			Return False
		End Get
	End Property
	Public Overrides ReadOnly Property IsNavigationAllowed() As Boolean
		Get
			Return False
		End Get
	End Property
	Public Overrides ReadOnly Property TotalPagesNumber() As Integer
		Get
			Return 1
		End Get
	End Property

	Public Overrides ReadOnly Property FocusedObject() As TorvoZo.Windows.Forms.IStorableObject
		Get
			Return Me._focusedObject
		End Get
	End Property

	Public Overrides ReadOnly Property HandledTypes() As TypeDisplay()
		Get
			Return New TypeDisplay() { _
				GDataPresentationHolder.TypeDisplay _
			}
		End Get
	End Property

	Public Overrides ReadOnly Property MyTypeDisplay() As TypeDisplay
		Get
			Return GDataPresentationHolder.TypeDisplay
		End Get
	End Property

	Protected Overrides Sub OnFocusedIdChanged(ByVal e As EventArgs)
		' The object is looked up before the base event fires, so handlers reading FocusedObject
		' see the record for the new id.
		Me._focusedObject = Me.GetObject(Me.FocusedId)

		MyBase.OnFocusedIdChanged(e)
	End Sub

	Public Overrides Function GetColumnsToDisplay() As ColumnDisplay()
		' Only the computed name column is shown, under the localized DataType caption, and it is
		' also the default sort.
		Return New ColumnDisplay() { _
			New ColumnDisplay("DataTypeName", FindMessage(LocalizationEnum.DataType)) _
		}
	End Function

	Public Overrides Function GetDefaultColumnsToSort() As ColumnSort()
		Return New ColumnSort() { _
			New ColumnSort("DataTypeName", ListSortDirection.Ascending) _
		}
	End Function

	Public Overrides Function GetObject(ByVal id As Object) As IStorableObject
		' Splits the id into company code and code, parses the code as the integer data type and
		' finds that record; an empty id or no matching record gives Nothing. For example, an id
		' built from a company code and "4" finds that company's record with data type 4, while a
		' code that is not an integer makes Integer.Parse throw.
		If ((Not (id Is Nothing)) AndAlso (Not (String.IsNullOrEmpty(id.ToString())))) Then
			Dim dataPresentation As New GData.GDataPresentation
			If dataPresentation.Find(GGBasic.GetCompanyCodeFromId(id.ToString()).Value, CType(Integer.Parse(GGBasic.GetCodeFromId(id.ToString()).Value), GData.GDeclaration.EDataType)) Then
				Return New GDataPresentationHolder(dataPresentation)
			End If
		End If

		Return Nothing
	End Function

	Public Overrides Function GetPropertySheetControl(ByVal id As Object, ByRef propertySheetSize As Size) As PropertySheetControl
		' The size goes back through the ByRef argument; the id is not used, so each call creates
		' a new sheet set up only with the dialog mode and the cashier.
		propertySheetSize = New Size(550, 300)

		Return New PropertySheetDataPresentation(Me._propertySheetAsModalDialog, Me._cashier)
	End Function

	Public Overrides Sub RefreshData()
		' Reloads with the stored filter text, so the rows match what was last shown.
		Me.UpdateDataTable(Me._filterString)
	End Sub

#End Region

#Region "Private Members"

	''' <summary>
	''' Raises the refreshing event, counts all of the company's records, refills the table with the
	''' company's rows ordered by DataType, and raises the refreshed event.
	''' </summary>
	Private Sub UpdateDataTable(ByVal filter As String)
		Me.OnObjectTableRefreshing(EventArgs.Empty)

		Dim resetConnectionState As Boolean = False
		If Me._connection.State <> ConnectionState.Open Then
			Me._connection.Open()
			resetConnectionState = True
		End If
		Try
			' Get the total number of objects without any calculated field.
			Dim totalObjectsNumberWhereClause As String = Me._baseWhereClause
			' The total uses only the company restriction, so it counts every record whatever
			' filter is in place.
			Me._totalObjectsNumber = CInt((New OdbcCommand(GBasic.GMDB.ConvertSQL("SELECT COUNT(*)" & Me._fromClause & Me._baseWhereClause), Me._connection)).ExecuteScalar)

			'	begin to update the DataTable
			Me.ObjectTable.BeginInit()
			' BeginLoadData suspends notifications, index upkeep and constraints while rows are
			' added; EndLoadData restores them once Fill has finished.
			Me.ObjectTable.BeginLoadData()
			Me.ObjectTable.Clear()

			' Now add the specific part of the SQL statement.
			Dim sqlStatement As String = Me._selectClause
			sqlStatement = sqlStatement & Me._fromClause

			' Add the filter.
			If (Me._filterString <> String.Empty) Then
				' The filter text is joined to the company restriction with AND and placed in the
				' statement as it is.
				totalObjectsNumberWhereClause = totalObjectsNumberWhereClause & " AND " & Me._filterString
			End If

			' Get the sql statement with the where clause.
			sqlStatement = sqlStatement & totalObjectsNumberWhereClause

			' Order by the data type.
			sqlStatement = sqlStatement & " ORDER BY [DataType]"

			' The command to fill the schema and eventually the state of the tables
			Me._objectTable.Clear()

			Dim odbcDataAdapterDataPresentation As New OdbcDataAdapter(GBasic.GMDB.ConvertSQL(sqlStatement), Me._connection)
			' Fill returns the number of rows it added, which becomes the filtered count; the
			' DataTypeName column is computed for each filled row.
			Me._filteredObjectsNumber = odbcDataAdapterDataPresentation.Fill(Me._objectTable)

			Me.ObjectTable.EndLoadData()
			Me.ObjectTable.EndInit()
		Finally
			If Not resetConnectionState Then
				Me._connection.Close()
			End If
		End Try

		' Raised after the Try block, so an exception from the count or the fill propagates after
		' the Finally step and this event is not raised.
		Me.OnObjectTableRefreshedChanged(EventArgs.Empty)
	End Sub

#End Region

End Class
