''' <summary>
''' Builds a company's HS2 communication view by copying its host, port, issuer, receiver and
''' day-change settings from the shared config lookup, which must return a ConfigHS2 or the cast
''' fails.
''' </summary>
Friend Class GDataProxy
    Public Shared Function GetComView(ByVal CompanyCode As String) As GDTASaleAPI.ACHandShake.AccessControlCommunicationView
        Dim result As New GDTASaleAPI.ACHandShake.AccessControlCommunicationView
        Dim cf As GDta.GDTAPersist.ConfigHS2 = DirectCast(GWSDTAService.GDataProxy.GetConfig(CompanyCode), GDta.GDTAPersist.ConfigHS2)
        result.ServerName = cf.HostName
        result.ServerPort = cf.PortNumber
        result.IssuerID = cf.IssuerId
        result.ReceiverID = cf.ReceiverId
        result.DayChange = cf.DayChange
        cf = Nothing

        Return result
    End Function

    Private Sub New()
    End Sub
End Class
