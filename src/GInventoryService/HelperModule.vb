' Shared helpers for the inventory service: a per-user cashier cache, conversions from data
' records to presentation views, and lookup of cash desk preference folders and files. Folder and
' file paths are built on first use and kept in module fields for the rest of the process, so
' later changes to configuration, season or company do not alter them. Preference lookups map the
' cash desk level to the fixed GUISale owner and fall back to the default GUISale.ini only at that
' level. The object pad functions delegate to the service managers and cast the returned full view
' to the expected type.
Imports System.IO

Imports GBasic
Imports GData

Imports Torvozo.PresentationLayer
Imports Torvozo.Services
Imports Torvozo.ConfiguratorServices
Imports GInventoryService.GPreferenceService


Module HelperModule
    ''' <summary>
    ''' Domain number sent with each LocalizationEnum ordinal to MyGMessage.
    ''' </summary>
    Private Const _cLocalizationDomain As Integer = 11
    Public Const _cNoneId As String = "None"
    'Cash Desk constants
    Friend Const _cGUISaleFileName As String = "GUISale.ini"
    ''' <summary>
    ''' These paths are filled lazily by GetFolderPath and GetDefaultPreferenceFile and then reused.
    ''' </summary>
    Private _preferenceSaleProfileFolder As String = Nothing
    Private _preferenceUserFolder As String = Nothing
    Private _preferenceFolderCashDesk As String
    Private _defaultPreferenceFile As String
    ''' <summary>
    ''' Cashiers keyed by id, shared by GetGCashier and PutLoginCashierInCache.
    ''' </summary>
    Private _cashiers As New Dictionary(Of String, GCashier)

    Private Enum LocalizationEnum
        Domain
        Code
    End Enum

    Private Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        Return MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
    End Function

#Region "ObjectPadServiceManagers"

    ''' <summary>
    ''' Returns Nothing for a null or empty id; otherwise loads the cashier once through GDataProxy
    ''' and serves later calls from the cache, so changes made to that cashier afterwards are not
    ''' seen.
    ''' </summary>
    Public Function GetGCashier(ByVal userId As String) As GData.GCashier
        If String.IsNullOrEmpty(userId) Then
            Return Nothing
        End If
        ' Cashier
        If Not _cashiers.ContainsKey(userId) Then
            _cashiers(userId) = GData.GDataProxy.GetCashier(userId)
        End If
        Return _cashiers(userId)
    End Function

    Public Sub PutLoginCashierInCache(ByVal cashier As GData.GCashier)
        ' Keys by the formatted company/code id, so GetGCashier finds this entry only when called
        ' with that same id.
        _cashiers(GGBasic.FormatId(cashier.CompanyCode, cashier.Code)) = cashier
    End Sub

#End Region

    Friend Function GetExceptionString() As String
        ' Text of the last error recorded by MyGBasic, the same source GActionPadHolder.Save uses
        ' when Update fails.
        Return MyGBasic.Error.message.Message
    End Function

    'CONVERSIONS
#Region "Conversions"

    Friend Function GetB2BCustomerFrom(contractCustomer As Global.GData.GContractCustomer) As B2BCustomerView
        ' The type test is true for any non-null argument, so it acts as a null check: Nothing in
        ' gives Nothing out.
        If TypeOf contractCustomer Is GContractCustomer Then
            Dim b2bCustomerView As New B2BCustomerView
            With b2bCustomerView
                ' Id is set only when company or code is present; with both empty it keeps the
                ' view's default.
                If Not String.IsNullOrEmpty(contractCustomer.CompanyCode.Value) _
                OrElse Not String.IsNullOrEmpty(contractCustomer.Code.Value) Then
                    .Id = GGBasic.FormatId(contractCustomer.CompanyCode, contractCustomer.Code)
                End If
                .StringRepresentation = contractCustomer.Name.Value
                .InternalReference = contractCustomer.Code.Value
            End With
            Return b2bCustomerView
        End If
        Return Nothing
    End Function

    Friend Function GetPriceCategoryFrom(priceGroup As Global.GData.GPriceGroup) As PriceCategoryView
        If TypeOf priceGroup Is GPriceGroup Then
            Dim priceCategoryView As New PriceCategoryView
            With priceCategoryView
                If Not String.IsNullOrEmpty(priceGroup.CompanyCode.Value) _
                OrElse Not String.IsNullOrEmpty(priceGroup.Code.Value) Then
                    .Id = GGBasic.FormatId(priceGroup.CompanyCode, priceGroup.Code)
                End If
                .StringRepresentation = priceGroup.Label.Value
                .InternalReference = priceGroup.Code.Value
            End With
            Return priceCategoryView
        End If
        Return Nothing
    End Function

    Friend Function GetProductFrom(ticket As GTicket) As ProductView
        If TypeOf ticket Is GTicket Then
            Dim productView As New ProductView
            With productView
                If Not String.IsNullOrEmpty(ticket.CompanyCode.Value) _
                OrElse Not String.IsNullOrEmpty(ticket.Code.Value) Then
                    ' Product ids also include the minimum unit, unlike customer and price
                    ' category ids.
                    .Id = GGBasic.FormatId(ticket.CompanyCode, ticket.Code, ticket.MinUnit)
                End If
                .StringRepresentation = ticket.Label.Value
                .InternalReference = ticket.Code.Value
            End With
            Return productView
        End If
        Return Nothing
    End Function

    Friend Function GetGCompany(ByVal companyId As String) As GCompany
        Return GDataProxy.GetCompany(companyId)
    End Function

