Option Explicit On
Option Strict On

''' <summary>
''' E-mails of the cash desk (invoices, trace) go through the mail server of the login's company
''' (GData Company: MailServerName, MailServerPort, MailServerLogin, MailServerPwd, MailSSL), from
''' the company's address, as GUI's report mailing sends them; the trace goes to the feedback
''' address of the cash desk's settings ([EMail] Feedback of LocalIni\&lt;season&gt;\GUISale.ini).
''' </summary>
Public Class GEMailService
    Implements Torvozo.Services.IEMailService

    Private Enum LocalizationEnum As Integer
        MissingSMTPServer
        MissingPassword
        MissingEMailAddressShipper
        MissingEMailAddressFeedback
    End Enum

    Private Const _cLocalizationDomain As Integer = 14

    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function

    Private Shared Function CashDeskSettings() As GBasic.GConfig
        Return New GBasic.GConfig(System.IO.Path.Combine(System.IO.Path.Combine(System.IO.Path.Combine(GGlobal.MyGBasic.GLocalPath, "LocalIni"), GGlobal.MyGBasic.ActiveSeasonCode), "GUISale.ini"))
    End Function

    Private Shared _myInstance As GEMailService
    Public Shared ReadOnly Property MyInstance() As GEMailService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GEMailService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
    End Sub

    Public Function GetEMailConfiguration() As Torvozo.Services.EMailConfigurationView Implements Torvozo.Services.IEMailService.GetEMailConfiguration
        Dim company As GData.GCompany = GGCashDeskService.MyInstance.Company
        Dim configuration As New Torvozo.Services.EMailConfigurationView(Torvozo.Services.SettingsLevelEnum.Company)
        configuration.SMTPServerAddress = company.MailServerName.Value
        configuration.SMTPPortNumber = company.MailServerPort
        configuration.Login = company.MailServerLogin.Value
        configuration.Password = company.MailServerPwd.Value
        configuration.UseSSLEncryption = company.MailSSL.Value
        configuration.ShipperAddress = company.Mail.Value
        Dim feedback As String = Nothing
        CashDeskSettings().ReadString("EMail", "Feedback", "", feedback)
        configuration.FeedbackEMailAddress = feedback
        Return configuration
    End Function

    Public Function GetEMailConfiguration(levelToUpdate As Torvozo.Services.SettingsLevelEnum) As Torvozo.Services.EMailConfigurationView Implements Torvozo.Services.IEMailService.GetEMailConfiguration
        Return GetEMailConfiguration()
    End Function

    ''' <summary>
    ''' A server, a password with the account, and a shipper address are needed; the addresses
    ''' given must be addresses.
    ''' </summary>
    Public Function ValidateEMailConfiguration(eMailConfigurationView As Torvozo.Services.EMailConfigurationView) As Torvozo.Services.EMailConfigurationValidationView Implements Torvozo.Services.IEMailService.ValidateEMailConfiguration
        If String.IsNullOrWhiteSpace(eMailConfigurationView.SMTPServerAddress) Then
            Return New Torvozo.Services.EMailConfigurationValidationView(Torvozo.Services.EMailConfigurationValidationValueEnum.MissingSMTPServer, FindMessage(LocalizationEnum.MissingSMTPServer))
        ElseIf Not String.IsNullOrEmpty(eMailConfigurationView.Login) AndAlso String.IsNullOrEmpty(eMailConfigurationView.Password) Then
            Return New Torvozo.Services.EMailConfigurationValidationView(Torvozo.Services.EMailConfigurationValidationValueEnum.MissingPassword, FindMessage(LocalizationEnum.MissingPassword))
        ElseIf Not Torvozo.Helpers.EMailHelper.IsEmailAddress(eMailConfigurationView.ShipperAddress) Then
            Return New Torvozo.Services.EMailConfigurationValidationView(Torvozo.Services.EMailConfigurationValidationValueEnum.MissingEMailAddressShipper, FindMessage(LocalizationEnum.MissingEMailAddressShipper))
        ElseIf Not String.IsNullOrEmpty(eMailConfigurationView.FeedbackEMailAddress) AndAlso Not Torvozo.Helpers.EMailHelper.IsEmailAddress(eMailConfigurationView.FeedbackEMailAddress) Then
            Return New Torvozo.Services.EMailConfigurationValidationView(Torvozo.Services.EMailConfigurationValidationValueEnum.MissingEMailAddressFeedback, FindMessage(LocalizationEnum.MissingEMailAddressFeedback))
        End If
        Return New Torvozo.Services.EMailConfigurationValidationView(Torvozo.Services.EMailConfigurationValidationValueEnum.Valid, String.Empty)
    End Function

    ''' <summary>
    ''' The server settings become the company's, as GUIData's company window saves them; the
    ''' feedback address the cash desk's.
    ''' </summary>
    Public Function SetEMailConfiguration(eMailConfigurationView As Torvozo.Services.EMailConfigurationView) As Torvozo.Services.ValidationView Implements Torvozo.Services.IEMailService.SetEMailConfiguration
        Dim validation As Torvozo.Services.EMailConfigurationValidationView = ValidateEMailConfiguration(eMailConfigurationView)
        If validation.Value <> Torvozo.Services.EMailConfigurationValidationValueEnum.Valid Then
            Return New Torvozo.Services.ValidationView(False, validation.Message)
        End If
        Dim company As GData.GCompany = GGCashDeskService.MyInstance.Company
        company.MailServerName.Value = eMailConfigurationView.SMTPServerAddress
        company.MailServerPort = eMailConfigurationView.SMTPPortNumber
        company.MailServerLogin.Value = eMailConfigurationView.Login
        company.MailServerPwd.Value = eMailConfigurationView.Password
        company.MailSSL.Value = eMailConfigurationView.UseSSLEncryption
        company.Mail.Value = eMailConfigurationView.ShipperAddress
        If Not company.Update(True) OrElse Not CashDeskSettings().WriteString("EMail", "Feedback", If(eMailConfigurationView.FeedbackEMailAddress, "")) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    Public Function IsEMailConfigurationModificationAllowed(login As Torvozo.Services.LoginView) As Torvozo.Services.ValidationView Implements Torvozo.Services.IEMailService.IsEMailConfigurationModificationAllowed
        Return Nothing
    End Function

    ''' <summary>
    ''' Port 0 leaves the port to the SMTP default; with no login the machine's credentials are
    ''' sent. A mail the server refuses throws, as the callers expect. The body is never null (Mono's
    ''' SmtpClient needs one beside attachments).
    ''' </summary>
    Public Function SendEMail(eMailConfigurationView As Torvozo.Services.EMailConfigurationView, eMail As Torvozo.Services.EMailView) As Torvozo.Services.ValidationView Implements Torvozo.Services.IEMailService.SendEMail
        Using message As New System.Net.Mail.MailMessage()
            message.From = New System.Net.Mail.MailAddress(eMailConfigurationView.ShipperAddress, eMail.DisplayNameFrom)
            message.To.Add(eMail.AddressTo)
            message.Subject = eMail.Subject
            message.Body = If(eMail.Body, String.Empty)
            message.IsBodyHtml = eMail.IsBodyHtml
            If eMail.Attachments IsNot Nothing Then
                For Each attachment As String In eMail.Attachments
                    message.Attachments.Add(New System.Net.Mail.Attachment(attachment))
                Next
            End If
            Dim client As System.Net.Mail.SmtpClient
            If eMailConfigurationView.SMTPPortNumber = 0 Then
                client = New System.Net.Mail.SmtpClient(eMailConfigurationView.SMTPServerAddress)
            Else
                client = New System.Net.Mail.SmtpClient(eMailConfigurationView.SMTPServerAddress, eMailConfigurationView.SMTPPortNumber)
            End If
            If String.IsNullOrEmpty(eMailConfigurationView.Login) Then
                client.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials
            Else
                client.Credentials = New System.Net.NetworkCredential(eMailConfigurationView.Login, eMailConfigurationView.Password)
            End If
            client.EnableSsl = eMailConfigurationView.UseSSLEncryption
            client.Send(message)
        End Using
        Return New Torvozo.Services.ValidationView(True)
    End Function
End Class
