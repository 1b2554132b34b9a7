''' <summary>
''' Driver of the IER 512 ticket printer (EPTIER512), created by GPrinterFactory.CreatePrinterDriver.
''' </summary>
Public Class GGIER512
    Inherits GPortPrinterDriver

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub
End Class
