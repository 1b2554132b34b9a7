''' <summary>
''' Driver of the IER 411 ticket printer (EPTIER411), created by GPrinterFactory.CreatePrinterDriver.
''' </summary>
Public Class GGIER411
    Inherits GPortPrinterDriver

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub
End Class
