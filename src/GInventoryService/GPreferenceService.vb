' Lists, reads, creates, duplicates, saves and deletes cash-desk settings that are kept as ini
' files at three levels: one GUISale.ini for the cash desk, and one file per owner code for sale
' profiles and for users. GetDataTable scans the level folders into a cached DataTable. The sort,
' filter, update and remove methods only set dirty flags, and the next table request reads those
' flags to decide whether to rebuild. Preference views are mapped to and from the nested
' GCashDeskPreferences class, which reads and writes each ini key by reflection over a table of
' key names and property names. Views are looked up in _existingPreferences and _addNewPreference,
' and the constructor loads the owner and label lists once.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports Torvozo.ConfiguratorServices
Imports Torvozo.Services

Public Class GPreferenceService
    Inherits PreferenceService

#Region "Implementation Detail"

#Region "Localization"

    ''' <summary>
    ''' Every message lookup in FindMessage passes this domain with the enum ordinal, so all texts
    ''' of this class come from one domain.
    ''' </summary>
    Private Const _cLocalizationDomain As Integer = 20
    ''' <summary>
    ''' Members take implicit ordinals from zero in declaration order, and that ordinal is the
    ''' message number: Owner is 0, OwnerType 1, OwnerTypeCashDesk 2 and so on. Inserting, removing
    ''' or reordering a member shifts the number of every member after it.
    ''' </summary>
    Private Enum LocalizationEnum
        'Column header of the download file
        Owner
        OwnerType
        OwnerTypeCashDesk
        OwnerTypeSaleProfile
        OwnerTypeUser

        'Access rights
        NullLoginIsNotAllowed
        NullPreferenceIsNotAllowed

        'Save and delete
        ErrorSave
        ErrorDelete

        'Login
        BadSaleProfileSelection
        BadSaleProfilePassword
        BadUserSelection
        BadUser
        BadUserPassword

        'GetValidationForIssuing
        IssuingNotAllowedDuringTransaction
        NotPreferenceObject
        ObjectManagementFunctionNotAllowed
        ObjectCashDeskUniqueAlreadyExists
        CashDeskPreferenceCannotBeRemove

        'Failover labels when no CashDesk has been found
        NewCashDeskPreferenceStringRepresentation
        NewSaleProfilePreferenceStringRepresentation
        NewUserPreferenceStringRepresentation

    End Enum

    ''' <summary>
    ''' Converts the enum member to its Integer ordinal and returns the text that MyGMessage holds
    ''' for that number in this class's domain.
    ''' </summary>
    Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        Return MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function


#End Region

#Region "Ini Files List Update"

    ''' <summary>
    ''' Each list is kept twice: a dictionary from formatted id to view for lookups by id, and an
    ''' array for list boxes. The action pad, contract customer, price category and product arrays
    ''' carry a "None" entry at index 0. The cashier and payment arrays have no such entry, and sale
    ''' profiles are kept in both forms.
    ''' </summary>
    Private _actionPads As Dictionary(Of String, ShortView) = Nothing
    Private _actionPadsArray As ShortView() = Nothing
    Private _cashiers As Dictionary(Of String, ShortView) = Nothing
    Private _cashiersArray As ShortView() = Nothing
    Private _b2bCustomers As Dictionary(Of String, ShortView) = Nothing
    Private _b2bCustomersArray As ShortView() = Nothing
    Private _saleProfiles As Dictionary(Of String, ShortView) = Nothing
    Private _saleProfilesArrayWithNoneItem As ShortView() = Nothing
    Private _saleProfilesArrayWithoutNoneItem As ShortView() = Nothing
    Private _priceCategories As Dictionary(Of String, ShortView) = Nothing
    Private _priceCategoriesArray As ShortView() = Nothing
    Private _products As Dictionary(Of String, ShortView) = Nothing
    Private _productsArray As ShortView() = Nothing
    Private _payments As Dictionary(Of String, ShortView) = Nothing
    Private _paymentsArray As ShortView() = Nothing

#End Region

#Region "Tabular Data Stream"

    ''' <summary>
    ''' Column names in the order they were first given a direction. The order of this list is the
    ''' priority of the sort keys in the DataTable sort string, and SetSortDirection keeps it in
    ''' step with _sortDirections.
    ''' </summary>
    Private ReadOnly _sortOrders As New System.Collections.Generic.List(Of String)()
    Private ReadOnly _sortDirections As New System.Collections.Generic.Dictionary(Of String, GBasic.GDeclaration.ESortDirection)()
    ''' <summary>
    ''' Filter values keyed by filter id, one dictionary per filter kind. SetFilters writes them and
    ''' sets the rebuild flag whenever a stored value changes.
    ''' </summary>
    Private ReadOnly _filtersFromString As New System.Collections.Generic.Dictionary(Of String, GBasic.GBString)()
    Private ReadOnly _filtersFromInfoList As New System.Collections.Generic.Dictionary(Of String, GBasic.GBString)()
    Private ReadOnly _filtersFromTimePeriod As New System.Collections.Generic.Dictionary(Of String, GBasic.GBTimePeriod)()

    ''' <summary>
    ''' Starts True so that the first GetDataTable call builds the table. Sort, filter, update and
    ''' remove changes set it again, and GetDataTable clears it once the rows are rebuilt.
    ''' </summary>
    Private _dataTableUpdateIsNeeded As Boolean = True
    Private _dataTable As DataTable ' = Nothing

    ''' <summary>
    ''' Recomputed by every table build from the rows actually added. GetObjectsQuantity and
    ''' GetPagesQuantity read it between builds.
    ''' </summary>
    Private _totalObjectsNumber As Integer ' = 0
    Private _totalObjectsNumberUpdateIsNeeded As Boolean = True
    Private _filteredObjectsNumber As Integer ' = 0

    ''' <summary>
    ''' Page number of the last build. GetDataTable compares it with the requested page to decide
    ''' whether the cached table can be returned.
    ''' </summary>
    Private _currentPageNumber As Integer ' = 1

#End Region

#Region "Add new & Existing Preferences"

    ''' <summary>
    ''' _addNewPreference holds views from the CreateNew methods under their generated ids until
    ''' UpdateObject saves a preference whose file did not exist yet. _existingPreferences caches
    ''' views read from disk or saved, keyed by the id that is built from level and owner code.
    ''' </summary>
    Private _addNewPreference As New Dictionary(Of String, PreferenceView)()    'String = Id
    Private _existingPreferences As New Dictionary(Of String, PreferenceView)() 'String = Id

#End Region

#End Region


#Region "Implementation Detail"

#Region "Singleton Instance"

    'Singleton cached instance
    Private Shared _myInstance As GPreferenceService = Nothing

    'Singleton factory
    Public Shared ReadOnly Property MyInstance() As GPreferenceService
        Get
            ' The instance is created on first access. Its constructor loads the internal lists,
            ' so the data reads for cashiers, customers, profiles, price groups and payments
            ' happen at that moment.
            If _myInstance Is Nothing Then
                _myInstance = New GPreferenceService()
            End If
            Return _myInstance
        End Get
    End Property

    'Singleton internal constructor
    Private Sub New()
        ' Each block in InitInternalLists runs only while its dictionary is still Nothing, so
        ' these lists are filled once per instance and are not refreshed by this class afterwards.
        InitInternalLists()
    End Sub

#End Region

    Private _cashDesk As ShortView = Nothing
    Private ReadOnly Property CashDesk As ShortView
        Get
            ' The local cash desk is the one the login found (by the lock key). Once found, the
            ' value is kept for the life of the singleton.
            If _cashDesk Is Nothing Then
                ' When the inventory service has no cash desk, or its code is empty, the field
                ' stays Nothing and the lookup is tried again on the next access.
                Dim gCashDesk As GData.GCashDesk = GGInventoryService.MyInstance.CashDesk
                If gCashDesk IsNot Nothing AndAlso Not String.IsNullOrEmpty(gCashDesk.Code.Value) Then
                    ' The id pairs the company code with the file stem of GUISale.ini, not with
                    ' the cash desk's own code. The code slot holds the localized cash-desk type
                    ' text, and the label is the cash desk's label.
                    _cashDesk = New ShortView(GBasic.GGBasic.FormatId(MyGData.CompanyCode, New GBasic.GBString(Path.GetFileNameWithoutExtension("GUISale.ini"))), FindMessage(LocalizationEnum.OwnerTypeCashDesk), gCashDesk.Label.Value)
                End If
            End If

            Return _cashDesk
        End Get
    End Property

#Region "Find Preference"

    Public Overrides Function GetFullView(ByVal login As LoginView, ByVal id As String) As BaseView

        ' An empty or null id finds nothing and returns Nothing without touching either cache.
        If String.IsNullOrEmpty(id) Then Return Nothing

        Dim level As SettingsLevelEnum
        ' Preference ids carry the level name where other ids carry a company code, as built by
        ' GetPreferenceIdFromOwnerAndLevel. An id made from "User" and a cashier code therefore
        ' selects the User level. If no level name matches, level keeps the enum's default value.
        Dim companyCode As String = GBasic.GGBasic.GetCompanyCodeFromId(id).Value
        If companyCode = SettingsLevelEnum.CashDesk.ToString() Then
            level = SettingsLevelEnum.CashDesk
        ElseIf companyCode = SettingsLevelEnum.SaleProfile.ToString() Then
            level = SettingsLevelEnum.SaleProfile
        ElseIf companyCode = SettingsLevelEnum.User.ToString() Then
            level = SettingsLevelEnum.User
        End If

        ' The cache and the ini files are searched before the unsaved new preferences. The id
        ' itself is passed as owner, which OwnerCode reduces to the text after its last separator.
        Dim preferenceView = FindExistingPreferenceView(level, id)
        If preferenceView IsNot Nothing Then
            Return preferenceView
        ElseIf _addNewPreference.ContainsKey(id) Then
            Return _addNewPreference(id)
        End If
        Return Nothing

    End Function

#End Region

#Region "Get Shortview From Id"

    Public Overrides Function GetShortView(ByVal login As LoginView, ByVal id As String) As ShortView

        If Not String.IsNullOrEmpty(id) Then
            ' The short view reuses the preference id. The text after the id's separator becomes
            ' the code and the preference label becomes the label, so a sale-profile id with code
            ' "P1" yields code "P1".
            Dim preference As PreferenceView = GetPreferenceView(login, id)
            If preference IsNot Nothing Then
                Return New ShortView(preference.Id, GBasic.GGBasic.GetCodeFromId(preference.Id).Value, preference.StringRepresentation)
            End If
        End If
        Return Nothing

    End Function

#End Region

#Region "Rights"

    'Determine whether issuing is allowed or not
    'According to current cashdesk and current transaction
    Public Overrides Function GetIssuingRight(ByVal login As LoginView) As ValidationView

        'Issuing is not allowed
        If (GGInventoryService.MyInstance.CashDesk IsNot Nothing AndAlso _
            MyGSale.SCashState IsNot Nothing AndAlso _
            GGInventoryService.MyInstance.CashDesk.CompanyCode.Value = MyGSale.SCashState.CompanyCode.Value AndAlso _
            GGInventoryService.MyInstance.CashDesk.Code.Value = MyGSale.SCashState.CashDeskCode.Value) Then

            ' The last sale operation is checked only when the local cash desk is the one recorded
            ' in the current cash state, matching both company code and cash desk code. Any other
            ' cash desk, or a missing state, allows issuing straight away.
            Dim lastOperation As New GSale.GSOperation()
            ' If the last operation cannot be read, issuing is refused with the current exception
            ' text rather than with a localized message.
            If Not MyGSale.FindLastOperation(lastOperation) Then
                Return New ValidationView(False, GetExceptionString())
            End If

            ' Issuing is allowed only when the last operation is of type Vente. Any other type
            ' counts as a transaction still in progress.
            If lastOperation.OperationType <> GSale.GDeclaration.EOperation.Vente Then
                Return New ValidationView(False, FindMessage(LocalizationEnum.IssuingNotAllowedDuringTransaction))
            End If
        End If

        Return New ValidationView(True)

    End Function

    Public Overrides Function GetObjectPadRight(ByVal login As LoginView, ByVal [function] As ObjectPadFunctionEnum) As ValidationView

        ' A null login is refused before the function is looked at, so callers always get a
        ' message in that case.
        If login Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))

        ' Create, duplicate, update, delete and export are granted. Import and preference edition
        ' are refused without a message text, and any other function gets the generic refusal
        ' message.
        Select Case [function]
            Case ObjectPadFunctionEnum.New, ObjectPadFunctionEnum.ObjectDuplication, _
                 ObjectPadFunctionEnum.ObjectUpdate, ObjectPadFunctionEnum.ObjectDeletion, _
                 ObjectPadFunctionEnum.Export
                Return New ValidationView(True)
            Case ObjectPadFunctionEnum.Import, ObjectPadFunctionEnum.PreferenceEdition
                Return New ValidationView(False)
        End Select

        Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))

    End Function

    ''' <summary>
    ''' NewObject and Update only need a shortObject (the inventory and cash-desk services grant Update
    ''' by the cashier's rights once this passes it). Duplicate and remove reload the object through
    ''' PreferenceServiceManager so the decision uses the full view. ObjectEdition and every
    ''' other function fall through to the refusal at the end.
    ''' </summary>
    Public Overrides Function GetObjectRight(ByVal login As LoginView, ByVal shortObject As ShortView, ByVal [function] As ObjectFunctionEnum) As ValidationView

        ' The login is checked first, so a null login is refused even for functions that would
        ' otherwise fall through to the generic refusal.
        If login Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))

        Select Case [function]
            ' No lookup is done here; a non-null short object is enough.
            Case ObjectFunctionEnum.Create, ObjectFunctionEnum.Update
                If shortObject Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullPreferenceIsNotAllowed))
                Return New ValidationView(True)
            Case ObjectFunctionEnum.Duplicate
                Dim baseObject As BaseView = Nothing

                If shortObject IsNot Nothing AndAlso _
                   Not String.IsNullOrEmpty(shortObject.Id) Then
                    baseObject = PreferenceServiceManager.MyInstance.GetFullView(login, shortObject.Id)
                End If

                ' An empty id and an id that no service resolves end in the same null-preference
                ' refusal.
                If baseObject Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullPreferenceIsNotAllowed))

                If TypeOf baseObject IsNot PreferenceView Then Return New ValidationView(False, FindMessage(LocalizationEnum.NotPreferenceObject))

                Dim preference As PreferenceView = baseObject
                ' The cash-desk level has a single file, GUISale.ini, so a cash-desk preference
                ' can only be duplicated while that file is absent.
                If preference.Level = SettingsLevelEnum.CashDesk AndAlso HelperModule.Exists(Path.GetFileNameWithoutExtension("GUISale.ini"), SettingsLevelEnum.CashDesk) Then Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectCashDeskUniqueAlreadyExists))
                Return New ValidationView(True)
            Case ObjectFunctionEnum.Delete
                Dim baseObject As BaseView = Nothing

                If shortObject IsNot Nothing AndAlso _
                   Not String.IsNullOrEmpty(shortObject.Id) Then
                    baseObject = PreferenceServiceManager.MyInstance.GetFullView(login, shortObject.Id)
                End If

                If baseObject Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullPreferenceIsNotAllowed))

                If TypeOf baseObject IsNot PreferenceView Then Return New ValidationView(False, FindMessage(LocalizationEnum.NotPreferenceObject))

                Dim preference As PreferenceView = baseObject
                ' Cash-desk preferences are refused here at any time. GCashDeskPreferences.Delete
                ' also returns False for that level, so the file cannot be removed through either
                ' path.
                If preference.Level = SettingsLevelEnum.CashDesk Then Return New ValidationView(False, FindMessage(LocalizationEnum.CashDeskPreferenceCannotBeRemove))
                Return New ValidationView(True)
        End Select

        Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))

    End Function

    ''' <summary>
    ''' Only creation of a cash-desk preference is checked, and it is refused while the GUISale.ini
    ''' file exists in the cash-desk folder. The login is not consulted, and every other function is
    ''' granted.
    ''' </summary>
    Public Overrides Function GetPreferenceRight(ByVal login As LoginView, ByVal [function] As PreferenceFunctionEnum) As ValidationView

        Select Case [function]
            Case PreferenceFunctionEnum.CreateCashDeskPreference
                If HelperModule.Exists(Path.GetFileNameWithoutExtension("GUISale.ini"), SettingsLevelEnum.CashDesk) Then
                    Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectCashDeskUniqueAlreadyExists))
                End If
        End Select

        Return New ValidationView(True)

    End Function

#End Region

