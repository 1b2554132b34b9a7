Option Explicit On
Option Strict On

''' <summary>
''' The customers of the CRM. A person is a DallaBex client, its id FormatId(company, code) as
''' DallaBex's customer views build it. A group is a DallaBex family: its members are its
''' children. A company is a contract customer of GData (the B2B customer of its persons): its
''' persons are its children. The ids of groups and companies carry their kind in front of company
''' and code.
''' </summary>
Public Class GB2CCustomerService
    Inherits Torvozo.Services.ObjectPadService
    Implements IB2CCustomerLinkService

    ' The services of a cashier's profile (GData's GServiceDef) that the customer functions need.
    Private Const _cClientManagementService As String = "SCRMClientManagement"
    Private Const _cClientUpdateService As String = "SCRMCMUpdate"
    Private Const _cClientDeleteService As String = "SCRMCMDelete"

    ' The kind and table in front of the company and code of a group's and a company's id.
    Private Shared ReadOnly _groupPrefix As String() = {B2CCustomerContactTypeEnum.B2CCustomerGroup.ToString(), "Family"}
    Private Shared ReadOnly _companyPrefix As String() = {B2CCustomerContactTypeEnum.B2BCustomer.ToString(), "ContractCustomer"}

    ' The additional data of the customers edited generically (WithAttributes).
    Private Const _cNameAttribute As String = "Name"
    Private Const _cLastNameAttribute As String = "LastName"
    Private Const _cFirstNameAttribute As String = "FirstName"
    Private Const _cBirthDateAttribute As String = "BirthDate"
    Private Const _cCodeAttribute As String = "Code"
    Private Const _cTownAttribute As String = "Town"
    Private Const _cEMailAttribute As String = "EMail"

    Private Enum LocalizationEnum As Integer
        NewB2BCustomerStringRepresentation
        NewB2CCustomerStringRepresentation
        NewB2CCustomerGroupStringRepresentation
    End Enum

    Private Const _cLocalizationDomain As Integer = 1

    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function

    Private Shared _myInstance As GB2CCustomerService
    Public Shared ReadOnly Property MyInstance() As GB2CCustomerService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GB2CCustomerService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Friend Shared Function ContactTypeOf(ByVal id As String) As B2CCustomerContactTypeEnum
        If id IsNot Nothing AndAlso id.StartsWith(GBasic.GGBasic.FormatId(_groupPrefix) & GBasic.GGBasic.IdSeparator) Then
            Return B2CCustomerContactTypeEnum.B2CCustomerGroup
        ElseIf id IsNot Nothing AndAlso id.StartsWith(GBasic.GGBasic.FormatId(_companyPrefix) & GBasic.GGBasic.IdSeparator) Then
            Return B2CCustomerContactTypeEnum.B2BCustomer
        End If
        Return B2CCustomerContactTypeEnum.B2CCustomer
    End Function

    Private Shared Function IdOf(ByVal prefix As String(), ByVal companyCode As String, ByVal code As String) As String
        Return GBasic.GGBasic.FormatId(prefix(0), prefix(1), companyCode.Trim(), code.Trim())
    End Function

    ''' <summary>
    ''' The family of a group's (or a family's) id, as DallaBex's pads limit to it.
    ''' </summary>
    Private Shared Function FamilyKey(ByVal id As String) As GBasic.GCodeAndCompany
        Return New GBasic.GCodeAndCompany(GBasic.GGBasic.GetCodeFromId(id).Value, GBasic.GGBasic.GetCompanyCodeFromId(id).Value)
    End Function

    ''' <summary>
    ''' A person not yet stored: the card quantity comes from DallaBex's configuration, the birth
    ''' date is unknown. The code is given when it is first saved (UpdateObject).
    ''' </summary>
    Public Function CreateNewB2CCustomer(ByVal login As LoginView) As B2CCustomerView
        Dim view As New B2CCustomerView()
        view.Id = GGlobal.NewId(login.CompanyId)
        view.ContactType = B2CCustomerContactTypeEnum.B2CCustomer
        view.CardsQuantityAllowed = If(GGlobal.MyGGC.CConfig.CardQuantity = DallaBex.GDeclaration.ECardQuantity.ECQMoreCard, CardQuantityEnum.Several, CardQuantityEnum.One)
        view.BirthDateUnknown = True
        view.BirthDate = GGlobal.UnknownDate
        view.StringRepresentation = FindMessage(LocalizationEnum.NewB2CCustomerStringRepresentation)
        Return view
    End Function

    ''' <summary>
    ''' A company not yet stored: its internal reference becomes its code among GData's contract
    ''' customers when it is first saved.
    ''' </summary>
    Public Function CreateNewB2BCustomer(ByVal login As LoginView) As B2CCustomerView
        Dim view As New B2CCustomerView()
        view.Id = GGlobal.NewId(_companyPrefix(0), _companyPrefix(1), login.CompanyId)
        view.ContactType = B2CCustomerContactTypeEnum.B2BCustomer
        view.BirthDateUnknown = True
        view.BirthDate = GGlobal.UnknownDate
        view.StringRepresentation = FindMessage(LocalizationEnum.NewB2BCustomerStringRepresentation)
        Return WithAttributes(view)
    End Function

    ''' <summary>
    ''' A group not yet stored, with the mailing consent of a new family.
    ''' </summary>
    Public Function CreateNewB2CCustomerGroup(ByVal login As LoginView) As B2CCustomerView
        Dim view As New B2CCustomerView()
        view.Id = GGlobal.NewId(_groupPrefix(0), _groupPrefix(1), login.CompanyId)
        view.ContactType = B2CCustomerContactTypeEnum.B2CCustomerGroup
        view.MailingAllowed = GFamilyService.MyInstance.CreateNewFamily(login).MailingAllowed
        view.BirthDateUnknown = True
        view.BirthDate = GGlobal.UnknownDate
        view.StringRepresentation = FindMessage(LocalizationEnum.NewB2CCustomerGroupStringRepresentation)
        Return WithAttributes(view)
    End Function

    ''' <summary>
    ''' The group of the quick group wizard: a new group to name.
    ''' </summary>
    Public Function CreateNewFastB2CCustomerGroup(ByVal login As LoginView) As B2CCustomerView
        Return CreateNewB2CCustomerGroup(login)
    End Function

    ''' <summary>
    ''' New members of the wizard's group, named after the group until they are given names.
    ''' </summary>
    Public Function CreateNewFastB2CCustomers(ByVal login As LoginView, ByVal ownerGroup As B2CCustomerView, ByVal quantity As Integer) As B2CCustomerView()
        Dim members As New List(Of B2CCustomerView)
        For i As Integer = 1 To quantity
            Dim member As B2CCustomerView = CreateNewB2CCustomer(login)
            If ownerGroup IsNot Nothing Then
                ApplyAttributes(ownerGroup)
                member.LastName = ownerGroup.LastName
            End If
            members.Add(WithAttributes(member))
        Next
        Return members.ToArray()
    End Function

    ''' <summary>
    ''' The members of a stored group, as the wizard edits them.
    ''' </summary>
    Public Function GetExistingFastChildren(ByVal login As LoginView, ByVal ownerGroup As B2CCustomerView) As B2CCustomerView()
        Dim members As New List(Of B2CCustomerView)
        Dim member As New DallaBex.GMember()
        Dim found As Boolean = ownerGroup IsNot Nothing AndAlso GGlobal.MyGGC.FindFirstMember(GBasic.GGBasic.GetCompanyCodeFromId(ownerGroup.Id), GBasic.GGBasic.GetCodeFromId(ownerGroup.Id), member)
        While found
            Dim view As B2CCustomerView = GetFastB2CCustomer(login, GBasic.GGBasic.FormatId(member.CompanyCode.Value.Trim(), member.Client_Code.Value.Trim()))
            If view IsNot Nothing Then members.Add(view)
            member = New DallaBex.GMember()
            found = GGlobal.MyGGC.FindNextMember(member)
        End While
        Return members.ToArray()
    End Function

    ''' <summary>
    ''' Any stored customer with the additional data the wizard edits: the name of a group, the
    ''' names and birth date of a person (the fast member pads ask for it with its family).
    ''' </summary>
    Public Function GetFastB2CCustomer(ByVal login As LoginView, ByVal b2cCustomerId As String) As B2CCustomerView
        Return WithAttributes(TryCast(GetFullView(login, b2cCustomerId), B2CCustomerView))
    End Function

    ''' <summary>
    ''' Stores the wizard's group (a new one becomes a family), then its members as members of that
    ''' family; each view then carries its stored id. The first refusal stops and gives its message.
    ''' </summary>
    Public Function UpdateFastB2CCustomers(ByVal login As LoginView, ByVal fastB2CCustomerGroup As B2CCustomerView, ByVal previousLinkedFastB2CCustomers As B2CCustomerView(), ByVal newLinkedFastB2CCustomers As B2CCustomerView()) As ValidationView
        Dim saved As ValidationView = UpdateObject(login, fastB2CCustomerGroup)
        If Not saved.Value Then Return saved
        Dim familyId As String = GBasic.GGBasic.FormatId(GBasic.GGBasic.GetCompanyCodeFromId(fastB2CCustomerGroup.Id), GBasic.GGBasic.GetCodeFromId(fastB2CCustomerGroup.Id))
        For Each members As B2CCustomerView() In New B2CCustomerView()() {previousLinkedFastB2CCustomers, newLinkedFastB2CCustomers}
            If members Is Nothing Then Continue For
            For Each member As B2CCustomerView In members
                ApplyAttributes(member)
                member.FamilyId = familyId
                saved = UpdateObject(login, member)
                If Not saved.Value Then Return saved
            Next
        Next
        Return saved
    End Function

    ''' <summary>
    ''' The groups whose name starts as the wizard's name (DallaBex's family pad, * as joker).
    ''' </summary>
    Public Function GetB2CCustomerGroups(ByVal login As LoginView, ByVal attributes As Dictionary(Of String, AttributeView)) As ListItemView()
        Dim groups As New List(Of ListItemView)
        Dim name As AttributeView = Nothing
        If attributes Is Nothing OrElse Not attributes.TryGetValue(_cNameAttribute, name) OrElse name.Value Is Nothing OrElse name.Value.ToString() = "" Then
            Return groups.ToArray()
        End If
        Dim text As String = name.Value.ToString()
        Dim filters As New Dictionary(Of String, GBasic.GBString)
        filters("Name") = New GBasic.GBString(If(text.Contains("*"), text, text & "*"))
        Dim table As System.Data.DataTable = Nothing
        Dim count As Integer
        If GGlobal.MyGGC.UpdateFamiliesPadTable(New GBasic.GBString(login.CompanyId), filters, New Dictionary(Of String, GBasic.GBString), _
                New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), 1, table, count) Then
            For Each row As System.Data.DataRow In table.Rows
                groups.Add(New ListItemView(IdOf(_groupPrefix, login.CompanyId, row("Code").ToString()), row("Name").ToString().Trim()))
            Next
        End If
        Return groups.ToArray()
    End Function

    ''' <summary>
    ''' The additional data a customer is edited with where its window manages it generically (a
    ''' group or a company, and any customer in the quick group wizard), each with its current
    ''' value: a group's name; a company's code (given once), name, town and e-mail; a person's
    ''' names and birth date.
    ''' </summary>
    Private Shared Function WithAttributes(ByVal view As B2CCustomerView) As B2CCustomerView
        If view Is Nothing Then Return Nothing
        Dim attributes As New Dictionary(Of String, AttributeTypeView)
        Select Case view.ContactType
            Case B2CCustomerContactTypeEnum.B2CCustomerGroup
                attributes(_cNameAttribute) = New StringAttributeTypeView(_cNameAttribute, "Name", view.LastName, AttributeValueRestrictionsEnum.Mandatory, 1, 64, CharacterCasingEnum.None)
            Case B2CCustomerContactTypeEnum.B2BCustomer
                Dim stored As Boolean = Not String.IsNullOrEmpty(view.InternalReference)
                attributes(_cCodeAttribute) = New StringAttributeTypeView(_cCodeAttribute, "Code", view.InternalReference, If(stored, AttributeValueRestrictionsEnum.Readonly, AttributeValueRestrictionsEnum.Mandatory), 1, 5, CharacterCasingEnum.Upper)
                attributes(_cNameAttribute) = New StringAttributeTypeView(_cNameAttribute, "Name", view.LastName, AttributeValueRestrictionsEnum.Mandatory, 1, 64, CharacterCasingEnum.None)
                attributes(_cTownAttribute) = New StringAttributeTypeView(_cTownAttribute, "Town", view.Town, AttributeValueRestrictionsEnum.None, 0, 64, CharacterCasingEnum.None)
                attributes(_cEMailAttribute) = New StringAttributeTypeView(_cEMailAttribute, "E-mail", view.EMail, AttributeValueRestrictionsEnum.None, 0, 64, CharacterCasingEnum.None)
            Case Else
                attributes(_cLastNameAttribute) = New StringAttributeTypeView(_cLastNameAttribute, "Last name", view.LastName, AttributeValueRestrictionsEnum.Mandatory, 1, 64, CharacterCasingEnum.None)
                attributes(_cFirstNameAttribute) = New StringAttributeTypeView(_cFirstNameAttribute, "First name", view.FirstName, AttributeValueRestrictionsEnum.None, 0, 64, CharacterCasingEnum.None)
                Dim birthDate As New DateAttributeTypeView()
                birthDate.Id = _cBirthDateAttribute
                birthDate.StringRepresentation = "Birth date"
                If Not view.BirthDateUnknown Then birthDate.DefaultValue = view.BirthDate
                birthDate.DateType = DateAttributeTypeEnum.Date
                birthDate.MinValue = GGlobal.UnknownDate.AddDays(1)
                birthDate.MaxValue = Today
                attributes(_cBirthDateAttribute) = birthDate
        End Select
        view.GenericAttributeTypes = attributes
        Return view
    End Function

    ''' <summary>
    ''' The values the additional data were given, into the customer.
    ''' </summary>
    Private Shared Sub ApplyAttributes(ByVal view As B2CCustomerView)
        If view.GenericAttributes Is Nothing Then Return
        For Each attribute As KeyValuePair(Of String, AttributeView) In view.GenericAttributes
            Dim value As Object = attribute.Value.Value
            Dim text As String = If(value Is Nothing, "", value.ToString())
            Select Case attribute.Key
                Case _cNameAttribute, _cLastNameAttribute
                    view.LastName = text
                Case _cFirstNameAttribute
                    view.FirstName = text
                Case _cCodeAttribute
                    view.InternalReference = text
                Case _cTownAttribute
                    view.Town = text
                Case _cEMailAttribute
                    view.EMail = text
                Case _cBirthDateAttribute
                    view.BirthDateUnknown = Not TypeOf value Is Date
                    If Not view.BirthDateUnknown Then view.BirthDate = CDate(value)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Persons, groups and companies are for the cashiers whose profile holds the client
    ''' management; a group made without definition (the quick group wizard: DallaBex keeps no
    ''' group definitions) for those who may add clients; DallaBex keeps no web passwords.
    ''' </summary>
    Public Function GetB2CCustomerRight(ByVal login As LoginView, ByVal b2cCustomer As B2CCustomerView, ByVal [function] As B2CCustomerFunctionEnum) As ValidationView
        Select Case [function]
            Case B2CCustomerFunctionEnum.GetB2C, B2CCustomerFunctionEnum.GetB2B, B2CCustomerFunctionEnum.GetGroup
                Return GGlobal.Allow(login, _cClientManagementService)
            Case B2CCustomerFunctionEnum.GroupCreationWithoutDefinition
                Return GGlobal.Allow(login, _cClientUpdateService)
            Case Else
                Return New ValidationView(False)
        End Select
    End Function

    ''' <summary>
    ''' Opening and reading the pad needs the client management, adding or changing a customer its
    ''' update, deleting its deletion.
    ''' </summary>
    Public Overrides Function GetObjectPadRight(ByVal login As LoginView, ByVal [function] As Torvozo.Services.ObjectPadFunctionEnum) As ValidationView
        Return GGlobal.ObjectPadRight(login, [function], _cClientManagementService, _cClientUpdateService, _cClientDeleteService)
    End Function

    Public Overrides Function GetObjectRight(ByVal login As LoginView, ByVal shortObject As ShortView, ByVal [function] As Torvozo.Services.ObjectFunctionEnum) As ValidationView
        Return GGlobal.ObjectRight(login, [function], _cClientManagementService, _cClientUpdateService, _cClientDeleteService)
    End Function

    ''' <summary>
    ''' The choice lists of the customer window: the info lists that DallaBex's configuration names,
    ''' GData's client types and its contract customers.
    ''' </summary>
    Public Function GetListItem(ByVal login As LoginView, ByVal dataList As B2CCustomerDataListEnum) As ShortView()
        Dim config As DallaBex.GCConfig = GGlobal.MyGGC.CConfig
        Select Case dataList
            Case B2CCustomerDataListEnum.B2BCustomer
                Return GGlobal.GetB2BCustomers(New GBasic.GBString(login.CompanyId))
            Case B2CCustomerDataListEnum.B2CCustomerType
                Dim clientTypes As GBasic.GCodeAndCompany = GGlobal.MyGData.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysClientType)
                Return GGlobal.GetInfoListItems(New GBasic.GBString(login.CompanyId), New GBasic.GBString(clientTypes.Code))
            Case B2CCustomerDataListEnum.Country
                Return GGlobal.GetInfoListItems(config.ILCountry_CompanyCode, config.InfoListCountry)
            Case B2CCustomerDataListEnum.Nationality
                Return GGlobal.GetInfoListItems(config.ILNationality_CompanyCode, config.InfoListNationality)
            Case B2CCustomerDataListEnum.Heading
                Return GGlobal.GetInfoListItems(config.ILHeading_CompanyCode, config.InfoListHeading)
            Case B2CCustomerDataListEnum.FiliationBond
                Return GGlobal.GetInfoListItems(config.FamilyLink_CompanyCode, config.FamilyLinkList)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' What a customer's window does not show: no web password (DallaBex keeps none). A group's or a
    ''' company's window (managed generically) has a groups page that lists its members, and no
    ''' cards, family, histories or personal data; a person (its family is on the family page)
    ''' has no groups page.
    ''' </summary>
    Public Function GetHiddenProperties(ByVal login As LoginView, ByVal b2cCustomer As B2CCustomerView) As AvailableProperties4B2CCustomerWindow
        Dim hidden As AvailableProperties4B2CCustomerWindow = AvailableProperties4B2CCustomerWindow.Password
        If b2cCustomer Is Nothing Then Return hidden
        If b2cCustomer.ContactType = B2CCustomerContactTypeEnum.B2CCustomer Then
            Return hidden Or AvailableProperties4B2CCustomerWindow.Groups Or AvailableProperties4B2CCustomerWindow.GroupsParents Or AvailableProperties4B2CCustomerWindow.ParentsList Or _
                AvailableProperties4B2CCustomerWindow.GroupsChildrens Or AvailableProperties4B2CCustomerWindow.ChildrenList
        End If
        Return hidden Or AvailableProperties4B2CCustomerWindow.GroupsParents Or AvailableProperties4B2CCustomerWindow.ParentsList Or _
            AvailableProperties4B2CCustomerWindow.CardList Or AvailableProperties4B2CCustomerWindow.CardActions Or AvailableProperties4B2CCustomerWindow.OneCardAllowed Or _
            AvailableProperties4B2CCustomerWindow.SeveralCardsAllowed Or AvailableProperties4B2CCustomerWindow.SaleHistory Or AvailableProperties4B2CCustomerWindow.RidesHistory Or _
            AvailableProperties4B2CCustomerWindow.OrdersHistory Or AvailableProperties4B2CCustomerWindow.MilesAccountList Or AvailableProperties4B2CCustomerWindow.Family Or _
            AvailableProperties4B2CCustomerWindow.FamilyList Or AvailableProperties4B2CCustomerWindow.FamilyStatus Or AvailableProperties4B2CCustomerWindow.FamilyFiliationBond Or _
            AvailableProperties4B2CCustomerWindow.CustomerKind Or AvailableProperties4B2CCustomerWindow.Heading Or AvailableProperties4B2CCustomerWindow.Nationality Or _
            AvailableProperties4B2CCustomerWindow.B2BCustomer
    End Function

    ''' <summary>
    ''' The customer of the card number (valid or blocked; the warnings come after).
    ''' </summary>
    Public Function GetB2CCustomerFromCard(ByVal login As LoginView, ByVal cardId As String) As B2CCustomerView
        Dim companyCode As New GBasic.GBString(login.CompanyId)
        Dim clientCode As New GBasic.GBString()
        If String.IsNullOrEmpty(cardId) OrElse Not GGlobal.MyGGC.FindClientFromSerialNumber(companyCode, New GBasic.GBString(cardId), clientCode, False) Then
            Return Nothing
        End If
        Return TryCast(GetFullView(login, GBasic.GGBasic.FormatId(companyCode, clientCode)), B2CCustomerView)
    End Function

    ' The limitation each cashier's pad is set to, and the text filters typed under each
    ' limitation (a list of a sheet opened from a pad keeps the pad's filters out of its own).
    Private ReadOnly _limitations As New Dictionary(Of String, B2CCustomerLimitationView)
    Private ReadOnly _textFilters As New Dictionary(Of String, Dictionary(Of String, GBasic.GBString))
    ' DallaBex's client pad table last read, whose columns it has captioned.
    Private _table As System.Data.DataTable

    Private Function FiltersKey(ByVal login As LoginView) As String
        Dim limitation As B2CCustomerLimitationView = Nothing
        If Not _limitations.TryGetValue(login.UserId, limitation) OrElse limitation Is Nothing OrElse limitation.LimitationType = B2CCustomerLimitationEnum.None Then Return login.UserId
        Return GBasic.GGBasic.FormatId(login.UserId, limitation.LimitationType.ToString(), If(limitation.LimitationIds Is Nothing, "", limitation.LimitationIds(0)))
    End Function

    ''' <summary>
    ''' Limits the pad to the members of a family or group, or the persons of a company (the
    ''' children of either); none lifts it.
    ''' </summary>
    Public Overrides Function SetLimitation(ByVal login As LoginView, ByVal limitation As Torvozo.Services.ObjectPadLimitationView) As ValidationView
        _limitations(login.UserId) = TryCast(limitation, B2CCustomerLimitationView)
        Return New ValidationView(True)
    End Function

    ''' <summary>
    ''' Keeps the text filters given; without filter nor limitation DallaBex's pad lists no client.
    ''' </summary>
    Public Overrides Function SetFilters(ByVal login As LoginView, ByVal filters As Torvozo.Services.FilterView()) As ValidationView
        _textFilters(FiltersKey(login)) = GGlobal.TextFilters(filters)
        Return New ValidationView(True)
    End Function

    ''' <summary>
    ''' The columns of DallaBex's client pad, captioned as its table; the id is the key.
    ''' </summary>
    Public Overrides Function GetColumnsToDisplay() As Torvozo.Services.ColumnToDisplayView()
        Return GGlobal.Captioned(New Torvozo.Services.ColumnToDisplayView() { _
            New Torvozo.Services.ColumnToDisplayView("Id", "Id", GetType(String), Nothing, True), _
            New Torvozo.Services.ColumnToDisplayView("Name", "Name", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("SurName", "SurName", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("Town", "Town", GetType(String), Nothing, False)}, _table)
    End Function

    ''' <summary>
    ''' All the clients of the company or of the family the pad is limited to; the parents and
    ''' children that are no DallaBex query count as they are listed.
    ''' </summary>
    Public Overrides Function GetObjectsQuantity(ByVal login As LoginView, ByVal filtered As Boolean) As Integer
        Dim infoFilters As Dictionary(Of String, GBasic.GBString) = Nothing
        Dim family As GBasic.GCodeAndCompany = Nothing
        If filtered OrElse Criteria(login, infoFilters, family) IsNot Nothing OrElse infoFilters.Count > 0 Then
            Dim count As Integer
            Query(login, 1, count)
            Return count
        End If
        Return GGlobal.MyGGC.GetTotalClientsNumber(New GBasic.GBString(login.CompanyId), family, False)
    End Function

    ''' <summary>
    ''' Pages of the clients; the groups and companies come on the last.
    ''' </summary>
    Public Overrides Function GetPagesQuantity(ByVal login As LoginView) As Integer
        Dim count, clients As Integer
        Query(login, 1, count, clients)
        Return GGlobal.PagesOf(clients)
    End Function

    Public Overrides Function GetPageFromObject(ByVal login As LoginView, ByVal objectId As String) As Integer
        Dim infoFilters As Dictionary(Of String, GBasic.GBString) = Nothing
        Dim family As GBasic.GCodeAndCompany = Nothing
        If Criteria(login, infoFilters, family) IsNot Nothing Then Return 1
        Return GGlobal.MyGGC.GetClientsPadPage(New GBasic.GBString(login.CompanyId), TextFiltersOf(login), infoFilters, New Dictionary(Of String, GBasic.GBTimePeriod), _
            New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), family, False, objectId)
    End Function

    Public Overrides Function GetDataTable(ByVal login As LoginView, ByVal currentPageNumber As Integer) As System.Data.DataTable
        Dim count As Integer
        Return Query(login, currentPageNumber, count)
    End Function

    Private Function TextFiltersOf(ByVal login As LoginView) As Dictionary(Of String, GBasic.GBString)
        Dim textFilters As Dictionary(Of String, GBasic.GBString) = Nothing
        If Not _textFilters.TryGetValue(FiltersKey(login), textFilters) Then textFilters = New Dictionary(Of String, GBasic.GBString)
        Return textFilters
    End Function

    ''' <summary>
    ''' What DallaBex's client pad is limited by for the cashier's limitation: the family of a group,
    ''' the contract customer of a company. The children of a person and the parents of a customer
    ''' (groups and companies belong to none) are an empty table, no query of DallaBex.
    ''' </summary>
    Private Function Criteria(ByVal login As LoginView, ByRef infoFilters As Dictionary(Of String, GBasic.GBString), ByRef family As GBasic.GCodeAndCompany) As System.Data.DataTable
        infoFilters = New Dictionary(Of String, GBasic.GBString)
        family = Nothing
        Dim limitation As B2CCustomerLimitationView = Nothing
        If Not _limitations.TryGetValue(login.UserId, limitation) OrElse limitation Is Nothing OrElse limitation.LimitationIds Is Nothing Then Return Nothing
        Dim id As String = limitation.LimitationIds(0)
        Select Case limitation.LimitationType
            Case B2CCustomerLimitationEnum.FamilyMembers
                family = FamilyKey(id)
            Case B2CCustomerLimitationEnum.Children
                Select Case ContactTypeOf(id)
                    Case B2CCustomerContactTypeEnum.B2CCustomerGroup
                        family = FamilyKey(id)
                    Case B2CCustomerContactTypeEnum.B2BCustomer
                        infoFilters("ContractCustomerLabel") = New GBasic.GBString(id)
                    Case Else
                        Return PadTable()
                End Select
            Case B2CCustomerLimitationEnum.SourceObjectId
                Return PadTable()
        End Select
        Return Nothing
    End Function

    Private Function Query(ByVal login As LoginView, ByVal page As Integer, ByRef filteredObjectsNumber As Integer) As System.Data.DataTable
        Dim clients As Integer
        Return Query(login, page, filteredObjectsNumber, clients)
    End Function

    ''' <summary>
    ''' The page of DallaBex's client pad for the cashier's filters and limitation, and the number
    ''' of customers they let through. Without limitation the groups and companies the filters let
    ''' through follow the clients of the last page (clientsNumber counts the clients alone).
    ''' </summary>
    Private Function Query(ByVal login As LoginView, ByVal page As Integer, ByRef filteredObjectsNumber As Integer, ByRef clientsNumber As Integer) As System.Data.DataTable
        Dim infoFilters As Dictionary(Of String, GBasic.GBString) = Nothing
        Dim family As GBasic.GCodeAndCompany = Nothing
        Dim table As System.Data.DataTable = Criteria(login, infoFilters, family)
        If table IsNot Nothing Then
            filteredObjectsNumber = table.Rows.Count
            clientsNumber = filteredObjectsNumber
            Return table
        End If
        If Not GGlobal.MyGGC.UpdateClientsPadTable(New GBasic.GBString(login.CompanyId), TextFiltersOf(login), infoFilters, _
                New Dictionary(Of String, GBasic.GBTimePeriod), New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), page, table, filteredObjectsNumber, family, False) Then
            Return Nothing
        End If
        table = GGlobal.AsDisplayed(table, GetColumnsToDisplay())
        _table = table
        clientsNumber = filteredObjectsNumber
        If family Is Nothing AndAlso infoFilters.Count = 0 Then
            Dim others As System.Data.DataTable = GroupsAndCompanies(login)
            If page >= GGlobal.PagesOf(clientsNumber) Then
                For Each other As System.Data.DataRow In others.Rows
                    Dim row As System.Data.DataRow = table.NewRow()
                    For Each column As System.Data.DataColumn In others.Columns
                        row(column.ColumnName) = other(column)
                    Next
                    table.Rows.Add(row)
                Next
            End If
            filteredObjectsNumber += others.Rows.Count
        End If
        Return table
    End Function

    ''' <summary>
    ''' The groups and companies whose name (and a company's town) begins as the pad's filters say;
    ''' none without filter, as DallaBex's pad, or when a filter names another column.
    ''' </summary>
    Private Function GroupsAndCompanies(ByVal login As LoginView) As System.Data.DataTable
        Dim table As System.Data.DataTable = PadTable()
        Dim filters As Dictionary(Of String, GBasic.GBString) = TextFiltersOf(login)
        If filters.Count = 0 Then Return table
        For Each column As String In filters.Keys
            If column <> "Name" AndAlso column <> "Town" Then Return table
        Next
        Dim name As String = If(filters.ContainsKey("Name"), filters("Name").Value, "*")
        Dim town As String = If(filters.ContainsKey("Town"), filters("Town").Value, "*")
        If Not filters.ContainsKey("Town") Then
            Dim families As System.Data.DataTable = Nothing
            Dim count As Integer
            Dim familyFilters As New Dictionary(Of String, GBasic.GBString)
            familyFilters("Name") = New GBasic.GBString(name)
            If GGlobal.MyGGC.UpdateFamiliesPadTable(New GBasic.GBString(login.CompanyId), familyFilters, New Dictionary(Of String, GBasic.GBString), _
                    New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), -1, families, count) Then
                For Each family As System.Data.DataRow In families.Rows
                    table.Rows.Add(IdOf(_groupPrefix, login.CompanyId, family("Code").ToString()), family("Name").ToString().Trim(), "", "")
                Next
            End If
        End If
        Dim companies As New List(Of GData.GContractCustomer)
        If GGlobal.MyGData.FindAllContractCustomer(New GBasic.GBString(login.CompanyId), companies) Then
            For Each company As GData.GContractCustomer In companies
                If company.Name.Value.Trim() Like name AndAlso company.Town.Value.Trim() Like town Then
                    table.Rows.Add(IdOf(_companyPrefix, company.CompanyCode.Value, company.Code.Value), company.Name.Value.Trim(), "", company.Town.Value.Trim())
                End If
            Next
        End If
        Return table
    End Function

    ''' <summary>
    ''' A pad table of the pad's columns, without rows.
    ''' </summary>
    Private Function PadTable() As System.Data.DataTable
        Dim table As New System.Data.DataTable("B2CCustomer")
        For Each column As Torvozo.Services.ColumnToDisplayView In GetColumnsToDisplay()
            table.Columns.Add(column.Id, column.DataType)
        Next
        Return table
    End Function

    Public Overrides Function GetFullView(ByVal login As LoginView, ByVal id As String) As BaseView
        If String.IsNullOrEmpty(id) Then Return Nothing
        Select Case ContactTypeOf(id)
            Case B2CCustomerContactTypeEnum.B2CCustomerGroup
                Dim family As New DallaBex.GFamily()
                If Not GGlobal.MyGGC.FindFamily(GBasic.GGBasic.GetCompanyCodeFromId(id), GBasic.GGBasic.GetCodeFromId(id), family) Then Return Nothing
                Return WithAttributes(ToView(family))
            Case B2CCustomerContactTypeEnum.B2BCustomer
                Dim company As New GData.GContractCustomer()
                If Not GGlobal.MyGData.FindContractCustomer(GBasic.GGBasic.GetCompanyCodeFromId(id), GBasic.GGBasic.GetCodeFromId(id), company) Then Return Nothing
                Return WithAttributes(ToView(company))
        End Select
        Dim client As New DallaBex.GClient()
        If Not GGlobal.MyGGC.FindClient(GBasic.GGBasic.GetCompanyCodeFromId(id), GBasic.GGBasic.GetCodeFromId(id), client) Then
            Return Nothing
        End If
        Return ToView(client)
    End Function

    Public Overrides Function GetShortView(ByVal login As LoginView, ByVal id As String) As ShortView
        Dim view As B2CCustomerView = TryCast(GetFullView(login, id), B2CCustomerView)
        If view Is Nothing Then Return Nothing
        Return New ShortView(view.Id, view.InternalReference, view.StringRepresentation)
    End Function

    ''' <summary>
    ''' Stores a customer: one not stored yet is added (a person under a new code of this cash desk,
    ''' a group as a new family, a company under its internal reference) and the view then carries
    ''' its id; else the stored one is changed. DallaBex's and GData's checks decide; a refusal
    ''' gives their message.
    ''' </summary>
    Public Overrides Function UpdateObject(ByVal login As LoginView, ByVal baseObject As BaseView) As ValidationView
        Dim view As B2CCustomerView = TryCast(baseObject, B2CCustomerView)
        If view Is Nothing Then Return Nothing
        Select Case view.ContactType
            Case B2CCustomerContactTypeEnum.B2CCustomerGroup
                Return UpdateGroup(login, view)
            Case B2CCustomerContactTypeEnum.B2BCustomer
                Return UpdateCompany(login, view)
        End Select
        Dim client As New DallaBex.GClient()
        Dim ok As Boolean
        If String.IsNullOrEmpty(view.Id) OrElse Not GGlobal.MyGGC.FindClient(GBasic.GGBasic.GetCompanyCodeFromId(view.Id), GBasic.GGBasic.GetCodeFromId(view.Id), client) Then
            client = New DallaBex.GClient()
            client.CompanyCode.Value = login.CompanyId
            client.Code.Value = GGlobal.NewCode(GGlobal.MyGGC.LastClientCode)
            client.CardQuantity = If(view.CardsQuantityAllowed = CardQuantityEnum.Several, DallaBex.GDeclaration.ECardQuantity.ECQMoreCard, DallaBex.GDeclaration.ECardQuantity.ECQOneCard)
            FromView(view, client)
            ok = client.AddNew(True)
            If ok Then
                GGlobal.MyGGC.LastClientCode = GGlobal.MyGGC.LastClientCode + 1
                view.Id = GBasic.GGBasic.FormatId(client.CompanyCode, client.Code)
                view.InternalReference = client.Code.Value
                ok = SaveMember(view, client)
            End If
        Else
            FromView(view, client)
            ok = client.Update(True) AndAlso SaveMember(view, client)
        End If
        If ok Then view.StringRepresentation = ToView(client).StringRepresentation
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    ''' <summary>
    ''' A group is stored as its family (the family's type stays as it is).
    ''' </summary>
    Private Function UpdateGroup(ByVal login As LoginView, ByVal view As B2CCustomerView) As ValidationView
        ApplyAttributes(view)
        Dim familyId As String = GBasic.GGBasic.FormatId(GBasic.GGBasic.GetCompanyCodeFromId(view.Id), GBasic.GGBasic.GetCodeFromId(view.Id))
        Dim family As FamilyView = TryCast(GFamilyService.MyInstance.GetFullView(login, familyId), FamilyView)
        If family Is Nothing Then family = GFamilyService.MyInstance.CreateNewFamily(login)
        family.Name = view.LastName
        family.ExternalReference = view.ExternalReference
        family.MailingAllowed = view.MailingAllowed
        Dim saved As ValidationView = GFamilyService.MyInstance.UpdateObject(login, family)
        If saved.Value Then
            view.Id = IdOf(_groupPrefix, GBasic.GGBasic.GetCompanyCodeFromId(family.Id).Value, GBasic.GGBasic.GetCodeFromId(family.Id).Value)
            view.InternalReference = GBasic.GGBasic.GetCodeFromId(family.Id).Value
            view.StringRepresentation = family.Name
        End If
        Return saved
    End Function

    ''' <summary>
    ''' A company is stored as a valid contract customer of GData; the contract customers are then
    ''' copied again into DallaBex, whose client pads name each person's company from that copy.
    ''' </summary>
    Private Function UpdateCompany(ByVal login As LoginView, ByVal view As B2CCustomerView) As ValidationView
        ApplyAttributes(view)
        Dim company As New GData.GContractCustomer()
        Dim ok As Boolean
        If GGlobal.MyGData.FindContractCustomer(GBasic.GGBasic.GetCompanyCodeFromId(view.Id), GBasic.GGBasic.GetCodeFromId(view.Id), company) Then
            FromView(view, company)
            ok = company.Update(True)
        Else
            company = New GData.GContractCustomer()
            company.CompanyCode.Value = login.CompanyId
            company.Code.Value = If(view.InternalReference, "")
            company.Valid.Value = True
            company.InsertDate.Value = Now
            FromView(view, company)
            ok = company.AddNew(True)
        End If
        If ok Then
            view.Id = IdOf(_companyPrefix, company.CompanyCode.Value, company.Code.Value)
            view.StringRepresentation = company.Name.Value
            ok = GGlobal.MyGGC.CopyInfoLabel(company.CompanyCode)
        End If
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    ''' <summary>
    ''' Deletes a customer: a person with its cards and history (DallaBex's deletion), a group's
    ''' family with its memberships, a company's contract customer.
    ''' </summary>
    Public Overrides Function RemoveObject(ByVal login As LoginView, ByVal baseObject As BaseView) As ValidationView
        Dim id As String = If(baseObject Is Nothing, Nothing, baseObject.Id)
        If String.IsNullOrEmpty(id) Then Return New ValidationView(False)
        Dim companyCode As GBasic.GBString = GBasic.GGBasic.GetCompanyCodeFromId(id)
        Dim code As GBasic.GBString = GBasic.GGBasic.GetCodeFromId(id)
        Dim ok As Boolean
        Select Case ContactTypeOf(id)
            Case B2CCustomerContactTypeEnum.B2CCustomerGroup
                Dim family As New DallaBex.GFamily()
                ok = GGlobal.MyGGC.FindFamily(companyCode, code, family) AndAlso family.Delete(True, True)
            Case B2CCustomerContactTypeEnum.B2BCustomer
                Dim company As New GData.GContractCustomer()
                ok = GGlobal.MyGData.FindContractCustomer(companyCode, code, company) AndAlso company.Delete(True)
            Case Else
                Dim client As New DallaBex.GClient()
                ok = GGlobal.MyGGC.FindClient(companyCode, code, client) AndAlso client.Delete(True)
        End Select
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    ''' <summary>
    ''' A person leaves a group (its membership of the family) or a company (it is no longer its
    ''' B2B customer); nothing else has children.
    ''' </summary>
    Public Function RemoveChildLink(ByVal login As LoginView, ByVal parent As ShortView, ByVal child As ShortView) As ValidationView Implements IB2CCustomerLinkService.RemoveChildLink
        Dim client As New DallaBex.GClient()
        If parent Is Nothing OrElse child Is Nothing OrElse Not GGlobal.MyGGC.FindClient(GBasic.GGBasic.GetCompanyCodeFromId(child.Id), GBasic.GGBasic.GetCodeFromId(child.Id), client) Then
            Return New ValidationView(False)
        End If
        Dim ok As Boolean
        Select Case ContactTypeOf(parent.Id)
            Case B2CCustomerContactTypeEnum.B2CCustomerGroup
                Dim member As New DallaBex.GMember()
                ok = GGlobal.MyGGC.FindMember(client.CompanyCode, GBasic.GGBasic.GetCodeFromId(parent.Id), client.Code, member) AndAlso member.Delete(True)
            Case B2CCustomerContactTypeEnum.B2BCustomer
                client.ContractCustomer_CompanyCode.Value = ""
                client.ContractCustomer_Code.Value = ""
                ok = client.Update(True)
        End Select
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    ''' <summary>
    ''' The sales of a person that DallaBex keeps (its client sale operations), last first.
    ''' </summary>
    Public Function GetSaleHistoryReport(ByVal login As LoginView, ByVal b2cCustomer As ShortView) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim sales As New List(Of DallaBex.GClientSaleOperation)
        Dim table As System.Data.DataTable = GGlobal.ReportTable("SaleHistory", "Date", "Ticket", "Quantity", "Amount")
        If b2cCustomer IsNot Nothing AndAlso GGlobal.MyGGC.GetReportSListSaleOperations(GBasic.GGBasic.GetCompanyCodeFromId(b2cCustomer.Id), GBasic.GGBasic.GetCodeFromId(b2cCustomer.Id), sales) Then
            For Each sale As DallaBex.GClientSaleOperation In sales
                table.Rows.Add(CDate(sale.OperationDate.Value).ToShortDateString(), sale.TicketLabel.Value.Trim(), sale.TicketQuantity, GGlobal.MyGData.MainCurrency.FormatCurr(CDbl(sale.Amount.Value)))
            Next
        End If
        Return GGlobal.Report(b2cCustomer, table)
    End Function

    ''' <summary>
    ''' The orders and order payments of a person, pending and closed (DallaBex's account of them).
    ''' </summary>
    Public Function GetOrderHistoryReport(ByVal login As LoginView, ByVal b2cCustomer As ShortView) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim client As New DallaBex.GClient()
        Dim table As System.Data.DataTable = Nothing
        If b2cCustomer Is Nothing OrElse Not GGlobal.MyGGC.FindClient(GBasic.GGBasic.GetCompanyCodeFromId(b2cCustomer.Id), GBasic.GGBasic.GetCodeFromId(b2cCustomer.Id), client) _
                OrElse Not GGlobal.MyGGC.UpdateOrdersTableForB2CCustomer(client.CompanyCode, client, table) Then
            table = GGlobal.ReportTable("OrderHistory", "Status", "MyDate", "Type", "Identifier", "Debit", "Credit")
        End If
        table.TableName = "OrderHistory"
        Return GGlobal.Report(b2cCustomer, table)
    End Function

    ''' <summary>
    ''' The passages of each card of a person at the access control's gates, since the card was
    ''' delivered.
    ''' </summary>
    Public Function GetRideHistoryReport(ByVal login As LoginView, ByVal b2cCustomer As ShortView) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim table As System.Data.DataTable = GGlobal.ReportTable("RideHistory", "Date", "Card", "Ticket", "Location", "Operation")
        Dim accessControl As GSDControl.GAccessControl = GSDControl.GAccessControl.CurrentAccessControl
        If accessControl IsNot Nothing AndAlso b2cCustomer IsNot Nothing Then
            For Each card As CardView In GCardService.MyInstance.GetCards(login, b2cCustomer)
                Dim filter As New GSDControl.GRideFilter()
                filter.CardSerialNumber = card.Id
                Dim rides As GSDControl.GCollectionGRideView = accessControl.GetRideHistory(login.CompanyId, card.DeliveryDate, Now, filter, False)
                If rides Is Nothing Then Continue For
                For Each ride As GSDControl.GRideView In rides
                    table.Rows.Add(ride.RideDate.ToString(), card.Id, ride.TicketCode, ride.Location, ride.Operation)
                Next
            Next
        End If
        Return GGlobal.Report(b2cCustomer, table)
    End Function

    ''' <summary>
    ''' The miles a person earned and spent, with the balance as parameter.
    ''' </summary>
    Public Function GetMilesHistoryReport(ByVal login As LoginView, ByVal b2cCustomer As ShortView) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim table As System.Data.DataTable = GGlobal.ReportTable("MilesHistory", "Date", "Label", "Miles")
        Dim client As New DallaBex.GClient()
        Dim balance As Integer = 0
        If b2cCustomer IsNot Nothing AndAlso GGlobal.MyGGC.FindClient(GBasic.GGBasic.GetCompanyCodeFromId(b2cCustomer.Id), GBasic.GGBasic.GetCodeFromId(b2cCustomer.Id), client) Then
            For Each mile As DallaBex.GMileHisto In client.GetAllMiles()
                table.Rows.Add(CDate(mile.OperationDate.Value).ToShortDateString(), mile.Label.Value.Trim(), mile.Quantity)
            Next
            balance = client.GetMilesAmount()
        End If
        Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = GGlobal.Report(b2cCustomer, table)
        report.SetParameterValue("Miles", balance)
        Return report
    End Function

    ''' <summary>
    ''' The members of the family of a person.
    ''' </summary>
    Public Function GetFamilyMembersReport(ByVal login As LoginView, ByVal b2cCustomer As B2CCustomerView) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        If b2cCustomer Is Nothing OrElse String.IsNullOrEmpty(b2cCustomer.FamilyId) Then Return GGlobal.Report(Nothing, GGlobal.ReportTable("FamilyMembers", "Name", "FirstName", "Head", "Bond"))
        Return GFamilyService.MyInstance.GetFamilyMembersReport(login, GFamilyService.MyInstance.GetShortView(login, b2cCustomer.FamilyId))
    End Function

    Private Shared Function ToView(ByVal family As DallaBex.GFamily) As B2CCustomerView
        Dim view As New B2CCustomerView()
        view.Id = IdOf(_groupPrefix, family.CompanyCode.Value, family.Code.Value)
        view.ContactType = B2CCustomerContactTypeEnum.B2CCustomerGroup
        view.InternalReference = family.Code.Value.Trim()
        view.LastName = family.Label.Value.Trim()
        view.ExternalReference = family.FExternalRef.Value.Trim()
        view.MailingAllowed = family.Mailing.Value
        view.BirthDateUnknown = True
        view.BirthDate = GGlobal.UnknownDate
        view.StringRepresentation = view.LastName
        Return view
    End Function

    Private Shared Function ToView(ByVal company As GData.GContractCustomer) As B2CCustomerView
        Dim view As New B2CCustomerView()
        view.Id = IdOf(_companyPrefix, company.CompanyCode.Value, company.Code.Value)
        view.ContactType = B2CCustomerContactTypeEnum.B2BCustomer
        view.InternalReference = company.Code.Value.Trim()
        view.ExternalReference = company.ExternRef.Value.Trim()
        view.LastName = company.Name.Value.Trim()
        view.Address1 = company.Address1.Value.Trim()
        view.Address2 = company.Address2.Value.Trim()
        view.Address3 = company.Address3.Value.Trim()
        view.ZipCode = company.PostCode.Value.Trim()
        view.Town = company.Town.Value.Trim()
        view.CountryId = company.Country.Value.Trim()
        view.PhoneNumber = company.TelephonNumber.Value.Trim()
        view.FaxNumber = company.FaxNumber.Value.Trim()
        view.EMail = company.Mail.Value.Trim()
        view.Comment = company.Comment.Value.Trim()
        view.BirthDateUnknown = True
        view.BirthDate = GGlobal.UnknownDate
        view.StringRepresentation = view.LastName
        Return view
    End Function

    Private Shared Sub FromView(ByVal view As B2CCustomerView, ByVal company As GData.GContractCustomer)
        company.Name.Value = If(view.LastName, "")
        company.ExternRef.Value = If(view.ExternalReference, "")
        company.Address1.Value = If(view.Address1, "")
        company.Address2.Value = If(view.Address2, "")
        company.Address3.Value = If(view.Address3, "")
        company.PostCode.Value = If(view.ZipCode, "")
        company.Town.Value = If(view.Town, "")
        company.Country.Value = If(view.CountryId, "")
        company.TelephonNumber.Value = If(view.PhoneNumber, "")
        company.FaxNumber.Value = If(view.FaxNumber, "")
        company.Mail.Value = If(view.EMail, "")
        company.Comment.Value = If(view.Comment, "")
    End Sub

    Private Shared Function ToView(ByVal client As DallaBex.GClient) As B2CCustomerView
        Dim view As New B2CCustomerView()
        view.Id = GBasic.GGBasic.FormatId(New GBasic.GBString(client.CompanyCode.Value.Trim()), New GBasic.GBString(client.Code.Value.Trim()))
        view.ContactType = B2CCustomerContactTypeEnum.B2CCustomer
        view.InternalReference = client.Code.Value.Trim()
        view.ExternalReference = client.CExternalRef.Value.Trim()
        view.B2CCustomerTypeId = client.ClientType.Value.Trim()
        If client.ContractCustomer_Code.Value.Trim() <> "" Then
            view.B2BCustomerId = GBasic.GGBasic.FormatId(New GBasic.GBString(client.ContractCustomer_CompanyCode.Value.Trim()), New GBasic.GBString(client.ContractCustomer_Code.Value.Trim()))
        End If
        Select Case client.Sex.Value.Trim()
            Case "M"
                view.Kind = B2CCustomerKindEnum.Male
            Case "F"
                view.Kind = B2CCustomerKindEnum.Female
        End Select
        view.HeadingId = GGlobal.ListCode(client.Heading_ListCode)
        view.LastName = client.Name.Value.Trim()
        view.FirstName = client.SurName.Value.Trim()
        view.BirthDateUnknown = CDate(client.BirthDate.Value) <= GGlobal.UnknownDate
        view.BirthDate = If(view.BirthDateUnknown, GGlobal.UnknownDate, CDate(client.BirthDate.Value))
        view.NationalityId = GGlobal.ListCode(client.Nationality_ListCode)
        view.Address1 = client.Address1.Value.Trim()
        view.Address2 = client.Address2.Value.Trim()
        view.Address3 = client.Address3.Value.Trim()
        view.Address4 = client.Address4.Value.Trim()
        view.ZipCode = client.PostCode.Value.Trim()
        view.Town = client.Town.Value.Trim()
        view.CountryId = GGlobal.ListCode(client.Country_ListCode)
        view.BadAddress = client.NPAI.Value
        view.PhoneNumber = client.TelephonNumber.Value.Trim()
        view.MobilePhoneNumber = client.MobilNumber.Value.Trim()
        view.FaxNumber = client.FaxNumber.Value.Trim()
        view.EMail = client.Mail.Value.Trim()
        view.MailingAllowed = client.Mailing.Value
        view.CommercialMailingAllowed = client.CommercialMailing.Value
        view.ThirdPartMailingAllowed = client.ThirdPartMailing.Value
        view.GuaranteeDocumentTypeId = GGlobal.ListCode(client.Identity_ListCode)
        view.GuaranteeDocumentTypeNumber = client.IdentityNum.Value.Trim()
        view.CardsQuantityAllowed = If(client.CardQuantity = DallaBex.GDeclaration.ECardQuantity.ECQMoreCard, CardQuantityEnum.Several, CardQuantityEnum.One)
        view.Comment = client.Comment.Value.Trim()
        Dim family As New DallaBex.GFamily()
        If GGlobal.MyGGC.FindFamilyFromClient(client.CompanyCode, client.Code, family) Then
            view.FamilyId = GBasic.GGBasic.FormatId(New GBasic.GBString(family.CompanyCode.Value.Trim()), New GBasic.GBString(family.Code.Value.Trim()))
            Dim member As New DallaBex.GMember()
            If GGlobal.MyGGC.FindMember(client.CompanyCode, family.Code, client.Code, member) Then
                view.FamilyHead = member.FamilyChef.Value
                view.FiliationBondId = GGlobal.ListCode(member.FamilyLink_ListCode)
            End If
        End If
        ' As DallaBex's lists show a client: name, then first name.
        view.StringRepresentation = (view.LastName & " " & view.FirstName).Trim()
        Return view
    End Function

    ''' <summary>
    ''' Makes the client a member of the family the view names (head or not, with its bond), and no
    ''' longer a member of the family it was in before.
    ''' </summary>
    Private Shared Function SaveMember(ByVal view As B2CCustomerView, ByVal client As DallaBex.GClient) As Boolean
        Dim familyCode As String = If(String.IsNullOrEmpty(view.FamilyId), "", GBasic.GGBasic.GetCodeFromId(view.FamilyId).Value)
        Dim family As New DallaBex.GFamily()
        Dim member As New DallaBex.GMember()
        If GGlobal.MyGGC.FindFamilyFromClient(client.CompanyCode, client.Code, family) AndAlso family.Code.Value.Trim() <> familyCode Then
            If GGlobal.MyGGC.FindMember(client.CompanyCode, family.Code, client.Code, member) AndAlso Not member.Delete(True) Then Return False
        End If
        If familyCode = "" Then Return True
        Dim isNew As Boolean = Not GGlobal.MyGGC.FindMember(client.CompanyCode, New GBasic.GBString(familyCode), client.Code, member)
        If isNew Then
            member = New DallaBex.GMember()
            member.CompanyCode.Value = client.CompanyCode.Value
            member.Family_Code.Value = familyCode
            member.Client_Code.Value = client.Code.Value
        End If
        ' DallaBex lists a family with members by its head: the first member of a family without
        ' head becomes its head.
        If Not view.FamilyHead AndAlso Not HasOtherHead(client.CompanyCode, New GBasic.GBString(familyCode), client.Code) Then view.FamilyHead = True
        member.FamilyChef.Value = view.FamilyHead
        member.FamilyLink_ListCode.Value = If(view.FiliationBondId, "")
        Return If(isNew, member.AddNew(True), member.Update(True))
    End Function

    ''' <summary>
    ''' Whether a member of the family other than the client is its head.
    ''' </summary>
    Private Shared Function HasOtherHead(ByVal companyCode As GBasic.GBString, ByVal familyCode As GBasic.GBString, ByVal clientCode As GBasic.GBString) As Boolean
        Dim member As New DallaBex.GMember()
        Dim found As Boolean = GGlobal.MyGGC.FindFirstMember(companyCode, familyCode, member)
        While found
            If member.FamilyChef.Value AndAlso member.Client_Code.Value.Trim() <> clientCode.Value.Trim() Then Return True
            member = New DallaBex.GMember()
            found = GGlobal.MyGGC.FindNextMember(member)
        End While
        Return False
    End Function

    Private Shared Sub FromView(ByVal view As B2CCustomerView, ByVal client As DallaBex.GClient)
        client.CExternalRef.Value = If(view.ExternalReference, "")
        client.ClientType.Value = If(view.B2CCustomerTypeId, "")
        client.ContractCustomer_CompanyCode.Value = If(String.IsNullOrEmpty(view.B2BCustomerId), "", GBasic.GGBasic.GetCompanyCodeFromId(view.B2BCustomerId).Value)
        client.ContractCustomer_Code.Value = If(String.IsNullOrEmpty(view.B2BCustomerId), "", GBasic.GGBasic.GetCodeFromId(view.B2BCustomerId).Value)
        Select Case view.Kind
            Case B2CCustomerKindEnum.Male
                client.Sex.Value = "M"
            Case B2CCustomerKindEnum.Female
                client.Sex.Value = "F"
            Case Else
                client.Sex.Value = ""
        End Select
        client.Heading_ListCode.Value = If(view.HeadingId, "")
        client.Name.Value = If(view.LastName, "")
        client.SurName.Value = If(view.FirstName, "")
        If view.BirthDateUnknown Then
            client.BirthDate.Value = GGlobal.UnknownDate
        Else
            client.BirthDate.Value = view.BirthDate
        End If
        client.Nationality_ListCode.Value = If(view.NationalityId, "")
        client.Address1.Value = If(view.Address1, "")
        client.Address2.Value = If(view.Address2, "")
        client.Address3.Value = If(view.Address3, "")
        client.Address4.Value = If(view.Address4, "")
        client.PostCode.Value = If(view.ZipCode, "")
        client.Town.Value = If(view.Town, "")
        client.Country_ListCode.Value = If(view.CountryId, "")
        client.NPAI.Value = view.BadAddress
        client.TelephonNumber.Value = If(view.PhoneNumber, "")
        client.MobilNumber.Value = If(view.MobilePhoneNumber, "")
        client.FaxNumber.Value = If(view.FaxNumber, "")
        client.Mail.Value = If(view.EMail, "")
        client.Mailing.Value = view.MailingAllowed
        client.CommercialMailing.Value = view.CommercialMailingAllowed
        client.ThirdPartMailing.Value = view.ThirdPartMailingAllowed
        client.Identity_ListCode.Value = If(view.GuaranteeDocumentTypeId, "")
        client.IdentityNum.Value = If(view.GuaranteeDocumentTypeNumber, "")
        client.Comment.Value = If(view.Comment, "")
    End Sub

End Class
