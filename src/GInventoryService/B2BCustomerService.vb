Imports Torvozo.Services
Imports GData

#Region "GB2BCustomerServiceForCashDesk class"

''' <summary>
''' GB2BCustomerServiceForCashDesk inherits from 
''' <see cref="Torvozo.ConfiguratorServices.B2BCustomerService">B2BCustomerService</see>.
''' It manages the right for the b2bCustomer object pad, given the login.
''' It manages the rights for every other function on b2bCustomer: read, insert, update, decommision 
''' </summary>
''' <remarks></remarks>
Public Class GB2BCustomerServiceForCashDesk
    Inherits Torvozo.ConfiguratorServices.B2BCustomerService

#Region " Localization "

    Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
    End Function

    Private Enum LocalizationEnum As Integer
        NullLoginIsNotAllowed = 0
        NullB2BCustomerIsNotAllowed
        ''' <summary>
        ''' The values are message numbers within this class's domain, and the explicit 3 skips 2.
        ''' Renumbering or reordering changes which text is shown.
        ''' </summary>
        ObjectManagementFunctionNotAllowed = 3
    End Enum

#End Region

#Region "constants"

    ''' <summary>
    ''' Messages of this class are looked up in this domain only, separate from those of the other
    ''' two services.
    ''' </summary>
    Const _cLocalizationDomain = 24

#End Region

#Region " Singleton "

    Private Shared _myInstance As GB2BCustomerServiceForCashDesk

    ''' <summary>
    ''' Created on first access and then shared by every caller.
    ''' </summary>
    Public Shared ReadOnly Property MyInstance() As GB2BCustomerServiceForCashDesk
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GB2BCustomerServiceForCashDesk()
            End If
            Return _myInstance
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Private, so the only instance is the one from MyInstance.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Checks if the given cashier has the rights to list the b2bCustomer(s) in the object pad.
    ''' For the cash desk application the time slot have to be checked and the b2bCustomer select function is enabled
    ''' and no console right is checked.
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="function">List b2bCustomers</param>
    ''' <returns>ValidationView specifying if the cashier is allowed or not.
    ''' If not, in the ValidationView there is the reason why (time slot, ...)</returns>
    ''' <remarks>Expected object pad function enumaration values: Select</remarks>
    Public Overrides Function GetObjectPadRight(ByVal login As Torvozo.Services.LoginView, ByVal [function] As Torvozo.Services.ObjectPadFunctionEnum) As Torvozo.Services.ValidationView
        ' check if we have to look at cashier's rights
        Dim vvCheckObjectPad As ValidationView = GB2BCustomerService.MyInstance.GetObjectPadRight(login, [function])
        ' A denial from the shared service is returned as it is, so that service can veto but
        ' never grant. A Nothing or allowing result falls through to the cash desk's own checks.
        If vvCheckObjectPad IsNot Nothing AndAlso Not vvCheckObjectPad.Value Then
            Return vvCheckObjectPad
        End If

        If login Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))

        Dim cashier As GData.GCashier = HelperModule.GetGCashier(login.UserId)
        ' A missing cashier and a missing right both give the same refusal, with its text taken
        ' from HelperModule.
        If cashier Is Nothing OrElse Not cashier.Allow("SSSaleToContractCustomer") Then Return New ValidationView(False, HelperModule.GetExceptionString())


        Select Case [function]
            ' The cash desk allows only listing and filtering. Export and the Store functions,
            ' which the shared service would allow, end up in Case Else here.
            Case ObjectPadFunctionEnum.Select, ObjectPadFunctionEnum.Filter
                Return New ValidationView(True)
            Case Else
                Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
        End Select
    End Function

    ''' <summary>
    ''' Checks if the given cashier has the rights to execute the specified function 
    ''' on the specified b2bCustomer in the object pad.
    ''' Everything is not allowed.
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="shortObject">b2bCustomerProxy the function will be applied on</param>
    ''' <param name="function">the specified function</param>
    ''' <returns>ValidationView specifying if the cashier is allowed or not.
    ''' If not, in the ValidationView there is the reason why</returns>
    ''' <remarks>Expected function enumaration values: Select, Insert, Update, Delete</remarks>
    Public Overrides Function GetObjectRight(ByVal login As Torvozo.Services.LoginView, ByVal shortObject As Torvozo.Services.ShortView, ByVal [function] As Torvozo.Services.ObjectFunctionEnum) As Torvozo.Services.ValidationView
        ' check if we have to look at cashier's rights
        Dim vvCheckObjectPad As ValidationView = GB2BCustomerService.MyInstance.GetObjectRight(login, shortObject, [function])
        ' A denial from the shared service wins. When it allows, this method still refuses every
        ' function once login and customer are present, so the cash desk can never open or edit a
        ' single customer.
        If vvCheckObjectPad IsNot Nothing AndAlso Not vvCheckObjectPad.Value Then
            Return vvCheckObjectPad
        End If

        ' 1. login check
        If login Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))

        ' In the CashDesk any popup is displayed for the edit of a object
        ' 2. b2bCustomer check

        If shortObject Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullB2BCustomerIsNotAllowed))

        ' 3. function check

        Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
    End Function

End Class

#End Region

#Region " GB2BCustomerServiceForInventory class "

''' <summary>
''' GB2BCustomerServiceForInventory inherits from 
''' <see cref="Torvozo.ConfiguratorServices.B2BCustomerService">B2BCustomerService</see>.
''' It manages the right for the b2bCustomer object pad, given the login.
''' It manages the rights for every other function on b2bCustomer: read, insert, update, decommision 
''' </summary>
''' <remarks></remarks>
Public Class GB2BCustomerServiceForInventory
    Inherits Torvozo.ConfiguratorServices.B2BCustomerService

