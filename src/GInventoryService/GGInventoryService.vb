' Drives the staged start-up of the inventory and cash-desk services. InitForSplashScreen loads
' basic settings and messages and registers the application service. InitBeforeLogin opens the
' data layer, ensures a season-specific GUISale.ini and registers preference, touch-screen and
' login services. InitAfterLogin looks up the cashier, connects, extracts tickets and registers
' topic, customer, price-category and product services. Each stage has a flag set only after
' success, so a finished stage answers success at once and a failed one can be retried. Company,
' CashDesk, Cashier and the sale profile id live on the single instance for other services to
' read.
Option Explicit On
Option Strict On

Imports System.IO
Imports Torvozo.ConfiguratorServices
Imports Torvozo.Services
Public Class GGInventoryService

       Private Enum RoleEnum
           CashDesk
           Inventory
       End Enum

       Private Const _cAddServicesForDebugging As Boolean = False

       ''' <summary>
       ''' Stage flags: InitForSplashScreen sets its own, and the public role wrappers set the other
       ''' two, each only after the stage returned success. None is reset afterwards.
       ''' </summary>
       Private _initForSplashScreenOK As Boolean = False
       Private _initBeforeLoginOK As Boolean = False
       Private _initAfterLoginOK As Boolean = False

       Private Sub New()
           MyBase.New()
       End Sub

       Private Shared _myInstance As GGInventoryService
	Public Shared ReadOnly Property MyInstance() As GGInventoryService
		Get
			If _myInstance Is Nothing Then
				_myInstance = New GGInventoryService()
			End If
			Return _myInstance
		End Get
	End Property

	''' <summary>
	''' Created eagerly with the instance; GLoginService.ValidateLogin passes this object to
	''' MyGData.FindCompany.
	''' </summary>
	Private _company As New GData.GCompany()
	Friend ReadOnly Property Company() As GData.GCompany
		Get
			Return _company
		End Get
	End Property

       ''' <summary>
       ''' Passed to MyGData.Connect both in InitAfterLogin and in GLoginService.ValidateLogin, so
       ''' both connections use the same cash-desk object.
       ''' </summary>
       Private _cashDesk As New GData.GCashDesk()
       Friend ReadOnly Property CashDesk() As GData.GCashDesk
           Get
               Return _cashDesk
           End Get
       End Property

	''' <summary>
	''' Stays Nothing until InitAfterLogin's connection succeeds, then takes the sale-profile
	''' argument; the inventory path stores an empty string.
	''' </summary>
	Private _saleProfileId As String
	Friend ReadOnly Property SaleProfileConnectionId() As String
		Get
			Return _saleProfileId
		End Get
	End Property

	''' <summary>
	''' Replaced by the HelperModule lookup in InitAfterLogin; the initial empty object is only what
	''' readers get before login.
	''' </summary>
	Private _cashier As New GData.GCashier()
       Friend ReadOnly Property Cashier() As GData.GCashier
           Get
               Return _cashier
           End Get
       End Property

       Public Function InitForSplashScreen() As ValidationView
               If _initForSplashScreenOK Then
                   Return New ValidationView(True)
               End If
               ' Basic settings must load first, because the message database path below is built
               ' from G7Path.
               If Not GGlobal.MyGBasic.Init(True) Then
                   Return New ValidationView(False, GetExceptionString())
               End If
               GGlobal.MyGBasic.SetNoMsgBoxForError()
               ' The message file is G7Path\Message\GMGInventoryService.mdb; MyGPLApplication is
               ' initialized only if that was not already done.
               If (Not GGlobal.MyGPLApplication.IsInitOk AndAlso Not GGlobal.MyGPLApplication.Init()) OrElse
                       Not GGlobal.MyGMessage.Init(Path.Combine(Path.Combine(GGlobal.MyGBasic.G7Path, "Message"), "GMGInventoryService.mdb")) Then
                   Return New ValidationView(False, GetExceptionString())
               End If
               ' Registration happens only on success, and the flag set next prevents a second
               ' registration on later calls.
               ApplicationServiceManager.MyInstance.RegisteredServices.Add(GApplicationService.MyInstance)
               _initForSplashScreenOK = True
               Return New ValidationView(True)
       End Function

       Public Function InitBeforeLogin_ForCashDeskUsing() As ValidationView
           If _initBeforeLoginOK Then
               Return New ValidationView(True)
           End If
           ' The before-login flag is shared with the inventory wrapper, so after either role
           ' succeeds, a call for the other role returns success without registering that role's
           ' services.
           Dim valView As ValidationView = Me.InitBeforeLogin(RoleEnum.CashDesk)
           If valView IsNot Nothing AndAlso Not valView.Value Then
               Return valView
           End If
           _initBeforeLoginOK = True
           Return New ValidationView(True)
       End Function

       Public Function InitBeforeLogin_ForInventoryUsing() As ValidationView
           If _initBeforeLoginOK Then
               Return New ValidationView(True)
           End If
           Dim valView As ValidationView = Me.InitBeforeLogin(RoleEnum.Inventory)
           If valView IsNot Nothing AndAlso Not valView.Value Then
               Return valView
           End If
           _initBeforeLoginOK = True
           Return New ValidationView(True)
       End Function

       ''' <summary>
       ''' Returns a failure view at the first step that fails. Services are registered only after
       ''' all data and file checks pass, so a failed call adds none of this stage's services.
       ''' </summary>
       Private Function InitBeforeLogin(role As RoleEnum) As ValidationView
           If _initBeforeLoginOK Then
               Return New ValidationView(True)
           End If

           If Not _initForSplashScreenOK Then
               'do it again, it can help
               Dim valView As ValidationView = Me.InitForSplashScreen()
               If valView IsNot Nothing AndAlso Not valView.Value Then
                   Return valView
               End If
           End If

           If Not GGlobal.MyGData.Init() Then
               Return New ValidationView(False, GetExceptionString())
           End If

           'attention: G7 installation can be updated
           'therefore GUISale.INI is copied over from GLocal ..\Local\LocalIni to c:\torvozo\g7\local\inifiles
           'because else it is not sure if the actual version is working with existing versions
           If Not String.IsNullOrEmpty(GGlobal.MyGBasic.ActiveSeasonCode) Then
               ' The target folder is GLocalPath\LocalIni\<season code>; it is created when not
               ' accessible, and if creation fails the stage fails.
               Dim d1File As New GBasic.GDirectory()
               d1File.Root = GGlobal.MyGBasic.ConcatDirectoryFile(
                   GGlobal.MyGBasic.ConcatDirectoryFile(GGlobal.MyGBasic.GLocalPath, "LocalIni"),
                   GGlobal.MyGBasic.ActiveSeasonCode)
               If Not d1File.IsAccessible(True) AndAlso Not d1File.Create() Then
                   Return New ValidationView(False, GetExceptionString())
               End If

               Dim guiSaleFile As New GBasic.GBasicFile()
               guiSaleFile.Path =
                   GGlobal.MyGBasic.ConcatDirectoryFile(d1File.Root, "GUISale.ini")
               ' For season S the source is GLocalPath\LocalIni\GUISale.ini and the target is
               ' GLocalPath\LocalIni\S\GUISale.ini. A season copy that is already accessible is
               ' left as it is.
               If Not guiSaleFile.IsAccessible(False) Then
                   Dim file As New GBasic.GBasicFile(GGlobal.MyGBasic.ConcatDirectoryFile(
                           GGlobal.MyGBasic.ConcatDirectoryFile(GGlobal.MyGBasic.GLocalPath, "LocalIni"),
                           "GUISale.ini"))
                   If Not file.Copy(guiSaleFile.Path, True) Then
                       Return New ValidationView(False, GetExceptionString())
                   End If
               End If
           Else
               ' With no active season code the stage fails outright.
               Return New ValidationView(False, GetExceptionString())
           End If

           ' Only the inventory role gets the touch-screen service, which refuses touch-screen use
           ' on every request.
           If role = RoleEnum.Inventory Then
               TouchScreenServiceManager.MyInstance.RegisteredServices.Add(GTouchScreenService.MyInstance)
           End If

           ' The role-specific preference service is added ahead of the shared GPreferenceService
           ' in the manager's list.
           If role = RoleEnum.CashDesk Then
               PreferenceServiceManager.MyInstance.RegisteredServices.Add(GPreferenceServiceForCashDesk.MyInstance)
           Else
               PreferenceServiceManager.MyInstance.RegisteredServices.Add(GPreferenceServiceForInventory.MyInstance)
           End If
           PreferenceServiceManager.MyInstance.RegisteredServices.Add(GPreferenceService.MyInstance)

           'login
           LoginServiceManager.MyInstance.RegisteredServices.Add(GLoginService.MyInstance)
           Return New ValidationView(True)
       End Function

       Public Function InitAfterLogin_ForCashDeskUsing(companyId As String, saleProfileId As String, userId As String, userPassword As String) As ValidationView
           If _initAfterLoginOK Then
               Return New ValidationView(True)
           End If
           Dim valView As ValidationView = Me.InitAfterLogin(RoleEnum.CashDesk, companyId, saleProfileId, userId, userPassword)
           If valView IsNot Nothing AndAlso Not valView.Value Then
               Return valView
           End If
           _initAfterLoginOK = True
           Return New ValidationView(True)
       End Function

       Public Function InitAfterLogin_ForInventoryUsing(companyId As String, userId As String, userPassword As String) As ValidationView
           If _initAfterLoginOK Then
               Return New ValidationView(True)
           End If
           ' The inventory role has no sale profile, so an empty id is passed and stored.
           Dim valView As ValidationView = Me.InitAfterLogin(RoleEnum.Inventory, companyId, String.Empty, userId, userPassword)
           If valView IsNot Nothing AndAlso Not valView.Value Then
               Return valView
           End If
           _initAfterLoginOK = True
           Return New ValidationView(True)
       End Function

       ''' <summary>
       ''' Runs cashier lookup, connection and ticket extraction in that order and stops at the
       ''' first failure; services are registered last, only after all the data work succeeded.
       ''' </summary>
       Private Function InitAfterLogin(role As RoleEnum, companyId As String, saleProfileId As String, userId As String, userPassword As String) As ValidationView
           If _initAfterLoginOK Then
               Return New ValidationView(True)
           End If

           ' The cashier is found from the full user id before connecting, and this same object is
           ' then passed to Connect.
           _cashier = HelperModule.GetGCashier(userId)
           If Me.Cashier Is Nothing Then
               Return New ValidationView(False, GetExceptionString())
           End If

           ' The user id is split into company code and cashier code for the connection, and the
           ' password is wrapped in GBString.
           If Not GGlobal.MyGData.Connect(GBasic.GGBasic.GetCompanyCodeFromId(userId), GBasic.GGBasic.GetCodeFromId(userId), New GBasic.GBString(userPassword), True, Me.Cashier, Me.CashDesk) Then
               Return New ValidationView(False, GetExceptionString())
           End If

           _saleProfileId = saleProfileId
           ' Tickets are extracted for the company id from the login, not for the company part of
           ' the user id.
           If Not GGlobal.MyGData.ExtractAllTicket(New GBasic.GBString(companyId), False) Then
               Return New ValidationView(False, GetExceptionString())
           End If

		'configurator

           TopicServiceManager.MyInstance.RegisteredServices.Add(GTopicService.MyInstance)

           ' As for preferences, each manager gets the role-specific service first and the shared
           ' one after it.
           If role = RoleEnum.CashDesk Then
               B2BCustomerServiceManager.MyInstance.RegisteredServices.Add(GB2BCustomerServiceForCashDesk.MyInstance)
           Else
               B2BCustomerServiceManager.MyInstance.RegisteredServices.Add(GB2BCustomerServiceForInventory.MyInstance)
           End If
           B2BCustomerServiceManager.MyInstance.RegisteredServices.Add(GB2BCustomerService.MyInstance)

           If role = RoleEnum.CashDesk Then
               PriceCategoryServiceManager.MyInstance.RegisteredServices.Add(GPriceCategoryServiceForCashDesk.MyInstance)
           Else
               PriceCategoryServiceManager.MyInstance.RegisteredServices.Add(GPriceCategoryServiceForInventory.MyInstance)
           End If
           PriceCategoryServiceManager.MyInstance.RegisteredServices.Add(GPriceCategoryService.MyInstance)

           If role = RoleEnum.CashDesk Then
               ProductServiceManager.MyInstance.RegisteredServices.Add(GProductServiceForCashDesk.MyInstance)
           Else
               ProductServiceManager.MyInstance.RegisteredServices.Add(GProductServiceForInventory.MyInstance)
           End If
           ProductServiceManager.MyInstance.RegisteredServices.Add(GProductService.MyInstance)

           Return New ValidationView(True)
       End Function

   End Class
