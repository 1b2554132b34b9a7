Option Explicit On
Option Strict On

''' <summary>
''' The payment terminal settings of the machine are GDevice's ([PaymentTerminal] of GDevice.ini):
''' the terminal is enabled when one is chosen, its Param is the communication channel and Wait
''' says whether a debit is awaited. Only an administrator changes them.
''' </summary>
Public Class GPaymentTerminalConfigurationService
    Inherits PaymentTerminalConfigurationService

    Private Shared _myInstance As GPaymentTerminalConfigurationService
    Public Shared ReadOnly Property MyInstance() As GPaymentTerminalConfigurationService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GPaymentTerminalConfigurationService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function GetPaymentTerminalConfiguration() As PaymentTerminalConfigurationView
        If Not GGlobal.MyGDevice.Init() Then
            Return Nothing
        End If
        Dim pt As GDevice.GPT = GDevice.GPT.FindPT()
        Dim configuration As New PaymentTerminalConfigurationView(Torvozo.Services.SettingsLevelEnum.CashDesk)
        configuration.PaymentTerminalEnabled = pt.PTCode <> ""
        configuration.CommunicationChannel = pt.Param
        configuration.DeviceId = "00"
        configuration.WaitResult = pt.wait
        Return configuration
    End Function

    Public Overrides Function GetPaymentTerminalConfiguration(levelToUpdate As Torvozo.Services.SettingsLevelEnum) As PaymentTerminalConfigurationView
        Return GetPaymentTerminalConfiguration()
    End Function

    ''' <summary>
    ''' A terminal enabled where none was chosen is the built-in (Concert) one; a disabled one is
    ''' no longer started. The device settings are written at once.
    ''' </summary>
    Public Overrides Function SetPaymentTerminalConfiguration(PaymentTerminalConfiguration As PaymentTerminalConfigurationView) As Torvozo.Services.ValidationView
        If Not GGlobal.MyGDevice.Init() Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Dim pt As GDevice.GPT = GDevice.GPT.FindPT()
        If Not PaymentTerminalConfiguration.PaymentTerminalEnabled Then
            pt.PTCode = ""
            pt.Automatic = False
        ElseIf pt.PTCode = "" Then
            pt.PTCode = GDevice.GPaymentTerminal.ConcertPaymentTerminal.Id
        End If
        pt.Param = PaymentTerminalConfiguration.CommunicationChannel
        pt.wait = PaymentTerminalConfiguration.WaitResult
        GDevice.GPT.SavePT(pt)
        If Not GGlobal.MyGDevice.Save() Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    Public Overrides Function IsPaymentTerminalConfigurationModificationAllowed(login As LoginView) As Torvozo.Services.ValidationView
        Return New Torvozo.Services.ValidationView(GGCashDeskService.MyInstance.Cashier.IsAdmin())
    End Function
End Class