#Region " Localization "

    Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
    End Function

    Private Enum LocalizationEnum As Integer
        NullLoginIsNotAllowed = 0
        NullB2BCustomerIsNotAllowed
        ''' <summary>
        ''' The values are message numbers within this class's domain, and the explicit 3 skips 2.
        ''' Renumbering or reordering changes which text is shown.
        ''' </summary>
        ObjectManagementFunctionNotAllowed = 3
    End Enum

#End Region

#Region "constants"

    Const _cLocalizationDomain = 25

#End Region

#Region " Singleton "

    Private Shared _myInstance As GB2BCustomerServiceForInventory

    Public Shared ReadOnly Property MyInstance() As GB2BCustomerServiceForInventory
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GB2BCustomerServiceForInventory()
            End If
            Return _myInstance
        End Get
    End Property

#End Region

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Checks if the given cashier has the rights to list the b2bCustomer(s) in the object pad.
    ''' Only the select function is enabeld.
    ''' The admin has the rights to list it even if he can't change it
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="function">List b2bCustomers</param>
    ''' <returns>ValidationView specifying if the cashier is allowed or not.
    ''' If not, in the ValidationView there is the reason why (time slot, ...)</returns>
    ''' <remarks>Expected object pad function enumaration values: Select</remarks>
    Public Overrides Function GetObjectPadRight(ByVal login As Torvozo.Services.LoginView, ByVal [function] As Torvozo.Services.ObjectPadFunctionEnum) As Torvozo.Services.ValidationView
        ' check if we have to look at cashier's rights
        Dim vvCheckObjectPad As ValidationView = GB2BCustomerService.MyInstance.GetObjectPadRight(login, [function])
        ' A denial from the shared service is returned unchanged, including its message-less
        ' refusal of PrepareExport and Print. Only results that are Nothing or allowing reach the
        ' cashier checks below.
        If vvCheckObjectPad IsNot Nothing AndAlso Not vvCheckObjectPad.Value Then
            Return vvCheckObjectPad
        End If

        If login Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))

        ' Cashier check

        Dim cashier As GData.GCashier = HelperModule.GetGCashier(login.UserId)
        ' A missing cashier and a missing right both give the same refusal, with its text taken
        ' from HelperModule.
        If cashier Is Nothing OrElse Not cashier.Allow("SGDContractCustomer") Then Return New ValidationView(False, HelperModule.GetExceptionString())

        Select Case [function]
            Case ObjectPadFunctionEnum.Select, ObjectPadFunctionEnum.Export, ObjectPadFunctionEnum.Filter
                Return New ValidationView(True)
            ' Storing pad settings needs the update right on top of the view right already checked
            ' above. Select, Export and Filter need only the view right.
            Case ObjectPadFunctionEnum.StoreLocation, ObjectPadFunctionEnum.StoreWithScrollFilter, ObjectPadFunctionEnum.StoreWithSelectFilter
                If Not cashier.Allow("SGDContractCustomerUpd") Then Return New ValidationView(False, HelperModule.GetExceptionString())
                Return New ValidationView(True)
            Case Else
                Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
        End Select
    End Function

    ''' <summary>
    ''' Checks if the given cashier has the rights to execute the specified function 
    ''' on the specified b2bCustomer in the object pad.
    ''' Only if the right is given by the cashier profile 
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="shortObject">b2bCustomerProxy the function will be applied on</param>
    ''' <param name="function">the specified function</param>
    ''' <returns>ValidationView specifying if the cashier is allowed or not.
    ''' If not, in the ValidationView there is the reason why</returns>
    ''' <remarks>Expected function enumaration values: Select, Insert, Update, Delete</remarks>
    Public Overrides Function GetObjectRight(ByVal login As Torvozo.Services.LoginView, ByVal shortObject As Torvozo.Services.ShortView, ByVal [function] As Torvozo.Services.ObjectFunctionEnum) As Torvozo.Services.ValidationView
        ' check if we have to look at cashier's rights
        Dim vvCheckObjectPad As ValidationView = GB2BCustomerService.MyInstance.GetObjectRight(login, shortObject, [function])
        ' A denial from the shared service wins. When it allows, the cashier rights below must
        ' also hold before Read, BeginChanges or EndChanges are accepted.
        If vvCheckObjectPad IsNot Nothing AndAlso Not vvCheckObjectPad.Value Then
            Return vvCheckObjectPad
        End If

        ' 1. login check
        If login Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))

        ' 2. b2bCustomer check

        If shortObject Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullB2BCustomerIsNotAllowed))

        Dim cashier As GData.GCashier = HelperModule.GetGCashier(login.UserId)
        ' Reading a single customer needs both the view right and the update right, not just the
        ' view right that listing needs.
        If cashier Is Nothing OrElse Not cashier.Allow("SGDContractCustomer") OrElse Not cashier.Allow("SGDContractCustomerUpd") Then Return New ValidationView(False, HelperModule.GetExceptionString())

        Select Case [function]
            Case ObjectFunctionEnum.Read, ObjectFunctionEnum.BeginChanges, ObjectFunctionEnum.EndChanges
                Return New ValidationView(True)
        End Select

        ' 3. function check

        Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
    End Function

End Class

#End Region

#Region " GB2BCustomerService class "

''' <summary>
''' GB2BCustomerService inherits from 
''' <see cref="Torvozo.ConfiguratorServices.B2BCustomerService">B2BCustomerService</see>.
''' It manages the right for the b2bCustomer object pad, given the login.
''' It manages the rights for every other function on b2bCustomer: read, insert, update, decommision 
''' </summary>
''' <remarks></remarks>
Public Class GB2BCustomerService
    Inherits Torvozo.ConfiguratorServices.B2BCustomerService


