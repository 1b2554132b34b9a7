Option Explicit On
Option Strict On

''' <summary>
''' The CRM back end of the cash desk: opens DallaBex (the customer database) and registers the
''' customer (and customer link, and the cash desk's customer), family, order, currency, card and letter services with the CRM managers, as GCashDeskService
''' registers its own. The cash desk's start calls Init after GCashDeskService's InitBeforeLogin.
''' </summary>
Public NotInheritable Class GGCRMService

    Private Shared _myInstance As GGCRMService

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property MyInstance() As GGCRMService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GGCRMService()
            End If
            Return _myInstance
        End Get
    End Property

    Private _initOK As Boolean = False

    ''' <summary>
    ''' DallaBex first (it runs GBasic's and GData's Init itself), then the services' texts; the
    ''' services are registered once, on success.
    ''' </summary>
    Public Function Init() As Torvozo.Services.ValidationView
        If _initOK Then
            Return New Torvozo.Services.ValidationView(True)
        End If
        ' The message database is <G7Path>\Message\GMGCRMService.mdb.
        If Not GGlobal.MyGGC.Init(False, "") OrElse
                Not GGlobal.MyGMessage.Init(System.IO.Path.Combine(System.IO.Path.Combine(GGlobal.MyGBasic.G7Path, "Message"), "GMGCRMService.mdb")) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        ' DallaBex's pads join GData's lists, cash desk models and contract customers through its
        ' own copies of them, made here for each company.
        Dim company As New GData.GCompany()
        Dim found As Boolean = GGlobal.MyGData.FindFirstCompany(company)
        While found
            GGlobal.MyGGC.CopyInfoLabel(company.Code)
            found = GGlobal.MyGData.FindNextCompany(company)
        End While
        B2CCustomerServiceManager.MyInstance.RegisteredServices.Add(GB2CCustomerService.MyInstance)
        B2CCustomerLinkServiceManager.MyInstance.RegisteredServices.Add(GB2CCustomerService.MyInstance)
        Torvozo.CashDeskServices.B2CCustomerServiceManager.MyInstance.RegisteredServices.Add(GB2CCustomerServiceForCashDesk.MyInstance)
        FamilyServiceManager.MyInstance.RegisteredServices.Add(GFamilyService.MyInstance)
        OrderServiceManager.MyInstance.RegisteredServices.Add(GOrderService.MyInstance)
        CurrencyServiceManager.MyInstance.RegisteredServices.Add(GCurrencyService.MyInstance)
        CardServiceManager.MyInstance.RegisteredServices.Add(GCardService.MyInstance)
        LetterServiceManager.MyInstance.RegisteredServices.Add(GLetterService.MyInstance)
        _initOK = True
        Return New Torvozo.Services.ValidationView(True)
    End Function

End Class