#Region "Tabular Data Stream"

    ''' <summary>
    ''' Column names of the preference table. The Id column gets no caption, and GetColumnsToDisplay
    ''' flags only the Name column.
    ''' </summary>
    Private Const _cColumnUniqueId As String = "Id"
    Private Const _cColumnName As String = "Name"
    Private Const _cColumnType As String = "Type"

    Public Overrides Function GetDataTable(ByVal login As LoginView, ByVal currentPageNumber As Integer) As DataTable

        ' The cache is reused only when nothing is dirty and the same page is asked for. The page
        ' number selects no rows: every preference found is added on each build.
        If Not _dataTableUpdateIsNeeded AndAlso currentPageNumber = _currentPageNumber Then Return _dataTable


        _totalObjectsNumberUpdateIsNeeded = True 'We need to update it... no needs to ask to avoid unsuful data reading from file

        'Creation du datatable si necessaire et configuration (tri seulement a ce niveau sur la configuration)
        If _dataTable Is Nothing Then
            ' Columns are created on the first call only. Later builds keep the same DataTable
            ' object, so a reference a caller already holds sees the new rows.
            _dataTable = New DataTable("Preference")
            Dim column As DataColumn

            'ID (uniquement de l'information)
            column = New DataColumn(_cColumnUniqueId, GetType(String))

            _dataTable.Columns.Add(column)


            'Propriétaire / Nom
            column = New DataColumn(_cColumnName, GetType(String))
            column.Caption = FindMessage(LocalizationEnum.Owner)

            _dataTable.Columns.Add(column)


            'Propriétaire / Type
            column = New DataColumn(_cColumnType, GetType(String))
            column.Caption = FindMessage(LocalizationEnum.OwnerType)

            _dataTable.Columns.Add(column)
        End If

        ' Clear drops the rows but keeps the columns and the DefaultView, whose sort string is
        ' replaced next.
        _dataTable.Clear()

        'Construction du tri (a faire avant travail avec le datatable)
        Dim strOrder As New StringBuilder()

        ' For example, _sortOrders holding Type then Name, with Type DESC and Name ASC, yields
        ' "[Type] DESC, [Name] ASC". The brackets keep column names containing spaces valid in the
        ' sort expression.
        For Each order As String In _sortOrders
            If strOrder.Length > 0 Then strOrder.Append(", ")
            strOrder.Append("[" & order & "]")
            If _sortDirections(order) = GBasic.GDeclaration.ESortDirection.DESC Then
                strOrder.Append(" DESC")
            Else
                strOrder.Append(" ASC")
            End If
        Next

        _dataTable.DefaultView.Sort = strOrder.ToString()

        'En base la prise en compte des filtres a l'ajout dans le DataTable
        _totalObjectsNumber = 0
        _filteredObjectsNumber = 0

        'Travail direct sur les fichiers Preferences (On-The-Fly)
        'Caisse
        Dim preferenceId As String = String.Empty
        ' The cash-desk row needs both the file and a resolved cash desk. The CashDesk property
        ' call in this condition fills _cashDesk, which the row then reads directly.
        Dim preferencePath As String = Path.Combine(HelperModule.GetFolderPath(SettingsLevelEnum.CashDesk), "GUISale.ini")
        If File.Exists(preferencePath) AndAlso CashDesk IsNot Nothing Then
            ' For the cash-desk level the owner is ignored, so this always yields the fixed id
            ' built from "CashDesk" and "GUISale".
            preferenceId = GetPreferenceIdFromOwnerAndLevel(True, SettingsLevelEnum.CashDesk, [String].Empty)
            _dataTable.Rows.Add(preferenceId, _cashDesk.StringRepresentation, FindMessage(LocalizationEnum.OwnerTypeCashDesk))
            _totalObjectsNumber += 1
        End If

        'profil vente
        preferencePath = HelperModule.GetFolderPath(SettingsLevelEnum.SaleProfile)
        If Directory.Exists(preferencePath) Then
            ' Each ini file in the sale-profile folder is named after a cash desk model code.
            ' Files whose stem matches no model of the company are skipped and not counted.
            For Each preferenceFile As String In Directory.GetFiles(preferencePath, "*.ini")
                preferencePath = preferenceFile
                Dim gCashDeskModel As New GData.GCashDeskModel()
                If MyGData.FindCashDeskModel(MyGData.CompanyCode, New GBasic.GBString(Path.GetFileNameWithoutExtension(preferencePath)), gCashDeskModel) Then
                    ' The row id is built from the level name "SaleProfile" and the model code,
                    ' the same form FindExistingPreferenceView and UpdateObject use.
                    preferenceId = GetPreferenceIdFromOwnerAndLevel(True, SettingsLevelEnum.SaleProfile, gCashDeskModel.Code.Value)
                    _dataTable.Rows.Add(preferenceId, gCashDeskModel.Label.Value, FindMessage(LocalizationEnum.OwnerTypeSaleProfile))
                    _totalObjectsNumber += 1
                End If
            Next
        End If

        'Utilisateur
        preferencePath = HelperModule.GetFolderPath(SettingsLevelEnum.User)
        If Directory.Exists(preferencePath) Then
            ' User files are named by cashier code. A file whose stem matches no cashier of the
            ' company adds no row.
            For Each preferenceFile As String In Directory.GetFiles(preferencePath, "*.ini")
                preferencePath = preferenceFile
                Dim cashier As New GData.GCashier()
                If MyGData.FindCashier(MyGData.CompanyCode, New GBasic.GBString(Path.GetFileNameWithoutExtension(preferencePath)), cashier) Then
                    Dim label As String = cashier.Name.Value
                    ' The label is name and surname joined by a space, or the surname alone when
                    ' the name is empty: name "A" and surname "B" give "A B", an empty name gives
                    ' "B".
                    If Not String.IsNullOrEmpty(label) Then label = label + " "
                    label = label + cashier.Surname.Value
                    preferenceId = GetPreferenceIdFromOwnerAndLevel(True, SettingsLevelEnum.User, cashier.Code.Value)
                    _dataTable.Rows.Add(preferenceId, label, FindMessage(LocalizationEnum.OwnerTypeUser))
                    _totalObjectsNumber += 1
                End If
            Next
        End If

        ' Every row added is counted as filtered, so the filtered count equals the total after
        ' each build.
        _filteredObjectsNumber = _totalObjectsNumber

        _currentPageNumber = currentPageNumber
        ' The flag is cleared so that a later call for the same page returns this table without
        ' rereading the folders.
        _dataTableUpdateIsNeeded = False 'Dont clear

        Return _dataTable

    End Function

#End Region

#Region "Sort Directions"

    ''' <summary>
    ''' None removes a column only if it is sorted. Asc and Desc set the rebuild flag only when the
    ''' direction actually changes, and a column whose direction changes keeps its place in the
    ''' priority order. Sorting Name ASC and then Type DESC gives "[Name] ASC, [Type] DESC";
    ''' switching Name to DESC afterwards keeps Name first. The result is always a success.
    ''' </summary>
    Public Overrides Function SetSortDirection(ByVal columnName As String, _
                                               ByVal sortDirection As SortEnum) _
    As ValidationView

        If sortDirection = SortEnum.None AndAlso _
           _sortOrders.Contains(columnName) Then
            _dataTableUpdateIsNeeded = True

            _sortOrders.Remove(columnName)
            _sortDirections.Remove(columnName)
        ElseIf sortDirection = SortEnum.Asc AndAlso _
               (Not _sortDirections.ContainsKey(columnName) OrElse _
                _sortDirections(columnName) <> GBasic.GDeclaration.ESortDirection.ASC) Then

            _dataTableUpdateIsNeeded = True

            If Not _sortOrders.Contains(columnName) Then _sortOrders.Add(columnName)
            _sortDirections(columnName) = GBasic.GDeclaration.ESortDirection.ASC
        ElseIf sortDirection = SortEnum.Desc AndAlso _
               (Not _sortDirections.ContainsKey(columnName) OrElse _
                _sortDirections(columnName) <> GBasic.GDeclaration.ESortDirection.DESC) Then

            _dataTableUpdateIsNeeded = True

            If Not _sortOrders.Contains(columnName) Then _sortOrders.Add(columnName)
            _sortDirections(columnName) = GBasic.GDeclaration.ESortDirection.DESC
        End If

        Return New ValidationView(True)

    End Function

#End Region

#Region "Filters"

    ''' <summary>
    ''' A null or empty array clears all stored filters, and sets the rebuild flag only if something
    ''' was stored. Otherwise each filter is handled by its runtime type, and filter kinds not
    ''' listed below are ignored. The result is always a success.
    ''' </summary>
    Public Overrides Function SetFilters(ByVal login As LoginView, ByVal filters As FilterView()) As ValidationView

        'Clearing filters
        If filters Is Nothing OrElse filters.Length = 0 Then
            If _filtersFromTimePeriod.Count > 0 OrElse _filtersFromInfoList.Count > 0 OrElse _filtersFromString.Count > 0 Then
                _dataTableUpdateIsNeeded = True

                _filtersFromTimePeriod.Clear()
                _filtersFromInfoList.Clear()
                _filtersFromString.Clear()
            End If
        End If

        'Set filters if differents
        If filters IsNot Nothing AndAlso filters.Length > 0 Then
            For Each filter As FilterView In filters

                If TypeOf filter Is DateRangeFilterView Then
                    Dim rangeFilter As DateRangeFilterView = CType(filter, DateRangeFilterView)

                    ' A range whose two bounds are both DateTime.MinValue or DateTime.MaxValue
                    ' counts as no filter and removes that id from all three dictionaries.
                    If (rangeFilter.MinValue = Date.MinValue OrElse rangeFilter.MinValue = DateTime.MaxValue) AndAlso _
                       (rangeFilter.MaxValue = DateTime.MinValue OrElse rangeFilter.MaxValue = DateTime.MaxValue) Then

                        If _filtersFromTimePeriod.ContainsKey(filter.Id) Then
                            _dataTableUpdateIsNeeded = True
                            _filtersFromTimePeriod.Remove(filter.Id)
                        End If
                        If _filtersFromString.ContainsKey(filter.Id) Then
                            _dataTableUpdateIsNeeded = True
                            _filtersFromString.Remove(filter.Id)
                        End If
                        If _filtersFromInfoList.ContainsKey(filter.Id) Then
                            _dataTableUpdateIsNeeded = True
                            _filtersFromInfoList.Remove(filter.Id)
                        End If
                    ElseIf (rangeFilter.MinValue >= DateTime.MinValue OrElse rangeFilter.MinValue <= DateTime.MaxValue) AndAlso _
                           (rangeFilter.MaxValue >= DateTime.MinValue OrElse rangeFilter.MaxValue <= DateTime.MaxValue) Then

                        ' A range is stored only when the id is new or either bound differs by
                        ' IsEgalTo, so sending the same range twice does not force a rebuild.
                        If (Not _filtersFromTimePeriod.ContainsKey(filter.Id) OrElse _
                            Not _filtersFromTimePeriod(filter.Id).StartDate.IsEgalTo(New GBasic.GBDate(rangeFilter.MinValue)) OrElse _
                            Not _filtersFromTimePeriod(filter.Id).EndDate.IsEgalTo(New GBasic.GBDate(rangeFilter.MaxValue))) Then
                            _dataTableUpdateIsNeeded = True
                            _filtersFromTimePeriod(filter.Id) = New GBasic.GBTimePeriod(New GBasic.GBDate(rangeFilter.MinValue), _
                                                                                        New GBasic.GBDate(rangeFilter.MaxValue))
                            If _filtersFromString.ContainsKey(filter.Id) Then _filtersFromString.Remove(filter.Id)
                            If _filtersFromInfoList.ContainsKey(filter.Id) Then _filtersFromInfoList.Remove(filter.Id)
                        End If
                    End If

                ElseIf TypeOf filter Is ShortViewFilterView Then

                    Dim shortViewValue = CType(filter, ShortViewFilterView).Value

                    ' A null value removes the id from the list and string filters. A new value
                    ' stores only the code part of the short view's id, and the special id
                    ' "$NONE$" stores an empty GBString.
                    If shortViewValue Is Nothing Then
                        If _filtersFromInfoList.ContainsKey(filter.Id) Then
                            _dataTableUpdateIsNeeded = True
                            _filtersFromInfoList.Remove(filter.Id)
                        End If
                        If _filtersFromString.ContainsKey(filter.Id) Then
                            _dataTableUpdateIsNeeded = True
                            _filtersFromString.Remove(filter.Id)
                        End If
                    ElseIf shortViewValue IsNot Nothing AndAlso _
                           (Not _filtersFromInfoList.ContainsKey(filter.Id) OrElse _
                            _filtersFromInfoList(filter.Id).Value <> GBasic.GGBasic.GetCodeFromId(shortViewValue.Id).Value) Then
                        _dataTableUpdateIsNeeded = True
                        If shortViewValue.Id = "$NONE$" Then
                            _filtersFromInfoList(filter.Id) = New GBasic.GBString()
                        Else
                            _filtersFromInfoList(filter.Id) = GBasic.GGBasic.GetCodeFromId(shortViewValue.Id)
                        End If
                        If _filtersFromString.ContainsKey(filter.Id) Then _filtersFromString.Remove(filter.Id)
                    End If

                ElseIf TypeOf filter Is StringFilterView Then

                    Dim value As StringFilterView = CType(filter, StringFilterView)

                    ' An empty text removes the id from the string and list filters. A text is
                    ' stored, and the list entry for the same id dropped, only when it differs
                    ' from the stored text.
                    If String.IsNullOrEmpty(value.Value) Then
                        If _filtersFromString.ContainsKey(filter.Id) Then
                            _dataTableUpdateIsNeeded = True
                            _filtersFromString.Remove(filter.Id)
                        End If
                        If _filtersFromInfoList.ContainsKey(filter.Id) Then
                            _dataTableUpdateIsNeeded = True
                            _filtersFromInfoList.Remove(filter.Id)
                        End If
                    ElseIf Not [String].IsNullOrEmpty(value.Value) AndAlso _
                           (Not _filtersFromString.ContainsKey(filter.Id) OrElse _
                            _filtersFromString(filter.Id).Value <> value.Value) Then

                        _dataTableUpdateIsNeeded = True
                        _filtersFromString(filter.Id) = New GBasic.GBString(value.Value)
                        If _filtersFromInfoList.ContainsKey(filter.Id) Then _filtersFromInfoList.Remove(filter.Id)
                    End If
                End If
            Next
        End If

        Return New ValidationView(True)

    End Function

#End Region

#Region "Objects Quantity"

    ''' <summary>
    ''' Filtered requests get the filtered count of the last build. Both other branches return the
    ''' stored total; the last one only clears the flag that GetDataTable and the persistence
    ''' methods set.
    ''' </summary>
    Public Overrides Function GetObjectsQuantity(ByVal login As LoginView, ByVal filtered As Boolean) As Integer

        If filtered Then
            Return _filteredObjectsNumber
        ElseIf Not _totalObjectsNumberUpdateIsNeeded Then
            Return _totalObjectsNumber
        Else
            _totalObjectsNumberUpdateIsNeeded = False
            Return _totalObjectsNumber
        End If

    End Function

#End Region

#Region "Pages Quantity"

    Public Overrides Function GetPagesQuantity(ByVal login As LoginView) As Integer

        ' Pages hold 50 objects, and an empty list still reports one page. For example, 0 objects
        ' give 1 page, 100 give 2, and 120 give 120 \ 50 + 1 = 3.
        If GetObjectsQuantity(login, True) = 0 Then Return 1

        If GetObjectsQuantity(login, True) Mod 50 = 0 Then
            Return GetObjectsQuantity(login, True) \ 50
        End If

        Return GetObjectsQuantity(login, True) \ 50 + 1

    End Function

#End Region

#Region "Filter Items"

    Public Overrides Function GetFilterItems(ByVal login As LoginView, ByVal columnName As String) As ShortView()

        ' Only the Type column offers filter items. Each item's id is a level name, the same text
        ' that preference ids carry in their first part, and both code and label are the localized
        ' type name. Any other column returns Nothing.
        If columnName = _cColumnType Then
            Return New List(Of ShortView)() From {New ShortView(SettingsLevelEnum.CashDesk.ToString(), FindMessage(LocalizationEnum.OwnerTypeCashDesk), FindMessage(LocalizationEnum.OwnerTypeCashDesk)), _
                                                  New ShortView(SettingsLevelEnum.SaleProfile.ToString(), FindMessage(LocalizationEnum.OwnerTypeSaleProfile), FindMessage(LocalizationEnum.OwnerTypeSaleProfile)), _
                                                  New ShortView(SettingsLevelEnum.User.ToString(), FindMessage(LocalizationEnum.OwnerTypeUser), FindMessage(LocalizationEnum.OwnerTypeUser))}.ToArray()
        End If

        Return Nothing

    End Function

#End Region

#Region "Construction"

