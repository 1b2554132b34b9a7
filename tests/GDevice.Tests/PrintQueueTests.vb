''' <summary>
''' GDevice initialised once on a copy of the install folder holding one virtual printer (type
''' EPTVirtualPrinter) with a paper source, so that the queue files and GDevice.ini written by the
''' tests stay out of g7/.
''' </summary>
Public Class GDeviceFixture
    Implements IDisposable

    Public ReadOnly Root As String
    Public ReadOnly GDev As GGDevice

    Public Sub New()
        Root = Path.Combine(Path.GetTempPath(), "GDeviceTests" & Process.GetCurrentProcess().Id)
        Directory.CreateDirectory(Path.Combine(Root, "Ini"))
        Directory.CreateDirectory(Path.Combine(Root, "LocalIni"))
        Dim g7 = Environment.GetEnvironmentVariable("G7PATH")
        File.Copy(Path.Combine(g7, "Ini", "GBasic.ini"), Path.Combine(Root, "Ini", "GBasic.ini"), True)
        File.WriteAllText(Path.Combine(Root, "LocalIni", "GDevice.ini"),
            "[Ixnorel]" & vbLf & "Version=7" & vbLf &
            "[Database]" & vbLf & "GDevice=GDevice" & vbLf & "Message=Message\GMGDevice.mdb" & vbLf &
            "[Device]" & vbLf & "NumberOfCompany=0" & vbLf & "NumberOfPrinter=1" & vbLf & "NumberOfReader=0" & vbLf &
            "[Printer1]" & vbLf & "Type=" & CInt(GDeclaration.EPrinterType.EPTVirtualPrinter) & vbLf & "Name=Test printer" & vbLf &
            "Param=" & vbLf & "dx=0" & vbLf & "dy=0" & vbLf & "cut=0" & vbLf &
            "PaperSource_" & CInt(GDeclaration.EPaperSource.EPSPaper) & "=1-PAPER" & vbLf)
        Environment.SetEnvironmentVariable("G7PATH", Root)
        GDev = New GDevGlobal().GDev
        If Not GDev.Init() Then Throw New InvalidOperationException("GDevice Init failed")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' A printer driver that prints into a list; Init fails when its printer's Param says "offline".
''' </summary>
Public Class ListPrinterDriver
    Inherits GPrinterDriver

    Public Shared Printed As New List(Of String)

    Public Sub New(printer As GPrinter)
        MyBase.New(printer)
    End Sub

    Public Overrides Function Init(bBatch As Boolean, ByRef errorMsg As String) As Boolean
        If Printer.Param = "offline" Then
            errorMsg = "printer is offline"
            Return False
        End If
        Return True
    End Function

    Public Overrides Function ConfigureAndTest(allowConfig As Boolean) As Boolean
        Return True
    End Function

    Public Overrides Function GetStatus() As GDeclaration.ERequestStatus
        Return If(Printer.Param = "offline", GDeclaration.ERequestStatus.Offline, GDeclaration.ERequestStatus.ERSSuccess)
    End Function

    Public Overrides Function Edit(Request As GRequest, ByRef StringToPrint As String) As GDeclaration.ERequestStatus
        StringToPrint = Request.Code.Value
        Printed.Add(StringToPrint)
        Request.NumberOfPrinted = Request.Quantity
        Return GDeclaration.ERequestStatus.ERSSuccess
    End Function

    Public Overrides Function Cancel(Request As GRequest) As GDeclaration.ERequestStatus
        Printed.Remove(Request.Code.Value)
        Return GDeclaration.ERequestStatus.CanceledTicket
    End Function

    Public Overrides Sub Dispose()
    End Sub
End Class

<CollectionDefinition("GDevice")>
Public Class GDeviceCollection
    Implements ICollectionFixture(Of GDeviceFixture)
End Class

<Collection("GDevice")>
Public Class PrintQueueTests
    Private ReadOnly F As GDeviceFixture

    Public Sub New(fixture As GDeviceFixture)
        F = fixture
        GPrinter.GetPrinter(1).Param = ""
    End Sub

    Private Function Queue(code As String) As GRequest
        Dim request As New GRequest
        request.CashDeskCode.Value = "C1"
        request.Code.Value = code
        request.LocalPrinterCode = 1
        request.DistantPrinterCode = 1
        request.PaperSource = GDeclaration.EPaperSource.EPSPaper
        Assert.True(request.AddNew())
        Return request
    End Function

    Private Function FinalStatus(request As GRequest) As GRequest
        Dim result As New GRequest
        Assert.True(F.GDev.FindRequestInProcess(request.CashDeskCode, request.Code, request.LocalPrinterCode, request.DistantPrinterCode, result))
        Return result
    End Function

    Private Function Serve() As Boolean
        Return Global.GTSKPrinting.GGTskPrinting.ServeNext(F.GDev, Function(p) New ListPrinterDriver(p))
    End Function

    <Fact>
    Public Sub QueuedRequestIsPrintedThroughTheDriver()
        Dim request = Queue("T-1-1")
        Assert.True(request.IsStillWaiting())

        Assert.True(Serve())

        Assert.False(request.IsStillWaiting())
        Assert.Contains("T-1-1", ListPrinterDriver.Printed)
        Dim served = FinalStatus(request)
        Assert.Equal(GDeclaration.ERequestStatus.ERSSuccess, served.Status)
        Assert.Equal(1S, served.NumberOfPrinted)
        Assert.True(served.DeleteInProcess())
        Assert.False(Serve())
    End Sub

    <Fact>
    Public Sub DriverThatFailsToStartGivesItsStatusAndMessage()
        GPrinter.GetPrinter(1).Param = "offline"
        Dim request = Queue("T-2-1")

        Assert.True(Serve())

        Dim served = FinalStatus(request)
        Assert.Equal(GDeclaration.ERequestStatus.Offline, served.Status)
        Assert.Equal("printer is offline", served.StatusText)
        Assert.DoesNotContain("T-2-1", ListPrinterDriver.Printed)
        served.DeleteInProcess(True)
    End Sub

    <Fact>
    Public Sub RetryIsPrintedAgainAndCancelRemovesTheRequest()
        Dim request = Queue("T-3-1")
        Serve()
        Dim served = FinalStatus(request)
        served.Status = GDeclaration.ERequestStatus.ERSSaleRetry
        Assert.True(served.UpdateInProcess())

        Assert.True(Serve())
        served = FinalStatus(request)
        Assert.Equal(GDeclaration.ERequestStatus.ERSSuccess, served.Status)
        Assert.Equal(2, ListPrinterDriver.Printed.FindAll(Function(s) s = "T-3-1").Count)

        served.Status = GDeclaration.ERequestStatus.ERSSaleCancel
        Assert.True(served.UpdateInProcess())
        Assert.True(Serve())
        Assert.False(F.GDev.FindRequestInProcess(request.CashDeskCode, request.Code, request.LocalPrinterCode, request.DistantPrinterCode, New GRequest))
        Assert.Equal(1, ListPrinterDriver.Printed.FindAll(Function(s) s = "T-3-1").Count)
    End Sub

    <Fact>
    Public Sub SaveWritesBackWhatInitRead()
        Assert.True(F.GDev.Save())

        Dim config As New GBasic.GConfig(Path.Combine(F.Root, "LocalIni", "GDevice.ini"))
        Dim value As String = ""
        Assert.True(config.ReadString("Ixnorel", "Version", "", value))
        Assert.Equal("7", value)
        config.ReadString("Database", "GDevice", "", value)
        Assert.Equal("GDevice", value)
        config.ReadString("Printer1", "Type", "", value)
        Assert.Equal(CInt(GDeclaration.EPrinterType.EPTVirtualPrinter).ToString(), value)
        config.ReadString("Printer1", "Name", "", value)
        Assert.Equal("Test printer", value)
        config.ReadString("Printer1", "PaperSource_" & CInt(GDeclaration.EPaperSource.EPSPaper), "", value)
        Assert.Equal("1-PAPER", value)
    End Sub
End Class
