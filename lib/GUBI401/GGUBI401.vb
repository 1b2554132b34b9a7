''' <summary>
''' Driver of the UBI 401 and RS-485 serial ticket printers (EPTUBI401, PrinterCOM485), created by GPrinterFactory.CreatePrinterDriver.
''' </summary>
Public Class GGUBI401
    Inherits GPortPrinterDriver

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub
End Class
