' Startup validation of 370-type configurations, plus lookup of web cash desks and construction of
' a configured ContractorService client from the per-company configuration. GApplication.Start
' walks the supplied configs and logs a warning for each 370 config with no web cash desks or with
' a bad URL, and it logs one information entry only if all 370 configs passed. The GetWebCashDesk
' overloads fetch the company's config through GWSDTAService.GDataProxy.GetConfig and return the
' first desk in its WebCashDesks that matches, or throw. GetContractorService takes such a desk
' and pairs the config URL with that desk's credentials.
Imports GWSDTAService.GLogMaker
Imports GBasic
Imports GDta.GDeclaration
Imports GDta
Imports GDta.GConfig
Imports GWSDTACommon

Public Class GApplication
    Implements GWSDTAService.IApplication

    ''' <summary>
    ''' Created eagerly, and the constructor is private, so GetApplication hands out this same
    ''' instance; the Nothing check only matters if this class clears the field.
    ''' </summary>
    Private Shared application As New GApplication

    Private Sub New()
    End Sub

    Public Shared Function GetApplication() As GWSDTAService.IApplication
        If application Is Nothing Then application = New GApplication()
        Return application
    End Function

    ''' <summary>
    ''' Start never throws or stops on bad configs; it only writes audit log entries, and configs of
    ''' any other ACType are skipped.
    ''' </summary>
    Public Sub Start(ByVal configs As List(Of GDta.GConfig), ByVal mdb As GBasic.GMDB, ByVal logMaker As GWSDTAService.GLogMaker) Implements GWSDTAService.IApplication.Start
        Dim error370 As Boolean = False
        Dim init370 As Boolean = False
        For Each config As GDta.GConfig In configs
            If config.ACType = EControlType.mas370 Then
                init370 = True
                ' This implicit narrowing relies on a mas370 ACType meaning the object really is a
                ' G370Config; otherwise the conversion throws at runtime.
                Dim config370 As G370Config = config
                If config370.WebCashDesks Is Nothing OrElse config370.WebCashDesks.Count = 0 Then
                    logMaker.AddNewSystemAuditLog(ELogType.Warning, "Application_Start: [370] No webCashDesk found (CompanyCode=" & config.CompanyCode.Value & ")", mdb)
                    error370 = True
                End If
                ' Both checks run for each config, so one config can log both warnings.
                ' Absolute rejects relative strings such as "svc/path".
                If String.IsNullOrEmpty(config370.Url.Value) OrElse Not Uri.IsWellFormedUriString(config370.Url.Value, UriKind.Absolute) Then
                    logMaker.AddNewSystemAuditLog(ELogType.Warning, "Application_Start: [370] Invalid URL (CompanyCode=" & config.CompanyCode.Value & ", URL='" & config370.Url.Value & "')", mdb)
                    error370 = True
                End If
                config370 = Nothing
            End If
        Next
        ' With no 370 configs, init370 stays False and nothing is logged; with two 370 configs
        ' where one has a relative URL, error370 is True and the success entry is skipped.
        If init370 And Not error370 Then logMaker.AddNewSystemAuditLog(GDta.GDeclaration.ELogType.Information, "Application_Start: [370] System initialized", mdb)
    End Sub

End Class

