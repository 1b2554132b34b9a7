' Finds web cash desks and builds the service client for the 370 contract from each company's
' configuration. Each public overload passes its own match to the private predicate-based
' GetWebCashDesk. That method gets the company's config through GetConfig and returns the first
' matching desk. The overload then turns a missing desk into an exception that carries the lookup
' key. GetContractorService joins a desk with its company's configured URL and credentials. A
' company whose config is missing or not of the 370 type yields no desk.
Imports GDta.GDeclaration
Imports GDta.GDTAPersist
Imports GWSDTACommon
Imports GWSDTAService

Friend Class GDataProxy
    ''' <summary>
    ''' The cash desk number is compared as a zero-padded string: 7 matches "07", while 123 stays
    ''' "123". Only this overload trims CompanyCode, so " AB " finds a desk stored as "AB" here but
    ''' not in the other overloads.
    ''' </summary>
    Public Shared Function GetWebCashDesk(ByVal CompanyCode As String, ByVal Domain As Integer, ByVal CashDeskNumber As Integer) As WebCashDesk370
        Dim webCashDesk = GetWebCashDesk(CompanyCode, Function(w) _
            w.CompanyCode = CompanyCode.Trim AndAlso
            w.ContractorId = Domain AndAlso
            w.TicketSellerId = CashDeskNumber.ToString("00"))

        If webCashDesk Is Nothing Then
            Throw New Exception(GLogMaker.GetStateWithId("WebCashDesk not found", String.Format("{0}-{1}-{2}", CompanyCode, Domain, CashDeskNumber)))
        End If

        Return webCashDesk
    End Function

    Public Shared Function GetWebCashDesk(ByVal CompanyCode As String) As WebCashDesk370
        Dim webCashDesk = GetWebCashDesk(CompanyCode, Function(w) w.CompanyCode = CompanyCode)

        If webCashDesk Is Nothing Then
            Throw New Exception(GLogMaker.GetStateWithId("WebCashDesk not found", CompanyCode))
        End If

        Return webCashDesk
    End Function

    Public Shared Function GetWebCashDesk(ByVal CompanyCode As String, ByVal Code As String) As WebCashDesk370
        Dim webCashDesk = GetWebCashDesk(CompanyCode, Function(w)
                                                          Return w.CompanyCode = CompanyCode AndAlso
                                                                 w.TicketSellerId = Code
                                                      End Function)
        If webCashDesk Is Nothing Then
            Throw New Exception(GLogMaker.GetStateWithId("WebCashDesk not found", String.Format("{0}-{1}", CompanyCode, Code)))
        End If

        Return webCashDesk
    End Function

    Public Shared Function GetContractorService(ByVal webCashDesk As WebCashDesk370) As ContractorService
        ' This calls the shared GetConfig directly, not the private check. A missing config
        ' therefore causes a NullReferenceException, and a config of another type causes an
        ' InvalidCastException.
        Return New ContractorService() With _
        {
            .Url = DirectCast(Global.GWSDTAService.GDataProxy.GetConfig(webCashDesk.CompanyCode), Config370).Url,
            .AuthenticationHeaderValue = New AuthenticationHeader() With _
            {
                .ContractorId = webCashDesk.ContractorId.ToString(),
                .ClientId = webCashDesk.ClientID,
                .UserName = webCashDesk.UserName,
                .Password = webCashDesk.Password
            }
        }
    End Function

    Private Shared Function GetConfig(ByVal CompanyCode As String) As Config370
        Dim config = Global.GWSDTAService.GDataProxy.GetConfig(CompanyCode)

        ' The exact type comparison also rejects classes derived from Config370.
        If config Is Nothing OrElse Not config.ACType = GDta.GDeclaration.EControlType.WSDTr370 OrElse Not config.[GetType] Is GetType(Config370) Then
            Return Nothing
        End If

        Return DirectCast(config, Config370)
    End Function

    Private Shared Function GetWebCashDesk(ByVal CompanyCode As String, ByVal Predicate As Func(Of WebCashDesk370, Boolean)) As WebCashDesk370
        Dim config = GetConfig(CompanyCode)

        If config Is Nothing Then
            Return Nothing
        End If

        Return config.WebCashDesks.OfType(Of WebCashDesk370).FirstOrDefault(Predicate)
    End Function

    Private Sub New()
    End Sub
End Class
