Option Explicit On
Option Strict On

''' <summary>
''' The configuration of the letters, labels, mails, data export and issuing report produced for
''' orders, kept in Ini\GCRMService.ini (section Letters): whether and when each is produced, the
''' Crystal report of each letter and of the labels, the text of each mail (a path under the
''' install root or a full path), the export folder.
''' </summary>
Public Class GLetterService
    Implements ILetterService

    Private Const _cSection As String = "Letters"

    Private Shared _myInstance As GLetterService
    Public Shared ReadOnly Property MyInstance() As GLetterService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GLetterService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
    End Sub

    Private Shared Function Config() As GBasic.GConfig
        Return New GBasic.GConfig(GGlobal.MyGBasic.ConcatDirectoryFile(GGlobal.MyGBasic.GPath, "Ini\GCRMService.ini"))
    End Function

    ''' <summary>
    ''' Each setting of the configuration under its name (an enumeration by its value's name); a
    ''' setting not written keeps the default of a new configuration.
    ''' </summary>
    Public Function GetLetterConfiguration() As LetterConfigurationView Implements ILetterService.GetLetterConfiguration
        Dim ini As GBasic.GConfig = Config()
        Dim view As New LetterConfigurationView()
        For Each setting As System.Reflection.PropertyInfo In Settings()
            Dim value As String = Nothing
            ini.ReadString(_cSection, setting.Name, "", value)
            If String.IsNullOrEmpty(value) Then Continue For
            If setting.PropertyType.IsEnum Then
                setting.SetValue(view, [Enum].Parse(setting.PropertyType, value), Nothing)
            Else
                setting.SetValue(view, Convert.ChangeType(value, setting.PropertyType, System.Globalization.CultureInfo.InvariantCulture), Nothing)
            End If
        Next
        Return view
    End Function

    Public Function SetLetterConfiguration(ByVal letterConfiguration As LetterConfigurationView) As ValidationView Implements ILetterService.SetLetterConfiguration
        Dim ini As GBasic.GConfig = Config()
        Dim ok As Boolean = True
        For Each setting As System.Reflection.PropertyInfo In Settings()
            ok = ok AndAlso ini.WriteString(_cSection, setting.Name, Convert.ToString(setting.GetValue(letterConfiguration, Nothing), System.Globalization.CultureInfo.InvariantCulture))
        Next
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    Private Shared Function Settings() As System.Reflection.PropertyInfo()
        Return GetType(LetterConfigurationView).GetProperties(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.DeclaredOnly)
    End Function

    ''' <summary>
    ''' The templates of the install root's DesignReport folder that the letter window offers for the
    ''' letters, labels and mails, by the window's ids.
    ''' </summary>
    Public Function GetLetterConfigurationDefaultTemplates() As AttributeTypeView() Implements ILetterService.GetLetterConfigurationDefaultTemplates
        Return New AttributeTypeView() { _
            New StringAttributeTypeView("RLetter", "RLetter", "DesignReport\ReservationLetter.rpt", AttributeValueRestrictionsEnum.None, 0, 255, CharacterCasingEnum.None), _
            New StringAttributeTypeView("NCLetter", "NCLetter", "DesignReport\NonconformityLetter.rpt", AttributeValueRestrictionsEnum.None, 0, 255, CharacterCasingEnum.None), _
            New StringAttributeTypeView("Label", "Label", "DesignReport\Label.rpt", AttributeValueRestrictionsEnum.None, 0, 255, CharacterCasingEnum.None), _
            New StringAttributeTypeView("RMail", "RMail", "DesignReport\ReservationMail.dot", AttributeValueRestrictionsEnum.None, 0, 255, CharacterCasingEnum.None), _
            New StringAttributeTypeView("NCMail", "NCMail", "DesignReport\NonconformityMail.dot", AttributeValueRestrictionsEnum.None, 0, 255, CharacterCasingEnum.None)}
    End Function

    ''' <summary>
    ''' The letter configuration belongs to the order management: a cashier without that right may
    ''' not change it.
    ''' </summary>
    Public Function IsLetterConfigurationModificationAllowed(ByVal login As LoginView) As ValidationView Implements ILetterService.IsLetterConfigurationModificationAllowed
        Dim cashier As GData.GCashier = GData.GDataProxy.GetCashier(If(login Is Nothing, Nothing, login.UserId))
        If cashier Is Nothing OrElse Not cashier.Allow("SCRMOrderManagement") Then
            Return New ValidationView(False, GGlobal.MyGBasic.Error.message.Message)
        End If
        Return New ValidationView(True)
    End Function

    ''' <summary>
    ''' Each letter, label, delivery or nonconformity mail to produce needs its template (under the
    ''' install root or a full path), and the data export its folder; the first one missing is named.
    ''' </summary>
    Public Function ValidateLetterConfiguration(ByVal letterConfiguration As LetterConfigurationView) As LetterConfigurationValidationView Implements ILetterService.ValidateLetterConfiguration
        Dim view As New LetterConfigurationValidationView()
        Dim path As String = Nothing
        If letterConfiguration.ProduceReservationLetter AndAlso Not TemplateExists(letterConfiguration.ReservationLetterTemplate, path) Then
            view.Value = LetterConfigurationValidationValueEnum.ReservationLetterTemplateIsNotValid
        ElseIf letterConfiguration.ProduceNonconformityLetter AndAlso Not TemplateExists(letterConfiguration.NonconformityLetterTemplate, path) Then
            view.Value = LetterConfigurationValidationValueEnum.NonconformityLetterTemplateIsNotValid
        ElseIf letterConfiguration.ProduceLabel AndAlso Not TemplateExists(letterConfiguration.LabelTemplate, path) Then
            view.Value = LetterConfigurationValidationValueEnum.LabelTemplateIsNotValid
        ElseIf letterConfiguration.ProduceReservationMail AndAlso Not TemplateExists(letterConfiguration.ReservationMailTemplate, path) Then
            view.Value = LetterConfigurationValidationValueEnum.ReservationMailTemplateIsNotValid
        ElseIf letterConfiguration.ProduceNonConformityMail AndAlso Not TemplateExists(letterConfiguration.NonConformityMailTemplate, path) Then
            view.Value = LetterConfigurationValidationValueEnum.NonconformityMailTemplateIsNotValid
        ElseIf letterConfiguration.ProduceDataExport AndAlso Not System.IO.Directory.Exists(If(letterConfiguration.FilePathDataExport, "")) Then
            view.Value = LetterConfigurationValidationValueEnum.FilePathDataExportIsNotValid
            view.Message = letterConfiguration.FilePathDataExport
        End If
        If path IsNot Nothing Then view.Message = New System.IO.FileNotFoundException(Nothing, path).Message
        Return view
    End Function

    ' The report of a template as the order letters load it; path is the file looked for.
    Private Shared Function TemplateExists(ByVal template As String, ByRef path As String) As Boolean
        path = System.IO.Path.Combine(GGlobal.MyGBasic.GPath, If(template, ""))
        If System.IO.File.Exists(path) Then
            path = Nothing
            Return True
        End If
        Return False
    End Function

End Class