Friend Class GDataProxy

    ''' <summary>
    ''' Only a desk whose CashDeskId is -1 qualifies, so among several desks with the same company
    ''' and ContractorId the first with -1 wins.
    ''' </summary>
    Public Shared Function GetWebCashDesk(ByVal CompanyCode As String, ByVal Domain As Integer) As GDta.G370WebCashDesk
        Dim config As GDta.GConfig = GWSDTAService.GDataProxy.GetConfig(CompanyCode)
        If config IsNot Nothing AndAlso config.ACType = EControlType.mas370 Then
            Dim config370 As GDta.G370Config = config
            If config370.WebCashDesks IsNot Nothing Then
                Dim webCashDesk As GDta.G370WebCashDesk
                For Each webCashDesk In config370.WebCashDesks
                    If webCashDesk.CompanyCode.Value = CompanyCode And webCashDesk.ContractorId = Domain And webCashDesk.CashDeskId = -1 Then Return webCashDesk
                Next
            End If
            config370 = Nothing
        End If
        ' Also reached when the config is missing or not 370; the id in the message joins the
        ' keys, e.g. company "A1" and domain 5 give "A1-5".
        Throw New Exception(GetStateWithId("WebCashDesk not found", CompanyCode & "-" & Domain.ToString))
    End Function

    ''' <summary>
    ''' CashNum is matched as text against TicketSellerId, so 7 matches "7" but not "07".
    ''' </summary>
    Public Shared Function GetWebCashDesk(ByVal CompanyCode As String, ByVal Domain As Integer, ByVal CashNum As Integer) As GDta.G370WebCashDesk
        Dim config As GDta.GConfig = GWSDTAService.GDataProxy.GetConfig(CompanyCode)
        If config IsNot Nothing AndAlso config.ACType = EControlType.mas370 Then
            Dim config370 As GDta.G370Config = config
            If config370.WebCashDesks IsNot Nothing Then
                Dim webCashDesk As GDta.G370WebCashDesk
                For Each webCashDesk In config370.WebCashDesks
                    If webCashDesk.CompanyCode.Value = CompanyCode And _
                       webCashDesk.ContractorId = Domain AndAlso _
                       webCashDesk.TicketSellerId.Value = CashNum.ToString Then Return webCashDesk
                Next
            End If
            config370 = Nothing
        End If
        Throw New Exception(GetStateWithId("WebCashDesk not found", CompanyCode & "-" & Domain.ToString & "-" & CashNum.ToString))
    End Function

    ''' <summary>
    ''' Ignores contractor and seller, so with several desks for the company the result depends only
    ''' on list order.
    ''' </summary>
    Public Shared Function GetWebCashDesk(ByVal CompanyCode As String) As GDta.G370WebCashDesk
        Dim config As GDta.GConfig = GWSDTAService.GDataProxy.GetConfig(CompanyCode)
        If config IsNot Nothing AndAlso config.ACType = EControlType.mas370 Then
            Dim config370 As GDta.G370Config = config
            If config370.WebCashDesks IsNot Nothing Then
                Dim webCashDesk As GDta.G370WebCashDesk
                For Each webCashDesk In config370.WebCashDesks
                    If webCashDesk.CompanyCode.Value = CompanyCode Then Return webCashDesk
                Next
            End If
            config370 = Nothing
        End If
        Throw New Exception(GetStateWithId("WebCashDesk not found", CompanyCode))
    End Function

    ''' <summary>
    ''' The code is compared directly with TicketSellerId, with no conversion, unlike the CashNum
    ''' overload.
    ''' </summary>
    Public Shared Function GetWebCashDesk(ByVal CompanyCode As String, ByVal code As String) As GDta.G370WebCashDesk
        Dim config As GDta.GConfig = GWSDTAService.GDataProxy.GetConfig(CompanyCode)
        If config IsNot Nothing AndAlso config.ACType = EControlType.mas370 Then
            Dim config370 As GDta.G370Config = config
            If config370.WebCashDesks IsNot Nothing Then
                Dim webCashDesk As GDta.G370WebCashDesk
                For Each webCashDesk In config370.WebCashDesks
                    If webCashDesk.CompanyCode.Value = CompanyCode And webCashDesk.TicketSellerId.Value = code Then Return webCashDesk
                Next
            End If
            config370 = Nothing
        End If
        Throw New Exception(GetStateWithId("WebCashDesk not found", CompanyCode & "-" & code))
    End Function

    ''' <summary>
    ''' Reads the config again by the desk's company; if that config is missing or not a G370Config,
    ''' the cast or the Url access throws.
    ''' </summary>
    Public Shared Function GetContractorService(ByVal webCashDesk As GDta.G370WebCashDesk) As GWSDTACommon.ContractorService
        Dim contractorService As New GWSDTACommon.ContractorService
        contractorService.Url = CType(GWSDTAService.GDataProxy.GetConfig(webCashDesk.CompanyCode.Value), GDta.G370Config).Url.Value
        contractorService.AuthenticationHeaderValue = New GWSDTACommon.AuthenticationHeader
        With contractorService.AuthenticationHeaderValue
            ' ContractorId is numeric on the desk but the header takes it as text.
            .ContractorId = webCashDesk.ContractorId.ToString
            .ClientId = webCashDesk.ClientID.Value
            .UserName = webCashDesk.UserName.Value
            .Password = webCashDesk.Password.Value
        End With
        Return contractorService
    End Function

    ''' <summary>
    ''' Private constructor: the class is used only through its shared functions.
    ''' </summary>
    Private Sub New()
    End Sub

End Class
