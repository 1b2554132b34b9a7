''' <summary>
''' The print task: started by GTskPrinting.StartTskPrinting, it answers the start handshake, then
''' serves the oldest request of PRINT\WAIT through the driver of its printer until the file
''' PRINT\Stop appears. While PRINT\Pause exists no request is taken.
''' </summary>
Public Module GGTskPrinting

    Private Const PollDelay As Integer = 250

    ''' <summary>
    ''' The driver of a printer, made by the printer factory (GPrinterFactory), found by name in the
    ''' program folder like the other plug-ins.
    ''' </summary>
    Public Function CreatePrinterDriver(ByVal printer As GPrinter) As GPrinterDriver
        Dim factory = Type.GetType("GPrinterFactory.GGPrinterFactory, GPrinterFactory", True)
        Return CType(factory.GetMethod("CreatePrinterDriver").Invoke(Nothing, New Object() {printer}), GPrinterDriver)
    End Function

    Sub Main()
        GDevice.GTskPrinting.SetStartMode(Command())
        Dim gdev = New GDevGlobal().GDev
        Dim ok = gdev.Init()
        GDevice.GTskPrinting.SignalStart()
        GDevice.GTskPrinting.SignalStatus(ok, If(ok, "", If(gdev.Error Is Nothing, "GDevice Init", gdev.Error.ToString())))
        If Not ok Then Return

        ' The queue's folders are there before the first request comes.
        Directory.CreateDirectory(Path.Combine(New GBasic.GBGlobal().GB.GLocalPath, GGDevice.PathInProcess))
        Dim stopFile = Path.Combine(New GBasic.GBGlobal().GB.GLocalPath, "PRINT\Stop")
        Do Until File.Exists(stopFile)
            If gdev.GetPausePrint() OrElse Not ServeNext(gdev, AddressOf CreatePrinterDriver) Then
                Threading.Thread.Sleep(PollDelay)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Serves one request: first one of PRINT\INPROCESS whose sender asked for a retry or a cancel,
    ''' else the oldest of PRINT\WAIT, which is moved to PRINT\INPROCESS first. Its final status is
    ''' left in PRINT\INPROCESS for the sender, who deletes it. False when there was nothing to do.
    ''' </summary>
    Public Function ServeNext(ByVal gdev As GGDevice, ByVal createDriver As Func(Of GPrinter, GPrinterDriver)) As Boolean
        Dim localPath = New GBasic.GBGlobal().GB.GLocalPath
        Dim request As GRequest
        For Each inProcessFile In Directory.GetFiles(Path.Combine(localPath, GGDevice.PathInProcess))
            request = New GRequest
            If gdev.FindRequest(inProcessFile, request) Then
                If request.Status = ERequestStatus.ERSSaleRetry Then
                    Serve(request, inProcessFile, createDriver)
                    Return True
                ElseIf request.Status = ERequestStatus.ERSSaleCancel Then
                    Dim driver = If(GPrinter.GetPrinter(request.LocalPrinterCode) Is Nothing, Nothing, createDriver(GPrinter.GetPrinter(request.LocalPrinterCode)))
                    If driver IsNot Nothing Then
                        driver.Cancel(request)
                        driver.Dispose()
                    End If
                    File.Delete(inProcessFile)
                    Return True
                End If
            End If
        Next

        request = New GRequest
        If Not gdev.FindRequestWait(request) Then Return False
        Dim target = Path.Combine(Path.Combine(localPath, GGDevice.PathInProcess), request.BuildFileName())
        File.Delete(target)
        File.Move(Path.Combine(Path.Combine(localPath, GGDevice.PathWait), request.BuildFileName()), target)
        request.Status = ERequestStatus.ERSWait
        Serve(request, target, createDriver)
        Return True
    End Function

    ''' <summary>
    ''' Hands the request to a new driver of its printer (Init, GetStatus, then Edit while the
    ''' printer is ready) and saves the status the driver returns. An unknown printer gives
    ''' ERSPrinterNotFound; a driver that fails to start gives its own status and message, a printer
    ''' that is not ready its status.
    ''' </summary>
    Private Sub Serve(ByVal request As GRequest, ByVal inProcessFile As String, ByVal createDriver As Func(Of GPrinter, GPrinterDriver))
        Dim printer = GPrinter.GetPrinter(request.LocalPrinterCode)
        Dim driver As GPrinterDriver = Nothing
        Try
            If printer IsNot Nothing Then driver = createDriver(printer)
            If driver Is Nothing Then
                request.Status = ERequestStatus.ERSPrinterNotFound
            Else
                Dim errorMsg As String = ""
                If driver.Init(GDevice.GTskPrinting.GetStartMode() = GDevice.GTskPrinting.StartModeEnum.Batch, errorMsg) Then
                    request.Status = driver.GetStatus()
                    If request.Status = ERequestStatus.ERSSuccess Then
                        Dim stringToPrint As String = ""
                        request.Status = driver.Edit(request, stringToPrint)
                        ' A key-card driver codes one card per call and answers Processing until all are done.
                        Do While request.Status = ERequestStatus.Processing AndAlso request.NumberOfPrinted < request.Quantity
                            request.Status = driver.Edit(request, stringToPrint)
                        Loop
                        If request.Status = ERequestStatus.Processing Then request.Status = ERequestStatus.ERSSuccess
                    End If
                Else
                    request.Status = driver.GetStatus()
                    request.StatusText = errorMsg
                End If
            End If
        Catch ex As Exception
            request.Status = ERequestStatus.GDevStateError
            request.StatusText = ex.Message
        Finally
            If driver IsNot Nothing Then driver.Dispose()
        End Try
        GGDevice.TraceWithRequest(SelraLia.TraceLevel.Info, "Request served: " & request.Status.ToString(), request)
        request.Save(inProcessFile)
    End Sub

End Module
