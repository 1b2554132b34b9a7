''' <summary>
''' Driver of the SD360 and SD370 coders (EPTSD360, EPTSD360_3, EPTSD370_TX_3), created by GPrinterFactory.CreatePrinterDriver.
''' </summary>
Public Class GGSD360
    Inherits GPortPrinterDriver

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub
End Class