#Region "Create New Presetting"

    Public Overrides Function CreateNewCashDeskPreference(ByVal login As LoginView) As PreferenceView
        ' The level's default ini is read as a model. The model constructor then points the object
        ' at the level folder with an empty file name, or GUISale.ini for the cash desk, so it
        ' cannot overwrite the model file.
        Dim modelFile As String = HelperModule.GetDefaultPreferenceFile(SettingsLevelEnum.CashDesk)
        Dim preferences As New GCashDeskPreferences(SettingsLevelEnum.CashDesk, modelFile)
        ' With no owner, sale-profile and user views get a fresh GUID-based id here, while the
        ' cash-desk view always gets the fixed cash-desk id.
        Dim preferenceView = GetPreferenceViewFrom(preferences)
        preferenceView.StringRepresentation = FindMessage(LocalizationEnum.NewCashDeskPreferenceStringRepresentation)
        ' For the cash-desk level the model constructor sets the file name to GUISale.ini, which
        ' gives an Owner and hence an OwnerId during mapping. Clearing it makes every new
        ' preference start without an owner.
        preferenceView.OwnerId = Nothing
        ' The fixed cash-desk id is registered only once. A later call returns a fresh view, but
        ' lookups by that id keep returning the first one.
        If Not _addNewPreference.ContainsKey(preferenceView.Id) Then _addNewPreference.Add(preferenceView.Id, preferenceView)

        Return preferenceView
    End Function

    Public Overrides Function CreateNewSaleProfilePreference(ByVal login As LoginView) As PreferenceView
        ' Same steps as for the cash desk. Each call gets a new GUID id, so every call adds
        ' another entry to _addNewPreference.
        Dim modelFile As String = HelperModule.GetDefaultPreferenceFile(SettingsLevelEnum.SaleProfile)
        Dim preferences As New GCashDeskPreferences(SettingsLevelEnum.SaleProfile, modelFile)
        Dim preferenceView = GetPreferenceViewFrom(preferences)
        preferenceView.StringRepresentation = FindMessage(LocalizationEnum.NewSaleProfilePreferenceStringRepresentation)
        preferenceView.OwnerId = Nothing
        If Not _addNewPreference.ContainsKey(preferenceView.Id) Then _addNewPreference.Add(preferenceView.Id, preferenceView)

        Return preferenceView
    End Function

    Public Overrides Function CreateNewUserPreference(ByVal login As LoginView) As PreferenceView
        ' Same steps as for sale profiles, using the user-level default file and the new-user
        ' label.
        Dim modelFile As String = HelperModule.GetDefaultPreferenceFile(SettingsLevelEnum.User)
        Dim preferences As New GCashDeskPreferences(SettingsLevelEnum.User, modelFile)
        Dim preferenceView = GetPreferenceViewFrom(preferences)
        preferenceView.StringRepresentation = FindMessage(LocalizationEnum.NewUserPreferenceStringRepresentation)
        preferenceView.OwnerId = Nothing
        If Not _addNewPreference.ContainsKey(preferenceView.Id) Then _addNewPreference.Add(preferenceView.Id, preferenceView)

        Return preferenceView
    End Function

#End Region

#Region "Duplicate"

    Public Overrides Function DuplicateObject(ByVal login As LoginView, ByVal baseObject As BaseView) As BaseView

        ' Anything other than a PreferenceView gives Nothing, as does a level that none of the
        ' three cases below handles.
        If baseObject Is Nothing OrElse Not TypeOf baseObject Is PreferenceView Then Return Nothing

        'Récupération des données que l'on souhaite dupliquer
        Dim sourcePreference As PreferenceView = baseObject

        'Creation de la cible
        Dim targetPreference As PreferenceView = Nothing
        Select Case sourcePreference.Level
            Case SettingsLevelEnum.CashDesk
                ' The target is created through PreferenceServiceManager, so it is a new unsaved
                ' preference with its own id, level and no owner.
                targetPreference = PreferenceServiceManager.MyInstance.CreateNewCashDeskPreference(login)
            Case SettingsLevelEnum.SaleProfile
                targetPreference = PreferenceServiceManager.MyInstance.CreateNewSaleProfilePreference(login)
            Case SettingsLevelEnum.User
                targetPreference = PreferenceServiceManager.MyInstance.CreateNewUserPreference(login)
        End Select

        If targetPreference IsNot Nothing Then
            ' Id, Level and OwnerId are not copied, so the copy keeps its new id until an owner is
            ' chosen and it is saved. The copied label replaces the new-preference label set at
            ' creation.
            targetPreference.AutoRefundByCash = sourcePreference.AutoRefundByCash
            targetPreference.B2bCustomerId = sourcePreference.B2bCustomerId
            targetPreference.CancellationPeriod = sourcePreference.CancellationPeriod
            targetPreference.DayChangePreference = sourcePreference.DayChangePreference
            targetPreference.DayChangeTime = sourcePreference.DayChangeTime
            targetPreference.Depot = sourcePreference.Depot
            targetPreference.DuplicateTicket = sourcePreference.DuplicateTicket
            targetPreference.ImmediatIssuing = sourcePreference.ImmediatIssuing
            targetPreference.PriceCategoryId = sourcePreference.PriceCategoryId
            targetPreference.ProductId = sourcePreference.ProductId
            targetPreference.PaymentId = sourcePreference.PaymentId
            targetPreference.QuantityValidation = sourcePreference.QuantityValidation
            targetPreference.StartDate = sourcePreference.StartDate
            targetPreference.StringRepresentation = sourcePreference.StringRepresentation
            targetPreference.TurnoverDisplay = sourcePreference.TurnoverDisplay
            targetPreference.RideStartDate = sourcePreference.RideStartDate
            targetPreference.CashDeskPadId = sourcePreference.CashDeskPadId
            targetPreference.FavoritePadId = sourcePreference.FavoritePadId
            targetPreference.PaymentPadId = sourcePreference.PaymentPadId
            targetPreference.ShiftHistoryPadId = sourcePreference.ShiftHistoryPadId
            targetPreference.AutomaticInvoice = sourcePreference.AutomaticInvoice
            targetPreference.InvoiceAddressee = sourcePreference.InvoiceAddressee
            targetPreference.InvoiceOverwriteAddress = sourcePreference.InvoiceOverwriteAddress
            targetPreference.InvoiceCompanyAddress = sourcePreference.InvoiceCompanyAddress
            targetPreference.InvoiceCompanyLogo = sourcePreference.InvoiceCompanyLogo
            targetPreference.InvoiceCompanySIRET = sourcePreference.InvoiceCompanySIRET
            targetPreference.InvoiceCorporateName = sourcePreference.InvoiceCorporateName
            targetPreference.InvoiceKeycardSerialOnEachLine = sourcePreference.InvoiceKeycardSerialOnEachLine
            targetPreference.InvoiceQuantity = sourcePreference.InvoiceQuantity
            targetPreference.InvoiceShowOnCreditInformation = sourcePreference.InvoiceShowOnCreditInformation
            targetPreference.InvoiceTaxId = sourcePreference.InvoiceTaxId
            targetPreference.InvoiceConfirmation = sourcePreference.InvoiceConfirmation
            targetPreference.InvoiceDeliveryMode = sourcePreference.InvoiceDeliveryMode
            targetPreference.SAutomaticInvoice = sourcePreference.SAutomaticInvoice
            targetPreference.SInvoiceAddressee = sourcePreference.SInvoiceAddressee
            targetPreference.SInvoiceOverwriteAddress = sourcePreference.SInvoiceOverwriteAddress
            targetPreference.SInvoiceCompanyAddress = sourcePreference.SInvoiceCompanyAddress
            targetPreference.SInvoiceCompanyLogo = sourcePreference.SInvoiceCompanyLogo
            targetPreference.SInvoiceCompanySIRET = sourcePreference.SInvoiceCompanySIRET
            targetPreference.SInvoiceCorporateName = sourcePreference.SInvoiceCorporateName
            targetPreference.SInvoiceKeycardSerialOnEachLine = sourcePreference.SInvoiceKeycardSerialOnEachLine
            targetPreference.SInvoiceQuantity = sourcePreference.SInvoiceQuantity
            targetPreference.SInvoiceShowOnCreditInformation = sourcePreference.SInvoiceShowOnCreditInformation
            targetPreference.SInvoiceTaxId = sourcePreference.SInvoiceTaxId
            targetPreference.SInvoiceConfirmation = sourcePreference.SInvoiceConfirmation
            targetPreference.SInvoiceDeliveryMode = sourcePreference.SInvoiceDeliveryMode

            Return targetPreference
        End If

        Return Nothing

    End Function

#End Region

#End Region

#Region "Persist Object"

    Public Overrides Function UpdateObject(ByVal login As LoginView, ByVal baseObject As BaseView) As ValidationView

        ' Checks run in order: login, then a non-empty id, then the type, each with its own
        ' message.
        If login Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
        If baseObject Is Nothing OrElse String.IsNullOrEmpty(baseObject.Id) Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullPreferenceIsNotAllowed))
        If TypeOf baseObject IsNot PreferenceView Then Return New ValidationView(False, FindMessage(LocalizationEnum.NotPreferenceObject))

        Dim preference As PreferenceView = baseObject

        'Sauvegarde, si besoin
        If Not String.IsNullOrEmpty(preference.OwnerId) Then
            Dim gCDPreferences As GCashDeskPreferences = GetGCashDeskPreferencesFrom(preference)
            ' Saving an owner whose file does not exist yet creates a new file, so the total count
            ' is marked stale and every pending new preference is dropped, not only this one.
            If gCDPreferences IsNot Nothing AndAlso Not gCDPreferences.Exist() Then
                _totalObjectsNumberUpdateIsNeeded = True
                _addNewPreference.Clear()
            End If
            ' The preference is not null at this point, so GetGCashDeskPreferencesFrom always
            ' returns an object here. A failed save returns before the id or the cache is touched.
            If Not gCDPreferences.Save Then Return New ValidationView(False, FindMessage(LocalizationEnum.ErrorSave))
            _dataTableUpdateIsNeeded = True
        End If

        'Vielleicht a mettre dans un helper ou un core service
        Dim newId As String = GetPreferenceIdFromOwnerAndLevel(True, preference.Level, GBasic.GGBasic.GetCodeFromId(preference.OwnerId).Value)

        'Maj de l'Id, si besoin
        If Not String.IsNullOrEmpty(newId) Then

            'L'Id a changé
            If preference.Id <> newId Then preference.Id = newId

            If Not String.IsNullOrEmpty(preference.OwnerId) Then
                Select Case preference.Level
                    Case SettingsLevelEnum.CashDesk
                        If CashDesk Is Nothing Then Exit Select
                        preference.StringRepresentation = CashDesk.StringRepresentation

                    Case SettingsLevelEnum.SaleProfile
                        ' The owner id must be a key of _saleProfiles, which was filled at
                        ' construction; an owner added to the data afterwards makes the indexer
                        ' throw. The same holds for _cashiers in the User case.
                        preference.StringRepresentation = _saleProfiles(preference.OwnerId).StringRepresentation

                    Case SettingsLevelEnum.User
                        preference.StringRepresentation = _cashiers(preference.OwnerId).StringRepresentation
                End Select
            End If

            ' The cache entry is stored under the new id, so a later GetFullView with that id
            ' returns this view without reading the file.
            _existingPreferences(newId) = preference
        End If

        Return New ValidationView(True)

    End Function

#End Region

#Region "Remove Object"

    Public Overrides Function RemoveObject(ByVal login As LoginView, ByVal baseView As BaseView) As ValidationView

        ' No login check is made here, unlike UpdateObject.
        If baseView Is Nothing OrElse String.IsNullOrEmpty(baseView.Id) Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullPreferenceIsNotAllowed))
        If TypeOf baseView IsNot PreferenceView Then Return New ValidationView(False, FindMessage(LocalizationEnum.NotPreferenceObject))

        Dim preference As PreferenceView = baseView

        Dim gCDPreferences As GCashDeskPreferences = GetGCashDeskPreferencesFrom(preference)

        ' Delete returns False for the cash-desk level and for a missing file, and both give the
        ' delete error.
        If gCDPreferences Is Nothing OrElse Not gCDPreferences.Delete Then Return New ValidationView(False, FindMessage(LocalizationEnum.ErrorDelete))

        _dataTableUpdateIsNeeded = True
        _totalObjectsNumberUpdateIsNeeded = True

        ' Only the saved-preferences cache is updated; _addNewPreference is left as it is.
        If _existingPreferences.ContainsKey(preference.Id) Then _existingPreferences.Remove(preference.Id)

        Return New ValidationView(True)

    End Function

#End Region

#Region "Preference Properties"

#Region "Lists Gestion"

    Public Overrides Function GetListItem(ByVal login As LoginView, _
                                          ByVal preference As PreferenceView, _
                                          ByVal preferenceDataList As PreferenceDataListEnum) As ShortView()
        ' Without a preference the lists are computed for the cash-desk level.
        Dim level As SettingsLevelEnum = SettingsLevelEnum.CashDesk
        If preference IsNot Nothing Then level = preference.Level
        Return GetMyListItem(login, preference, level, preferenceDataList)
    End Function

    Public Overrides Function GetListItem(ByVal login As LoginView, _
                                          ByVal level As SettingsLevelEnum, _
                                          ByVal preferenceDataList As PreferenceDataListEnum) As ShortView()
        ' No preference is passed, so the owner list shows only owners that have no file yet, and
        ' the pad lists for restricted cashiers come back empty.
        Return GetMyListItem(login, Nothing, level, preferenceDataList)
    End Function

#End Region

#End Region

#Region "Export"

    Public Overrides Function GetColumnsToDisplay() As ColumnToDisplayView()

        ' Columns exist only after the first GetDataTable call; before that the caller receives
        ' Nothing.
        If _dataTable Is Nothing OrElse _dataTable.Columns Is Nothing Then Return Nothing


        Dim columns As New List(Of ColumnToDisplayView)()
        For Each column As DataColumn In _dataTable.Columns
            ' Only the Name column is marked in the last argument, and no format is passed for any
            ' column.
            columns.Add(New ColumnToDisplayView(column.ColumnName, column.Caption, column.DataType, Nothing, column.ColumnName = _cColumnName))
        Next

        Return columns.ToArray()

    End Function

#End Region

