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

    Public Function GetLetterConfigurationDefaultTemplates() As AttributeTypeView() Implements ILetterService.GetLetterConfigurationDefaultTemplates
        Return Nothing
    End Function

    Public Function IsLetterConfigurationModificationAllowed(ByVal login As LoginView) As ValidationView Implements ILetterService.IsLetterConfigurationModificationAllowed
        Return Nothing
    End Function

    Public Function ValidateLetterConfiguration(ByVal letterConfiguration As LetterConfigurationView) As LetterConfigurationValidationView Implements ILetterService.ValidateLetterConfiguration
        Return Nothing
    End Function

End Class
