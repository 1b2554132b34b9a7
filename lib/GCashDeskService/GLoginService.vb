Option Explicit On
Option Strict On

''' <summary>
''' Login service of the cash desk, registered before login. It validates the company and the
''' cashier as 009's login service does: the cashier must be found, then connect (GData Connect,
''' which finds the machine's cash desk through the lock key).
''' </summary>
Public Class GLoginService
    Inherits Torvozo.CashDeskServices.LoginService

    Private Enum LocalizationEnum As Integer
        CompanyIsNotValid
        UserIsNotValid
    End Enum

    Private Const _cLocalizationDomain As Integer = 8

    ' The attribute type ids the login window matches (LoginWindowManager).
    Private Const _cUserAttributeType As String = "UserAttributeType"
    Private Const _cUserPasswordAttributeType As String = "UserPasswordAttributeType"

    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function

    Private Shared _myInstance As GLoginService
    Public Shared ReadOnly Property MyInstance() As GLoginService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GLoginService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function GetCompanies(login As LoginView) As Torvozo.Services.CompanyView()
        Dim retCompanies As New SortedList(Of String, Torvozo.Services.CompanyView)()
        Dim act As New GData.GCompany()
        Dim ok As Boolean = GGlobal.MyGData.FindFirstCompany(act)
        While ok
            Dim comp As New Torvozo.Services.CompanyView(act.Code.Value, act.Name.Value)
            retCompanies(comp.StringRepresentation & comp.Id) = comp
            ok = GGlobal.MyGData.FindNextCompany(act)
        End While
        If retCompanies.Count = 0 Then
            Return Nothing
        End If
        Dim all(retCompanies.Count - 1) As Torvozo.Services.CompanyView
        retCompanies.Values.CopyTo(all, 0)
        Return all
    End Function

    ''' <summary>
    ''' The languages GData knows, the one GBasic runs in first (the login window takes the first).
    ''' </summary>
    Public Overrides Function GetCultures(login As LoginView) As Torvozo.Services.CultureView()
        Dim current As GData.GDeclaration.EListLanguage = GGlobal.MyGData.GetLanguageFromString(GGlobal.MyGBasic.Language)
        Dim cultures As New List(Of Torvozo.Services.CultureView)()
        cultures.Add(GetCultureView(current))
        For Each lang As GData.GDeclaration.EListLanguage In [Enum].GetValues(GetType(GData.GDeclaration.EListLanguage))
            If lang <> current AndAlso GGlobal.MyGData.GetLanguageString(lang) <> "" Then
                cultures.Add(GetCultureView(lang))
            End If
        Next
        Return cultures.ToArray()
    End Function

    Public Overrides Function GetCulture(login As LoginView, cultureId As String) As Torvozo.Services.CultureView
        For Each culture As Torvozo.Services.CultureView In GetCultures(login)
            If culture.Id = cultureId Then
                Return culture
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function GetCultureView(lang As GData.GDeclaration.EListLanguage) As Torvozo.Services.CultureView
        Dim info As System.Globalization.CultureInfo = GGlobal.MyGData.GetCultureInfoFromLanguage(lang)
        Dim culture As New Torvozo.Services.CultureView()
        culture.Id = GGlobal.MyGData.GetLanguageString(lang)
        culture.StringRepresentation = info.NativeName
        culture.IetfLanguageTag = info.IetfLanguageTag
        Return culture
    End Function

    ''' <summary>
    ''' The cash desk asks for the user and the password of the cashier.
    ''' </summary>
    Public Overrides Function GetLoginAttributeTypes(login As LoginView) As Torvozo.Services.AttributeTypeView()
        Return New Torvozo.Services.AttributeTypeView() {
            New Torvozo.Services.StringAttributeTypeView(_cUserAttributeType, _cUserAttributeType, Nothing, Torvozo.Services.AttributeValueRestrictionsEnum.Mandatory, 1, 50, Torvozo.Services.CharacterCasingEnum.Upper),
            New Torvozo.Services.StringAttributeTypeView(_cUserPasswordAttributeType, _cUserPasswordAttributeType, Nothing, Torvozo.Services.AttributeValueRestrictionsEnum.None, 0, 50, Torvozo.Services.CharacterCasingEnum.None)}
    End Function

    ''' <summary>
    ''' The typed user is a cashier code of the login's company; the id keeps both.
    ''' </summary>
    Public Overrides Function SetLoginAttribute(login As LoginView, attribute As Torvozo.Services.AttributeView) As Torvozo.Services.AttributeTypeView()
        Dim value As String = If(attribute.Value Is Nothing, String.Empty, attribute.Value.ToString())
        Select Case attribute.AttributeTypeId
            Case _cUserAttributeType
                login.UserId = GBasic.GGBasic.FormatId(New GBasic.GBString(login.CompanyId), New GBasic.GBString(value))
            Case _cUserPasswordAttributeType
                login.UserPassword = value
        End Select
        Return Nothing
    End Function

    Public Overrides Function UpdateLoginFromAttributes(login As LoginView) As LoginView
        Return login
    End Function

    Public Overrides Function GetUser(login As LoginView, userId As String) As Torvozo.Services.UserView
        Dim act As New GData.GCashier()
        If GGlobal.MyGData.FindCashier(GBasic.GGBasic.GetCompanyCodeFromId(userId), GBasic.GGBasic.GetCodeFromId(userId), act) Then
            Return New Torvozo.Services.UserView(GBasic.GGBasic.FormatId(act.CompanyCode, act.Code), act.Code.Value, GGlobal.MyGData.GetLabel(act, Nothing))
        ElseIf userId = GBasic.GGBasic.FormatId(GGlobal.MyGData.CompanyCode, New GBasic.GBString("ADMIN")) Then
            Return New Torvozo.Services.UserView(userId, GBasic.GGBasic.GetCodeFromId(userId).Value, GBasic.GGBasic.GetCodeFromId(userId).Value)
        Else
            Return Nothing
        End If
    End Function

    Public Overrides Function ValidateLogin(login As LoginView) As LoginValidationView
        If login Is Nothing OrElse String.IsNullOrEmpty(login.CompanyId) Then
            Return New LoginValidationView(LoginValidationValueEnum.BadCompany, FindMessage(LocalizationEnum.CompanyIsNotValid))
        ElseIf Not GGlobal.MyGData.FindCompany(New GBasic.GBString(login.CompanyId), GGCashDeskService.MyInstance.Company) Then
            Return New LoginValidationView(LoginValidationValueEnum.BadCompany, GGlobal.MyGData.Error.message.Message)
        ElseIf GetUser(login, login.UserId) Is Nothing Then
            Return New LoginValidationView(LoginValidationValueEnum.BadUser, FindMessage(LocalizationEnum.UserIsNotValid))
        Else
            Dim act As New GData.GCashier()
            If Not GGlobal.MyGData.Connect(GBasic.GGBasic.GetCompanyCodeFromId(login.UserId), GBasic.GGBasic.GetCodeFromId(login.UserId), New GBasic.GBString(login.UserPassword), True, act, GGCashDeskService.MyInstance.CashDesk) Then
                ' Only a failure reported by "ValidatePassword" is a wrong password.
                If GGlobal.MyGData.Error.Method = "ValidatePassword" Then
                    Return New LoginValidationView(LoginValidationValueEnum.BadUserPassword, GGlobal.MyGData.Error.message.Message)
                Else
                    Return New LoginValidationView(LoginValidationValueEnum.BadUser, GGlobal.MyGData.Error.message.Message)
                End If
            End If
            GGCashDeskService.MyInstance.Cashier = act
            Return New LoginValidationView(LoginValidationValueEnum.Validated)
        End If
    End Function

    ''' <summary>
    ''' The machine's cash desk, known once the login has connected.
    ''' </summary>
    Public Overrides Function GetCashDesk(login As LoginView) As Torvozo.Services.ShortView
        Dim desk As GData.GCashDesk = GGCashDeskService.MyInstance.CashDesk
        If desk.Code.Value = "" Then
            Return Nothing
        End If
        Return New Torvozo.Services.ShortView(GBasic.GGBasic.FormatId(desk.CompanyCode, desk.Code), desk.Label.Value)
    End Function

    ''' <summary>
    ''' Once the sales screen shows, the print task that serves GDevice's print queue (the tickets
    ''' issued) is started, as GUIData's printing starts it.
    ''' </summary>
    Public Overrides Function LoadCashDeskAfterOnShown(login As LoginView) As Torvozo.Services.ValidationView
        If Not GGlobal.MyGDevice.Init() OrElse Not GDevice.GTskPrinting.StartTskPrinting(GDevice.GTskPrinting.StartModeEnum.Normal) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' The login is taken once it validates; a refusal says why.
    ''' </summary>
    Public Overrides Function SetLogin(login As LoginView) As Torvozo.Services.ValidationView
        Dim validation As LoginValidationView = ValidateLogin(login)
        If validation.Value = LoginValidationValueEnum.Validated Then
            ' 009's services after the login, as the configurator's login finishes them.
            Return GInventoryService.GGInventoryService.MyInstance.InitAfterLogin_ForCashDeskUsing(login.CompanyId, login.SaleProfileId, login.UserId, login.UserPassword)
        End If
        Return New Torvozo.Services.ValidationView(False, validation.Message)
    End Function
End Class