#Region "Ini File List Initialisation"

    Private Sub InitActionPadsList()

        ' Unlike the other lists, action pads are rebuilt on every call, so both the dictionary
        ' and the array reflect the current pads.
        _actionPads = New Dictionary(Of String, ShortView)
        ' The sort key is label followed by id, so pads sharing a label stay separate entries
        ' ordered by label.
        Dim loSortedDictionary As New SortedDictionary(Of String, ShortView)
        Dim loActionPads As New List(Of GData.GActionPad)
        Dim currentShortView As ShortView
        If MyGData.FindAllActionPads(MyGData.CompanyCode.Value, loActionPads) AndAlso loActionPads IsNot Nothing AndAlso loActionPads.Count > 0 Then
            For Each loActionPad As GData.GActionPad In loActionPads
                currentShortView = New ShortView(GBasic.GGBasic.FormatId(loActionPad.CompanyCode, loActionPad.Code), loActionPad.Label.Value, loActionPad.Label.Value)
                _actionPads(currentShortView.Id) = currentShortView
                loSortedDictionary(currentShortView.StringRepresentation & currentShortView.Id) = currentShortView
            Next
        End If

        If loSortedDictionary.Count > 0 Then
            ' VB array bounds are upper indexes, so Count as the bound gives Count + 1 slots.
            ' Three pads give four slots: "None" at 0 and the pads from 1. With no pads the array
            ' is Nothing, not a one-item "None" list.
            _actionPadsArray = New ShortView(loSortedDictionary.Count) {}
            loSortedDictionary.Values.CopyTo(_actionPadsArray, 1)
            _actionPadsArray.SetValue(New ShortView("None", [String].Empty, [String].Empty), 0)
        Else
            _actionPadsArray = Nothing
        End If

    End Sub

    Private Sub InitInternalLists()

        If _cashiers Is Nothing Then
            _cashiers = New Dictionary(Of String, ShortView)
            Dim loSortedDictionary As New SortedDictionary(Of String, ShortView)
            Dim currentShortView As ShortView
            Dim loCashiers As New List(Of GData.GCashier)
            ' Cashier ids pair the company code with the cashier code, the same form
            ' GetPreferenceViewFrom builds for OwnerId.
            If MyGData.FindAllCashier(MyGData.CompanyCode, loCashiers) AndAlso loCashiers IsNot Nothing AndAlso loCashiers.Count > 0 Then
                For Each loCashier As GData.GCashier In loCashiers
                    Dim label As String = loCashier.Name.Value
                    If Not String.IsNullOrEmpty(label) Then label = label + " "
                    label = label + loCashier.Surname.Value
                    currentShortView = New ShortView(GBasic.GGBasic.FormatId(MyGData.CompanyCode, loCashier.Code), label, label)
                    _cashiers(currentShortView.Id) = currentShortView
                    loSortedDictionary(currentShortView.StringRepresentation & currentShortView.Id) = currentShortView
                Next
            End If

            If loSortedDictionary.Count > 0 Then
                ' Count - 1 as the upper bound gives exactly one slot per cashier, with no "None"
                ' entry.
                _cashiersArray = New ShortView(loSortedDictionary.Count - 1) {}
                loSortedDictionary.Values.CopyTo(_cashiersArray, 0)
            Else
                _cashiersArray = Nothing
            End If
        End If

        If _b2bCustomers Is Nothing Then
            _b2bCustomers = New Dictionary(Of String, ShortView)
            Dim loSortedDictionary As New Dictionary(Of String, ShortView)
            Dim currentShortView As ShortView
            Dim loContractCustomer As New List(Of GData.GContractCustomer)
            If MyGData.FindAllContractCustomer(MyGData.CompanyCode, loContractCustomer) AndAlso loContractCustomer IsNot Nothing AndAlso loContractCustomer.Count > 0 Then
                For Each loContractCustomer_ As GData.GContractCustomer In loContractCustomer
                    ' The code slot holds the customer code and the label comes from
                    ' MyGData.GetLabel. The id keeps the customer's own company code.
                    currentShortView = New ShortView(GBasic.GGBasic.FormatId(loContractCustomer_.CompanyCode, loContractCustomer_.Code), loContractCustomer_.Code.Value, MyGData.GetLabel(loContractCustomer_))
                    _b2bCustomers(currentShortView.Id) = currentShortView
                    loSortedDictionary(currentShortView.StringRepresentation & currentShortView.Id) = currentShortView
                Next
            End If
            If loSortedDictionary.Count > 0 Then
                _b2bCustomersArray = New ShortView(loSortedDictionary.Count) {}
                loSortedDictionary.Values.CopyTo(_b2bCustomersArray, 1)
                _b2bCustomersArray.SetValue(New ShortView("None", [String].Empty, [String].Empty), 0)
            Else
                _b2bCustomersArray = Nothing
            End If
        End If

        If _saleProfiles Is Nothing Then
            _saleProfiles = New Dictionary(Of String, ShortView)
            Dim loSortedDictionary As New Dictionary(Of String, ShortView)
            Dim currentShortView As ShortView
            Dim gCashDeskModel = New GData.GCashDeskModel()
            ' FindFirst and FindNext refill the same record object, and the loop ends when
            ' FindNext returns False. The view built on each pass copies the values it needs, so
            ' the record can be reused.
            Dim flagFound As Boolean = MyGData.FindFirstCashDeskModel(MyGData.CompanyCode, gCashDeskModel)
            While flagFound
                currentShortView = New ShortView(GBasic.GGBasic.FormatId(gCashDeskModel.CompanyCode, gCashDeskModel.Code), gCashDeskModel.Label.Value, gCashDeskModel.Label.Value)
                _saleProfiles(currentShortView.Id) = currentShortView
                loSortedDictionary(currentShortView.StringRepresentation & currentShortView.Id) = currentShortView
                flagFound = MyGData.FindNextCashDeskModel(gCashDeskModel)
            End While

            If loSortedDictionary.Count > 0 Then
                _saleProfilesArrayWithNoneItem = New ShortView(loSortedDictionary.Count) {}
                loSortedDictionary.Values.CopyTo(_saleProfilesArrayWithNoneItem, 1)
                _saleProfilesArrayWithNoneItem.SetValue(New ShortView("None", [String].Empty, [String].Empty), 0)
                ' The list without "None" feeds the owner list in GetMyListItem, and the list with
                ' "None" is kept for selection lists.
                _saleProfilesArrayWithoutNoneItem = New ShortView(loSortedDictionary.Count - 1) {}
                loSortedDictionary.Values.CopyTo(_saleProfilesArrayWithoutNoneItem, 0)
            Else
                _saleProfilesArrayWithNoneItem = Nothing
                _saleProfilesArrayWithoutNoneItem = Nothing
            End If
        End If

        If _priceCategories Is Nothing Then
            _priceCategories = New Dictionary(Of String, ShortView)
            Dim loSortedDictionary As New Dictionary(Of String, ShortView)
            Dim currentShortView As ShortView
            Dim gPriceGroup = New GData.GPriceGroup()
            Dim flagFound As Boolean = MyGData.FindFirstPriceGroup(MyGData.CompanyCode, True, gPriceGroup)
            While flagFound
                ' Loyalty groups, groups not flagged for sale, and the company's reserved price
                ' group are left out of both the dictionary and the array.
                If Not gPriceGroup.Loyalty.Value AndAlso gPriceGroup.Sale.Value AndAlso gPriceGroup.Code.Value.CompareTo(MyGData.ReservedPriceGroup.Value) <> 0 Then
                    currentShortView = New ShortView(GBasic.GGBasic.FormatId(gPriceGroup.CompanyCode, gPriceGroup.Code), gPriceGroup.Label.Value, gPriceGroup.Label.Value)
                    _priceCategories(currentShortView.Id) = currentShortView
                    loSortedDictionary(currentShortView.StringRepresentation & currentShortView.Id) = currentShortView
                End If
                flagFound = MyGData.FindNextPriceGroup(gPriceGroup)
            End While

            If loSortedDictionary.Count > 0 Then
                _priceCategoriesArray = New ShortView(loSortedDictionary.Count) {}
                loSortedDictionary.Values.CopyTo(_priceCategoriesArray, 1)
                _priceCategoriesArray.SetValue(New ShortView("None", [String].Empty, [String].Empty), 0)
            Else
                _priceCategoriesArray = Nothing
            End If
        End If

        If _payments Is Nothing Then
            _payments = New Dictionary(Of String, ShortView)
            Dim loSortedDictionary As New Dictionary(Of String, ShortView)
            Dim currentShortView As ShortView
            Dim gPaymentType = New GData.GPaymentType()
            Dim flagFound As Boolean = MyGData.FindFirstPaymentTypeToSale(MyGData.CompanyCode, True, True, gPaymentType)
            While flagFound
                ' Payment types whose SelectCurrency flag is set are skipped. The array has no
                ' "None" entry.
                If Not gPaymentType.SelectCurrency.Value Then
                    currentShortView = New ShortView(GBasic.GGBasic.FormatId(gPaymentType.CompanyCode, gPaymentType.Code), gPaymentType.Label.Value, gPaymentType.Label.Value)
                    _payments(currentShortView.Id) = currentShortView
                    loSortedDictionary(currentShortView.StringRepresentation & currentShortView.Id) = currentShortView
                End If
                flagFound = MyGData.FindNextPaymentTypeToSale(gPaymentType)
            End While

            If loSortedDictionary.Count > 0 Then
                _paymentsArray = New ShortView(loSortedDictionary.Count - 1) {}
                loSortedDictionary.Values.CopyTo(_paymentsArray, 0)
            Else
                _paymentsArray = Nothing
            End If
        End If

    End Sub

    Private Function GetMyListItem(ByVal login As LoginView, _
                                   ByVal preference As PreferenceView, _
                                   ByVal level As SettingsLevelEnum, _
                                   ByVal preferenceDataList As PreferenceDataListEnum) As ShortView()

        ' When a preference is given, its level decides which owner list is built. The level
        ' argument is still what HelperModule.Exists checks.
        Dim realOwnerLevel As SettingsLevelEnum = level
        If preference IsNot Nothing Then realOwnerLevel = preference.Level

        Select Case preferenceDataList
            Case PreferenceDataListEnum.PaymentsActionPad,
                 PreferenceDataListEnum.FavoriteActionPad
                ' Favorite and payment pads always offer the full list, including the "None"
                ' entry.
                InitActionPadsList()
                Return _actionPadsArray

            Case PreferenceDataListEnum.CashDeskActionPad,
                 PreferenceDataListEnum.ShiftHistoryActionPad
                InitActionPadsList()

                ' The login must be non-null here. Cashiers that are neither admin nor super admin
                ' and lack the "SCDICashDeskCustomize" right see only the pad already set on the
                ' preference, as a one-item array.
                Dim currentCashier As GData.GCashier = HelperModule.GetGCashier(login.UserId)
                If currentCashier Is Nothing OrElse (Not currentCashier.IsAdmin AndAlso Not currentCashier.IsSuperAdmin AndAlso Not currentCashier.Allow("SCDICashDeskCustomize")) Then
                    If preference IsNot Nothing Then
                        Select Case preferenceDataList
                            Case PreferenceDataListEnum.CashDeskActionPad
                                ' An empty pad id, a pad id that no longer exists, or a missing
                                ' preference all end in Nothing, the last two by falling through
                                ' to the final return.
                                If [String].IsNullOrEmpty(preference.CashDeskPadId) Then
                                    Return Nothing
                                End If
                                If _actionPads.ContainsKey(preference.CashDeskPadId) Then
                                    Dim cashDeskPadArray As ShortView() = New ShortView(0) {}
                                    cashDeskPadArray(0) = _actionPads(preference.CashDeskPadId)
                                    Return cashDeskPadArray
                                End If

                            Case PreferenceDataListEnum.ShiftHistoryActionPad
                                If [String].IsNullOrEmpty(preference.ShiftHistoryPadId) Then
                                    Return Nothing
                                End If
                                If _actionPads.ContainsKey(preference.ShiftHistoryPadId) Then
                                    Dim shiftHistoryPadArray As ShortView() = New ShortView(0) {}
                                    shiftHistoryPadArray(0) = _actionPads(preference.ShiftHistoryPadId)
                                    Return shiftHistoryPadArray
                                End If
                        End Select
                    End If
                Else
                    Return _actionPadsArray
                End If

            Case PreferenceDataListEnum.Owner
                ' The result has a single slot that holds the current owner. The SaleProfile and
                ' User cases replace it with a list of free owners when the preference's owner has
                ' no file yet.
                Dim myOwnerIds As ShortView() = New ShortView(0) {}
                Select Case realOwnerLevel
                    Case SettingsLevelEnum.CashDesk
                        ' The cash-desk owner is the local cash desk, which may be Nothing when
                        ' none was found.
                        myOwnerIds(0) = CashDesk
                    Case SettingsLevelEnum.SaleProfile, _
                         SettingsLevelEnum.User
                        Dim myOwnerCode As String = Nothing
                        If preference IsNot Nothing Then myOwnerCode = GBasic.GGBasic.GetCodeFromId(preference.OwnerId).Value
                        ' When the owner's file already exists, only that owner is offered, so a
                        ' saved preference cannot be moved to another owner. An owner missing from
                        ' the lists loaded at construction gives Nothing.
                        If HelperModule.Exists(myOwnerCode, level) Then
                            If realOwnerLevel = SettingsLevelEnum.SaleProfile AndAlso _saleProfiles.ContainsKey(preference.OwnerId) Then
                                myOwnerIds(0) = _saleProfiles(preference.OwnerId)
                            ElseIf realOwnerLevel = SettingsLevelEnum.User AndAlso _cashiers.ContainsKey(preference.OwnerId) Then
                                myOwnerIds(0) = _cashiers(preference.OwnerId)
                            Else
                                Return Nothing
                            End If
                        Else
                            ' Otherwise the list holds every sale profile or cashier that has no
                            ' file at this level yet. For example, cashiers A, B and C with a file
                            ' for A only offer B and C.
                            Dim loSortedDictionary As New SortedDictionary(Of String, ShortView)
                            If realOwnerLevel = SettingsLevelEnum.SaleProfile AndAlso _saleProfilesArrayWithoutNoneItem IsNot Nothing AndAlso _saleProfilesArrayWithoutNoneItem.Length > 0 Then
                                For Each saleProfile In _saleProfilesArrayWithoutNoneItem
                                    If Not HelperModule.Exists(GBasic.GGBasic.GetCodeFromId(saleProfile.Id).Value, level) Then
                                        loSortedDictionary(saleProfile.StringRepresentation & saleProfile.Id) = saleProfile
                                    End If
                                Next
                            ElseIf realOwnerLevel = SettingsLevelEnum.User AndAlso _cashiersArray IsNot Nothing AndAlso _cashiersArray.Length > 0 Then
                                For Each cashier In _cashiersArray
                                    If Not HelperModule.Exists(GBasic.GGBasic.GetCodeFromId(cashier.Id).Value, level) Then
                                        loSortedDictionary(cashier.StringRepresentation & cashier.Id) = cashier
                                    End If
                                Next
                            End If

                            If loSortedDictionary.Count > 0 Then
                                Dim l_rOwnerList As ShortView() = New ShortView(loSortedDictionary.Count - 1) {}
                                loSortedDictionary.Values.CopyTo(l_rOwnerList, 0)
                                Return l_rOwnerList
                            Else
                                Return Nothing
                            End If
                        End If
                End Select

                Return myOwnerIds

            Case PreferenceDataListEnum.B2BCustomer
                ' The customer, price category and payment lists are the arrays built once at
                ' construction, so they do not depend on the preference.
                Return _b2bCustomersArray

            Case PreferenceDataListEnum.PriceCategory
                Return _priceCategoriesArray

            Case PreferenceDataListEnum.Payment
                Return _paymentsArray

            Case PreferenceDataListEnum.Product
                ' Products are rebuilt on every call. A price category other than "None" limits
                ' them to that group's tickets; otherwise all tickets of the company are listed.
                _products = New Dictionary(Of String, ShortView)
                Dim loSortedDictionary As New Dictionary(Of String, ShortView)
                Dim currentShortView As ShortView
                If preference IsNot Nothing AndAlso Not [String].IsNullOrEmpty(preference.PriceCategoryId) AndAlso preference.PriceCategoryId <> "None" Then
                    Dim gPriceCategory As GData.GPriceGroup = GData.GDataProxy.GetPriceGroup(preference.PriceCategoryId)
                    Dim gTicket = New GData.GTicket()
                    Dim flagFound As Boolean = gPriceCategory.FindFirstTicket(gTicket)
                    While flagFound
                        ' The id includes the ticket's minimum unit, so one ticket code sold in
                        ' two units gives two entries.
                        currentShortView = New ShortView(GBasic.GGBasic.FormatId(gTicket.CompanyCode, gTicket.Code, gTicket.MinUnit), gTicket.Label.Value, gTicket.Label.Value)
                        _products(currentShortView.Id) = currentShortView
                        loSortedDictionary(currentShortView.StringRepresentation & currentShortView.Id) = currentShortView
                        flagFound = gPriceCategory.FindNextTicket(gTicket)
                    End While
                Else
                    Dim gTicket = New GData.GTicket()
                    Dim flagFound As Boolean = MyGData.FindFirstTicket(MyGData.CompanyCode, True, gTicket)
                    While flagFound
                        currentShortView = New ShortView(GBasic.GGBasic.FormatId(gTicket.CompanyCode, gTicket.Code, gTicket.MinUnit), gTicket.Label.Value, gTicket.Label.Value)
                        _products(currentShortView.Id) = currentShortView
                        loSortedDictionary(currentShortView.StringRepresentation & currentShortView.Id) = currentShortView
                        flagFound = MyGData.FindNextTicket(gTicket)
                    End While
                End If

                If loSortedDictionary.Count > 0 Then
                    ' The "None" entry sits at index 0. An empty product list leaves the array
                    ' Nothing and reaches the final return.
                    _productsArray = New ShortView(loSortedDictionary.Count) {}
                    loSortedDictionary.Values.CopyTo(_productsArray, 1)
                    _productsArray.SetValue(New ShortView("None", [String].Empty, [String].Empty), 0)
                    Return _productsArray
                Else
                    _productsArray = Nothing
                End If

        End Select

        Return Nothing

    End Function

#End Region

#Region "Persistence Internal Function"

    Friend Function FindExistingPreferenceView(ByVal level As SettingsLevelEnum, ByVal ownerId As String) As PreferenceView

        ' GetFullView passes a full preference id here. The code after its separator names the ini
        ' file, and the cash desk always uses GUISale.
        Dim preferencesName As String = GBasic.GGBasic.GetCodeFromId(ownerId).Value
        If level = SettingsLevelEnum.CashDesk Then preferencesName = Path.GetFileNameWithoutExtension("GUISale.ini")

        ' OwnerCode keeps only the text after the last separator, so a full preference id rebuilds
        ' to itself: "User" plus "C7" gives owner code "C7" and the same id again.
        Dim id As String = GetPreferenceIdFromOwnerAndLevel(True, level, ownerId)
        If Not String.IsNullOrEmpty(id) AndAlso _existingPreferences.ContainsKey(id) Then
            Return _existingPreferences(id)
        Else
            ' On a cache miss the file is read and mapped. Only views with a non-empty id are
            ' cached, so a preference without a file is read again on each lookup.
            Dim gCDPreferences As GCashDeskPreferences = FindExistingGCashDeskPreferences(preferencesName, level)
            Dim preferenceView As PreferenceView = GetPreferenceViewFrom(gCDPreferences)

            If preferenceView IsNot Nothing AndAlso Not String.IsNullOrEmpty(preferenceView.Id) Then _existingPreferences(preferenceView.Id) = preferenceView
            Return preferenceView
        End If

    End Function

