''' <summary>
''' Sends bytes to a printer of the system unchanged, through the CUPS client (lp -o raw).
''' </summary>
Public Class RawPrinterHelper

    ''' <summary>
    ''' Each character of the string is sent as one byte (code page 1252). Returns False when the
    ''' printer name is empty, lp cannot be started or it reports a failure.
    ''' </summary>
    Public Shared Function SendStringToPrinter(ByVal printerName As String, ByVal text As String) As Boolean
        If String.IsNullOrEmpty(printerName) Then Return False
        Try
            Dim info As New ProcessStartInfo("lp", "-s -o raw -d """ & printerName & """")
            info.UseShellExecute = False
            info.RedirectStandardInput = True
            Using lp = Process.Start(info)
                Dim bytes = System.Text.Encoding.GetEncoding(1252).GetBytes(text)
                lp.StandardInput.BaseStream.Write(bytes, 0, bytes.Length)
                lp.StandardInput.Close()
                lp.WaitForExit()
                Return lp.ExitCode = 0
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