#Region " Localization "

    Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
    End Function

    Private Enum LocalizationEnum As Integer
        NoneMessageInFilterItem = 0
        NullLoginIsNotAllowed
        NullB2BCustomerIsNotAllowed
        ''' <summary>
        ''' The values are message numbers within this class's domain: 0, 1 and 2 in order, then an
        ''' explicit 4. Renumbering changes which text is shown.
        ''' </summary>
        ObjectManagementFunctionNotAllowed = 4
    End Enum

#End Region

#Region "constants"

    Const _cLocalizationDomain = 23

#End Region

#Region " Singleton "

    Private Shared _myInstance As GB2BCustomerService

    ''' <summary>
    ''' Created on first access. Every caller shares this instance, and with it the cached table,
    ''' counts, filters, sort and limitation below.
    ''' </summary>
    Public Shared ReadOnly Property MyInstance() As GB2BCustomerService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GB2BCustomerService()
            End If
            Return _myInstance
        End Get
    End Property

#End Region

#Region " Pad Managament "

    ' Used to maintain the right settings and autorefresh with below variable
    Private ReadOnly _objectPadHelper As New ObjectPadHelper()

    ' Maintaing of the data for the pad

    Private _dataTableUpdateIsNeeded As Boolean
    Private _dataTable As New DataTable()

    Private _totalObjectsNumber As Integer
    Private _totalObjectsNumberUpdateIsNeeded As Boolean
    Private _filteredObjectsNumber As Integer
    Private _currentPageNumber As Integer

