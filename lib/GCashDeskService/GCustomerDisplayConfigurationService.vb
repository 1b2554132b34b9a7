Option Explicit On
Option Strict On

''' <summary>
''' The customer display of the machine is GDevice's ([Display] of GDevice.ini): the cash desk
''' drives the KC350 pole display, on the port of Param, and shows Message at the end of a
''' transaction. Only an administrator changes it.
''' </summary>
Public Class GCustomerDisplayConfigurationService
    Inherits CustomerDisplayConfigurationService

    Private Shared _myInstance As GCustomerDisplayConfigurationService
    Public Shared ReadOnly Property MyInstance() As GCustomerDisplayConfigurationService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GCustomerDisplayConfigurationService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function GetCustomerDisplayConfiguration() As CustomerDisplayConfigurationView
        If Not GGlobal.MyGDevice.Init() Then
            Return Nothing
        End If
        Dim display As New GDevice.GDisplay()
        Dim configuration As New CustomerDisplayConfigurationView(Torvozo.Services.SettingsLevelEnum.CashDesk)
        configuration.CustomerDisplayEnabled = GGlobal.MyGDevice.FindDisplay(display) AndAlso display.DisplayType.Code = GDevice.GDeclaration.EDisplayType.EDTKC350
        configuration.DisplayType = CustomerDisplayTypeEnum.TorvozoKC350DN
        configuration.CommunicationChannel = display.Param
        configuration.EndTransactionMessageLine1 = display.Message
        Return configuration
    End Function

    Public Overrides Function GetCustomerDisplayConfiguration(levelToUpdate As Torvozo.Services.SettingsLevelEnum) As CustomerDisplayConfigurationView
        Return GetCustomerDisplayConfiguration()
    End Function

    Public Overrides Function GetCustomerDisplayTypes() As Torvozo.Services.ListItemView()
        Return New Torvozo.Services.ListItemView() {New Torvozo.Services.ListItemView(CustomerDisplayTypeEnum.TorvozoKC350DN.ToString(), "KC350")}
    End Function

    ''' <summary>
    ''' The serial ports of the machine.
    ''' </summary>
    Public Overrides Function GetCustomerDisplayConfigurationPorts(DisplayType As CustomerDisplayTypeEnum) As Torvozo.Services.ListItemView()
        Dim ports As New List(Of Torvozo.Services.ListItemView)()
        For Each port As String In System.IO.Ports.SerialPort.GetPortNames()
            ports.Add(New Torvozo.Services.ListItemView(port, port))
        Next
        Return ports.ToArray()
    End Function

    ''' <summary>
    ''' An enabled display needs its port.
    ''' </summary>
    Public Overrides Function ValidateCustomerDisplayConfiguration(CustomerDisplayConfiguration As CustomerDisplayConfigurationView) As CustomerDisplayConfigurationValidationView
        If CustomerDisplayConfiguration.CustomerDisplayEnabled AndAlso String.IsNullOrEmpty(CustomerDisplayConfiguration.CommunicationChannel) Then
            Return New CustomerDisplayConfigurationValidationView(CustomerDisplayConfigurationValidationValueEnum.BadCommunicationChannel)
        End If
        Return New CustomerDisplayConfigurationValidationView(CustomerDisplayConfigurationValidationValueEnum.Valid)
    End Function

    ''' <summary>
    ''' Starts the display's driver on the port given and clears the display.
    ''' </summary>
    Public Overrides Function InitializeCustomerDisplay(login As LoginView, CustomerDisplayConfiguration As CustomerDisplayConfigurationView) As Torvozo.Services.ValidationView
        If Not CustomerDisplayConfiguration.CustomerDisplayEnabled Then
            Return New Torvozo.Services.ValidationView(True)
        End If
        Dim display As New GDevice.GDisplay()
        display.ExistDisplay = True
        display.DisplayType.Code = GDevice.GDeclaration.EDisplayType.EDTKC350
        display.Param = CustomerDisplayConfiguration.CommunicationChannel
        Using driver As GDevice.GDisplayDriver = GDriverFactory.GDisplayFactory.CreateDisplayDriver(display)
            If Not driver.Init() OrElse Not driver.Clear() Then
                Return New Torvozo.Services.ValidationView(False, GetExceptionString())
            End If
        End Using
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' The device settings are written at once.
    ''' </summary>
    Public Overrides Function SetCustomerDisplayConfiguration(CustomerDisplayConfiguration As CustomerDisplayConfigurationView) As Torvozo.Services.ValidationView
        If Not GGlobal.MyGDevice.Init() Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Dim display As New GDevice.GDisplay()
        display.ExistDisplay = CustomerDisplayConfiguration.CustomerDisplayEnabled
        display.DisplayType.Code = GDevice.GDeclaration.EDisplayType.EDTKC350
        display.DisplayType.Label.Value = "KC350"
        display.Param = CustomerDisplayConfiguration.CommunicationChannel
        display.Message = CustomerDisplayConfiguration.EndTransactionMessageLine1
        GGlobal.MyGDevice.AddNewDisplay(display)
        If Not GGlobal.MyGDevice.Save() Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    Public Overrides Function IsCustomerDisplayConfigurationModificationAllowed(login As LoginView) As Torvozo.Services.ValidationView
        Return New Torvozo.Services.ValidationView(GGCashDeskService.MyInstance.Cashier.IsAdmin())
    End Function
End Class
