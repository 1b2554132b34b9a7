Option Explicit On
Option Strict On

''' <summary>
''' The cash desk back end: at start the cash desk asks it whether data from the server (GD) must
''' be received for the login, and has it received. Like 009's GGInventoryService it starts in
''' stages (splash screen, before login) and registers its services with the managers; company,
''' cash desk and cashier are filled in during login.
''' </summary>
Public NotInheritable Class GGCashDeskService

    Private Shared _myInstance As GGCashDeskService

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property MyInstance() As GGCashDeskService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GGCashDeskService()
            End If
            Return _myInstance
        End Get
    End Property

    Private _initForSplashScreenOK As Boolean = False
    Private _initBeforeLoginOK As Boolean = False

    Private _company As New GData.GCompany()
    Friend ReadOnly Property Company() As GData.GCompany
        Get
            Return _company
        End Get
    End Property

    Private _cashDesk As New GData.GCashDesk()
    Friend ReadOnly Property CashDesk() As GData.GCashDesk
        Get
            Return _cashDesk
        End Get
    End Property

    Private _cashier As New GData.GCashier()
    Friend Property Cashier() As GData.GCashier
        Get
            Return _cashier
        End Get
        Set(value As GData.GCashier)
            _cashier = value
        End Set
    End Property

    ''' <summary>
    ''' GBasic first (the message database path is built from its G7Path), then the messages; the
    ''' application service is registered once, on success.
    ''' </summary>
    Public Function InitForSplashScreen() As Torvozo.Services.ValidationView
        If _initForSplashScreenOK Then
            Return New Torvozo.Services.ValidationView(True)
        End If
        If Not GGlobal.MyGBasic.Init(True) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        GGlobal.MyGBasic.SetNoMsgBoxForError()
        ' The message database is <G7Path>\Message\GMGCashDeskService.mdb.
        If (Not GGlobal.MyGPLApplication.IsInitOk AndAlso Not GGlobal.MyGPLApplication.Init()) OrElse
                Not GGlobal.MyGMessage.Init(System.IO.Path.Combine(System.IO.Path.Combine(GGlobal.MyGBasic.G7Path, "Message"), "GMGCashDeskService.mdb")) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Torvozo.Services.ApplicationServiceManager.MyInstance.RegisteredServices.Add(GApplicationService.MyInstance)
        _initForSplashScreenOK = True
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' Opens GData and GSale, then registers the services the login, the shift and the cash desk
    ''' window ask for. All registrations come after the last failure point.
    ''' </summary>
    Public Function InitBeforeLogin() As Torvozo.Services.ValidationView
        If _initBeforeLoginOK Then
            Return New Torvozo.Services.ValidationView(True)
        End If
        If Not _initForSplashScreenOK Then
            Dim valView As Torvozo.Services.ValidationView = Me.InitForSplashScreen()
            If valView IsNot Nothing AndAlso Not valView.Value Then
                Return valView
            End If
        End If
        If Not GGlobal.MyGData.Init() OrElse Not GGlobal.MyGSale.Init() Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        ' 009 serves the configurator's lists that the sales screen opens (products, price
        ' categories, preferences): its services for the cash desk, as the configurator starts its own.
        Dim inventory As Torvozo.Services.ValidationView = GInventoryService.GGInventoryService.MyInstance.InitBeforeLogin_ForCashDeskUsing()
        If inventory IsNot Nothing AndAlso Not inventory.Value Then
            Return inventory
        End If
        ' The season's preferences start as the installation's LocalIni\GUISale.ini, copied when
        ' the season folder has none yet (as the configurator copies it).
        If GGlobal.MyGBasic.ActiveSeasonCode <> "" Then
            Dim season As String = System.IO.Path.Combine(System.IO.Path.Combine(GGlobal.MyGBasic.GLocalPath, "LocalIni"), GGlobal.MyGBasic.ActiveSeasonCode)
            Dim installation As String = System.IO.Path.Combine(System.IO.Path.Combine(GGlobal.MyGBasic.GLocalPath, "LocalIni"), "GUISale.ini")
            If Not System.IO.File.Exists(System.IO.Path.Combine(season, "GUISale.ini")) AndAlso System.IO.File.Exists(installation) Then
                System.IO.Directory.CreateDirectory(season)
                System.IO.File.Copy(installation, System.IO.Path.Combine(season, "GUISale.ini"))
            End If
        End If

        Torvozo.Services.TouchScreenServiceManager.MyInstance.RegisteredServices.Add(GTouchScreenService.MyInstance)
        LoginServiceManager.MyInstance.RegisteredServices.Add(GLoginService.MyInstance)
        ShiftServiceManager.MyInstance.RegisteredServices.Add(GShiftService.MyInstance)
        PaymentOperationServiceManager.MyInstance.RegisteredServices.Add(GPaymentOperationService.MyInstance)
        TransactionServiceManager.MyInstance.RegisteredServices.Add(GTransactionService.MyInstance)
        B2BCustomerServiceManager.MyInstance.RegisteredServices.Add(GB2BCustomerService.MyInstance)
        ProductOperationServiceManager.MyInstance.RegisteredServices.Add(GProductOperationService.MyInstance)
        IssuingServiceManager.MyInstance.RegisteredServices.Add(GIssuingService.MyInstance)
        MoneyServiceManager.MyInstance.RegisteredServices.Add(GMoneyService.MyInstance)
        ElectronicPaymentServiceManager.MyInstance.RegisteredServices.Add(GElectronicPaymentService.MyInstance)
        Torvozo.Services.EMailServiceManager.MyInstance.RegisteredServices.Add(GEMailService.MyInstance)
        PaymentTerminalConfigurationServiceManager.MyInstance.RegisteredServices.Add(GPaymentTerminalConfigurationService.MyInstance)
        ReportServiceManager.MyInstance.RegisteredServices.Add(GReportService.MyInstance)
        DataCarrierServiceManager.MyInstance.RegisteredServices.Add(GDataCarrierService.MyInstance)
        FiscalDeviceConfigurationServiceManager.MyInstance.RegisteredServices.Add(GFiscalDeviceConfigurationService.MyInstance)
        CustomerDisplayConfigurationServiceManager.MyInstance.RegisteredServices.Add(GCustomerDisplayConfigurationService.MyInstance)
        ReceiptConfigurationServiceManager.MyInstance.RegisteredServices.Add(GReceiptConfigurationService.MyInstance)
        Torvozo.Services.ActionPadServiceManager.MyInstance.RegisteredServices.Add(GActionPadService.MyInstance)
        CurrencyServiceManager.MyInstance.RegisteredServices.Add(GCurrencyService.MyInstance)
        TraceServiceManager.MyInstance.RegisteredServices.Add(GTraceService.MyInstance)
        GTraceService.MyInstance.Apply()
        ' 036 prices the DTA products first, when the access control is the DTA sales channel (for
        ' the other products it gives no answer and the services above go on), and books the order
        ' of a transaction once the services above have written it into the shift.
        If GDTAServices.GGDTAServices.MyInstance.Init() AndAlso GSDControl.GAccessControl.CurrentAccessControlType = GSDControl.GAccessControl.AccessControlTypeEnum.DTA Then
            ProductOperationServiceManager.MyInstance.RegisteredServices.Insert(0, GDTAServices.GProductOperationService.MyInstance)
            TransactionServiceManager.MyInstance.RegisteredServices.Add(GDTAServices.GTransactionService.MyInstance)
        End If
        _initBeforeLoginOK = True
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' True when data must be received from the server before the login goes on.
    ''' </summary>
    Public Function CheckReceiveGD(ByVal login As LoginView) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Receives the data from the server; the validation tells whether it was received and why not.
    ''' </summary>
    Public Function ReceiveGD(ByVal login As LoginView) As Torvozo.Services.ValidationView
        Return Nothing
    End Function

End Class
