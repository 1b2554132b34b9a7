Option Explicit On
Option Strict On

''' <summary>
''' The configuration of the letters and labels produced for orders, kept in Ini\GCRMService.ini
''' (section Letters): the Crystal report of each letter and of the labels, a path under the
''' install root or a full path.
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

    Public Function GetLetterConfiguration() As LetterConfigurationView Implements ILetterService.GetLetterConfiguration
        Dim ini As GBasic.GConfig = Config()
        Dim view As New LetterConfigurationView()
        Dim value As String = Nothing
        ini.ReadString(_cSection, "ReservationLetterTemplate", "", value)
        view.ReservationLetterTemplate = value
        ini.ReadString(_cSection, "NonconformityLetterTemplate", "", value)
        view.NonconformityLetterTemplate = value
        ini.ReadString(_cSection, "LabelTemplate", "", value)
        view.LabelTemplate = value
        Return view
    End Function

    Public Function SetLetterConfiguration(ByVal letterConfiguration As LetterConfigurationView) As ValidationView Implements ILetterService.SetLetterConfiguration
        Dim ini As GBasic.GConfig = Config()
        Dim ok As Boolean = ini.WriteString(_cSection, "ReservationLetterTemplate", If(letterConfiguration.ReservationLetterTemplate, "")) _
            AndAlso ini.WriteString(_cSection, "NonconformityLetterTemplate", If(letterConfiguration.NonconformityLetterTemplate, "")) _
            AndAlso ini.WriteString(_cSection, "LabelTemplate", If(letterConfiguration.LabelTemplate, ""))
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    ''' <summary>
    ''' The reports of the install root's DesignReport folder that the letter window offers as the
    ''' templates of the letters and labels, by the window's ids.
    ''' </summary>
    Public Function GetLetterConfigurationDefaultTemplates() As AttributeTypeView() Implements ILetterService.GetLetterConfigurationDefaultTemplates
        Return New AttributeTypeView() { _
            New StringAttributeTypeView("RLetter", "RLetter", "DesignReport\ReservationLetter.rpt", AttributeValueRestrictionsEnum.None, 0, 255, CharacterCasingEnum.None), _
            New StringAttributeTypeView("NCLetter", "NCLetter", "DesignReport\NonconformityLetter.rpt", AttributeValueRestrictionsEnum.None, 0, 255, CharacterCasingEnum.None), _
            New StringAttributeTypeView("Label", "Label", "DesignReport\Label.rpt", AttributeValueRestrictionsEnum.None, 0, 255, CharacterCasingEnum.None)}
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
    ''' Each letter or label to produce needs its report (under the install root or a full path), and
    ''' the data export its folder; the first one missing is named.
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