#End Region

#Region "Mapping"

#Region "PreferenceView"

    Private Function GetPreferenceViewFrom(ByVal gCDPreferences As GCashDeskPreferences) As PreferenceView

        If gCDPreferences Is Nothing Then Return Nothing

        ' OnlyReallyExisting is False here, so an owner-less sale-profile or user object gets a
        ' fresh GUID id on each mapping. An owned object gets the id built from level and owner
        ' code.
        Dim id As String = GetPreferenceIdFromOwnerAndLevel(False, gCDPreferences.Level, gCDPreferences.Owner)
        ' The label first comes from the settings object's ToString. For a known owner it is then
        ' replaced by the label from the loaded lists.
        Dim preference As New PreferenceView(id, gCDPreferences.ToString(), gCDPreferences.Level)
        preference.AutoRefundByCash = gCDPreferences.Refund_AutoRefundByCash
        preference.B2bCustomerId = GetContractCustomerId(gCDPreferences.Favorites_B2BCustomer)
        preference.CancellationPeriod = gCDPreferences.Cancellation_Period
        preference.DayChangePreference = gCDPreferences.DefaultValidityStartDate_DayChangePreference
        preference.DayChangeTime = gCDPreferences.DefaultValidityStartDate_DayChangeTime
        preference.Depot = gCDPreferences.Favorites_Deposit
        preference.DuplicateTicket = gCDPreferences.TicketIssuing_DuplicateTicket
        preference.ImmediatIssuing = gCDPreferences.TicketIssuing_Immediat
        ' The owner code from the file name is paired with the company code, the same id form used
        ' as keys in _saleProfiles and _cashiers.
        If Not String.IsNullOrEmpty(gCDPreferences.Owner) Then preference.OwnerId = GBasic.GGBasic.FormatId(MyGData.CompanyCode, New GBasic.GBString(gCDPreferences.Owner))
        preference.PriceCategoryId = GetPriceCategoryId(gCDPreferences.Favorites_PriceCategory)
        ' The product id is built from the ticket's company, code and minimum unit; the price
        ' category argument plays no part in it.
        preference.ProductId = GetTicketId(gCDPreferences.Favorites_PriceCategory, gCDPreferences.Favorites_Product)
        preference.PaymentId = GetPaymentId(gCDPreferences.Favorites_Payment)
        preference.QuantityValidation = gCDPreferences.Quantity_Validation
        preference.StartDate = gCDPreferences.DefaultValidityStartDate_TodayAtBeginOfTransaction
        preference.TurnoverDisplay = gCDPreferences.Shift_TurnoverDisplay
        preference.RideStartDate = gCDPreferences.Ride_StartDate
        If Not String.IsNullOrEmpty(preference.OwnerId) Then
            Select Case gCDPreferences.Level
                Case SettingsLevelEnum.CashDesk
                    If CashDesk Is Nothing Then Exit Select
                    preference.StringRepresentation = CashDesk.StringRepresentation

                Case SettingsLevelEnum.SaleProfile
                    ' The owner must be among the profiles loaded at construction; otherwise the
                    ' indexer throws. The User case has the same requirement for _cashiers.
                    preference.StringRepresentation = _saleProfiles(preference.OwnerId).StringRepresentation

                Case SettingsLevelEnum.User
                    preference.StringRepresentation = _cashiers(preference.OwnerId).StringRepresentation
            End Select
        End If
        preference.CashDeskPadId = GetActionPadId(gCDPreferences.DefaultPads_CashDesk)
        preference.FavoritePadId = GetActionPadId(gCDPreferences.CustomPads_Favorite)
        preference.PaymentPadId = GetActionPadId(gCDPreferences.CustomPads_Payment)
        preference.ShiftHistoryPadId = GetActionPadId(gCDPreferences.DefaultPads_ShiftHistory)
        preference.InvoiceCorporateName = gCDPreferences.Invoice_CorporateName
        preference.InvoiceCompanyLogo = gCDPreferences.Invoice_CompanyLogo
        preference.InvoiceCompanyAddress = gCDPreferences.Invoice_CompanyAddress
        preference.InvoiceCompanySIRET = gCDPreferences.Invoice_CompanySIRET
        preference.InvoiceTaxId = gCDPreferences.Invoice_TaxId
        preference.InvoiceAddressee = gCDPreferences.Invoice_Addressee
        preference.InvoiceOverwriteAddress = gCDPreferences.Invoice_OverwriteAddress
        preference.InvoiceKeycardSerialOnEachLine = gCDPreferences.Invoice_KeyCardSerialOnEachLine
        preference.InvoiceShowOnCreditInformation = gCDPreferences.Invoice_ShowOnCreditInformation
        preference.AutomaticInvoice = gCDPreferences.Invoice_Automatic
        preference.InvoiceQuantity = gCDPreferences.Invoice_NbCopy
        preference.InvoiceConfirmation = gCDPreferences.Invoice_Confirmation
        preference.InvoiceDeliveryMode = gCDPreferences.Invoice_DeliveryMode

        preference.SInvoiceCorporateName = gCDPreferences.SInvoice_CorporateName
        preference.SInvoiceCompanyLogo = gCDPreferences.SInvoice_CompanyLogo
        preference.SInvoiceCompanyAddress = gCDPreferences.SInvoice_CompanyAddress
        preference.SInvoiceCompanySIRET = gCDPreferences.SInvoice_CompanySIRET
        preference.SInvoiceTaxId = gCDPreferences.SInvoice_TaxId
        preference.SInvoiceAddressee = gCDPreferences.SInvoice_Addressee
        preference.SInvoiceOverwriteAddress = gCDPreferences.SInvoice_OverwriteAddress
        preference.SInvoiceKeycardSerialOnEachLine = gCDPreferences.SInvoice_KeyCardSerialOnEachLine
        preference.SInvoiceShowOnCreditInformation = gCDPreferences.SInvoice_ShowOnCreditInformation
        preference.SAutomaticInvoice = gCDPreferences.SInvoice_Automatic
        preference.SInvoiceQuantity = gCDPreferences.SInvoice_NbCopy
        preference.SInvoiceConfirmation = gCDPreferences.SInvoice_Confirmation
        preference.SInvoiceDeliveryMode = gCDPreferences.SInvoice_DeliveryMode

        Return preference

    End Function

    ''' <summary>
    ''' The constructor reads the owner's existing file first. The ini keys this method does not
    ''' copy (Sale_DefaultUnit, DefaultPads_Report, TransAD_Automatic and both AccountNumber
    ''' keys) therefore keep their values from disk when the result is saved. For an owner
    ''' without a file they are those of the level's default file, as a new preference starts.
    ''' </summary>
    Private Function GetGCashDeskPreferencesFrom(ByVal preference As PreferenceView) As GCashDeskPreferences

        ' A null preference gives Nothing. Every other input yields an object, which UpdateObject
        ' and RemoveObject rely on.
        If preference Is Nothing Then Return Nothing

        Dim gCDPreferences As New GCashDeskPreferences(GBasic.GGBasic.GetCodeFromId(preference.OwnerId).Value, preference.Level)
        Dim modelFile As String = HelperModule.GetDefaultPreferenceFile(preference.Level)
        ' The model file is only used when the owner has no file yet. Its values become the
        ' starting point, and the object points at the level folder as the model constructor
        ' leaves it.
        If Not gCDPreferences.Exist() AndAlso modelFile IsNot Nothing Then gCDPreferences = New GCashDeskPreferences(preference.Level, modelFile)
        gCDPreferences.Refund_AutoRefundByCash = preference.AutoRefundByCash
        gCDPreferences.Favorites_B2BCustomer = GetContractCustomer(preference.B2bCustomerId)
        gCDPreferences.Cancellation_Period = preference.CancellationPeriod
        gCDPreferences.DefaultValidityStartDate_DayChangePreference = preference.DayChangePreference
        gCDPreferences.DefaultValidityStartDate_DayChangeTime = preference.DayChangeTime
        gCDPreferences.Favorites_Deposit = preference.Depot
        gCDPreferences.TicketIssuing_DuplicateTicket = preference.DuplicateTicket
        gCDPreferences.TicketIssuing_Immediat = preference.ImmediatIssuing
        ' Setting Owner sets the file name, so OwnerId formed from the company code and "C7" makes
        ' Save write C7.ini in the level's folder.
        gCDPreferences.Owner = GBasic.GGBasic.GetCodeFromId(preference.OwnerId).Value
        gCDPreferences.Favorites_PriceCategory = GetPriceCategory(preference.PriceCategoryId)
        gCDPreferences.Favorites_Product = GetTicket(preference.PriceCategoryId, preference.ProductId)
        gCDPreferences.Favorites_Payment = GetPayment(preference.PaymentId)
        gCDPreferences.Quantity_Validation = preference.QuantityValidation
        gCDPreferences.DefaultValidityStartDate_TodayAtBeginOfTransaction = preference.StartDate
        gCDPreferences.Shift_TurnoverDisplay = preference.TurnoverDisplay
        gCDPreferences.Ride_StartDate = preference.RideStartDate
        gCDPreferences.CustomPads_Favorite = GetActionPad(preference.FavoritePadId)
        gCDPreferences.CustomPads_Payment = GetActionPad(preference.PaymentPadId)
        gCDPreferences.DefaultPads_CashDesk = GetActionPad(preference.CashDeskPadId)
        gCDPreferences.DefaultPads_ShiftHistory = GetActionPad(preference.ShiftHistoryPadId)
        gCDPreferences.Invoice_CorporateName = preference.InvoiceCorporateName
        gCDPreferences.Invoice_CompanyLogo = preference.InvoiceCompanyLogo
        gCDPreferences.Invoice_CompanyAddress = preference.InvoiceCompanyAddress
        gCDPreferences.Invoice_CompanySIRET = preference.InvoiceCompanySIRET
        gCDPreferences.Invoice_TaxId = preference.InvoiceTaxId
        gCDPreferences.Invoice_Addressee = preference.InvoiceAddressee
        gCDPreferences.Invoice_OverwriteAddress = preference.InvoiceOverwriteAddress
        gCDPreferences.Invoice_KeyCardSerialOnEachLine = preference.InvoiceKeycardSerialOnEachLine
        gCDPreferences.Invoice_ShowOnCreditInformation = preference.InvoiceShowOnCreditInformation
        gCDPreferences.Invoice_Automatic = preference.AutomaticInvoice
        gCDPreferences.Invoice_NbCopy = preference.InvoiceQuantity
        gCDPreferences.Invoice_Confirmation = preference.InvoiceConfirmation
        gCDPreferences.Invoice_DeliveryMode = preference.InvoiceDeliveryMode

        gCDPreferences.SInvoice_CorporateName = preference.SInvoiceCorporateName
        gCDPreferences.SInvoice_CompanyLogo = preference.SInvoiceCompanyLogo
        gCDPreferences.SInvoice_CompanyAddress = preference.SInvoiceCompanyAddress
        gCDPreferences.SInvoice_CompanySIRET = preference.SInvoiceCompanySIRET
        gCDPreferences.SInvoice_TaxId = preference.SInvoiceTaxId
        gCDPreferences.SInvoice_Addressee = preference.SInvoiceAddressee
        gCDPreferences.SInvoice_OverwriteAddress = preference.SInvoiceOverwriteAddress
        gCDPreferences.SInvoice_KeyCardSerialOnEachLine = preference.SInvoiceKeycardSerialOnEachLine
        gCDPreferences.SInvoice_ShowOnCreditInformation = preference.SInvoiceShowOnCreditInformation
        gCDPreferences.SInvoice_Automatic = preference.SAutomaticInvoice
        gCDPreferences.SInvoice_NbCopy = preference.SInvoiceQuantity
        gCDPreferences.SInvoice_Confirmation = preference.SInvoiceConfirmation
        gCDPreferences.SInvoice_DeliveryMode = preference.SInvoiceDeliveryMode

        Return gCDPreferences

    End Function

#End Region