#End Region

    'PREFERENCES OPERATIONS
#Region "Preferences Operations"

    ''' <summary>
    ''' At the cash desk level the owner is replaced by "GUISale", so this checks &lt;cash desk
    ''' folder&gt;\GUISale.ini; other levels check &lt;folder&gt;\&lt;owner&gt;.ini.
    ''' </summary>
    Friend Function Exists(ByVal owner As String, ByVal level As SettingsLevelEnum) As Boolean
        Dim _owner As String = owner
        'For premierMachine the file for level machine has a fix owner (so Inspector flexGrid
        If level = SettingsLevelEnum.CashDesk Then
            _owner = Path.GetFileNameWithoutExtension(_cGUISaleFileName)
        End If
        Return File.Exists(Path.Combine(GetFolderPath(level), _owner & ".ini"))
    End Function

    Friend Function FindExistingGCashDeskPreferences(ByVal owner As String, ByVal level As SettingsLevelEnum) As GCashDeskPreferences
        Dim _owner As String = owner
        'For premierMachine the file for level machine has a fix owner (so Inspector flexGrid
        If level = SettingsLevelEnum.CashDesk Then
            _owner = Path.GetFileNameWithoutExtension(_cGUISaleFileName)
        End If
        ' Exists maps the owner again, which leaves "GUISale" unchanged.
        If Exists(_owner, level) Then
            Return New GCashDeskPreferences(_owner, level)
        ElseIf (level = SettingsLevelEnum.CashDesk) Then 'default
            Dim defaultPreferenceFile As String = GetDefaultPreferenceFile(level)
            Return New GCashDeskPreferences(level, defaultPreferenceFile)
        Else
            Return Nothing
        End If
    End Function

    Friend Function GetFolderPath(ByVal level As SettingsLevelEnum) As String
        Dim folderPath As String

        ' Built once. With SaleProfileWithInventory set, preferences come from GPath\Ini\GUISale;
        ' otherwise from GLocalPath\LocalIni\<season>\GUISale\<company>.
        If _preferenceFolderCashDesk Is Nothing Then
            'New path
            If MyGData.GDConfig.SaleProfileWithInventory.Value Then
                _preferenceFolderCashDesk = Path.Combine(MyGBasic.GPath, _
                    "Ini", _
                    "GUISale")
            Else
                _preferenceFolderCashDesk = Path.Combine(New String() { _
                                        MyGBasic.GLocalPath, _
                                        "LocalIni", _
                                        MyGBasic.ActiveSeasonCode, _
                                        "GUISale", _
                                        MyGData.CompanyCode.Value})
            End If
        End If

        ' Sale profile and user folders are the CashDeskModel and User subfolders of the cash desk
        ' folder.
        If _preferenceSaleProfileFolder Is Nothing Then
            _preferenceSaleProfileFolder = Path.Combine(_preferenceFolderCashDesk, "CashDeskModel")
        End If
        If _preferenceUserFolder Is Nothing Then
            _preferenceUserFolder = Path.Combine(_preferenceFolderCashDesk, "User")
        End If
        Select Case level
            Case SettingsLevelEnum.CashDesk
                folderPath = _preferenceFolderCashDesk
            Case SettingsLevelEnum.SaleProfile
                folderPath = _preferenceSaleProfileFolder
            Case SettingsLevelEnum.User
                folderPath = _preferenceUserFolder
            Case Else
                ' Any other level yields Nothing.
                folderPath = Nothing
        End Select

        Return folderPath
    End Function

    Friend Function GetDefaultPreferenceFile(ByVal level As SettingsLevelEnum) As String
        If _defaultPreferenceFile Is Nothing Then
            ' Path fixed at the first call, using the season active then.
            _defaultPreferenceFile = Path.Combine(Path.Combine(Path.Combine(MyGBasic.GLocalPath, "LocalIni"), MyGBasic.ActiveSeasonCode), "GUISale.ini")
        End If
        Select Case level
            Case SettingsLevelEnum.CashDesk, SettingsLevelEnum.SaleProfile, SettingsLevelEnum.User
                ' Returns the path only for the three known levels and only if the file exists.
                If File.Exists(_defaultPreferenceFile) Then
                    Return _defaultPreferenceFile
                End If
        End Select
        Return Nothing
    End Function

#End Region

    'OBJECT PADS
#Region "Object Pads"

    'Other services
    Friend Function GetB2BCustomerView(login As LoginView, b2bCustomerId As String) As B2BCustomerView
        ' DirectCast throws InvalidCastException if the manager returns another view type; Nothing
        ' passes through unchanged.
        Return DirectCast(B2BCustomerServiceManager.MyInstance.GetFullView(login, b2bCustomerId), B2BCustomerView)
    End Function

    Friend Function GetPriceCategoryView(login As LoginView, priceCategoryId As String) As PriceCategoryView
        Return DirectCast(PriceCategoryServiceManager.MyInstance.GetFullView(login, priceCategoryId), PriceCategoryView)
    End Function

    Friend Function GetProductView(login As LoginView, productId As String) As ProductView
        Return DirectCast(ProductServiceManager.MyInstance.GetFullView(login, productId), ProductView)
    End Function

    'Preferences
    Friend Function GetPreferenceView(login As LoginView, preferenceId As String) As PreferenceView
        Return DirectCast(PreferenceServiceManager.MyInstance.GetFullView(login, preferenceId), PreferenceView)
    End Function

#End Region

End Module
