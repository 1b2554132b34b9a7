Option Explicit On
Option Strict On

''' <summary>
''' The customers of the CRM on DallaBex's clients: a B2C customer is a GClient, its id
''' FormatId(company, code) as DallaBex's customer views build it, its B2B customer a contract
''' customer of GData. DallaBex holds persons only, so companies and groups are not served.
''' </summary>
Public Class GB2CCustomerService
    Inherits Torvozo.Services.ObjectPadService

    ' The services of a cashier's profile (GData's GServiceDef) that the customer functions need.
    Private Const _cClientManagementService As String = "SCRMClientManagement"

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

    ''' <summary>
    ''' A person not yet stored: the card quantity comes from DallaBex's configuration, the birth
    ''' date is unknown. The code is given when it is first saved (UpdateObject).
    ''' </summary>
    Public Function CreateNewB2CCustomer(ByVal login As LoginView) As B2CCustomerView
        Dim view As New B2CCustomerView()
        view.ContactType = B2CCustomerContactTypeEnum.B2CCustomer
        view.CardsQuantityAllowed = If(GGlobal.MyGGC.CConfig.CardQuantity = DallaBex.GDeclaration.ECardQuantity.ECQMoreCard, CardQuantityEnum.Several, CardQuantityEnum.One)
        view.BirthDateUnknown = True
        Return view
    End Function

    ''' <summary>
    ''' Any DallaBex client, with its family (as the fast member pads ask for it).
    ''' </summary>
    Public Function GetFastB2CCustomer(ByVal login As LoginView, ByVal b2cCustomerId As String) As B2CCustomerView
        Return TryCast(GetFullView(login, b2cCustomerId), B2CCustomerView)
    End Function

    ''' <summary>
    ''' Persons are for the cashiers whose profile holds the client management; companies, groups,
    ''' groups without definition and web passwords are not kept in DallaBex.
    ''' </summary>
    Public Function GetB2CCustomerRight(ByVal login As LoginView, ByVal b2cCustomer As B2CCustomerView, ByVal [function] As B2CCustomerFunctionEnum) As ValidationView
        If [function] <> B2CCustomerFunctionEnum.GetB2C Then
            Return New ValidationView(False)
        End If
        Dim cashier As GData.GCashier = GData.GDataProxy.GetCashier(If(login Is Nothing, Nothing, login.UserId))
        If cashier Is Nothing OrElse Not cashier.Allow(_cClientManagementService) Then
            Return New ValidationView(False, GGlobal.MyGBasic.Error.message.Message)
        End If
        Return New ValidationView(True)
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
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' DallaBex keeps no groups, so a person's window has no groups page (its links to the groups it
    ''' belongs to or to its members).
    ''' </summary>
    Public Function GetHiddenProperties(ByVal login As LoginView, ByVal b2cCustomer As B2CCustomerView) As AvailableProperties4B2CCustomerWindow
        Return AvailableProperties4B2CCustomerWindow.Groups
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

    ' The limitation each cashier's pad is set to: only the members of a family are served.
    Private ReadOnly _familyLimitations As New Dictionary(Of String, GBasic.GCodeAndCompany)

    Public Overrides Function SetLimitation(ByVal login As LoginView, ByVal limitation As Torvozo.Services.ObjectPadLimitationView) As ValidationView
        Dim customerLimitation As B2CCustomerLimitationView = TryCast(limitation, B2CCustomerLimitationView)
        _familyLimitations.Remove(login.UserId)
        If customerLimitation IsNot Nothing AndAlso customerLimitation.LimitationType = B2CCustomerLimitationEnum.FamilyMembers AndAlso customerLimitation.LimitationIds IsNot Nothing Then
            Dim familyId As String = customerLimitation.LimitationIds(0)
            _familyLimitations(login.UserId) = New GBasic.GCodeAndCompany(GBasic.GGBasic.GetCodeFromId(familyId).Value, GBasic.GGBasic.GetCompanyCodeFromId(familyId).Value)
        End If
        Return New ValidationView(True)
    End Function

    ' The text filters of each cashier's pad, by column (DallaBex's client pad takes * as joker).
    Private ReadOnly _textFilters As New Dictionary(Of String, Dictionary(Of String, GBasic.GBString))

    ''' <summary>
    ''' Keeps the text filters given (an empty text lifts the filter of its column); without filter
    ''' DallaBex's pad lists no client.
    ''' </summary>
    Public Overrides Function SetFilters(ByVal login As LoginView, ByVal filters As Torvozo.Services.FilterView()) As ValidationView
        Dim textFilters As New Dictionary(Of String, GBasic.GBString)
        If filters IsNot Nothing Then
            For Each filter As Torvozo.Services.FilterView In filters
                Dim text As String = TryCast(filter.Value, String)
                If Not String.IsNullOrEmpty(text) Then textFilters(filter.Id) = New GBasic.GBString(text)
            Next
        End If
        _textFilters(login.UserId) = textFilters
        Return New ValidationView(True)
    End Function

    ''' <summary>
    ''' The columns of DallaBex's client pad; the id is the key.
    ''' </summary>
    Public Overrides Function GetColumnsToDisplay() As Torvozo.Services.ColumnToDisplayView()
        Return New Torvozo.Services.ColumnToDisplayView() { _
            New Torvozo.Services.ColumnToDisplayView("Id", "Id", GetType(String), Nothing, True), _
            New Torvozo.Services.ColumnToDisplayView("Name", "Name", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("SurName", "SurName", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("Town", "Town", GetType(String), Nothing, False)}
    End Function

    ''' <summary>
    ''' Pages of 50 clients, as DallaBex's pad reads them; at least one.
    ''' </summary>
    Public Overrides Function GetPagesQuantity(ByVal login As LoginView) As Integer
        Dim total As Integer = GGlobal.MyGGC.GetTotalClientsNumber(New GBasic.GBString(login.CompanyId), GetFamilyLimitation(login), False)
        Return Math.Max(1, (total + 49) \ 50)
    End Function

    Public Overrides Function GetDataTable(ByVal login As LoginView, ByVal currentPageNumber As Integer) As System.Data.DataTable
        Dim table As System.Data.DataTable = Nothing
        Dim filteredObjectsNumber As Integer
        Dim textFilters As Dictionary(Of String, GBasic.GBString) = Nothing
        If Not _textFilters.TryGetValue(login.UserId, textFilters) Then textFilters = New Dictionary(Of String, GBasic.GBString)
        If Not GGlobal.MyGGC.UpdateClientsPadTable(New GBasic.GBString(login.CompanyId), textFilters, New Dictionary(Of String, GBasic.GBString), _
                New Dictionary(Of String, GBasic.GBTimePeriod), New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), currentPageNumber, table, filteredObjectsNumber, GetFamilyLimitation(login), False) Then
            Return Nothing
        End If
        Return table
    End Function

    Private Function GetFamilyLimitation(ByVal login As LoginView) As GBasic.GCodeAndCompany
        Dim family As GBasic.GCodeAndCompany = Nothing
        _familyLimitations.TryGetValue(login.UserId, family)
        Return family
    End Function

    Public Overrides Function GetFullView(ByVal login As LoginView, ByVal id As String) As BaseView
        Dim client As New DallaBex.GClient()
        If String.IsNullOrEmpty(id) OrElse Not GGlobal.MyGGC.FindClient(GBasic.GGBasic.GetCompanyCodeFromId(id), GBasic.GGBasic.GetCodeFromId(id), client) Then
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
    ''' Stores a customer: one without id is added under a new code of this cash desk (the view
    ''' then carries its id), else the stored client is changed. DallaBex's checks decide; a refusal
    ''' gives its message.
    ''' </summary>
    Public Overrides Function UpdateObject(ByVal login As LoginView, ByVal baseObject As BaseView) As ValidationView
        Dim view As B2CCustomerView = TryCast(baseObject, B2CCustomerView)
        If view Is Nothing Then Return Nothing
        Dim client As New DallaBex.GClient()
        Dim ok As Boolean
        If String.IsNullOrEmpty(view.Id) Then
            client.CompanyCode.Value = login.CompanyId
            client.Code.Value = GGlobal.NewCode(GGlobal.MyGGC.LastClientCode)
            client.CardQuantity = If(view.CardsQuantityAllowed = CardQuantityEnum.Several, DallaBex.GDeclaration.ECardQuantity.ECQMoreCard, DallaBex.GDeclaration.ECardQuantity.ECQOneCard)
            FromView(view, client)
            ok = client.AddNew(True)
            If ok Then
                GGlobal.MyGGC.LastClientCode = GGlobal.MyGGC.LastClientCode + 1
                view.Id = GBasic.GGBasic.FormatId(client.CompanyCode, client.Code)
                view.InternalReference = client.Code.Value
                view.StringRepresentation = ToView(client).StringRepresentation
                ok = SaveMember(view, client)
            End If
        Else
            ok = GGlobal.MyGGC.FindClient(GBasic.GGBasic.GetCompanyCodeFromId(view.Id), GBasic.GGBasic.GetCodeFromId(view.Id), client)
            If ok Then
                FromView(view, client)
                ok = client.Update(True) AndAlso SaveMember(view, client)
            End If
        End If
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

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
        view.HeadingId = client.Heading_ListCode.Value.Trim()
        view.LastName = client.Name.Value.Trim()
        view.FirstName = client.SurName.Value.Trim()
        view.BirthDateUnknown = client.BirthDate.Value <= GGlobal.UnknownDate
        If Not view.BirthDateUnknown Then view.BirthDate = client.BirthDate.Value
        view.NationalityId = client.Nationality_ListCode.Value.Trim()
        view.Address1 = client.Address1.Value.Trim()
        view.Address2 = client.Address2.Value.Trim()
        view.Address3 = client.Address3.Value.Trim()
        view.Address4 = client.Address4.Value.Trim()
        view.ZipCode = client.PostCode.Value.Trim()
        view.Town = client.Town.Value.Trim()
        view.CountryId = client.Country_ListCode.Value.Trim()
        view.BadAddress = client.NPAI.Value
        view.PhoneNumber = client.TelephonNumber.Value.Trim()
        view.MobilePhoneNumber = client.MobilNumber.Value.Trim()
        view.FaxNumber = client.FaxNumber.Value.Trim()
        view.EMail = client.Mail.Value.Trim()
        view.MailingAllowed = client.Mailing.Value
        view.CommercialMailingAllowed = client.CommercialMailing.Value
        view.ThirdPartMailingAllowed = client.ThirdPartMailing.Value
        view.GuaranteeDocumentTypeId = client.Identity_ListCode.Value.Trim()
        view.GuaranteeDocumentTypeNumber = client.IdentityNum.Value.Trim()
        view.CardsQuantityAllowed = If(client.CardQuantity = DallaBex.GDeclaration.ECardQuantity.ECQMoreCard, CardQuantityEnum.Several, CardQuantityEnum.One)
        view.Comment = client.Comment.Value.Trim()
        Dim family As New DallaBex.GFamily()
        If GGlobal.MyGGC.FindFamilyFromClient(client.CompanyCode, client.Code, family) Then
            view.FamilyId = GBasic.GGBasic.FormatId(New GBasic.GBString(family.CompanyCode.Value.Trim()), New GBasic.GBString(family.Code.Value.Trim()))
            Dim member As New DallaBex.GMember()
            If GGlobal.MyGGC.FindMember(client.CompanyCode, family.Code, client.Code, member) Then
                view.FamilyHead = member.FamilyChef.Value
                view.FiliationBondId = member.FamilyLink_ListCode.Value.Trim()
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
        member.FamilyChef.Value = view.FamilyHead
        member.FamilyLink_ListCode.Value = If(view.FiliationBondId, "")
        Return If(isNew, member.AddNew(True), member.Update(True))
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
