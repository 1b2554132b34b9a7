''' <summary>
''' The device program on a GPath of its own (a copy of g7/Ini, without returning to the lists, and
''' of g7/FiscalDevice, and a GDevice.ini naming a TM88 printer and printer 2 of another
''' installation, <root>/Other, whose season's GDevice.ini has two printers), started as Main does
''' from just behind the login (needs a display: run under xvfb-run).
''' </summary>
Public Class GUIDeviceFixture
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "GUIDeviceTests" & Diagnostics.Process.GetCurrentProcess().Id)
    Public ReadOnly Other As String = Path.Combine(Root, "Other")

    Public Sub New()
        Dim g7 As String = Environment.GetEnvironmentVariable("G7PATH")
        For Each folder As String In {"Ini", "FiscalDevice"}
            Directory.CreateDirectory(Path.Combine(Root, folder))
            For Each f As String In Directory.GetFiles(Path.Combine(g7, folder))
                File.Copy(f, Path.Combine(Root, folder, Path.GetFileName(f)), True)
            Next
        Next
        File.WriteAllText(Path.Combine(Root, "Ini", "GUIDevice.ini"), File.ReadAllText(Path.Combine(Root, "Ini", "GUIDevice.ini")).Replace("ReturnList=1", "ReturnList=0"))
        Directory.CreateDirectory(Path.Combine(Root, "LocalIni"))
        File.WriteAllText(Path.Combine(Root, "LocalIni", "GDevice.ini"),
            "[Ixnorel]" & vbLf & "Version=7" & vbLf & "[Database]" & vbLf & "GDevice=GDevice" & vbLf & "Message=Message\GMGDevice.mdb" & vbLf &
            "[Device]" & vbLf & "NumberOfCompany=0" & vbLf & "NumberOfPrinter=2" & vbLf & "NumberOfReader=0" & vbLf &
            "[Printer1]" & vbLf & "Type=" & CInt(GDevice.GDeclaration.EPrinterType.EPTEpsonTM88) & vbLf & "Name=Receipt" & vbLf &
            "Param=COM1,9600,N,8,1" & vbLf & "dx=0" & vbLf & "dy=0" & vbLf & "cut=0" & vbLf &
            "[Printer2]" & vbLf & "Type=" & CInt(GDevice.GDeclaration.EPrinterType.EPTEpsonTM88) & vbLf & "Connection=" & Other & vbLf & "Printer=2" & vbLf & "Name=Hall" & vbLf)
        Directory.CreateDirectory(Path.Combine(Other, "Ini"))
        File.WriteAllText(Path.Combine(Other, "Ini", "GSeason.ini"), "[Season]" & vbLf & "Code=S0" & vbLf)
        Directory.CreateDirectory(Path.Combine(Other, "LocalIni", "S1"))
        File.WriteAllText(Path.Combine(Other, "LocalIni", "S1", "GDevice.ini"),
            "[Ixnorel]" & vbLf & "Version=7" & vbLf & "[Device]" & vbLf & "NumberOfPrinter=2" & vbLf &
            "[Printer1]" & vbLf & "Type=" & CInt(GDevice.GDeclaration.EPrinterType.EPTEpsonTM88) & vbLf & "Name=Hall receipts" & vbLf &
            "[Printer2]" & vbLf & "Type=" & CInt(GDevice.GDeclaration.EPrinterType.EPTVirtualPrinter) & vbLf & "Name=Hall tickets" & vbLf)
        Environment.SetEnvironmentVariable("G7PATH", Root)
        ' As Main does, without the login dialog.
        InitUpgradeSupport()
        GGlobal.UI = New GGUIDevice()
        Assert.True(GGlobal.UI.Init())
        GGlobal.MDIMainWindow = New frmDevice()
    End Sub

    ''' <summary>
    ''' GDevice.ini as the program saved it (the active season's copy).
    ''' </summary>
    Public Function Saved() As String
        Return File.ReadAllText(Path.Combine(Root, "LocalIni", "S1", "GDevice.ini"))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
    End Sub

    ''' <summary>
    ''' A stand-in's output file, read between the writes of its connection threads, which each
    ''' write under the stand-in's lock (its type).
    ''' </summary>
    Public Shared Function Output(standIn As Type, path As String) As String
        SyncLock standIn
            Return File.ReadAllText(path)
        End SyncLock
    End Function
End Class

Public Class GUIDeviceTests
    Implements IClassFixture(Of GUIDeviceFixture)

    Private ReadOnly F As GUIDeviceFixture

    Public Sub New(fixture As GUIDeviceFixture)
        F = fixture
    End Sub

    ''' <summary>
    ''' Answers the first window that shows up with answer (the dialogs a menu opens are modal).
    ''' </summary>
    Private Shared Sub WhenShown(answer As Func(Of Form, Boolean))
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each shown As Form In Application.OpenForms
                                       If answer(shown) Then
                                           timer.Stop()
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Types Keys as the keyboard does: each key's messages (key down, its character, key up) go to
    ''' the control that has the focus through the message loop's preprocessing (where Return ends a
    ''' grid's edit), as SendKeys's do where a window manager has made the window active.
    ''' </summary>
    Private Shared Sub TypeKeys(box As Form, keys As String)
        Dim dispatch As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.True(box.ContainsFocus)
        For Each key As Char In keys
            Dim focused As Control = box
            Do Until focused.Focused
                Dim outer As Control = focused
                For Each child As Control In outer.Controls
                    If child.ContainsFocus Then focused = child
                Next
                Assert.NotSame(outer, focused)
            Loop
            For Each msg As Integer In {&H100, &H102, &H101}
                Dim m As Message = Message.Create(focused.Handle, msg, New IntPtr(AscW(If(msg = &H102, key, Char.ToUpperInvariant(key)))), IntPtr.Zero)
                If focused.PreProcessControlMessage(m) <> PreProcessControlState.MessageProcessed Then dispatch.Invoke(focused, New Object() {m})
            Next
            Application.DoEvents()
        Next
    End Sub

    <Fact>
    Public Sub ConfigureAndTestSendsTheTestTicketThroughTheDriverOfTheConfiguredType()
        Dim output As String = Path.Combine(F.Root, "tm88.out")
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
            Assert.Equal(expected, GUIDeviceFixture.Output(GetType(TicketPrinter.Program), output))
            box.Dispose()
        Finally
            printer.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub TheShippedTicketPrinterTakesAChangedLabelByOK()
        ' Printer 1 as g7/LocalIni/GDevice.ini ships it: a virtual printer writing into PRINT\TICKETS
        ' of the installation, a folder that a fresh installation has.
        Dim shipped As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "g7", "LocalIni", "GDevice.ini")
        Directory.CreateDirectory(Path.Combine(F.Root, "PRINT", "TICKETS"))
        Dim ini As String = Path.Combine(F.Root, "LocalIni", "S1", "GDevice.ini")
        Dim keptIni As Byte() = File.ReadAllBytes(ini)
        Dim kept As New GDevice.GPrinter
        kept.Update(GDevice.GPrinter.GetPrinter(1))
        GDevice.GPrinter.GetPrinter(1).Update(GDevice.GGDevice.FindAllDistantPrinters(shipped)(0))
        Dim box As New mdiPrinter
        Try
            box.Printer = GDevice.GPrinter.GetPrinter(1)
            box.Create = False
            box.Show()
            Application.DoEvents()
            Assert.True(box.CmdOk.Enabled)
            box.txtDiscPath.Text = "PRINT\NONE"
            Assert.False(box.CmdOk.Enabled)
            box.txtDiscPath.Text = "PRINT\TICKETS"
            ' The label typed key by key: each key stays in Label.
            box.mskName.Text = ""
            box.mskName.Focus()
            TypeKeys(box, "Tickets")
            Assert.Same(box.mskName, box.ActiveControl)
            box.CmdOk.PerformClick()

            Assert.Contains("[Printer1]" & vbCrLf & "Type=" & CInt(GDevice.GDeclaration.EPrinterType.EPTVirtualPrinter) & vbCrLf & "Name=Tickets" & vbCrLf & "Param=DISC,PRINT\TICKETS" & vbCrLf, F.Saved())
        Finally
            box.Dispose()
            GDevice.GPrinter.GetPrinter(1).Update(kept)
            File.WriteAllBytes(ini, keptIni)
        End Try
    End Sub

    <Fact>
    Public Sub APrinterSwitchedToURLIsSavedWithAReferenceOfItsOwn()
        ' A DTA printer that GDevice.ini names by its type and name alone: its window's URL
        ' option is clicked, a URL typed, OK.
        Dim ini As String = Path.Combine(F.Root, "LocalIni", "S1", "GDevice.ini")
        Dim keptIni As Byte() = File.ReadAllBytes(ini)
        Dim kept As New GDevice.GPrinter
        kept.Update(GDevice.GPrinter.GetPrinter(1))
        Dim dta As New GDevice.GPrinter With {.PrinterName = "DTA", .PrinterType = GDevice.GPrinterType.GetKnownPrinterType(GDevice.GDeclaration.EPrinterType.EPTVirtualDTA)}
        GDevice.GPrinter.GetPrinter(1).Update(dta)
        Dim box As New mdiPrinter
        Try
            box.Printer = GDevice.GPrinter.GetPrinter(1)
            box.Create = False
            box.Show()
            Application.DoEvents()
            box._optConnect_6.PerformClick()
            box.txtURL.Text = "http://127.0.0.1:8080/GWSDTA.asmx"
            box.CmdOk.PerformClick()

            Assert.Contains("Param=URL,", F.Saved())
            Assert.DoesNotContain("{0}", F.Saved())
        Finally
            box.Dispose()
            GDevice.GPrinter.GetPrinter(1).Update(kept)
            File.WriteAllBytes(ini, keptIni)
        End Try
    End Sub

    <Fact>
    Public Sub TheLoginFindsTheCompanyOfTheCodeItsComboShows()
        ' The only company is chosen (its combo shows "code name"); the administrator's login finds
        ' it and then stops at the lock key, which can't be had here.
        Dim box As New frmConnect
        box.Show()
        Application.DoEvents()
        box.mskUserCode.Text = "ADMIN"
        box.mskPassword.Text = "<ADMIN_PASSWORD>"
        Dim refused As Boolean
        WhenShown(Function(shown)
                      If shown Is box OrElse shown Is GGlobal.MDIMainWindow Then Return False
                      refused = True
                      shown.Close()
                      Return True
                  End Function)
        box.cmdOK.PerformClick()

        Assert.True(refused)
        Assert.Equal("1", GGlobal.UI.Company.Code.Value)
        box.Dispose()
    End Sub

    <Fact>
    Public Sub ADistantPrinterTakesThePrinterChosenInTheOtherInstallation()
        ' The window of printer 2, the receipt printer 2 of the other installation (where printer 2
        ' is now a ticket printer), as the printer list opens it.
        Dim box As New mdiPrinterDist
        box.Code = "2"
        box.Create = False
        box.Show()
        Application.DoEvents()
        Assert.Equal(2, box.CmbPrinter.Items.Count)

        ' The other installation's printer 2, under its own code.
        box.CmbPrinter.SelectedIndex = 1
        Assert.True(box.CmdOk.Enabled)
        box.CmdOk.PerformClick()

        Assert.Contains("[Printer2]" & vbCrLf & "Type=" & CInt(GDevice.GDeclaration.EPrinterType.EPTVirtualPrinter) & vbCrLf & "Connection=" & F.Other & vbCrLf & "Printer=2" & vbCrLf, F.Saved())
    End Sub

    <Fact>
    Public Sub TheCameraChosenIsWrittenIntoTheDeviceSettings()
        ' The photo-device menu's window: this machine's camera (the avicap32 stand-in's) connects,
        ' and OK keeps it.
        Dim connected As Boolean
        WhenShown(Function(shown)
                      Dim box As frmConfigCamera = TryCast(shown, frmConfigCamera)
                      If box Is Nothing Then Return False
                      connected = box.cmdOk.Enabled
                      If connected Then box.cmdOk.PerformClick() Else box.cmdCancel.PerformClick()
                      Return True
                  End Function)
        GGlobal.MDIMainWindow.mnuPhotoDevice_Click(Nothing, EventArgs.Empty)

        Assert.True(connected)
        Assert.Contains("[Camera]" & vbCrLf & "ExistCamera=1" & vbCrLf & "NumDriver=0" & vbCrLf, F.Saved())
    End Sub

    <Fact>
    Public Sub TheFiscalDeviceIsEnabledConfiguredAndItsServiceDialogShown()
        ' The driver that FiscalDevice/TorvoZo.FiscalDevice.xml names is loaded: the device can be
        ' enabled.
        Dim box As New frmFiscalDevice
        box.Show()
        Application.DoEvents()
        Assert.True(box.chkEnabled.Enabled)
        box.chkEnabled.Checked = True
        box.txtCommunicationChannel.Text = "COM3"
        box.txtDeviceId.Text = "FD1"
        Dim serviceDialog As String = Nothing
        WhenShown(Function(shown)
                      If shown Is box OrElse shown Is GGlobal.MDIMainWindow Then Return False
                      serviceDialog = shown.Text
                      shown.Close()
                      Return True
                  End Function)
        box.cmdServiceDialog.PerformClick()
        Assert.NotNull(serviceDialog)

        box.cmdOK.PerformClick()
        Assert.Contains("[FiscalDevice]" & vbLf & "Enabled=1" & vbLf & "CommunicationChannel=COM3" & vbLf & "DeviceId=FD1", F.Saved())
    End Sub

    <Fact>
    Public Sub DisplayTestShowsTheTimeAndMessageOnTheDisplayOfTheChosenTypeAndPort()
        Dim output As String = Path.Combine(F.Root, "display.out")
        Dim display As Net.Sockets.TcpListener = PoleDisplay.Program.Listen(0, output)
        ' The port settings place COM7 at the display stand-in.
        File.WriteAllText(Path.Combine(F.Root, "Ini", "Ports.ini"), "[Ports]" & vbLf & "COM7=127.0.0.1:" & CType(display.LocalEndpoint, Net.IPEndPoint).Port & vbLf)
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
            Dim shown As String = GUIDeviceFixture.Output(GetType(PoleDisplay.Program), output)
            Assert.StartsWith(start, shown)
            Assert.EndsWith("Welcome", shown)
            box.Dispose()
        Finally
            display.Stop()
            File.Delete(Path.Combine(F.Root, "Ini", "Ports.ini"))
        End Try
    End Sub

    <Fact>
    Public Sub APaperPickedForATrayOfThePrinterIsStoredByItsOK()
        ' An installation whose cash desk is not the new one (GBasic.ini's NEWCASHDESK=0): the
        ' printer window has its paper tab, which lists the papers of the login's company (1, as
        ' its combo sets it): Paper, as it ships, and here GLP roll and Roll 80mm, as GData's paper
        ' window saves them.
        Dim ini As String = Path.Combine(F.Root, "Ini", "GBasic.ini")
        Dim shipped As String = File.ReadAllText(ini)
        File.WriteAllText(ini, shipped.Replace("[IXNOREL]", "[IXNOREL]" & vbLf & "NEWCASHDESK=0"))
        Assert.True(UpgradeSupport.GBasicGBGlobal_definst.GB.Init(False))
        Dim papers As New List(Of GData.GPaper)
        For Each made As String() In {New String() {"GLP", "GLP roll"}, New String() {"R80", "Roll 80mm"}}
            Dim paper As New GData.GPaper
            paper.CompanyCode.Value = "1"
            paper.Code.Value = made(0)
            paper.Label.Value = made(1)
            paper.Price.Value = 0
            paper.CurrencyCode.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.Value
            paper.Currency_CompanyCode.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value
            Assert.True(paper.AddNew(True))
            papers.Add(paper)
        Next
        GGlobal.UI.CompanyCode.Value = "1"
        ' Printer 1 as g7/LocalIni/GDevice.ini ships it, whose three trays are PaperBack, KeyCardStack
        ' and Paper (see TheShippedTicketPrinterTakesAChangedLabelByOK).
        Directory.CreateDirectory(Path.Combine(F.Root, "PRINT", "TICKETS"))
        Dim kept As New GDevice.GPrinter
        kept.Update(GDevice.GPrinter.GetPrinter(1))
        GDevice.GPrinter.GetPrinter(1).Update(GDevice.GGDevice.FindAllDistantPrinters(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "g7", "LocalIni", "GDevice.ini"))(0))
        Try
            ' Printer 1's window, as the printer list opens it: the mouse picks the paper in the
            ' list of the first tray's paper cell; the papers of the other two are typed in theirs,
            ' each ended by Return; OK saves.
            Dim box As New mdiPrinter
            box.Printer = GDevice.GPrinter.GetPrinter(1)
            box.Create = False
            box.Show()
            box.SSTab1.SelectedTab = CType(box.TDBGrid1.Parent, TabPage)
            Application.DoEvents()
            box.TDBGrid1.CurrentCell = box.TDBGrid1(2, 0)
            box.TDBGrid1.BeginEdit(True)
            Dim list As ComboBox = CType(box.TDBGrid1.EditingControl, ComboBox)
            list.SelectedItem = "GLP roll"
            GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
            box.TDBGrid1.CurrentCell = box.TDBGrid1(2, 1)
            box.TDBGrid1.Focus()
            TypeKeys(box, "Paper" & vbCr & "Roll 80mm" & vbCr)
            box.CmdOk.PerformClick()
            Application.DoEvents()
            Assert.Contains("PaperSource_6=1-GLP" & vbLf & "PaperSource_2=1-PAPER" & vbLf & "PaperSource_1=1-R80" & vbLf, F.Saved())
        Finally
            GDevice.GPrinter.GetPrinter(1).Update(kept)
            File.WriteAllText(ini, shipped)
            UpgradeSupport.GBasicGBGlobal_definst.GB.Init(False)
            papers.ForEach(Sub(paper) paper.Delete(True))
        End Try
    End Sub

End Class
