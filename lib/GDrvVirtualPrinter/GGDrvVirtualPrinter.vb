''' <summary>
''' Driver of the virtual printer (EPTVirtualPrinter), created by GPrinterFactory.CreatePrinterDriver.
''' </summary>
Public Class GGDrvVirtualPrinter
    Inherits GPortPrinterDriver

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub

    ''' <summary>
    ''' A virtual printer drops its jobs into a folder; one configured without a Param (the kiosk
    ''' configuration of 029's GDTAConfigurator makes it so) drops them into the installation's
    ''' PRINT\TICKETS, as the shipped one does.
    ''' </summary>
    Public Overrides Function Init(ByVal bBatch As Boolean, ByRef errorMsg As String) As Boolean
        If Trim(Printer.Param) = "" Then Printer.Param = "DISC,PRINT\TICKETS"
        Return MyBase.Init(bBatch, errorMsg)
    End Function
End Class
