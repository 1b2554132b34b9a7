''' <summary>
''' The device program on a GPath of its own (a copy of g7/Ini and a GDevice.ini naming one TM88
''' printer), with the ticket printer stand-in listening where the printer's port points (needs a
''' display: run under xvfb-run).
''' </summary>
Public Class GUIDeviceTests

    ' The install folder the tests copy (each test points G7PATH at its own copy).
    Private Shared ReadOnly Installed As String = Environment.GetEnvironmentVariable("G7PATH")

    Private Shared Function StartProgram() As String
        Dim root As String = Path.Combine(Path.GetTempPath(), "GUIDeviceTests" & Diagnostics.Process.GetCurrentProcess().Id)
        Directory.CreateDirectory(Path.Combine(root, "LocalIni"))
        Dim ini As String = Path.Combine(root, "Ini")
        Directory.CreateDirectory(ini)
        For Each f As String In Directory.GetFiles(Path.Combine(Installed, "Ini"))
            File.Copy(f, Path.Combine(ini, Path.GetFileName(f)), True)
        Next
        ' The language the texts are shown in, as GUIInfo's language tab sets it.
        Dim basic As String = Path.Combine(ini, "GBasic.ini")
        File.WriteAllText(basic, File.ReadAllText(basic).Replace("[Database]", "[Database]" & vbLf & "Language=English"))
        File.WriteAllText(Path.Combine(root, "LocalIni", "GDevice.ini"),
            "[Ixnorel]" & vbLf & "Version=7" & vbLf & "[Database]" & vbLf & "GDevice=GDevice" & vbLf & "Message=Message\GMGDevice.mdb" & vbLf &
            "[Device]" & vbLf & "NumberOfCompany=0" & vbLf & "NumberOfPrinter=1" & vbLf & "NumberOfReader=0" & vbLf &
            "[Printer1]" & vbLf & "Type=" & CInt(GDevice.GDeclaration.EPrinterType.EPTEpsonTM88) & vbLf & "Name=Receipt" & vbLf &
            "Param=COM1,9600,N,8,1" & vbLf & "dx=0" & vbLf & "dy=0" & vbLf & "cut=0" & vbLf)
        Environment.SetEnvironmentVariable("G7PATH", root)
        ' As Main does, without the login dialog.
        InitUpgradeSupport()
        GGlobal.UI = New GGUIDevice()
        Assert.True(GGlobal.UI.Init())
        GGlobal.MDIMainWindow = New frmDevice()
        Return root
    End Function

    <Fact>
    Public Sub ConfigureAndTestSendsTheTestTicketThroughTheDriverOfTheConfiguredType()
        Dim root As String = StartProgram()
        Dim output As String = Path.Combine(root, "tm88.out")
        Dim printer As Net.Sockets.TcpListener = TicketPrinter.Program.Listen(0, output)
        Dim port As String = "127.0.0.1:" & CType(printer.LocalEndpoint, Net.IPEndPoint).Port
        Try
            ' The printer window of printer 1, as the printer list opens it.
            Dim box As New mdiPrinter
            box.Printer = GDevice.GPrinter.GetPrinter(1)
            box.Create = False
            box.Show()
            Application.DoEvents()
            ' The serial port list offers the stand-in's address.
            box.CmbPortS.Items.Add(port)
            box.CmbPortS.SelectedItem = port
            box.SSTab1.SelectedTab = CType(box.cmdConfigureAndTest.Parent, TabPage)
            Application.DoEvents()
            Assert.True(box.cmdConfigureAndTest.Enabled)
            box.cmdConfigureAndTest.PerformClick()

            Dim expected As String = "Receipt test" & vbCrLf & vbFormFeed
            For i As Integer = 1 To 30
                If File.Exists(output) AndAlso New FileInfo(output).Length >= expected.Length Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal(expected, File.ReadAllText(output))
            box.Dispose()
        Finally
            printer.Stop()
            Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub DisplayTestShowsTheTimeAndMessageOnTheDisplayOfTheChosenTypeAndPort()
        Dim root As String = StartProgram()
        Dim output As String = Path.Combine(root, "display.out")
        Dim display As Net.Sockets.TcpListener = PoleDisplay.Program.Listen(0, output)
        ' The port settings place COM7 at the display stand-in.
        File.WriteAllText(Path.Combine(root, "Ini", "Ports.ini"), "[Ports]" & vbLf & "COM7=127.0.0.1:" & CType(display.LocalEndpoint, Net.IPEndPoint).Port & vbLf)
        Try
            ' The display window, as the menu opens it.
            Dim box As New frmDisplay
            box.Show()
            Application.DoEvents()
            box.chkDisplay.Checked = True
            box.cmbType.BoundText = CStr(CInt(GDevice.GDeclaration.EDisplayType.EDTEpson))
            box.cmbPort.SelectedItem = "COM7"
            box.txtMessage.Text = "Welcome"
            Assert.True(box.cmdTest.Enabled)
            box.cmdTest.PerformClick()

            Dim start As String = vbFormFeed & Chr(31) & "C" & vbNullChar & vbFormFeed
            For i As Integer = 1 To 30
                If File.Exists(output) AndAlso New FileInfo(output).Length >= start.Length + 40 Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Dim shown As String = File.ReadAllText(output)
            Assert.StartsWith(start, shown)
            Assert.EndsWith("Welcome", shown)
            box.Dispose()
        Finally
            display.Stop()
            Directory.Delete(root, True)
        End Try
    End Sub

End Class
