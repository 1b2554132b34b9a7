''' <summary>
''' Driver of the Windows printers (EPTWinPrinter), created by GPrinterFactory.CreatePrinterDriver.
''' </summary>
Public Class GGDrvWinPrinter
    Inherits GPortPrinterDriver

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub
End Class
