Imports System.IO
Imports System.Text
Imports TorvoZo.Communications

''' <summary>
''' Base of the printer drivers that no part holds (compiled into each of them, see their .vbproj):
''' only what GPrinterFactory and GPrinterDriver call. The printer's Param (up to its first comma, as
''' in "COM3,9600") names where the bytes go: "COMn" or a /dev path is a serial port, "host:port" a
''' TCP port (the device stand-in stubs/TicketPrinter listens there), "DISC,<folder>" a folder (under
''' the installation's local path unless absolute) that receives each job as a file of its own,
''' anything else a file that every job is appended to.
''' </summary>
Public MustInherit Class GPortPrinterDriver
    Inherits GDevice.GPrinterDriver

    Private _port As Communication
    Private _file As String
    Private _folder As String

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub

    Public Overrides Function Init(ByVal bBatch As Boolean, ByRef errorMsg As String) As Boolean
        Dim target As String = Trim(Split(Printer.Param, ",")(0))
        Dim colon As Integer = target.LastIndexOf(":"c)
        Try
            If target.StartsWith("COM", StringComparison.OrdinalIgnoreCase) OrElse target.StartsWith("/dev/") Then
                Dim props As New SerialProperties
                props.PortName = target
                props.Baudrate = EBaudrate.x9600
                props.DataBits = EDataBits.x8
                _port = New SerialCommunication(props)
            ElseIf colon > 0 AndAlso IsNumeric(target.Substring(colon + 1)) Then
                Dim props As New TcpProperties
                props.Server = target.Substring(0, colon)
                props.Port = CInt(target.Substring(colon + 1))
                _port = New TcpCommunication(props)
            ElseIf target = "DISC" Then
                ' A relative folder is one of the installation's (its local path, where PRINT is).
                _folder = Path.Combine(GBasic.GBGlobal.GB.GLocalPath, Trim(Mid(Printer.Param, InStr(Printer.Param, ",") + 1)))
                Directory.CreateDirectory(_folder)
                Return True
            ElseIf target <> "" Then
                _file = target
                Return True
            Else
                errorMsg = "No port for printer " & Printer.PrinterName
                Return False
            End If
            _port.Connect()
            Return True
        Catch ex As Exception
            _port = Nothing
            errorMsg = target & " : " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends a test ticket carrying the printer's name.
    ''' </summary>
    Public Overrides Function ConfigureAndTest(ByVal allowConfig As Boolean) As Boolean
        Return Send(Encoding.ASCII.GetBytes(Printer.PrinterName & " test" & vbCrLf & vbFormFeed), Printer.PrinterName & " test.prn")
    End Function

    Public Overrides Function GetStatus() As GDevice.GDeclaration.ERequestStatus
        If _file <> "" OrElse _folder <> "" OrElse (_port IsNot Nothing AndAlso _port.IsConnected()) Then Return GDevice.GDeclaration.ERequestStatus.ERSSuccess
        Return GDevice.GDeclaration.ERequestStatus.GDevStateNoConnection
    End Function

    ''' <summary>
    ''' Prints the copies not yet printed, one job each, then publishes the request.
    ''' </summary>
    Public Overrides Function Edit(ByVal Request As GDevice.GRequest, ByRef StringToPrint As String) As GDevice.GDeclaration.ERequestStatus
        Request.Status = GDevice.GDeclaration.ERequestStatus.InPrinting
        Do While Request.NumberOfPrinted < Request.Quantity
            If Not Send(Render(Request), Request.BuildFileName() & "-" & (Request.NumberOfPrinted + 1) & ".prn") Then
                Request.Status = GDevice.GDeclaration.ERequestStatus.GDevStateCommunicationError
                Exit Do
            End If
            Request.NumberOfPrinted += 1S
        Loop
        If Request.NumberOfPrinted >= Request.Quantity Then Request.Status = GDevice.GDeclaration.ERequestStatus.ERSSuccess
        Request.UpdateInProcess()
        Return Request.Status
    End Function

    Public Overrides Function Cancel(ByVal Request As GDevice.GRequest) As GDevice.GDeclaration.ERequestStatus
        Request.Status = GDevice.GDeclaration.ERequestStatus.CanceledTicket
        Request.UpdateInProcess()
        Return Request.Status
    End Function

    Public Overrides Sub Dispose()
        If _port IsNot Nothing Then _port.Disconnect()
        _port = Nothing
    End Sub

    ''' <summary>
    ''' One ticket: the fields' lines, then a form feed, in the Windows code page (1252, which has the euro sign).
    ''' </summary>
    Protected Overridable Function Render(ByVal Request As GDevice.GRequest) As Byte()
        Dim text As New StringBuilder
        Dim field As GDevice.GRField = Nothing
        Dim found As Boolean = Request.FindFirstField(field)
        Do While found
            text.Append(FieldLine(field))
            found = Request.FindNextField(field)
        Loop
        text.Append(vbFormFeed)
        Return Encoding.GetEncoding(1252).GetBytes(text.ToString())
    End Function

    ''' <summary>
    ''' A field as a line of text. A driver whose printer language is known gives a barcode field as
    ''' that printer's barcode command; the others (the printer's language is named nowhere in the
    ''' code) print its digits. The printing date comes unfilled (EFDDTE), for the printer to fill
    ''' with the date and time it prints, as the F4 USB driver does.
    ''' </summary>
    Protected Overridable Function FieldLine(ByVal field As GDevice.GRField) As String
        If field.FieldType = GDevice.GDeclaration.EFieldType.EFDDTE Then field.Info = DateTime.Now.ToString("G")
        Return field.Info & vbCrLf
    End Function

    ''' <summary>
    ''' Sends one job; in a folder it is the file of the given name.
    ''' </summary>
    Protected Function Send(ByVal data As Byte(), ByVal name As String) As Boolean
        Try
            If _folder <> "" Then
                File.WriteAllBytes(Path.Combine(_folder, name), data)
            ElseIf _file <> "" Then
                Using f As New FileStream(_file, FileMode.Append, FileAccess.Write)
                    f.Write(data, 0, data.Length)
                End Using
            Else
                Dim written As Integer
                _port.Write(data, data.Length, written, 5000)
            End If
            Return True
        Catch ex As Exception
            SelraLia.GTrace.GetTrace(SelraLia.TraceSourceEnum.GTSKPrinting, True).Print(SelraLia.TraceLevel.Error, Printer.PrinterName & " : " & ex.Message)
            Return False
        End Try
    End Function
End Class
