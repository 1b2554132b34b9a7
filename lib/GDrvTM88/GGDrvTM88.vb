Imports System.Text

''' <summary>
''' Driver of the Epson TM88 receipt printer (EPTEpsonTM88), created by
''' GPrinterFactory.CreatePrinterDriver. Each ticket is an ESC/POS job: reset, the fields' lines,
''' a feed and a partial cut.
''' </summary>
Public Class GGDrvTM88
    Inherits GPortPrinterDriver

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub

    Protected Overrides Function Render(ByVal Request As GDevice.GRequest) As Byte()
        Dim text As New StringBuilder(Chr(27) & "@")
        Dim field As GDevice.GRField = Nothing
        Dim found As Boolean = Request.FindFirstField(field)
        Do While found
            text.Append(field.Info).Append(vbLf)
            found = Request.FindNextField(field)
        Loop
        text.Append(Chr(27) & "d" & Chr(3) & Chr(29) & "V" & Chr(1))
        Return Encoding.GetEncoding(437).GetBytes(text.ToString())
    End Function
End Class
