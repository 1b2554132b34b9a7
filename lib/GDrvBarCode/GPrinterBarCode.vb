''' <summary>
''' Driver of the barcode scanner (EPTBCScanner), created by GPrinterFactory.CreatePrinterDriver.
''' </summary>
Public Class GPrinterBarCode
    Inherits GPortPrinterDriver

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub
End Class