#End Region

#Region " Filter managament "

    Private _noneMessageInFilterItem As String
    ' Item in filter dictionary
    Private _filterItems As New Dictionary(Of String, ShortView())

#End Region

#Region " Limitation variable "

    Private _limitationIds As GBasic.GCollectionGBString = Nothing

#End Region

#Region " Constructor "

    Private Sub New()
        ' The NONE label is looked up once, when the singleton is created, and reused for every
        ' filter list.
        _noneMessageInFilterItem = FindMessage(LocalizationEnum.NoneMessageInFilterItem)
    End Sub

#End Region

#Region " IB2BCustomerService mandatory implementation "

    ''' <summary>
    ''' Checks if the given cashier has the rights to list the b2bCustomer(s) in the object pad.
    ''' The right is given by the cashier profile and the correct time slot.
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="function">List b2bCustomers</param>
    ''' <returns>ValidationView specifying if the cashier is allowed or not.
    ''' If not, in the ValidationView there is the reason why (time slot, ...)</returns>
    ''' <remarks>Expected object pad function enumaration values: Select</remarks>
    Public Overrides Function GetObjectPadRight(ByVal login As Torvozo.Services.LoginView, ByVal [function] As Torvozo.Services.ObjectPadFunctionEnum) As Torvozo.Services.ValidationView
        If login Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))

        Select Case [function]
            Case ObjectPadFunctionEnum.Select, ObjectPadFunctionEnum.StoreLocation, ObjectPadFunctionEnum.StoreWithScrollFilter, ObjectPadFunctionEnum.StoreWithSelectFilter, ObjectPadFunctionEnum.Export, ObjectPadFunctionEnum.Filter
                Return New ValidationView(True)
            ' These come back as False with no message, unlike Case Else. Both derived services
            ' pass this result straight through to their callers.
            Case ObjectPadFunctionEnum.PrepareExport, ObjectPadFunctionEnum.Print
                ' Right given in the object pad right (GetObjectPadRight)
                Return New ValidationView(False)
            Case Else
                Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
        End Select
    End Function

    ''' <summary>
    ''' Checks if the given cashier has the rights to execute the specified function 
    ''' on the specified b2bCustomer in the object pad.
    ''' The right is given by the cashier profile and the correct time slot.
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="shortObject">b2bCustomerProxy the function will be applied on</param>
    ''' <param name="function">the specified function</param>
    ''' <returns>ValidationView specifying if the cashier is allowed or not.
    ''' If not, in the ValidationView there is the reason why</returns>
    ''' <remarks>Expected function enumaration values: Select, Insert, Update, Delete</remarks>
    Public Overrides Function GetObjectRight(ByVal login As Torvozo.Services.LoginView, ByVal shortObject As Torvozo.Services.ShortView, ByVal [function] As Torvozo.Services.ObjectFunctionEnum) As Torvozo.Services.ValidationView
        ' 1. login check
        If login Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
        ' 2. b2bCustomer check

        If shortObject Is Nothing Then Return New ValidationView(False, FindMessage(LocalizationEnum.NullB2BCustomerIsNotAllowed))

        ' 3. function check
        Select Case [function]
            ' Any function other than these three falls through to the refusal below.
            Case ObjectFunctionEnum.Read, ObjectFunctionEnum.BeginChanges, ObjectFunctionEnum.EndChanges
                Return New ValidationView(True)
        End Select

        Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))

    End Function

    ''' <summary>
    ''' Checks if the given cashier has the right to execute the specified function on the specified b2bCustomer.
    ''' The right is given by the cashier profile and by the correct time slot.
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="id">B2bCustomerKey of the b2bCustomer the function will be executed on</param>
    ''' <returns><see cref="B2BCustomerView">B2BCustomerView</see> of the b2bCustomer specified by the BaseKey.
    ''' In NULL the cashier is not allowed to execute the function on the b2bCustomer, in this case ExceptionString
    ''' contains a message that explain why.</returns>
    Public Overrides Function GetFullView(ByVal login As Torvozo.Services.LoginView, ByVal id As String) As Torvozo.Services.BaseView
        If String.IsNullOrEmpty(id) Then Return Nothing

        ' Get b2bCustomerView
        Dim b2bC As New GData.GContractCustomer

        ' The id carries both the company code and the customer code. Nothing is returned for an
        ' empty id or when no customer matches. login is not used here.
        If GGlobal.MyGData.FindContractCustomer(GBasic.GGBasic.GetCompanyCodeFromId(id), GBasic.GGBasic.GetCodeFromId(id), b2bC) Then
            Return HelperModule.GetB2BCustomerFrom(b2bC)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Checks if the given cashier has the right to execute the specified function on the specified b2bCustomer.
    ''' The right is given by the cashier profile and by the correct time slot.
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="id">B2bCustomerKey of the b2bCustomer the function will be executed on</param>
    ''' <returns><see cref="B2bCustomerView">B2bCustomerView</see> of the b2bCustomer specified by the BaseKey.
    ''' In NULL the cashier is not allowed to execute the function on the b2bCustomer, in this case ExceptionString
    ''' contains a message that explain why.</returns>
    Public Overrides Function GetShortView(ByVal login As Torvozo.Services.LoginView, ByVal id As String) As Torvozo.Services.ShortView
        If String.IsNullOrEmpty(id) Then Return Nothing
        ' Get b2bCustomerView
        Dim b2bC As Torvozo.ConfiguratorServices.B2BCustomerView = HelperModule.GetB2BCustomerView(login, id)
        ' Nothing is returned for an empty id or when HelperModule finds no view for this login.
        If b2bC IsNot Nothing Then Return New ShortView(b2bC.Id, b2bC.InternalReference, b2bC.StringRepresentation)
        Return Nothing
    End Function

