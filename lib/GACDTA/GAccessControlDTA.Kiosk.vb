Namespace GACDTA

    ''' <summary>What the ticket kiosk (GAutomat) asks of the DTA services.</summary>
    Partial Public Class GAccessControlDTA

        ''' <summary>
        ''' The notifications of the configuration service for this point of sale valid at
        ''' timestamp: Nothing when the call fails, an empty array when there are none.
        ''' </summary>
        Public Function GetNotification(ByVal timestamp As Date) As ConfigurationService.Notification()
            Try
                Dim c As GNotificationConfig = GDataProxy.GetNotificationConfig()
                If c Is Nothing Then Return Nothing
                Dim criteria As New ConfigurationService.NotificationSearchCriteria
                criteria.Recipient = c.ShortName
                criteria.ValidAt = timestamp
                Dim notifs As ConfigurationService.Notification() = GetConfigurationService().GetNotifications(criteria)
                If notifs Is Nothing Then Return New ConfigurationService.Notification() {}
                Return notifs
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class

End Namespace
