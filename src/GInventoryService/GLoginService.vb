' Implements the framework's login service. It lists companies from the data layer, checks
' company, user and password against it, maps between company-qualified user ids and user views,
' and builds the login view. A successful ValidateLogin caches the cashier and keeps the password.
' FinalizeLoginProcess later passes that password to the inventory after-login initialization of
' GGInventoryService.
Option Explicit On
Option Strict On

Imports Torvozo.ConfiguratorServices
Imports Torvozo.Services
Public Class GLoginService
	Inherits LoginService

	Private Enum LocalizationEnum As Integer
		CompanyIsNotValid
		UserIsNotValid
	End Enum

	Private Const _cLocalizationDomain As Integer = 8

	Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
		Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
	End Function

	''' <summary>
	''' Holds only the password of the last successful validation; it stays Nothing until one
	''' succeeds and is not cleared afterwards.
	''' </summary>
	Private _lastValidatedUserPassword As String = Nothing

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

	Public Overrides Function GetCompanies() As CompanyView()
		' Keys are StringRepresentation followed by Id, so the list sorts by display text and
		' equal texts stay apart. For example, "B" with id 1 and "A" with id 2 give keys A2 and
		' B1, so A comes first.
		Dim retCompanies As New SortedList(Of String, CompanyView)()
		Dim act As New GData.GCompany()
		Dim ok As Boolean = GGlobal.MyGData.FindFirstCompany(act)
		While ok
			Dim comp As New CompanyView(act.Code.Value, act.Name.Value)
			retCompanies(comp.StringRepresentation & comp.Id) = comp
			ok = GGlobal.MyGData.FindNextCompany(act)
		End While
		' With no companies, Nothing is returned rather than an empty array.
		If retCompanies.Count > 0 Then
			Dim all(retCompanies.Count - 1) As CompanyView
			retCompanies.Values.CopyTo(all, 0)
			Return all
		Else
			Return Nothing
		End If
	End Function

       Public Overrides Function ValidateLogin(company As CompanyView, user As UserView, userPassword As String) As LoginValidationView
           ' Checks run in this order: company given, company found, user given, then connection
           ' and right. The first failure decides the result kind and message.
           If company Is Nothing Then
               Return New LoginValidationView(LoginValidationValueEnum.CompanyNotValid, FindMessage(LocalizationEnum.CompanyIsNotValid))
           ElseIf Not GGlobal.MyGData.FindCompany(New GBasic.GBString(company.Id), GGInventoryService.MyInstance.Company) Then
               Return New LoginValidationView(LoginValidationValueEnum.CompanyNotValid, GGlobal.MyGData.Error.message.Message)
           ElseIf user Is Nothing Then
               Return New LoginValidationView(LoginValidationValueEnum.UserNotValid, FindMessage(LocalizationEnum.UserIsNotValid))
           Else
               Dim act As New GData.GCashier()
               ' A successful connection is not enough; the cashier must also hold the
               ' SCashDeskInventory right.
               If Not GGlobal.MyGData.Connect(GBasic.GGBasic.GetCompanyCodeFromId(user.Id), GBasic.GGBasic.GetCodeFromId(user.Id), New GBasic.GBString(userPassword), True, act, GGInventoryService.MyInstance.CashDesk) OrElse Not act.Allow("SCashDeskInventory") Then
                   ' A failure recorded from method ValidatePassword is reported as a wrong
                   ' password, and every other failure as an invalid user.
                   If GGlobal.MyGData.Error.Method = "ValidatePassword" Then
                       Return New LoginValidationView(LoginValidationValueEnum.UserPasswordNotValid, GGlobal.MyGData.Error.message.Message)
                   Else
                       Return New LoginValidationView(LoginValidationValueEnum.UserNotValid, GGlobal.MyGData.Error.message.Message)
                   End If
               Else
                   PutLoginCashierInCache(act)
                   _lastValidatedUserPassword = userPassword
                   Return New LoginValidationView(LoginValidationValueEnum.Valid)
               End If
           End If
       End Function

	Public Overrides Function TranslateUserId(company As CompanyView, userId As String) As String
		' Builds the company-qualified id that GetUser and the after-login stage split back with
		' GetCompanyCodeFromId and GetCodeFromId.
		Return GBasic.GGBasic.FormatId(New GBasic.GBString(company.Id), New GBasic.GBString(userId))
	End Function

	Public Overrides Function GetUser(userId As String) As UserView
		Dim act As New GData.GCashier()
		' If no cashier matches, only the ADMIN code under MyGData.CompanyCode is accepted, and
		' its code serves as both name and label.
		If GGlobal.MyGData.FindCashier(GBasic.GGBasic.GetCompanyCodeFromId(userId), GBasic.GGBasic.GetCodeFromId(userId), act) Then
			Return New UserView(GBasic.GGBasic.FormatId(act.CompanyCode, act.Code), act.Code.Value, GGlobal.MyGData.GetLabel(act, Nothing))
		ElseIf userId = GBasic.GGBasic.FormatId(GGlobal.MyGData.CompanyCode, New GBasic.GBString("ADMIN")) Then
			'attention: Password check for admin is not 4YOU
			Return New UserView(userId, GBasic.GGBasic.GetCodeFromId(userId).Value, GBasic.GGBasic.GetCodeFromId(userId).Value)
		Else
			Return Nothing
		End If
	End Function

	Public Overrides Function CreateLogin(company As CompanyView, user As UserView, culture As CultureView) As LoginView
		Dim retLogin As New LoginView()
		' Each id is copied only from a non-null view; a missing view leaves the LoginView
		' default.
		If company IsNot Nothing Then
			retLogin.CompanyId = company.Id
		End If
		If user IsNot Nothing Then
			retLogin.UserId = user.Id
		End If
		If culture IsNot Nothing Then
			retLogin.CultureId = culture.Id
		End If
		Return retLogin
	End Function

	Public Overrides Function FinalizeLoginProcess(login As LoginView) As ValidationView
           ' Always takes the inventory path. The password is the one from the last successful
           ' ValidateLogin, or Nothing if none has succeeded.
           Return GGInventoryService.MyInstance.InitAfterLogin_ForInventoryUsing(login.CompanyId, login.UserId, _lastValidatedUserPassword)
       End Function
End Class
