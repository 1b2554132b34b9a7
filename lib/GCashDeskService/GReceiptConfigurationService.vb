Option Explicit On
Option Strict On

''' <summary>
''' The receipts of the cash desk are printed on demand on GDevice's invoicing printer
''' ([WinPrinters] Invoicing of GDevice.ini), one of the printers installed on the machine. Only an
''' administrator changes it.
''' </summary>
Public Class GReceiptConfigurationService
    Inherits ReceiptConfigurationService

    Private Shared _myInstance As GReceiptConfigurationService
    Public Shared ReadOnly Property MyInstance() As GReceiptConfigurationService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GReceiptConfigurationService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Private Shared Function NewReceipt(printerName As String) As ReceiptView
        Dim receipt As New ReceiptView()
        receipt.Printer = New Torvozo.Services.ListItemView(printerName, printerName)
        receipt.NumberOfCopies = 1
        Return receipt
    End Function

    ''' <summary>
    ''' One receipt on demand when an invoicing printer is set, none otherwise.
    ''' </summary>
    Public Overrides Function GetReceiptConfiguration() As ReceiptConfigurationView
        If Not GGlobal.MyGDevice.Init() Then
            Return Nothing
        End If
        Dim configuration As New ReceiptConfigurationView(Torvozo.Services.SettingsLevelEnum.CashDesk)
        configuration.AutomaticReceipts = New ReceiptView() {}
        Dim printerName As String = GGlobal.MyGDevice.FindIWinPrinter()
        If String.IsNullOrEmpty(printerName) Then
            configuration.OnDemandReceipts = New ReceiptView() {}
        Else
            configuration.OnDemandReceipts = New ReceiptView() {NewReceipt(printerName)}
        End If
        configuration.Comment = String.Empty
        Return configuration
    End Function

    Public Overrides Function GetReceiptConfiguration(levelToUpdate As Torvozo.Services.SettingsLevelEnum) As ReceiptConfigurationView
        Return GetReceiptConfiguration()
    End Function

    ''' <summary>
    ''' Receipts are printed on demand only, each on a printer.
    ''' </summary>
    Public Overrides Function ValidateReceiptConfiguration(receiptConfiguration As ReceiptConfigurationView) As ReceiptConfigurationValidationView
        If receiptConfiguration.AutomaticReceipts IsNot Nothing AndAlso receiptConfiguration.AutomaticReceipts.Length > 0 Then
            Return New ReceiptConfigurationValidationView(ReceiptConfigurationValidationValueEnum.BadAutomaticReceipt)
        End If
        If receiptConfiguration.OnDemandReceipts IsNot Nothing Then
            For Each receipt As ReceiptView In receiptConfiguration.OnDemandReceipts
                If receipt.Printer Is Nothing OrElse String.IsNullOrEmpty(receipt.Printer.Id) Then
                    Return New ReceiptConfigurationValidationView(ReceiptConfigurationValidationValueEnum.BadOnDemandReceipt)
                End If
            Next
        End If
        Return New ReceiptConfigurationValidationView(ReceiptConfigurationValidationValueEnum.Valid)
    End Function

    ''' <summary>
    ''' The printer of the first receipt on demand becomes the invoicing printer; without one there
    ''' is none. The device settings are written at once.
    ''' </summary>
    Public Overrides Function SetReceiptConfiguration(receiptConfiguration As ReceiptConfigurationView) As Torvozo.Services.ValidationView
        If Not GGlobal.MyGDevice.Init() Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Dim printerName As String = String.Empty
        If receiptConfiguration.OnDemandReceipts IsNot Nothing AndAlso receiptConfiguration.OnDemandReceipts.Length > 0 Then
            printerName = receiptConfiguration.OnDemandReceipts(0).Printer.Id
        End If
        GGlobal.MyGDevice.AddNewIWinPrinter(printerName)
        If Not GGlobal.MyGDevice.Save() Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    Public Overrides Function IsReceiptConfigurationModificationAllowed(login As LoginView) As Torvozo.Services.ValidationView
        Return New Torvozo.Services.ValidationView(GGCashDeskService.MyInstance.Cashier.IsAdmin())
    End Function

    ''' <summary>
    ''' A new receipt goes to the machine's default printer.
    ''' </summary>
    Public Overrides Function GetDefaultReceipt() As ReceiptView
        Return NewReceipt(New System.Drawing.Printing.PrinterSettings().PrinterName)
    End Function

    Public Overrides Function GetAvailablePrinters() As Torvozo.Services.ListItemView()
        Dim printers As New List(Of Torvozo.Services.ListItemView)()
        For Each printerName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            printers.Add(New Torvozo.Services.ListItemView(printerName, printerName))
        Next
        Return printers.ToArray()
    End Function
End Class