#End Region

#Region " IFilterCollectionService mandatory implementation "

#Region "->pad"

    ''' <summary>
    ''' Returns the current pad table or in case of a new filter or sort 
    ''' the updated pad data relative to the specified page index.
    ''' Returns NULL if there is any test.
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="currentPageNumber">Current page number relative to the object pad-page index (0 based in the client!)</param>
    ''' <returns></returns>
    ''' <remarks>All client side filter criteria and sort direction should be matched.</remarks>
    Public Overrides Function GetDataTable(ByVal login As Torvozo.Services.LoginView, ByVal currentPageNumber As Integer) As DataTable
        ' The cached table is reused only when nothing changed and the same page is asked for. A
        ' new page, filter, sort or limitation triggers a full reload from the data layer.
        If Not _dataTableUpdateIsNeeded AndAlso currentPageNumber = _currentPageNumber Then Return _dataTable
        ' If we store the data table only update the filter to get the tuples
        _totalObjectsNumberUpdateIsNeeded = True

        ' The same DataTable instance is handed to the data layer to fill, so old rows must go
        ' first. Callers holding the returned reference see the new rows in place.
        _dataTable.Clear()

        ' login must not be Nothing here; its CompanyId is read directly. Filters, sort and
        ' limitation all come from this shared instance, so they are the same for every login.
        If GGlobal.MyGData.UpdateContractCustomerPadTable(GBasic.GGBasic.GetCompanyCodeFromId(login.CompanyId),
                                                          GGInventoryService.MyInstance.CashDesk.Code,
                                                          _objectPadHelper.StringColumnFilters,
                                                          _objectPadHelper.InfoListColumnFilters,
                                                          _objectPadHelper.SortDirections,
                                                          currentPageNumber,
                                                          _dataTable,
                                                          _filteredObjectsNumber,
                                                          _limitationIds) Then

            _currentPageNumber = currentPageNumber
            _dataTableUpdateIsNeeded = False
        Else
            _dataTable.Clear()
            _filteredObjectsNumber = 0
        End If

        Return _dataTable
    End Function

    ''' <summary>
    ''' Returns the total number of objects, specifying if the filters are to be applied or not
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="filtered">If TRUE only the objects matching the active filters are counted</param>
    ''' <returns>Total number of object on the pad, specifying if the filters are to be applied or not</returns>
    Public Overrides Function GetObjectsQuantity(ByVal login As Torvozo.Services.LoginView, ByVal filtered As Boolean) As Integer
        ' The filtered count is whatever the last GetDataTable left. It is not recomputed here, so
        ' call GetDataTable first to get a current value.
        If filtered Then Return _filteredObjectsNumber
        If Not _totalObjectsNumberUpdateIsNeeded Then Return _totalObjectsNumber
        _totalObjectsNumber = GGlobal.MyGData.GetTotalContractCustomersNumber(GBasic.GGBasic.GetCompanyCodeFromId(login.CompanyId))
        _totalObjectsNumberUpdateIsNeeded = False
        Return _totalObjectsNumber
    End Function

    ''' <summary>
    ''' Returns the total number of pages, applying the filters and the proper page size.
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <returns>Total number of pages for the filtered list of objects</returns>
    Public Overrides Function GetPagesQuantity(ByVal login As Torvozo.Services.LoginView) As Integer
        ' Only one page is returned in the case of no objects
        If GetObjectsQuantity(login, True) = 0 Then Return 1
        ' Pages hold 50 objects each, rounded up. For example, 100 objects give 2 pages and 101
        ' give 3. Zero objects still give 1 page, handled above.
        If GetObjectsQuantity(login, True) Mod 50 = 0 Then
            Return GetObjectsQuantity(login, True) \ 50
        Else
            Return (GetObjectsQuantity(login, True) \ 50) + 1
        End If
    End Function

    ''' <summary>
    ''' Returns the page index containing the object specified.
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="objectId">Id of the object which page index is to be found</param>
    ''' <returns>0 based integer page index containing the object specified, -1 is returned if not found</returns>
    Public Overrides Function GetPageFromObject(ByVal login As Torvozo.Services.LoginView, ByVal objectId As String) As Integer
        ' An empty id gives -1, the same as "not found". Otherwise the page is computed with the
        ' same filters, sort and limitation as GetDataTable, so it matches the pages that method
        ' serves.
        If String.IsNullOrEmpty(objectId) Then Return -1

        Return GGlobal.MyGData.GetContractCustomersPadPage(GBasic.GGBasic.GetCompanyCodeFromId(login.CompanyId),
                                                           GGInventoryService.MyInstance.CashDesk.Code,
                                                           _objectPadHelper.StringColumnFilters,
                                                           _objectPadHelper.InfoListColumnFilters,
                                                           _objectPadHelper.SortDirections,
                                                           objectId,
                                                           _limitationIds)
    End Function

    ''' <summary>
    ''' Returns the list of columns to be displayed on the pad
    ''' </summary>
    ''' <returns>The list of columns to be displayed on the pad</returns>
    Public Overrides Function GetColumnsToDisplay() As ColumnToDisplayView()
        ' Columns come from the current pad table. Before it has been filled there may be none,
        ' and then an empty array is returned.
        If (_dataTable Is Nothing) OrElse (_dataTable.Columns Is Nothing) Then Return Nothing

        Dim columns As New List(Of ColumnToDisplayView)

        For Each column As DataColumn In _dataTable.Columns
            columns.Add(New ColumnToDisplayView(column.ColumnName,
                                                column.Caption,
                                                column.DataType,
                                                Nothing,
                                                column.ColumnName = "MyCode"))
        Next
        Return columns.ToArray()
    End Function
