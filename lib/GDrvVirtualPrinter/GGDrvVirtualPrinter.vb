''' <summary>
''' Driver of the virtual printer (EPTVirtualPrinter), created by GPrinterFactory.CreatePrinterDriver.
''' </summary>
Public Class GGDrvVirtualPrinter
    Inherits GPortPrinterDriver

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub
End Class
