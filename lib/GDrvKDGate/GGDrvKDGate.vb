''' <summary>
''' Driver of the key detector and mobile reader gates (EPTKeyDetectorGate, EPTMobileReaderGate, PrinterKDGateSoftwareNolog), created by GPrinterFactory.CreatePrinterDriver.
''' </summary>
Public Class GGDrvKDGate
    Inherits GPortPrinterDriver

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub
End Class