#End Region

#Region "->limitation"

    ''' <summary>
    ''' Applies the limitation specified for the current login name of the cashier, i.e. reduces the displayed 
    ''' object pad list based on the limitation specified. The limitation type should be known; a NULL or an empty
    ''' array for the limitation ids reset the limitation in place. A signle element array with an empty limitation id
    ''' implies no elements in the object pad.
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="limitation">Limitation rule defined by type, name and value</param>
    ''' <returns>ValidationView specifying if the limitation has been updated, in case of an exception 
    ''' there is a message in the ValidationView</returns>
    ''' <remarks></remarks>
    Public Overrides Function SetLimitation(ByVal login As Torvozo.Services.LoginView, ByVal limitation As Torvozo.Services.ObjectPadLimitationView) As Torvozo.Services.ValidationView
        ' Every call drops the previous limitation first, so input that does not pass the check
        ' below leaves the pad unlimited. This includes a wrong view type, a wrong limitation
        ' type, and Nothing or empty ids.
        _limitationIds = Nothing
        _dataTableUpdateIsNeeded = True

        If limitation IsNot Nothing AndAlso TypeOf limitation Is Torvozo.ConfiguratorServices.B2BCustomerLimitationView AndAlso TypeOf limitation.LimitationType Is Torvozo.ConfiguratorServices.B2BCustomerLimitationEnum AndAlso limitation.LimitationIds IsNot Nothing AndAlso limitation.LimitationIds.Length > 0 Then
            ' Prepare Id list
            _limitationIds = New GBasic.GCollectionGBString()
            ' In almost all cases the id limitation should be only one, but theoretically it could be more
            For Each limitationId As String In limitation.LimitationIds
                ' Ids are kept as given. An empty id is still added, and per the method contract
                ' it matches no customer at all.
                _limitationIds.Add(New GBasic.GBString(limitationId))
            Next
        End If

        ' Always reports success; no input is rejected here.
        Return New ValidationView(True)
    End Function


    ''' <summary>
    ''' Sets/unsets a sort order of an object pad column based on the column property specified
    ''' </summary>
    ''' <param name="columnName">Unique column name as specified in columns to filter list</param>
    ''' <param name="sortDirection">Actual direction to be set to sort the object pad</param>
    ''' <returns>ValidationView specifying if the sort has been updated, indeed in case of client visualization
    ''' problem the ValidationView is set to TRUE to avoid an object pad refresh</returns>
    ''' <remarks></remarks>
    Public Overrides Function SetSortDirection(ByVal columnName As String, ByVal sortDirection As Torvozo.Services.SortEnum) As Torvozo.Services.ValidationView
        ' A rebuild is requested only when the helper reports that the sort actually changed. The
        ' result is True either way.
        If _objectPadHelper.SetSortDirection(columnName, sortDirection) Then _dataTableUpdateIsNeeded = True
        Return New ValidationView(True)
    End Function

