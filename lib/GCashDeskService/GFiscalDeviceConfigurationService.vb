Option Explicit On
Option Strict On

''' <summary>
''' The fiscal device settings of the machine are GDevice's ([FiscalDevice] of GDevice.ini): the
''' communication channel and the device id; a device that is configured is enabled. Only an
''' administrator changes them.
''' </summary>
Public Class GFiscalDeviceConfigurationService
    Inherits FiscalDeviceConfigurationService

    Private Shared _myInstance As GFiscalDeviceConfigurationService
    Public Shared ReadOnly Property MyInstance() As GFiscalDeviceConfigurationService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GFiscalDeviceConfigurationService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function GetFiscalDeviceConfiguration() As FiscalDeviceConfigurationView
        If Not GGlobal.MyGDevice.Init() Then
            Return Nothing
        End If
        Dim params As GDevice.GFiscalDeviceParams = GGlobal.MyGDevice.FiscalDevice.Params
        Return New FiscalDeviceConfigurationView(Guid.NewGuid().ToString(), String.Empty, Torvozo.Services.SettingsLevelEnum.CashDesk, params.CommunicationChannel, params.DeviceId)
    End Function

    Public Overrides Function GetFiscalDeviceConfiguration(levelToUpdate As Torvozo.Services.SettingsLevelEnum) As FiscalDeviceConfigurationView
        Return GetFiscalDeviceConfiguration()
    End Function

    ''' <summary>
    ''' Both the channel and the device id are needed.
    ''' </summary>
    Public Overrides Function ValidateFiscalDeviceConfiguration(FiscalDeviceConfiguration As FiscalDeviceConfigurationView) As FiscalDeviceConfigurationValidationView
        If String.IsNullOrEmpty(FiscalDeviceConfiguration.CommunicationChannel) Then
            Return New FiscalDeviceConfigurationValidationView(FiscalDeviceConfigurationValidationValueEnum.MissingCommunicationChannel)
        End If
        If String.IsNullOrEmpty(FiscalDeviceConfiguration.DeviceId) Then
            Return New FiscalDeviceConfigurationValidationView(FiscalDeviceConfigurationValidationValueEnum.MissingDeviceId)
        End If
        Return New FiscalDeviceConfigurationValidationView(FiscalDeviceConfigurationValidationValueEnum.Valid)
    End Function

    ''' <summary>
    ''' The device works with the channel and id given from now on; they are saved by
    ''' SetFiscalDeviceConfiguration.
    ''' </summary>
    Public Overrides Function InitializeFiscalDevice(login As LoginView, FiscalDeviceConfiguration As FiscalDeviceConfigurationView) As Torvozo.Services.ValidationView
        If Not GGlobal.MyGDevice.Init() Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        GGlobal.MyGDevice.FiscalDevice.Params.CommunicationChannel = FiscalDeviceConfiguration.CommunicationChannel
        GGlobal.MyGDevice.FiscalDevice.Params.DeviceId = FiscalDeviceConfiguration.DeviceId
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' A device with a channel is enabled. The device settings are written at once.
    ''' </summary>
    Public Overrides Function SetFiscalDeviceConfiguration(FiscalDeviceConfiguration As FiscalDeviceConfigurationView) As Torvozo.Services.ValidationView
        If Not GGlobal.MyGDevice.Init() Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        GGlobal.MyGDevice.FiscalDevice.Params.Enabled = Not String.IsNullOrEmpty(FiscalDeviceConfiguration.CommunicationChannel)
        GGlobal.MyGDevice.FiscalDevice.Params.CommunicationChannel = FiscalDeviceConfiguration.CommunicationChannel
        GGlobal.MyGDevice.FiscalDevice.Params.DeviceId = FiscalDeviceConfiguration.DeviceId
        If Not GGlobal.MyGDevice.Save() Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    Public Overrides Function IsFiscalDeviceConfigurationModificationAllowed(login As LoginView) As Torvozo.Services.ValidationView
        Return New Torvozo.Services.ValidationView(GGCashDeskService.MyInstance.Cashier.IsAdmin())
    End Function

    ''' <summary>
    ''' The service dialog of the device's own driver; there is none when no driver is installed.
    ''' </summary>
    Public Overrides Function ShowServiceDialog(windowHandle As IntPtr) As Torvozo.Services.ValidationView
        If Not GGlobal.MyGDevice.Init() OrElse Not GGlobal.MyGDevice.FiscalDevice.IsAvailable Then
            Return New Torvozo.Services.ValidationView(False)
        End If
        GGlobal.MyGDevice.FiscalDevice.Adapter.StartServiceDialog(windowHandle, TorvoZo.FiscalDevices.ServiceLevel.Service)
        Return New Torvozo.Services.ValidationView(True)
    End Function
End Class
