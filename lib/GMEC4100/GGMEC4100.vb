''' <summary>
''' Driver of the Intermec 4100 and 3400 printers (EPTINTERMEC4100, EPTINTERMEC3400), created by GPrinterFactory.CreatePrinterDriver.
''' </summary>
Public Class GGMEC4100
    Inherits GPortPrinterDriver

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub
End Class
