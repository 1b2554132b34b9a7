Option Explicit On
Option Strict On

''' <summary>
''' E-mails of the cash desk (invoices, trace) go through the mail server of the login's company
''' (GData Company: MailServerName, MailServerPort, MailServerLogin, MailServerPwd, MailSSL), from
''' the company's address, as GUI's report mailing sends them.
''' </summary>
Public Class GEMailService
    Implements Torvozo.Services.IEMailService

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
        Return configuration
    End Function

    Public Function GetEMailConfiguration(levelToUpdate As Torvozo.Services.SettingsLevelEnum) As Torvozo.Services.EMailConfigurationView Implements Torvozo.Services.IEMailService.GetEMailConfiguration
        Return GetEMailConfiguration()
    End Function

    Public Function ValidateEMailConfiguration(eMailConfigurationView As Torvozo.Services.EMailConfigurationView) As Torvozo.Services.EMailConfigurationValidationView Implements Torvozo.Services.IEMailService.ValidateEMailConfiguration
        Return Nothing
    End Function

    Public Function SetEMailConfiguration(eMailConfigurationView As Torvozo.Services.EMailConfigurationView) As Torvozo.Services.ValidationView Implements Torvozo.Services.IEMailService.SetEMailConfiguration
        Return Nothing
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
