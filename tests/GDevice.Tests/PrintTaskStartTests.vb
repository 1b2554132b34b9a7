' The start of the print task (GTskPrinting.StartTskPrinting) on a machine that holds another
' installation whose print task runs.
Partial Public Class PrintQueueTests

    Private Shared Function StartFile(ByVal Root As String) As String
        Return Path.Combine(Root, "PRINT", "TSKSTART")
    End Function

    ''' <summary>
    ''' Another install root's print task serves only its own queue: this installation starts its
    ''' own, which answers the start in this root.
    ''' </summary>
    <Fact>
    Public Sub AnotherInstallationsPrintTaskIsNotTakenForThisOnesOwn()
        Dim Other As String = F.Root & "Other"
        For Each Folder As String In {"Ini", "LocalIni"}
            Directory.CreateDirectory(Path.Combine(Other, Folder))
            For Each Ini As String In Directory.GetFiles(Path.Combine(F.Root, Folder))
                File.Copy(Ini, Path.Combine(Other, Folder, Path.GetFileName(Ini)), True)
            Next
        Next
        Dim Start As New ProcessStartInfo("mono", Path.Combine(GBasic.GGBasic.GetExePath(), "GTSKPrinting.exe")) With {.UseShellExecute = False}
        Start.EnvironmentVariables("G7PATH") = Other
        Dim Foreign As Process = Process.Start(Start)
        Dim Own As Process
        Try
            Dim GiveUp As Date = Now.AddSeconds(30)
            Do Until File.Exists(StartFile(Other)) OrElse Now > GiveUp
                Threading.Thread.Sleep(100)
            Loop
            Assert.True(File.Exists(StartFile(Other)))
            Assert.True(GTskPrinting.StartTskPrinting())
            Assert.True(File.Exists(StartFile(F.Root)))
        Finally
            Own = Process.GetProcesses().FirstOrDefault(Function(p) p.Id <> Foreign.Id AndAlso File.Exists("/proc/" & p.Id & "/environ") AndAlso File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains("GTSKPrinting.exe") AndAlso File.ReadAllText("/proc/" & p.Id & "/environ").Contains("G7PATH=" & F.Root & ChrW(0)))
            ' Each print task ends on its own stop file.
            For Each Root As String In {Other, F.Root}
                If Directory.Exists(Path.Combine(Root, "PRINT")) Then File.WriteAllText(Path.Combine(Root, "PRINT", "Stop"), "")
            Next
            Foreign.WaitForExit(10000)
            If Own IsNot Nothing Then Own.WaitForExit(10000)
            File.Delete(Path.Combine(F.Root, "PRINT", "Stop"))
            Directory.Delete(Other, True)
        End Try
    End Sub

End Class