#Region "Id"

    ''' <summary>
    ''' The cash desk always gets the fixed id made of "CashDesk" and "GUISale". Sale profiles and
    ''' users get their level name and owner code. With no owner they get an empty string when
    ''' OnlyReallyExisting is True, and a new GUID otherwise, so each new preference stays distinct.
    ''' </summary>
    Private Function GetPreferenceIdFromOwnerAndLevel(ByVal OnlyReallyExisting As Boolean, _
                                                      ByVal level As SettingsLevelEnum, _
                                                      ByVal ownerId As String) As String

        Dim id As String = [String].Empty
        Select Case level
            Case SettingsLevelEnum.CashDesk
                id = GBasic.GGBasic.FormatId(New GBasic.GBString(SettingsLevelEnum.CashDesk.ToString()), _
                                             New GBasic.GBString(Path.GetFileNameWithoutExtension("GUISale.ini")))
            Case SettingsLevelEnum.SaleProfile
                If Not String.IsNullOrEmpty(ownerId) Then
                    id = GBasic.GGBasic.FormatId(New GBasic.GBString(SettingsLevelEnum.SaleProfile.ToString()), _
                                                 OwnerCode(ownerId))
                ElseIf Not OnlyReallyExisting Then
                    id = GBasic.GGBasic.FormatId(New GBasic.GBString(SettingsLevelEnum.SaleProfile.ToString()), _
                                                 New GBasic.GBString(System.Guid.NewGuid().ToString()))
                End If
            Case SettingsLevelEnum.User
                If Not String.IsNullOrEmpty(ownerId) Then
                    id = GBasic.GGBasic.FormatId(New GBasic.GBString(SettingsLevelEnum.User.ToString()), _
                                                 OwnerCode(ownerId))
                ElseIf Not OnlyReallyExisting Then
                    id = GBasic.GGBasic.FormatId(New GBasic.GBString(SettingsLevelEnum.User.ToString()), _
                                                 New GBasic.GBString(System.Guid.NewGuid().ToString()))
                End If
        End Select

        Return id

    End Function

    ''' <summary>
    ''' The owner's code, from the owner's id or given as a code (the list and the save name the
    ''' owner by the code of its file).
    ''' </summary>
    Private Shared Function OwnerCode(ByVal ownerId As String) As GBasic.GBString
        ' When the text has no separator, LastIndexOf gives -1 and Substring(0) keeps the whole
        ' text, so "C7" stays "C7".
        Return New GBasic.GBString(ownerId.Substring(ownerId.LastIndexOf(GBasic.GGBasic.IdSeparator) + 1))
    End Function

#End Region

#Region "End Types Mapping"

#Region "ActionPad"

    Private Function GetActionPad(ByVal id As String) As GData.GActionPad

        ' The id is split into company code and code for the lookup. An empty id or an unknown pad
        ' gives Nothing, which SaveFile writes as an empty value.
        If Not String.IsNullOrEmpty(id) Then
            Dim gActionPad As New GData.GActionPad()

            If gActionPad.Find(GBasic.GGBasic.GetCompanyCodeFromId(id).Value, GBasic.GGBasic.GetCodeFromId(id).Value) Then
                Return gActionPad
            End If
        End If

        Return Nothing

    End Function

    Private Function GetActionPadId(ByVal gActionPad As GData.GActionPad) As String

        If gActionPad Is Nothing Then Return Nothing

        ' Builds the inverse id of GetActionPad from the pad's own company code and code, so an id
        ' from here feeds back into GetActionPad.
        Return GBasic.GGBasic.FormatId(gActionPad.CompanyCode, gActionPad.Code)

    End Function

#End Region

#Region "Cash Desk Model"

    Private Function GetCashDeskModel(ByVal id As String) As GData.GCashDeskModel

        If Not String.IsNullOrEmpty(id) Then
            ' Empty ids give Nothing without calling the proxy; otherwise GDataProxy resolves the
            ' id.
            Return GData.GDataProxy.GetCashDeskModel(id)
        End If

        Return Nothing

    End Function

    Private Function GetCashDeskModelId(ByVal gCashDeskModel As GData.GCashDeskModel) As String

        If gCashDeskModel Is Nothing Then Return Nothing

        ' Id built from the model's own company code and code.
        Return GBasic.GGBasic.FormatId(gCashDeskModel.CompanyCode, gCashDeskModel.Code)

    End Function

#End Region

#Region "User"

    Private Function GetUser(ByVal code As String) As GData.GCashier

        If Not String.IsNullOrEmpty(code) Then
            Dim gUser As New GData.GCashier()

            ' The cashier is looked up in the current company by code alone. An empty code or an
            ' unknown cashier gives Nothing.
            If MyGData.FindCashier(MyGData.CompanyCode, New GBasic.GBString(code), gUser) Then
                Return gUser
            End If
        End If

        Return Nothing

    End Function

    Private Function GetUserCode(ByVal gCashier As GData.GCashier) As String

        If gCashier Is Nothing Then Return Nothing

        Return gCashier.Code.Value

    End Function

#End Region

#Region "Contract Customer"

    Private Function GetContractCustomer(ByVal id As String) As GData.GContractCustomer

        If Not String.IsNullOrEmpty(id) Then
            ' Empty ids give Nothing, which SaveFile writes as an empty customer code.
            Return GData.GDataProxy.GetContractCustomer(id)
        End If

        Return Nothing

    End Function

    Private Function GetContractCustomerId(ByVal gContractCustomer As GData.GContractCustomer) As String

        If gContractCustomer Is Nothing Then Return Nothing

        Return GBasic.GGBasic.FormatId(gContractCustomer.CompanyCode, gContractCustomer.Code)

    End Function

#End Region

#Region "PriceCategory"

    Private Function GetPriceCategory(ByVal id As String) As GData.GPriceGroup

        If Not String.IsNullOrEmpty(id) Then
            ' An empty id gives Nothing; the "None" entry of the price list has an empty code.
            Return GData.GDataProxy.GetPriceGroup(id)
        End If

        Return Nothing

    End Function

    Private Function GetPriceCategoryId(ByVal gPriceGroup As GData.GPriceGroup) As String

        If gPriceGroup Is Nothing Then Return Nothing

        Return GBasic.GGBasic.FormatId(gPriceGroup.CompanyCode, gPriceGroup.Code)

    End Function

#End Region

#Region "Payment"

    Private Function GetPayment(ByVal id As String) As GData.GPaymentType

        If Not String.IsNullOrEmpty(id) Then
            ' An empty id gives Nothing. When the file is read back, LoadFile replaces a missing
            ' payment with the configured cash payment.
            Return GData.GDataProxy.GetPaymentType(id)
        End If

        Return Nothing

    End Function

    Private Function GetPaymentId(ByVal gPaymentType As GData.GPaymentType) As String

        If gPaymentType Is Nothing Then Return Nothing

        Return GBasic.GGBasic.FormatId(gPaymentType.CompanyCode, gPaymentType.Code)

    End Function

#End Region

#Region "Ticket"

    Private Function GetTicket(ByVal priceGroupId As String, ByVal productId As String) As GData.GTicket

        If Not String.IsNullOrEmpty(productId) Then
            ' The price group id is passed along with the product id. An empty product id gives
            ' Nothing whatever the price group.
            Return GData.GDataProxy.GetTicket(priceGroupId, productId)
        End If

        Return Nothing

    End Function

    Private Function GetTicketId(ByVal gPriceCategory As GData.GPriceGroup, ByVal gTicket As GData.GTicket) As String

        If gTicket Is Nothing Then Return Nothing

        ' The minimum unit is part of the id, matching the ids the product list builds.
        Return GBasic.GGBasic.FormatId(gTicket.CompanyCode, gTicket.Code, gTicket.MinUnit)

    End Function

#End Region

#End Region

#End Region

#Region "Return Object Class"

    ''' <summary>
    ''' Holds the settings of one ini file. LoadFile and SaveFile walk a table from "Section_Key"
    ''' names to properties of this class and convert each value according to the property's type
    ''' name.
    ''' </summary>
    Friend Class GCashDeskPreferences

        ''' <summary>
        ''' Maps each ini "Section_Key" name to the PropertyInfo that carries its value. Hashtable
        ''' order is not fixed, but each key is read and written independently, so order does not
        ''' matter.
        ''' </summary>
        Private _listIniProperty As Hashtable = New Hashtable()

        Private _level As SettingsLevelEnum

        Private _fileName As String

        Private _filePath As String

        ''' <summary>
        ''' Both constructors call this before LoadFile. Hashtable.Add throws on a repeated key, and
        ''' a misspelt property name would store Nothing, which fails in LoadFile when PropertyType
        ''' is read.
        ''' </summary>
        Private Sub InitProperty()
            _listIniProperty.Add("Sale_DefaultUnit", GetType(GCashDeskPreferences).GetProperty("Favorites_ValidityCategory"))
            _listIniProperty.Add("Sale_DefaultPriceGroup", GetType(GCashDeskPreferences).GetProperty("Favorites_PriceCategory"))
            _listIniProperty.Add("Sale_DefaultContractCustomer", GetType(GCashDeskPreferences).GetProperty("Favorites_B2BCustomer"))
            _listIniProperty.Add("Sale_DefaultDeposit", GetType(GCashDeskPreferences).GetProperty("Favorites_Deposit"))
            _listIniProperty.Add("Sale_TicketQuantity", GetType(GCashDeskPreferences).GetProperty("Quantity_Validation"))
            _listIniProperty.Add("Sale_DefaultProduct", GetType(GCashDeskPreferences).GetProperty("Favorites_Product"))
            _listIniProperty.Add("Sale_DefaultPayment", GetType(GCashDeskPreferences).GetProperty("Favorites_Payment"))

            'Shift
            _listIniProperty.Add("View_TurnOver", GetType(GCashDeskPreferences).GetProperty("Shift_TurnoverDisplay"))
            _listIniProperty.Add("View_CancelTime", GetType(GCashDeskPreferences).GetProperty("Cancellation_Period"))
            _listIniProperty.Add("Print_AuFilDeLEau", GetType(GCashDeskPreferences).GetProperty("TicketIssuing_Immediat"))
            _listIniProperty.Add("Print_DuplicataAfterTickets", GetType(GCashDeskPreferences).GetProperty("TicketIssuing_DuplicateTicket"))
            _listIniProperty.Add("Repayment_Automatic", GetType(GCashDeskPreferences).GetProperty("Refund_AutoRefundByCash"))
            _listIniProperty.Add("ValidityStartDate_DayChangePreference", GetType(GCashDeskPreferences).GetProperty("DefaultValidityStartDate_DayChangePreference"))
            _listIniProperty.Add("ValidityStartDate_Hour", GetType(GCashDeskPreferences).GetProperty("DefaultValidityStartDate_DayChangeTime"))
            _listIniProperty.Add("ValidityStartDate_AutoReturn", GetType(GCashDeskPreferences).GetProperty("DefaultValidityStartDate_TodayAtBeginOfTransaction"))
            _listIniProperty.Add("RideHistory_StartDate", GetType(GCashDeskPreferences).GetProperty("Ride_StartDate"))

            'Facture
            _listIniProperty.Add("Invoicing_SCorporateName", GetType(GCashDeskPreferences).GetProperty("SInvoice_CorporateName"))
            _listIniProperty.Add("Invoicing_SCompanyLogo", GetType(GCashDeskPreferences).GetProperty("SInvoice_CompanyLogo"))
            _listIniProperty.Add("Invoicing_SCompanyAddress", GetType(GCashDeskPreferences).GetProperty("SInvoice_CompanyAddress"))
            _listIniProperty.Add("Invoicing_SCompanySIRET", GetType(GCashDeskPreferences).GetProperty("SInvoice_CompanySIRET"))
            _listIniProperty.Add("Invoicing_SAccountNumber", GetType(GCashDeskPreferences).GetProperty("SInvoice_AccountNumber"))
            _listIniProperty.Add("Invoicing_STaxId", GetType(GCashDeskPreferences).GetProperty("SInvoice_TaxId"))
            _listIniProperty.Add("Invoicing_SAddressee", GetType(GCashDeskPreferences).GetProperty("SInvoice_Addressee"))
            _listIniProperty.Add("Invoicing_SOverwriteAddress", GetType(GCashDeskPreferences).GetProperty("SInvoice_OverwriteAddress"))
            _listIniProperty.Add("Invoicing_SAutomatic", GetType(GCashDeskPreferences).GetProperty("SInvoice_Automatic"))
            _listIniProperty.Add("Invoicing_SNumberOfCopies", GetType(GCashDeskPreferences).GetProperty("SInvoice_NbCopy"))
            _listIniProperty.Add("Invoicing_SInvoicingWithKCNum", GetType(GCashDeskPreferences).GetProperty("SInvoice_KeyCardSerialOnEachLine"))
            _listIniProperty.Add("Invoicing_SShowOnCreditInformation", GetType(GCashDeskPreferences).GetProperty("SInvoice_ShowOnCreditInformation"))
            _listIniProperty.Add("Invoicing_SConfirmation", GetType(GCashDeskPreferences).GetProperty("SInvoice_Confirmation"))
            _listIniProperty.Add("Invoicing_SDeliveryMode", GetType(GCashDeskPreferences).GetProperty("SInvoice_DeliveryMode"))

            _listIniProperty.Add("Invoicing_CorporateName", GetType(GCashDeskPreferences).GetProperty("Invoice_CorporateName"))
            _listIniProperty.Add("Invoicing_CompanyLogo", GetType(GCashDeskPreferences).GetProperty("Invoice_CompanyLogo"))
            _listIniProperty.Add("Invoicing_CompanyAddress", GetType(GCashDeskPreferences).GetProperty("Invoice_CompanyAddress"))
            _listIniProperty.Add("Invoicing_CompanySIRET", GetType(GCashDeskPreferences).GetProperty("Invoice_CompanySIRET"))
            _listIniProperty.Add("Invoicing_AccountNumber", GetType(GCashDeskPreferences).GetProperty("Invoice_AccountNumber"))
            _listIniProperty.Add("Invoicing_TaxId", GetType(GCashDeskPreferences).GetProperty("Invoice_TaxId"))
            _listIniProperty.Add("Invoicing_Addressee", GetType(GCashDeskPreferences).GetProperty("Invoice_Addressee"))
            _listIniProperty.Add("Invoicing_OverwriteAddress", GetType(GCashDeskPreferences).GetProperty("Invoice_OverwriteAddress"))
            _listIniProperty.Add("Invoicing_Automatic", GetType(GCashDeskPreferences).GetProperty("Invoice_Automatic"))
            _listIniProperty.Add("Invoicing_NumberOfCopies", GetType(GCashDeskPreferences).GetProperty("Invoice_NbCopy"))
            _listIniProperty.Add("Invoicing_InvoicingWithKCNum", GetType(GCashDeskPreferences).GetProperty("Invoice_KeyCardSerialOnEachLine"))
            _listIniProperty.Add("Invoicing_ShowOnCreditInformation", GetType(GCashDeskPreferences).GetProperty("Invoice_ShowOnCreditInformation"))
            _listIniProperty.Add("Invoicing_Confirmation", GetType(GCashDeskPreferences).GetProperty("Invoice_Confirmation"))
            _listIniProperty.Add("Invoicing_DeliveryMode", GetType(GCashDeskPreferences).GetProperty("Invoice_DeliveryMode"))


            _listIniProperty.Add("TransAD_Automatic", GetType(GCashDeskPreferences).GetProperty("Shift_AutoTransmissionOnClosing"))

            'Default Pads
            _listIniProperty.Add("DefaultPads_Report", GetType(GCashDeskPreferences).GetProperty("DefaultPads_Report"))
            _listIniProperty.Add("DefaultPads_ShiftHistory", GetType(GCashDeskPreferences).GetProperty("DefaultPads_ShiftHistory"))
            _listIniProperty.Add("DefaultPads_CashDesk", GetType(GCashDeskPreferences).GetProperty("DefaultPads_CashDesk"))

            'Custom Pads
            _listIniProperty.Add("CustomPads_Favorite", GetType(GCashDeskPreferences).GetProperty("CustomPads_Favorite"))
            _listIniProperty.Add("CustomPads_Payment", GetType(GCashDeskPreferences).GetProperty("CustomPads_Payment"))

        End Sub

        Private Function GetSectionFromProperty(ByVal propertyName As String) As String
            ' The section is the text before the first underscore, so "ValidityStartDate_Hour"
            ' gives section "ValidityStartDate". Every table key has an underscore; without one
            ' IndexOf gives -1 and Substring throws.
            Return propertyName.Substring(0, propertyName.IndexOf("_"))
        End Function

        Private Function GetKeyFromProperty(ByVal propertyName As String) As String

            ' The key is everything after the first underscore, so "Invoicing_SCorporateName"
            ' gives key "SCorporateName" and a name like "A_B_C" gives "B_C".
            Return propertyName.Substring(propertyName.IndexOf("_") + 1, propertyName.Length - (propertyName.IndexOf("_") + 1))

        End Function

        ''' <summary>
        ''' The field initial values apply when no file is read. After LoadFile, every property in
        ''' the table holds the file's value or the default that LoadFile passes to the reader.
        ''' </summary>
        Private _favorites_Deposit As Boolean = False

        Private _qtyValidation As Integer = 0

        Private _dayChangePreference As Integer

        Private _dayChangeTime As DateTime

        Private _todayAtBeginOfTransaction As Integer

        ''' <summary>
        ''' Starts at zero length. LoadFile fills it with only the time of day of the stored date.
        ''' </summary>
        Private _cancellationPeriod As TimeSpan = New TimeSpan(0)

        Private _refundAutomatic As Boolean = False


        Private _ticketIssuingImmediat As Boolean = False

        Private _ticketIssuingDuplicateTicket As Boolean = False

        Private _customPadsFavorite As GData.GActionPad

        Private _customPadsPayment As GData.GActionPad

        Private _defaultPadsCashDesk As GData.GActionPad

        Private _defaultPadsShiftHistory As GData.GActionPad

        Private _defaultPadsReport As GData.GActionPad

        Private _sInvoiceCorporateName As Boolean = False


        Private _sInvoiceCompanyLogo As Boolean = False


        Private _sInvoiceCompanyAddress As Boolean = False


        Private _sInvoiceCompanySIRET As Boolean = False


        Private _sInvoiceAccountNumber As Boolean = False

        Private _sInvoiceTaxId As Boolean = False


        Private _sInvoiceAddressee As Boolean = False


        Private _sInvoiceOverwriteAddress As Boolean = False


        Private _sInvoiceAutomatic As Boolean = False


        Private _sInvoiceNbCopy As Integer = 0

        Private _sInvoiceKeyCardSerialOnEachLine As Boolean = False

        ''' <summary>
        ''' Starts True, matching the True default that LoadFile passes for both
        ''' ShowOnCreditInformation keys, so credit information shows unless switched off.
        ''' </summary>
        Private _sInvoiceShowOnCreditInformation As Boolean = True

        Private _invoiceCorporateName As Boolean = False


        Private _invoiceCompanyLogo As Boolean = False


        Private _invoiceCompanyAddress As Boolean = False


        Private _invoiceCompanySIRET As Boolean = False


        Private _invoiceAccountNumber As Boolean = False

        Private _invoiceTaxId As Boolean = False


        Private _invoiceAddressee As Boolean = False


        Private _invoiceOverwriteAddress As Boolean = False


        Private _invoiceAutomatic As Boolean = False


        Private _invoiceNbCopy As Integer = 0

        Private _invoiceKeyCardSerialOnEachLine As Boolean = False

        Private _invoiceShowOnCreditInformation As Boolean = True

        Private _sInvoiceConfirmation As Boolean = False
        Private _invoiceConfirmation As Boolean = False

        ''' <summary>
        ''' Starts at 1. The setter ignores values of zero or below, so a missing key, which
        ''' LoadFile reads as 0, keeps 1.
        ''' </summary>
        Private _sInvoiceDeliveryMode As Integer = 1
        Private _invoiceDeliveryMode As Integer = 1

        Private _shift_AutoTransmissionOnClosing As Boolean = False

        Private _shift_TurnoverDisplay As Boolean = False


        Private _favorites_B2BCustomer As GData.GContractCustomer

        ''' <summary>
        ''' Always set through Ride_StartDate, whose setter replaces the reader's default value with
        ''' the configured start date.
        ''' </summary>
        Private _rideStartDate As DateTime


        Public Sub New(ByVal pOwner As String, ByVal pLevel As SettingsLevelEnum)

            ' Reads owner.ini from the level's folder. When that file is missing, LoadFile changes
            ' nothing and the properties keep their field values.
            _fileName = pOwner + ".ini"
            Me._level = pLevel
            _filePath = HelperModule.GetFolderPath(Me.Level)
            InitProperty()
            LoadFile()

        End Sub

        Public Sub New(ByVal pLevel As SettingsLevelEnum, ByVal pModelFile As String)
            ' The model is read from its own folder. The path and name are then switched to the
            ' level folder, so a later Save writes there and never into the model file.
            _fileName = Path.GetFileName(pModelFile)
            Me._level = pLevel
            _filePath = Path.GetDirectoryName(pModelFile)
            InitProperty()
            LoadFile()
            _filePath = HelperModule.GetFolderPath(pLevel)
            ' For sale profiles and users the name stays empty, so Owner is empty and SaveFile
            ' refuses until an owner is set. The cash desk gets its fixed file name.
            _fileName = [String].Empty
            If Me.Level = SettingsLevelEnum.CashDesk Then _fileName = "GUISale.ini"
        End Sub


        Private Function LoadFile() As Boolean
            ' A missing file returns False and leaves every property as it was.
            If Not Exist() Then
                Return False
            End If
            Dim lKey As String = ""
            Dim lSection As String = ""
            Dim lGConfig As GBasic.GConfig = New GBasic.GConfig()
            lGConfig.bUseOpenFile = True
            lGConfig.Init(Path.Combine(FilePath, FileName))
            For Each loKey As String In _listIniProperty.Keys
                Dim loPropertyInfo As PropertyInfo = CType(_listIniProperty(loKey), PropertyInfo)
                lSection = GetSectionFromProperty(loKey)
                lKey = GetKeyFromProperty(loKey)

                Select Case loPropertyInfo.PropertyType.Name

                    Case "String"
                        Dim lDefaut As String = ""
                        Dim lValeur As String = ""
                        ' String values are passed through GCryptor with base64 coding, the
                        ' reverse of the encoding SaveFile applies.
                        lGConfig.ReadExtendedString(lSection, lKey, lDefaut, lValeur)
                        lValeur = New GBasic.GCryptor(GBasic.GCryptor.ECryptorCodingType.eBase64).Decrypt(lValeur)

                        loPropertyInfo.SetValue(Me, lValeur, Nothing)

                    Case "Boolean"
                        Dim lBoolean As Boolean

                        If loPropertyInfo.Name = "Invoice_ShowOnCreditInformation" OrElse _
                           loPropertyInfo.Name = "SInvoice_ShowOnCreditInformation" Then
                            'Par defaut, l'information de credit est affichee sur la facture
                            lGConfig.ReadBoolean(lSection, lKey, True, lBoolean)
                        Else
                            lGConfig.ReadBoolean(lSection, lKey, False, lBoolean)
                        End If

                        loPropertyInfo.SetValue(Me, lBoolean, Nothing)
                    Case "DateTime"
                        Dim ltmpDateTime As DateTime
                        'On charge une valeur par défaut en l'occurence le nouvel an 1970
                        lGConfig.ReadDate(lSection, lKey, New DateTime(1970, 1, 1), ltmpDateTime)
                        loPropertyInfo.SetValue(Me, ltmpDateTime, Nothing)
                    Case "TimeSpan"
                        Dim ltmpDateTime As DateTime
                        'On charge une valeur par défaut en l'occurence le nouvel an 1970
                        lGConfig.ReadDate(lSection, lKey, New DateTime(1970, 1, 1), ltmpDateTime)
                        ' Only the time of day is kept, so a stored 00:15 becomes a period of 15
                        ' minutes.
                        loPropertyInfo.SetValue(Me, ltmpDateTime.TimeOfDay, Nothing)
                    Case "Double"
                        Dim ltmpDouble As Double
                        lGConfig.ReadDouble(lSection, lKey, 0, ltmpDouble)
                        loPropertyInfo.SetValue(Me, ltmpDouble, Nothing)
                    Case "Int32"
                        Dim ltmpInt As Int32
                        ' Integers are read with ReadLong and default to 0, which the DeliveryMode
                        ' setters ignore.
                        lGConfig.ReadLong(lSection, lKey, 0, ltmpInt)
                        loPropertyInfo.SetValue(Me, ltmpInt, Nothing)
                    Case "GPriceGroup"
                        Dim gPriceGroup As GData.GPriceGroup = New GData.GPriceGroup()
                        Dim gPriceGroupCode As String = ""
                        lGConfig.ReadString(lSection, lKey, "", gPriceGroupCode)
                        ' Each referenced object is stored by code. An empty code or one that is
                        ' unknown in the current company sets the property to Nothing.
                        If Not [String].IsNullOrEmpty(gPriceGroupCode) AndAlso MyGData.FindPriceGroup(MyGData.CompanyCode, New GBasic.GBString(gPriceGroupCode), gPriceGroup) Then
                            loPropertyInfo.SetValue(Me, gPriceGroup, Nothing)
                        Else
                            loPropertyInfo.SetValue(Me, Nothing, Nothing)
                        End If
                    Case "GProductType"
                        Dim gProductType As GData.GProductType = New GData.GProductType()
                        Dim gProductTypeCode As String = ""
                        lGConfig.ReadString(lSection, lKey, "", gProductTypeCode)
                        If Not [String].IsNullOrEmpty(gProductTypeCode) AndAlso MyGData.FindProductType(MyGData.CompanyCode, New GBasic.GBString(gProductTypeCode), gProductType) Then
                            loPropertyInfo.SetValue(Me, gProductType, Nothing)
                        Else
                            loPropertyInfo.SetValue(Me, Nothing, Nothing)
                        End If
                    Case "GCustomerType"
                        Dim gCustomerType As GData.GCustomerType = New GData.GCustomerType()
                        Dim gCustomerTypeCode As String = ""
                        lGConfig.ReadString(lSection, lKey, "", gCustomerTypeCode)
                        If Not [String].IsNullOrEmpty(gCustomerTypeCode) AndAlso MyGData.FindCustomerType(MyGData.CompanyCode, New GBasic.GBString(gCustomerTypeCode), gCustomerType) Then
                            loPropertyInfo.SetValue(Me, gCustomerType, Nothing)
                        Else
                            loPropertyInfo.SetValue(Me, Nothing, Nothing)
                        End If
                    Case "GUnit"
                        Dim gUnit As GData.GUnit = New GData.GUnit()
                        Dim gUnitCode As String = ""
                        lGConfig.ReadString(lSection, lKey, "", gUnitCode)
                        If Not [String].IsNullOrEmpty(gUnitCode) AndAlso MyGData.FindUnit(MyGData.CompanyCode, New GBasic.GBString(gUnitCode), gUnit) Then
                            loPropertyInfo.SetValue(Me, gUnit, Nothing)
                        Else
                            loPropertyInfo.SetValue(Me, Nothing, Nothing)
                        End If
                    Case "GTicket"
                        Dim gTicket As GData.GTicket = New GData.GTicket()
                        Dim gTicketCode As String = ""
                        lGConfig.ReadString(lSection, lKey, "", gTicketCode)
                        ' The stored text is parsed into company, code and usage, which is how
                        ' SaveFile's code followed by the minimum-unit number is read back.
                        Dim loTicketCodeUsage As GBasic.GTicketCodeUsage = New GBasic.GTicketCodeUsage(MyGData.CompanyCode.Value, gTicketCode)
                        gTicket = GData.GDataProxy.GetTicket(New GBasic.GTicketCodeUsage(MyGData.CompanyCode.Value, gTicketCode))
                        If Not [String].IsNullOrEmpty(gTicketCode) AndAlso MyGData.FindTicket(New GBasic.GBString(loTicketCodeUsage.CompanyCode), New GBasic.GBString(loTicketCodeUsage.Code), loTicketCodeUsage.Usage, gTicket) Then
                            loPropertyInfo.SetValue(Me, gTicket, Nothing)
                        Else
                            loPropertyInfo.SetValue(Me, Nothing, Nothing)
                        End If
                        loTicketCodeUsage = Nothing
                    Case "GActionPad"
                        Dim gActionPad As GData.GActionPad = New GData.GActionPad()
                        Dim gActionPadCode As String = ""
                        lGConfig.ReadString(lSection, lKey, "", gActionPadCode)
                        If Not [String].IsNullOrEmpty(gActionPadCode) AndAlso gActionPad.Find(MyGData.CompanyCode.Value, gActionPadCode) Then
                            loPropertyInfo.SetValue(Me, gActionPad, Nothing)
                        Else
                            loPropertyInfo.SetValue(Me, Nothing, Nothing)
                        End If
                    Case "GContractCustomer"
                        Dim gContractCustomer As GData.GContractCustomer = New GData.GContractCustomer()
                        Dim gContractCustomerCode As String = ""
                        lGConfig.ReadString(lSection, lKey, "", gContractCustomerCode)
                        If Not [String].IsNullOrEmpty(gContractCustomerCode) AndAlso MyGData.FindContractCustomer(MyGData.CompanyCode, New GBasic.GBString(gContractCustomerCode), gContractCustomer) Then
                            loPropertyInfo.SetValue(Me, gContractCustomer, Nothing)
                        Else
                            loPropertyInfo.SetValue(Me, Nothing, Nothing)
                        End If
                    Case "GCashDeskModel"
                        Dim gCashDesk As GData.GCashDeskModel = New GData.GCashDeskModel()
                        Dim ltmpCashDeskCode As String = ""
                        lGConfig.ReadString(lSection, lKey, "", ltmpCashDeskCode)
                        If Not [String].IsNullOrEmpty(ltmpCashDeskCode) AndAlso MyGData.FindCashDeskModel(MyGData.CompanyCode, New GBasic.GBString(ltmpCashDeskCode), gCashDesk) Then
                            loPropertyInfo.SetValue(Me, gCashDesk, Nothing)
                        Else
                            loPropertyInfo.SetValue(Me, Nothing, Nothing)
                        End If
                    Case "GPaymentType"
                        Dim gPaymentType As GData.GPaymentType = New GData.GPaymentType()
                        Dim paymentTypeCode As String = ""
                        lGConfig.ReadString(lSection, lKey, "", paymentTypeCode)
                        If Not [String].IsNullOrEmpty(paymentTypeCode) AndAlso MyGData.FindPaymentType(MyGData.CompanyCode, New GBasic.GBString(paymentTypeCode), gPaymentType) Then
                            loPropertyInfo.SetValue(Me, gPaymentType, Nothing)
                        Else
                            ' Unlike the other references, an empty or unknown payment code falls
                            ' back to the configured cash payment type instead of Nothing.
                            loPropertyInfo.SetValue(Me, GData.GDataProxy.GetPaymentType(MyGData.CompanyCode, MyGData.GDConfig.CashPayment_Code), Nothing)
                        End If
                End Select
            Next
            Return True
        End Function

        Private Function SaveFile() As Boolean

            ' Nothing is written without an owner, which new preferences lack until one is chosen.
            If [String].IsNullOrEmpty(Owner) Then
                Return False
            End If
            If Not Directory.Exists(FilePath) Then
                Directory.CreateDirectory(FilePath)
            End If
            ' A missing file is first copied from the level's default file, so keys outside the
            ' table keep the default file's values.
            If Not Exist() Then
                File.Copy(HelperModule.GetDefaultPreferenceFile(Level), Path.Combine(FilePath, FileName))
            End If

            ' File attributes are reset to Normal so that a read-only copy, for example one copied
            ' from a read-only default file, can be written.
            File.SetAttributes(Path.Combine(FilePath, FileName), FileAttributes.Normal)
            Dim lKey As String = ""
            Dim lSection As String = ""
            Dim lGConfig As GBasic.GConfig = New GBasic.GConfig()
            lGConfig.bUseOpenFile = True
            lGConfig.Init(Path.Combine(FilePath, FileName))
            ' The whole "Start" section is removed on every save before the table keys are
            ' written.
            lGConfig.DeleteSection("Start")
            For Each loKey As String In _listIniProperty.Keys
                Dim loPropertyInfo As PropertyInfo = CType(_listIniProperty(loKey), PropertyInfo)
                lSection = GetSectionFromProperty(loKey)
                lKey = GetKeyFromProperty(loKey)

                Select Case loPropertyInfo.PropertyType.Name

                    Case "String"
                        Dim ltemp As String = New GBasic.GCryptor(GBasic.GCryptor.ECryptorCodingType.eBase64).Encrypt(DirectCast(loPropertyInfo.GetValue(Me, Nothing), String))
                        lGConfig.WriteString(lSection, lKey, ltemp)

                    Case "Boolean"
                        ' Booleans are written as "1" or "0".
                        If DirectCast(loPropertyInfo.GetValue(Me, Nothing), Boolean) Then
                            lGConfig.WriteString(lSection, lKey, "1")
                        Else
                            lGConfig.WriteString(lSection, lKey, "0")
                        End If
                    Case "TimeSpan"
                        ' Only hours, minutes and seconds are written, with year 1 as the date
                        ' part, so a period of one day and two hours comes back as two hours.
                        lGConfig.WriteDate(lSection, lKey, New DateTime(1, 1, 1, CType(loPropertyInfo.GetValue(Me, Nothing), TimeSpan).Hours, CType(loPropertyInfo.GetValue(Me, Nothing), TimeSpan).Minutes, CType(loPropertyInfo.GetValue(Me, Nothing), TimeSpan).Seconds, 1))
                    Case "DateTime"
                        ' The ride history start keeps its full date. Every other DateTime is
                        ' written as a time of day only.
                        If lSection = "RideHistory" And lKey = "StartDate" Then
                            lGConfig.WriteDate(lSection, lKey, CDate(loPropertyInfo.GetValue(Me, Nothing)))
                        Else
                            lGConfig.WriteDate(lSection, lKey, New DateTime(1, 1, 1, CDate(loPropertyInfo.GetValue(Me, Nothing)).Hour, CDate(loPropertyInfo.GetValue(Me, Nothing)).Minute, CDate(loPropertyInfo.GetValue(Me, Nothing)).Second, 1))
                        End If

                    Case "Double"
                        lGConfig.WriteDouble(lSection, lKey, DirectCast(loPropertyInfo.GetValue(Me, Nothing), Double))
                    Case "Int32"
                        lGConfig.WriteLong(lSection, lKey, DirectCast(loPropertyInfo.GetValue(Me, Nothing), Integer))
                    Case "GPriceGroup"
                        If loPropertyInfo.GetValue(Me, Nothing) Is Nothing Then
                            lGConfig.WriteString(lSection, lKey, "")
                        Else
                            lGConfig.WriteString(lSection, lKey, (CType(loPropertyInfo.GetValue(Me, Nothing), GData.GPriceGroup)).Code.Value)
                        End If
                    Case "GProductType"
                        If loPropertyInfo.GetValue(Me, Nothing) Is Nothing Then
                            lGConfig.WriteString(lSection, lKey, "")
                        Else
                            lGConfig.WriteString(lSection, lKey, (CType(loPropertyInfo.GetValue(Me, Nothing), GData.GProductType)).Code.Value)
                        End If
                    Case "GCustomerType"
                        If loPropertyInfo.GetValue(Me, Nothing) Is Nothing Then
                            lGConfig.WriteString(lSection, lKey, "")
                        Else
                            lGConfig.WriteString(lSection, lKey, (CType(loPropertyInfo.GetValue(Me, Nothing), GData.GCustomerType)).Code.Value)
                        End If
                    Case "GUnit"
                        If loPropertyInfo.GetValue(Me, Nothing) Is Nothing Then
                            lGConfig.WriteString(lSection, lKey, "")

                        Else
                            lGConfig.WriteString(lSection, lKey, (CType(loPropertyInfo.GetValue(Me, Nothing), GData.GUnit)).Code.Value)
                        End If
                    Case "GTicket"
                        If loPropertyInfo.GetValue(Me, Nothing) Is Nothing Then
                            lGConfig.WriteString(lSection, lKey, "")
                        Else
                            ' The ticket is written as its code followed by its minimum unit as an
                            ' integer, so code "T1" with unit 3 gives "T13".
                            lGConfig.WriteString(lSection, lKey, CType(loPropertyInfo.GetValue(Me, Nothing), GData.GTicket).Code.Value & CInt(CType(loPropertyInfo.GetValue(Me, Nothing), GData.GTicket).MinUnit))
                        End If
                    Case "GActionPad"
                        If loPropertyInfo.GetValue(Me, Nothing) Is Nothing Then
                            lGConfig.WriteString(lSection, lKey, "")
                        Else
                            lGConfig.WriteString(lSection, lKey, (CType(loPropertyInfo.GetValue(Me, Nothing), GData.GActionPad)).Code.Value)
                        End If
                    Case "GContractCustomer"
                        If loPropertyInfo.GetValue(Me, Nothing) Is Nothing Then
                            lGConfig.WriteString(lSection, lKey, "")
                        Else
                            lGConfig.WriteString(lSection, lKey, (CType(loPropertyInfo.GetValue(Me, Nothing), GData.GContractCustomer)).Code.Value)
                        End If
                    Case "GCashDeskModel"
                        If loPropertyInfo.GetValue(Me, Nothing) Is Nothing Then
                            lGConfig.WriteString(lSection, lKey, "")
                        Else
                            lGConfig.WriteString(lSection, lKey, (CType(loPropertyInfo.GetValue(Me, Nothing), GData.GCashDeskModel)).Code.Value)
                        End If
                    Case "GPaymentType"
                        If loPropertyInfo.GetValue(Me, Nothing) Is Nothing Then
                            lGConfig.WriteString(lSection, lKey, "")
                        Else
                            lGConfig.WriteString(lSection, lKey, (CType(loPropertyInfo.GetValue(Me, Nothing), GData.GPaymentType)).Code.Value)
                        End If
                End Select

            Next

            Return True
        End Function

        Public ReadOnly Property Level() As SettingsLevelEnum
            Get
                Return _level
            End Get
        End Property


        Public Property FileName() As String
            Get
                Return _fileName
            End Get
            Set(ByVal Value As String)
                ' Empty values and the current name are ignored, so FileName cannot be cleared
                ' through this property.
                If Value.Length > 0 AndAlso FileName <> Value Then
                    _fileName = Value
                End If
            End Set
        End Property

        Public Property Owner() As String
            Get
                ' The owner is the file name without its last four characters, ".ini", so "C7.ini"
                ' gives "C7". Names of four characters or fewer give an empty owner.
                If _fileName.Length > 4 Then
                    Return _fileName.Substring(0, _fileName.Length - 4)
                End If
                Return ""
            End Get
            Set(ByVal Value As String)
                If Owner <> Value + ".ini" Then
                    ' Setting Owner to "C7" makes the file name "C7.ini" in the current folder.
                    _fileName = Value + ".ini"
                End If
            End Set
        End Property


        Public ReadOnly Property FilePath() As String
            Get
                Return _filePath
            End Get
        End Property


        Private _favorites_PriceCategory As GData.GPriceGroup

        Public Property Favorites_PriceCategory() As GData.GPriceGroup
            Get
                Return _favorites_PriceCategory
            End Get
            Set(ByVal Value As GData.GPriceGroup)
                _favorites_PriceCategory = Value
            End Set
        End Property

        Private _favorites_ProductCategory As GData.GProductType

        Public Property Favorites_ProductCategory() As GData.GProductType
            Get
                Return _favorites_ProductCategory
            End Get
            Set(ByVal Value As GData.GProductType)
                _favorites_ProductCategory = Value
            End Set
        End Property

        Private _favorites_ConsumerCategory As GData.GCustomerType

        Public Property Favorites_ConsumerCategory() As GData.GCustomerType
            Get
                Return _favorites_ConsumerCategory
            End Get
            Set(ByVal Value As GData.GCustomerType)
                _favorites_ConsumerCategory = Value
            End Set
        End Property

        Private _favorites_ValidityCategory As GData.GUnit

        Public Property Favorites_ValidityCategory() As GData.GUnit
            Get
                Return _favorites_ValidityCategory
            End Get
            Set(ByVal Value As GData.GUnit)
                _favorites_ValidityCategory = Value
            End Set
        End Property

        Private _favorites_Product As GData.GTicket

        Public Property Favorites_Product() As GData.GTicket
            Get
                Return _favorites_Product
            End Get
            Set(ByVal Value As GData.GTicket)
                _favorites_Product = Value
            End Set
        End Property

        Private _favorites_Payment As GData.GPaymentType

        Public Property Favorites_Payment() As GData.GPaymentType
            Get
                Return _favorites_Payment
            End Get
            Set(ByVal Value As GData.GPaymentType)
                _favorites_Payment = Value
            End Set
        End Property

        Public Property Favorites_Deposit() As Boolean
            Get
                Return _favorites_Deposit
            End Get
            Set(ByVal Value As Boolean)
                _favorites_Deposit = Value
            End Set
        End Property

        Public Property Quantity_Validation() As Integer
            Get
                Return _qtyValidation
            End Get
            Set(ByVal Value As Integer)
                _qtyValidation = Value
            End Set
        End Property

        Public Property DefaultValidityStartDate_DayChangePreference() As Integer
            Get
                Return _dayChangePreference
            End Get
            Set(ByVal Value As Integer)
                _dayChangePreference = Value
            End Set
        End Property

        Public Property DefaultValidityStartDate_DayChangeTime() As DateTime
            Get
                Return _dayChangeTime
            End Get
            Set(ByVal Value As DateTime)
                _dayChangeTime = Value
            End Set
        End Property

        Public Property DefaultValidityStartDate_TodayAtBeginOfTransaction() As Integer
            Get
                Return _todayAtBeginOfTransaction
            End Get
            Set(ByVal Value As Integer)
                _todayAtBeginOfTransaction = Value
            End Set
        End Property

        Public Property Cancellation_Period() As TimeSpan
            Get
                Return _cancellationPeriod
            End Get
            Set(ByVal Value As TimeSpan)
                _cancellationPeriod = Value
            End Set
        End Property

        Public Property Refund_AutoRefundByCash() As Boolean
            Get
                Return _refundAutomatic
            End Get
            Set(ByVal Value As Boolean)
                _refundAutomatic = Value
            End Set
        End Property

        Public Property TicketIssuing_Immediat() As Boolean
            Get
                Return _ticketIssuingImmediat
            End Get
            Set(ByVal Value As Boolean)
                _ticketIssuingImmediat = Value
            End Set
        End Property

        Public Property TicketIssuing_DuplicateTicket() As Boolean
            Get
                Return _ticketIssuingDuplicateTicket
            End Get
            Set(ByVal Value As Boolean)
                _ticketIssuingDuplicateTicket = Value
            End Set
        End Property

        Public Property CustomPads_Favorite() As GData.GActionPad
            Get
                Return _customPadsFavorite
            End Get
            Set(ByVal Value As GData.GActionPad)
                _customPadsFavorite = Value
            End Set
        End Property

        Public Property CustomPads_Payment() As GData.GActionPad
            Get
                Return _customPadsPayment
            End Get
            Set(ByVal Value As GData.GActionPad)
                _customPadsPayment = Value
            End Set
        End Property

        Public Property DefaultPads_CashDesk() As GData.GActionPad
            Get
                Return _defaultPadsCashDesk
            End Get
            Set(ByVal Value As GData.GActionPad)
                _defaultPadsCashDesk = Value
            End Set
        End Property

        Public Property DefaultPads_ShiftHistory() As GData.GActionPad
            Get
                Return _defaultPadsShiftHistory
            End Get
            Set(ByVal Value As GData.GActionPad)
                _defaultPadsShiftHistory = Value
            End Set
        End Property

        Public Property DefaultPads_Report() As GData.GActionPad
            Get
                Return _defaultPadsReport
            End Get
            Set(ByVal Value As GData.GActionPad)
                _defaultPadsReport = Value
            End Set
        End Property


        Public Property SInvoice_CorporateName() As Boolean
            Get
                Return _sInvoiceCorporateName
            End Get
            Set(ByVal Value As Boolean)
                _sInvoiceCorporateName = Value
            End Set
        End Property

        Public Property SInvoice_CompanyLogo() As Boolean
            Get
                Return _sInvoiceCompanyLogo
            End Get
            Set(ByVal Value As Boolean)
                _sInvoiceCompanyLogo = Value
            End Set
        End Property

        Public Property SInvoice_CompanyAddress() As Boolean
            Get
                Return _sInvoiceCompanyAddress
            End Get
            Set(ByVal Value As Boolean)
                _sInvoiceCompanyAddress = Value
            End Set
        End Property

        Public Property SInvoice_CompanySIRET() As Boolean
            Get
                Return _sInvoiceCompanySIRET
            End Get
            Set(ByVal Value As Boolean)
                _sInvoiceCompanySIRET = Value
            End Set
        End Property

        Public Property SInvoice_AccountNumber() As Boolean
            Get
                Return _sInvoiceAccountNumber
            End Get
            Set(ByVal Value As Boolean)
                _sInvoiceAccountNumber = Value
            End Set
        End Property

        Public Property SInvoice_TaxId() As Boolean
            Get
                Return _sInvoiceTaxId
            End Get
            Set(ByVal Value As Boolean)
                _sInvoiceTaxId = Value
            End Set
        End Property

        Public Property SInvoice_Addressee() As Boolean
            Get
                Return _sInvoiceAddressee
            End Get
            Set(ByVal Value As Boolean)
                _sInvoiceAddressee = Value
            End Set
        End Property

        Public Property SInvoice_OverwriteAddress() As Boolean
            Get
                Return _sInvoiceOverwriteAddress
            End Get
            Set(ByVal Value As Boolean)
                _sInvoiceOverwriteAddress = Value
            End Set
        End Property

        Public Property SInvoice_Automatic() As Boolean
            Get
                Return _sInvoiceAutomatic
            End Get
            Set(ByVal Value As Boolean)
                _sInvoiceAutomatic = Value
            End Set
        End Property

        Public Property SInvoice_NbCopy() As Integer
            Get
                Return _sInvoiceNbCopy
            End Get
            Set(ByVal Value As Integer)
                _sInvoiceNbCopy = Value
            End Set
        End Property

        Public Property SInvoice_KeyCardSerialOnEachLine() As Boolean
            Get
                Return _sInvoiceKeyCardSerialOnEachLine
            End Get
            Set(ByVal Value As Boolean)
                _sInvoiceKeyCardSerialOnEachLine = Value
            End Set
        End Property

        Public Property SInvoice_ShowOnCreditInformation() As Boolean
            Get
                Return _sInvoiceShowOnCreditInformation
            End Get
            Set(ByVal Value As Boolean)
                _sInvoiceShowOnCreditInformation = Value
            End Set
        End Property


        Public Property Invoice_CorporateName() As Boolean
            Get
                Return _invoiceCorporateName
            End Get
            Set(ByVal Value As Boolean)
                _invoiceCorporateName = Value
            End Set
        End Property

        Public Property Invoice_CompanyLogo() As Boolean
            Get
                Return _invoiceCompanyLogo
            End Get
            Set(ByVal Value As Boolean)
                _invoiceCompanyLogo = Value
            End Set
        End Property

        Public Property Invoice_CompanyAddress() As Boolean
            Get
                Return _invoiceCompanyAddress
            End Get
            Set(ByVal Value As Boolean)
                _invoiceCompanyAddress = Value
            End Set
        End Property

        Public Property Invoice_CompanySIRET() As Boolean
            Get
                Return _invoiceCompanySIRET
            End Get
            Set(ByVal Value As Boolean)
                _invoiceCompanySIRET = Value
            End Set
        End Property

        Public Property Invoice_AccountNumber() As Boolean
            Get
                Return _invoiceAccountNumber
            End Get
            Set(ByVal Value As Boolean)
                _invoiceAccountNumber = Value
            End Set
        End Property

        Public Property Invoice_TaxId() As Boolean
            Get
                Return _invoiceTaxId
            End Get
            Set(ByVal Value As Boolean)
                _invoiceTaxId = Value
            End Set
        End Property

        Public Property Invoice_Addressee() As Boolean
            Get
                Return _invoiceAddressee
            End Get
            Set(ByVal Value As Boolean)
                _invoiceAddressee = Value
            End Set
        End Property

        Public Property Invoice_OverwriteAddress() As Boolean
            Get
                Return _invoiceOverwriteAddress
            End Get
            Set(ByVal Value As Boolean)
                _invoiceOverwriteAddress = Value
            End Set
        End Property

        Public Property Invoice_Automatic() As Boolean
            Get
                Return _invoiceAutomatic
            End Get
            Set(ByVal Value As Boolean)
                _invoiceAutomatic = Value
            End Set
        End Property

        Public Property Invoice_NbCopy() As Integer
            Get
                Return _invoiceNbCopy
            End Get
            Set(ByVal Value As Integer)
                _invoiceNbCopy = Value
            End Set
        End Property

        Public Property Invoice_KeyCardSerialOnEachLine() As Boolean
            Get
                Return _invoiceKeyCardSerialOnEachLine
            End Get
            Set(ByVal Value As Boolean)
                _invoiceKeyCardSerialOnEachLine = Value
            End Set
        End Property

        Public Property Invoice_ShowOnCreditInformation() As Boolean
            Get
                Return _invoiceShowOnCreditInformation
            End Get
            Set(ByVal Value As Boolean)
                _invoiceShowOnCreditInformation = Value
            End Set
        End Property


        Public Property SInvoice_Confirmation() As Boolean
            Get
                Return _sInvoiceConfirmation
            End Get
            Set(ByVal Value As Boolean)
                _sInvoiceConfirmation = Value
            End Set
        End Property


        Public Property Invoice_Confirmation() As Boolean
            Get
                Return _invoiceConfirmation
            End Get
            Set(ByVal Value As Boolean)
                _invoiceConfirmation = Value
            End Set
        End Property


        Public Property SInvoice_DeliveryMode() As Integer
            Get
                Return _sInvoiceDeliveryMode
            End Get
            Set(ByVal Value As Integer)
                ' Values of zero or below are ignored, keeping the last valid mode, which starts
                ' at 1.
                If Value > 0 Then _sInvoiceDeliveryMode = Value
            End Set
        End Property


        Public Property Invoice_DeliveryMode() As Integer
            Get
                Return _invoiceDeliveryMode
            End Get
            Set(ByVal Value As Integer)
                ' Same rule as SInvoice_DeliveryMode: values of zero or below leave the mode
                ' unchanged.
                If Value > 0 Then _invoiceDeliveryMode = Value
            End Set
        End Property

        Public Property Shift_AutoTransmissionOnClosing() As Boolean
            Get
                Return _shift_AutoTransmissionOnClosing
            End Get
            Set(ByVal Value As Boolean)
                _shift_AutoTransmissionOnClosing = Value
            End Set
        End Property

        Public Property Shift_TurnoverDisplay() As Boolean
            Get
                Return _shift_TurnoverDisplay
            End Get
            Set(ByVal Value As Boolean)
                _shift_TurnoverDisplay = Value
            End Set
        End Property

        Public Property Favorites_B2BCustomer() As GData.GContractCustomer
            Get
                Return _favorites_B2BCustomer
            End Get
            Set(ByVal Value As GData.GContractCustomer)
                _favorites_B2BCustomer = Value
            End Set
        End Property

        Public Property Ride_StartDate() As DateTime
            Get
                Return _rideStartDate
            End Get
            Set(ByVal Value As DateTime)
                ' The reader's default value for a missing date is replaced by the configured
                ' start date, so that value is never kept.
                If Value = New DateTime(1970, 1, 1) Then
                    _rideStartDate = MyGData.GDConfig.StartDate.Value
                Else
                    _rideStartDate = Value
                End If
            End Set
        End Property


        Public Function Delete() As Boolean
            ' The cash-desk file is never deleted, and a missing file also returns False. After
            ' deleting, the result is whether the file is really gone.
            If File.Exists(Path.Combine(FilePath, FileName)) AndAlso Level <> SettingsLevelEnum.CashDesk Then
                File.Delete(Path.Combine(FilePath, FileName))
                Return Not File.Exists(Path.Combine(FilePath, FileName))
            End If
            Return False
        End Function


        Public Function Retrieve() As Boolean
            ' Rereads the current file. Table properties are overwritten, and a missing file
            ' leaves them unchanged and returns False.
            Return LoadFile()
        End Function


        Public Function Save() As Boolean
            Return SaveFile()
        End Function


        Public Overrides Function ToString() As String
            ' The label is the cash-desk type text, the cash desk model's label, or the cashier's
            ' name and surname. An owner with no matching model or cashier, or any other level,
            ' gives a single space.
            Select Case Level
                Case SettingsLevelEnum.CashDesk
                    Return FindMessage(LocalizationEnum.OwnerTypeCashDesk)
                Case SettingsLevelEnum.SaleProfile
                    Dim loGModel As GData.GCashDeskModel
                    loGModel = GData.GDataProxy.GetCashDeskModel(MyGData.CompanyCode, New GBasic.GBString(Owner))
                    If Not loGModel Is Nothing Then
                        Return loGModel.Label.Value
                    End If
                Case SettingsLevelEnum.User
                    Dim loGCashier As New GData.GCashier
                    If MyGData.FindCashier(MyGData.CompanyCode, New GBasic.GBString(Owner), loGCashier) Then
                        Dim lstrtmp As String = loGCashier.Name.Value
                        If Not [String].IsNullOrEmpty(lstrtmp) Then
                            lstrtmp += " "
                        End If
                        lstrtmp += loGCashier.Surname.Value
                        Return lstrtmp
                    End If
            End Select
            Return " "
        End Function


        Public Function Exist() As Boolean

            Return File.Exists(Path.Combine(FilePath, FileName))

        End Function


    End Class

#End Region

#End Region


End Class