#End Region

#Region "->filter"

    ''' <summary>
    ''' Returns a list of filterable item for the specified column name or NULL if it not 
    ''' possible to define a filter on the given
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="columnName">Unique column name as specified in columns to filter list</param>
    ''' <returns>List of items to be used to set up a filter possibility or NULL in the case no filters are eligibles</returns>
    Public Overrides Function GetFilterItems(ByVal login As Torvozo.Services.LoginView, ByVal columnName As String) As Torvozo.Services.ShortView()
        If login Is Nothing Then Return Nothing

        ' Already cached one
        If _filterItems.ContainsKey(columnName) Then Return _filterItems(columnName)

        ' Cache it
        If Not _filterItems.ContainsKey(columnName) Then
            ' New cash
            Dim filterItems As List(Of GData.GInfoListItem) = Nothing
            ' Only ContractCustomerTypeLabel yields items. Any other column returns Nothing and is
            ' not cached, so it is evaluated again on every call.
            Select Case columnName

                Case "ContractCustomerTypeLabel"
                    ' Get all ContractCustomerType
                    Dim infoListCode As New GBasic.GBString(GGlobal.MyGData.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysContractCustomerType).Code)
                    filterItems = New List(Of GData.GInfoListItem)
                    ' InfoListItemIsEmpty is tested first, and OrElse skips the lookup when it is
                    ' True. Either an empty list or a failed lookup gives Nothing, which is not
                    ' cached.
                    If GGlobal.MyGData.InfoListItemIsEmpty(infoListCode) OrElse Not GGlobal.MyGData.FindInfoListItems(New GBasic.GBString(login.CompanyId), infoListCode, filterItems) Then filterItems = Nothing

            End Select

            If filterItems IsNot Nothing Then
                Dim filteredShortViews As New List(Of ShortView)
                For Each filterItem As GData.GInfoListItem In filterItems
                    ' Nothing entries are skipped. The id joins company code and code through
                    ' FormatId, the form the filter values use.
                    If filterItem IsNot Nothing Then filteredShortViews.Add(New ShortView(GBasic.GGBasic.FormatId(filterItem.CompanyCode, filterItem.Code), filterItem.Code.Value, filterItem.Label.Value))
                Next
                ' A list with no usable item is not cached and returns Nothing, so no lone NONE
                ' choice is ever offered.
                If filteredShortViews.Count > 0 Then
                    ' Add NONE itemView
                    filteredShortViews.Add(New ShortView("$NONE$", _noneMessageInFilterItem, _noneMessageInFilterItem))
                    _filterItems(columnName) = filteredShortViews.ToArray()
                    Return _filterItems(columnName)
                End If
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Sets a filter including a set of values for a given column. 
    ''' The filter is evaluated using an EQUAL condition on the column values and the one specified.
    ''' Archived flag is also considered.
    ''' </summary>
    ''' <param name="login">Login name of the cashier asking for the function</param>
    ''' <param name="filters">Array of values to be added/updated to the filter, matching is defined as OR condition</param>
    ''' <returns>ValidationView specifying if the filter has been updated, in case of an exception 
    ''' there is a message in the ValidationView</returns>
    ''' <remarks>EQUAL condition for the given column values. Filter are in OR logical condition one each other. If an emtpy string
    ''' $NONE$ (see filter item value specified in GetFilterItems) has to be specified, NULL or empty values (DBS) are matched</remarks>
    Public Overrides Function SetFilters(ByVal login As Torvozo.Services.LoginView, ByVal filters As Torvozo.Services.FilterView()) As Torvozo.Services.ValidationView
        ' A rebuild is requested only when the helper reports that the filters actually changed.
        If _objectPadHelper.SetFilters(filters) Then _dataTableUpdateIsNeeded = True

        Return New ValidationView(True)
    End Function

#End Region

#End Region

End Class

#End Region
