''' <summary>
''' The back-office program on the suite's database (GData), as its user drives it: the login,
''' then the main window and the lists and editors of the master-data families. Run under xvfb-run.
''' </summary>
Public Class GuiDataTests
    Implements IClassFixture(Of GuiDataTests.Rights), IDisposable

    ''' <summary>
    ''' Starts the program's UI once on the shipped data, where company 1 has the basic services
    ''' that a new company gets (its administrator's rights here), with a paper support to print on.
    ''' </summary>
    Public Class Rights
        Implements IDisposable
        Private ReadOnly MDB As New GBasic.GMDB

        ' The install root of the tests: a copy of g7's settings whose GDevice.ini has one virtual
        ' printer, printing into <root>/Ticket.prn, holding the paper support TP of company 1 (queue
        ' in <root>/PRINT/WAIT).
        Public Shared ReadOnly Root As String = IO.Path.Combine(IO.Path.GetTempPath(), "GuiDataTests" & Diagnostics.Process.GetCurrentProcess().Id)

        Public Sub New()
            Dim g7 As String = Environment.GetEnvironmentVariable("G7PATH")
            For Each Folder As String In {"Ini", "LocalIni", "Picture", "Photo", "LocalDB", "Model", "DesignReport"}
                Copy(IO.Path.Combine(g7, Folder), IO.Path.Combine(Root, Folder))
            Next
            For Each Queue As String In {"WAIT", "INPROCESS"}
                IO.Directory.CreateDirectory(IO.Path.Combine(Root, "PRINT", Queue))
            Next
            Dim Device As String = "[Ixnorel]" & vbLf & "Version=7" & vbLf & "[Database]" & vbLf & "GDevice=GDevice" & vbLf & "Message=Message\GMGDevice.mdb" & vbLf &
                "[Device]" & vbLf & "NumberOfCompany=1" & vbLf & "NumberOfPrinter=1" & vbLf & "NumberOfReader=0" & vbLf &
                "[Printer1]" & vbLf & "Type=" & CInt(GDevice.GDeclaration.EPrinterType.EPTVirtualPrinter) & vbLf & "Name=Ticket printer" & vbLf & "Param=" & IO.Path.Combine(Root, "Ticket.prn") & vbLf &
                "PaperSource_" & CInt(GDevice.GDeclaration.EPaperSource.EPSPaper) & "=1-PAPER" & vbLf &
                "[Company1]" & vbLf & "Code=1" & vbLf & "TP=1," & CInt(GDevice.GDeclaration.EPaperSource.EPSPaper) & vbLf
            For Each Ini As String In IO.Directory.GetFiles(IO.Path.Combine(Root, "LocalIni"), "GDevice.ini", IO.SearchOption.AllDirectories)
                IO.File.WriteAllText(Ini, Device)
            Next
            Environment.SetEnvironmentVariable("G7PATH", Root)
            GGlobal.UI = New GGUIData()
            Assert.True(GGlobal.UI.Init())
            ' An editor that closes leaves the main window as it is (no list comes back).
            GGlobal.UI.ReturnList = False
            Assert.True(MDB.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN))
            CleanUp()
            Assert.True(MDB.ExecuteQuery("INSERT INTO SupportType (CompanyCode, Code, Label, Kind) VALUES ('1', 'TP', 'Paper', ?)", CInt(GDevice.GDeclaration.MediaKindEnum.Paper)))
            Assert.True(MDB.ExecuteQuery("INSERT INTO Support (CompanyCode, Code, Label, SupportType_CompanyCode, SupportType_Code) VALUES ('1', 'TP', 'Test paper', '1', 'TP')"))
        End Sub

        Private Shared Sub Copy(ByVal Source As String, ByVal Target As String)
            IO.Directory.CreateDirectory(Target)
            If Not IO.Directory.Exists(Source) Then Return
            For Each f As String In IO.Directory.GetFiles(Source)
                IO.File.Copy(f, IO.Path.Combine(Target, IO.Path.GetFileName(f)), True)
            Next
            For Each d As String In IO.Directory.GetDirectories(Source)
                Copy(d, IO.Path.Combine(Target, IO.Path.GetFileName(d)))
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            CleanUp()
            IO.Directory.Delete(Root, True)
        End Sub

        Private Sub CleanUp()
            MDB.ExecuteQuery("DELETE FROM Support WHERE CompanyCode='1' AND Code='TP'")
            MDB.ExecuteQuery("DELETE FROM SupportType WHERE CompanyCode='1' AND Code='TP'")
        End Sub
    End Class

    ' Message boxes and error windows are closed (answering Yes or OK) and their text kept, so a
    ' test never waits for a click.
    Private ReadOnly boxes As New List(Of String)
    Private ReadOnly watchdog As New Timer With {.Interval = 200}

    Public Sub New(ByVal Started As Rights)
        AddHandler Application.ThreadException, AddressOf KeepException
        AddHandler watchdog.Tick, AddressOf CloseBoxes
        watchdog.Start()
    End Sub

    ' The next test's boxes are its own, and so is its main window: one that a failed test left
    ' disabled under a box, or holding its editors, would swallow the next test's clicks.
    Public Sub Dispose() Implements IDisposable.Dispose
        watchdog.Dispose()
        If GGlobal.mdiMainForm IsNot Nothing Then GGlobal.mdiMainForm.Dispose()
        RemoveHandler Application.ThreadException, AddressOf KeepException
    End Sub

    Private Sub KeepException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        boxes.Add(e.Exception.ToString())
    End Sub

    Private Sub CloseBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If frm.Modal AndAlso Not TypeOf frm Is frmConnect Then
                boxes.Add(frm.Text & ": " & Texts(frm))
                Dim yes As Button = frm.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.Yes OrElse b.DialogResult = DialogResult.OK OrElse {"Yes", "OK"}.Contains(b.Text.Replace("&", "")))
                ' A list to choose from (frmItemList) is answered with its OK, on the item it proposes.
                If yes Is Nothing Then yes = frm.Controls.Find("cmdOK", True).OfType(Of Button)().FirstOrDefault(Function(b) b.Enabled)
                If yes IsNot Nothing Then yes.PerformClick() Else frm.Close()
            End If
        Next
    End Sub

    Private Shared Function Texts(ByVal Parent As Control) As String
        ' Mono's message box draws its text, which it keeps in a field.
        Dim Drawn As Reflection.FieldInfo = Parent.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If Drawn IsNot Nothing Then Return CStr(Drawn.GetValue(Parent))
        Return String.Join(" ", Parent.Controls.Cast(Of Control)().Select(Function(c) c.Text & " " & Texts(c)))
    End Function

    Private Shared Sub Login(ByVal Password As String, ByRef f As frmConnect)
        f.GComboExp.BoundText = "1"
        f.mskUserCode.Text = "ADMIN"
        f.mskPassword.Text = Password
        f.cmdOK.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Logs in as the company's administrator and opens the main window.</summary>
    Private Shared Sub StartMainWindow()
        Dim f As New frmConnect
        f.Show()
        Application.DoEvents()
        Login("<ADMIN_PASSWORD>", f)
        If GGlobal.mdiMainForm Is Nothing OrElse GGlobal.mdiMainForm.IsDisposed Then
            GGlobal.mdiMainForm = New frmData
            GGlobal.mdiMainForm.Show()
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Logs the super-administrator into the general company, whose code is typed in the company
    ''' combo (it is no company row), and opens the main window as main does for him.
    ''' </summary>
    Private Shared Sub StartGeneralCompanyWindow()
        Dim f As New frmConnect
        f.Show()
        Application.DoEvents()
        f.GComboExp.Text = "ADMIN"
        f.mskUserCode.Text = "SADM"
        f.mskPassword.Text = "<SUPERADMIN_PASSWORD>"
        f.cmdOK.PerformClick()
        Application.DoEvents()
        Assert.Equal(DialogResult.OK, f.DialogResult)
        GGlobal.mdiMainForm = New frmData
        GGlobal.mdiMainForm.Create = GGlobal.UI.Cashier.IsSuperAdmin() And GGlobal.UI.Company.Code.Value = GGlobal.UI.GCompany
        GGlobal.mdiMainForm.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>Makes the row of Code (first column) the only selected one, as a click does.</summary>
    Private Shared Sub SelectRow(ByVal Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal Code As String)
        Dim Rows As IEnumerable(Of Integer) = Enumerable.Range(0, Grid.RowCount)
        Dim Row As Integer = Rows.First(Function(i) Trim(Grid.Columns(0).CellText(i)) = Code)
        Grid.SelectedRows.Clear()
        Grid.Bookmark = Row
        Application.DoEvents()
    End Sub

    ''' <summary>Types Text into the cell as a user does: the grid checks and takes it when the edit ends.</summary>
    Private Shared Sub TypeInCell(ByVal Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal Col As Integer, ByVal Row As Integer, ByVal Text As String)
        Grid.CurrentCell = Grid(Col, Row)
        Grid.BeginEdit(True)
        Grid.EditingControl.Text = Text
        Grid.EndEdit()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub LoginIsRefusedWithAWrongPasswordAndAcceptedWithTheRightOne()
        Dim f As New frmConnect
        f.Show()
        Application.DoEvents()

        Login("wrong", f)
        ' The error is shown and the dialog stays for another try.
        Assert.False(f.IsDisposed)
        Assert.True(f.Visible)
        Assert.NotEmpty(boxes)
        Assert.NotEqual(DialogResult.OK, f.DialogResult)

        Login("<ADMIN_PASSWORD>", f)
        Assert.Equal(DialogResult.OK, f.DialogResult)
        Assert.True(GGlobal.UI.Cashier.IsAdmin())
        Assert.Equal("1", GGlobal.UI.Company.Code.Value)
    End Sub

    <Fact>
    Public Sub AUnitIsCreatedEditedAndDeletedThroughItsForms()
        StartMainWindow()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim Code As New GBasic.GBString("Q")
        Dim Company As New GBasic.GBString("1")
        Dim Unit As New GData.GUnit
        If GD.FindUnit(Company, Code, Unit) Then Assert.True(Unit.Delete(True))

        ' Create: the new-unit dialog saves it and opens the unit's editor.
        Dim NewUnit As New frmNewUnit
        NewUnit.Show()
        Application.DoEvents()
        NewUnit.mskCode.Text = "Q"
        NewUnit.mskLabel.Text = "Test unit"
        NewUnit.cmdOK.PerformClick()
        Application.DoEvents()
        Assert.Empty(boxes)
        Assert.True(GD.FindUnit(Company, Code, Unit))
        Assert.Equal("Test unit", Unit.Label.Value)

        ' Edit: the editor saves the label and the number of reference units.
        Dim Editor As mdiUnit = GGlobal.mdiMainForm.MDIs.OfType(Of mdiUnit)().Single(Function(m) m.Unit.Code.Value = "Q")
        Editor.mskLabel.Text = "Test unit 2"
        Editor.mskNumberOfRefUnit.Text = "3"
        Editor.cmdOK.PerformClick()
        Application.DoEvents()
        Unit = New GData.GUnit
        Assert.True(GD.FindUnit(Company, Code, Unit))
        Assert.Equal("Test unit 2", Unit.Label.Value)
        Assert.Equal(3L, CLng(Unit.NumberOfRefUnit.Value))

        ' Delete: from the unit list, after confirming.
        Dim List As New frmUnitList
        List.Show()
        Application.DoEvents()
        SelectRow(List.TDBGrid1, "Q")
        Assert.True(List.cmdDelete.Enabled)
        List.cmdDelete.PerformClick()
        Application.DoEvents()
        Assert.False(GD.FindUnit(Company, Code, New GData.GUnit), String.Join(" | ", boxes))
        List.Close()
    End Sub

    ''' <summary>
    ''' The unit list's print sends its rows, through the report document, to the report viewer
    ''' with the list's title; the viewer's document exports them to a file.
    ''' </summary>
    <Fact>
    Public Sub TheUnitListPrintShowsItsRowsInTheReportViewer()
        StartMainWindow()
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN))
        Assert.True(MDB.ExecuteQuery("INSERT INTO Unit (CompanyCode, Code, Label, NumberOfRefUnit) VALUES ('1', 'Q', 'Printed unit', 1)"))
        Dim Listing As String = IO.Path.GetTempFileName()
        Dim Title As String = Nothing
        Dim Catcher As New Timer With {.Interval = 100}
        AddHandler Catcher.Tick, Sub()
                                     Dim Viewer As Object = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "frmReportViewer")
                                     If Viewer Is Nothing Then CloseBoxes(Nothing, Nothing) : Return
                                     Catcher.Stop()
                                     Title = Viewer.Text
                                     CType(Viewer.reportDocument, CrystalDecisions.CrystalReports.Engine.ReportDocument).ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Text, Listing)
                                     Viewer.Close()
                                 End Sub
        Try
            Dim List As New frmUnitList
            List.Show()
            Application.DoEvents()
            Assert.True(List.cmdPrint.Enabled)
            ' The catcher, not the watchdog, answers the viewer (and any box before it).
            watchdog.Stop()
            Catcher.Start()
            List.cmdPrint.PerformClick()
            Catcher.Dispose()
            watchdog.Start()
            Assert.True(Title IsNot Nothing, String.Join(" | ", boxes))
            Assert.Equal(GGlobal.MMessage.FindMessage(112, 0), Title)
            Dim Text As String = IO.File.ReadAllText(Listing)
            Assert.Contains("Printed unit", Text)
            Assert.Contains("FGH1Company = ", Text)
            List.Close()
        Finally
            MDB.ExecuteQuery("DELETE FROM Unit WHERE CompanyCode='1' AND Code='Q'")
            IO.File.Delete(Listing)
        End Try
    End Sub

    <Fact>
    Public Sub ASupportTypeIsCreatedEditedAndDeletedThroughItsForms()
        StartMainWindow()
        Dim Found As GData.GSupportType = GData.GSupportType.Find("1", "TS1")
        If Found IsNot Nothing Then Assert.True(Found.Delete(True))

        Dim Editor As New mdiSupportType
        Editor.Create = True
        Editor.Show()
        Application.DoEvents()
        Editor.mskCode.Text = "TS1"
        Editor.mskLabel.Text = "Test support"
        Editor.mskEraseLength.Text = "12"
        Editor.cmbKind.SelectedIndex = CInt(GDevice.GDeclaration.MediaKindEnum.Keycard)
        Editor.cmdOK.PerformClick()
        Application.DoEvents()
        Assert.Empty(boxes)
        Found = GData.GSupportType.Find("1", "TS1")
        Assert.NotNull(Found)
        Assert.Equal("Test support", Found.Label)
        Assert.Equal(GDevice.GDeclaration.MediaKindEnum.Keycard, Found.Kind.Value)

        Editor = New mdiSupportType
        Editor.SupportTypeCode = "TS1"
        Editor.SupportTypeCompanyCode = "1"
        Editor.Show()
        Application.DoEvents()
        Assert.Equal("Test support", Editor.mskLabel.Text)
        Editor.mskLabel.Text = "Test support 2"
        Editor.mskEraseLength.Text = "7"
        Editor.cmdOK.PerformClick()
        Application.DoEvents()
        Found = GData.GSupportType.Find("1", "TS1")
        Assert.Equal("Test support 2", Found.Label)
        Assert.Equal(7, Found.EraseLength)

        Dim List As New frmSupportTypeList
        List.Show()
        Application.DoEvents()
        SelectRow(List.TDBGrid1, "TS1")
        List.cmdDelete.PerformClick()
        Application.DoEvents()
        Assert.Null(GData.GSupportType.Find("1", "TS1"))
        List.Close()
    End Sub

    <Fact>
    Public Sub AProductTypeIsCreatedEditedAndDeletedThroughItsEditorAndList()
        StartMainWindow()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim Code As New GBasic.GBString("Z")
        Dim Company As New GBasic.GBString("1")
        Dim ProductType As New GData.GProductType
        If GD.FindProductType(Company, Code, ProductType) Then Assert.True(ProductType.Delete(True))

        Dim Editor As New mdiProductType
        Editor.Create = True
        Editor.Show()
        Application.DoEvents()
        Editor.mskCode.Text = "Z"
        Editor.mskLabel.Text = "Test type"
        Editor.cmdOK.PerformClick()
        Application.DoEvents()
        Assert.Empty(boxes)
        Assert.True(GD.FindProductType(Company, Code, ProductType))
        Assert.Equal("Test type", ProductType.Label.Value)

        ' The list opens the row in its editor, which saves the new label.
        Dim List As New frmProductTypeList
        List.Show()
        Application.DoEvents()
        SelectRow(List.TDBGrid1, "Z")
        List.cmdOpen.PerformClick()
        Application.DoEvents()
        Editor = GGlobal.mdiMainForm.MDIs.OfType(Of mdiProductType)().Single(Function(m) m.ProductTypeCode.Value = "Z")
        Editor.mskLabel.Text = "Test type 2"
        Editor.cmdOK.PerformClick()
        Application.DoEvents()
        ProductType = New GData.GProductType
        Assert.True(GD.FindProductType(Company, Code, ProductType))
        Assert.Equal("Test type 2", ProductType.Label.Value)

        List = New frmProductTypeList
        List.Show()
        Application.DoEvents()
        SelectRow(List.TDBGrid1, "Z")
        List.cmdDelete.PerformClick()
        Application.DoEvents()
        Assert.False(GD.FindProductType(Company, Code, New GData.GProductType))
        List.Close()
    End Sub

    ''' <summary>
    ''' A cash desk is made from its list's New, listed with its type, opened from the list, and a
    ''' change on a mask (the label) and on a check box (keep permission data) reaches the saved
    ''' row; the list deletes it.
    ''' </summary>
    <Fact>
    Public Sub ACashDeskIsCreatedEditedAndDeletedThroughItsListAndEditor()
        StartMainWindow()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim Company As New GBasic.GBString("1")
        Dim Code As New GBasic.GBString("91")
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init(GD.DSN))
        Try
            Dim List As New frmCashDeskList
            List.Show()
            Application.DoEvents()
            List.cmdNew.PerformClick()
            Application.DoEvents()
            Dim Editor As mdiCashDesk = GGlobal.mdiMainForm.MDIs.OfType(Of mdiCashDesk)().Single()
            Editor.mskCode.Text = "91"
            Editor.mskLabel.Text = "Test desk"
            Editor.mskLockKey.Text = "LK91"
            Editor.GComboCDType.BoundText = "1-AUX"
            Editor.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim CashDesk As New GData.GCashDesk
            Assert.True(GD.FindCashDesk(Company, Code, CashDesk))
            Assert.Equal("Test desk", CashDesk.Label.Value)
            Assert.False(CashDesk.KeepPermissionData.Value)

            List = New frmCashDeskList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "91")
            Assert.Equal("Auxiliary central", List.TDBGrid1.Columns(2).Text)
            List.cmdOpen.PerformClick()
            Application.DoEvents()
            Editor = GGlobal.mdiMainForm.MDIs.OfType(Of mdiCashDesk)().Single()
            Editor.mskLabel.Text = "Test desk 2"
            Editor.chkKeepPermissionData.Checked = True
            Editor.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.Empty(boxes)
            CashDesk = New GData.GCashDesk
            Assert.True(GD.FindCashDesk(Company, Code, CashDesk))
            Assert.Equal("Test desk 2", CashDesk.Label.Value)
            Assert.True(CashDesk.KeepPermissionData.Value)

            List = New frmCashDeskList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "91")
            List.cmdDelete.PerformClick()
            Application.DoEvents()
            Assert.False(GD.FindCashDesk(Company, Code, New GData.GCashDesk), String.Join(" | ", boxes))
            List.Dispose()
        Finally
            MDB.ExecuteQuery("DELETE FROM CashDesk WHERE CompanyCode='1' AND Code='91'")
        End Try
    End Sub

    ''' <summary>
    ''' Two print layouts opened together: the width typed in its mask and the OPOS usage (none
    ''' chosen), each applied through its check box, reach both saved rows; the list deletes them.
    ''' </summary>
    <Fact>
    Public Sub PrintLayoutsEditedTogetherSaveTheCheckedFieldsAndAreDeletedFromTheirList()
        StartMainWindow()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim Company As New GBasic.GBString("1")
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init(GD.DSN))
        For Each Code As String In {"T1", "T2"}
            Assert.True(MDB.ExecuteQuery("INSERT INTO PrintingFormat (CompanyCode, Code, Label, XDim, YDim, PrinterType_Code, OPOSUsage) VALUES ('1', ?, 'Test layout', 50, 30, 0, 1)", Code))
        Next
        Try
            Dim Editor As New mdiPrintingFormat
            Editor.PrintingFormatCodes.Add(New GBasic.GCodeAndCompany("T1", "1"), "0")
            Editor.PrintingFormatCodes.Add(New GBasic.GCodeAndCompany("T2", "1"), "1")
            Editor.Show()
            Application.DoEvents()
            Assert.False(Editor.mskWidth.GEnabled)
            Editor.chkWidth.CheckState = CheckState.Checked
            Assert.True(Editor.mskWidth.GEnabled)
            Editor.mskWidth.Text = "80"
            Editor.chkOPOSUsage.CheckState = CheckState.Checked
            Assert.True(Editor.GEcboOPOSUsage.Enabled)
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            For Each Code As String In {"T1", "T2"}
                Dim Format As New GData.GPrintingFormat
                Assert.True(GD.FindPrintingFormat(Company, New GBasic.GBString(Code), Format))
                Assert.Equal(80, CInt(Format.XDim))
                Assert.Equal(30, CInt(Format.YDim))
                Assert.Equal(GData.GDeclaration.EOPOSUsage.ENone, CType(Format.OPOSUsage, GData.GDeclaration.EOPOSUsage))
            Next

            Dim List As New frmPrintingFormatList
            List.Show()
            Application.DoEvents()
            For Each Code As String In {"T1", "T2"}
                SelectRow(List.TDBGrid1, Code)
                List.cmdDelete.PerformClick()
                Application.DoEvents()
                Assert.False(GD.FindPrintingFormat(Company, New GBasic.GBString(Code), New GData.GPrintingFormat), String.Join(" | ", boxes))
            Next
            List.Close()
        Finally
            MDB.ExecuteQuery("DELETE FROM PrintingFormat WHERE CompanyCode='1' AND Code IN ('T1', 'T2')")
        End Try
    End Sub

    ''' <summary>
    ''' A layout's test print starts the print task, saves the layout, asks for one of the devices'
    ''' print supports (the first is taken) and queues a specimen of the layout on its printer, which
    ''' the print task serves.
    ''' </summary>
    <Fact>
    Public Sub ALayoutTestPrintQueuesASpecimenForThePrintTask()
        StartMainWindow()
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN))
        Assert.True(MDB.ExecuteQuery("INSERT INTO PrintingFormat (CompanyCode, Code, Label, XDim, YDim, PrinterType_Code, OPOSUsage) VALUES ('1', 'T1', 'Test layout', 50, 30, 0, 1)"))
        Dim Print As String = IO.Path.Combine(Rights.Root, "PRINT")
        Try
            Dim Editor As New mdiPrintingFormat
            Editor.PrintingFormatCodes.Add(New GBasic.GCodeAndCompany("T1", "1"), "0")
            Editor.Show()
            Application.DoEvents()
            Editor.mskLabel.Text = "Test layout 2"
            Assert.True(Editor.cmdTest.Enabled)
            Editor.cmdTest.PerformClick()
            Application.DoEvents()
            Dim Format As New GData.GPrintingFormat
            Assert.True(UpgradeSupport.GDataGDGlobal_definst.GD.FindPrintingFormat(New GBasic.GBString("1"), New GBasic.GBString("T1"), Format))
            Assert.Equal("Test layout 2", Format.Label.Value)
            Dim Request As New GDevice.GRequest
            Assert.True(New GDevice.GDevGlobal().GDev.FindRequestInProcess(New GBasic.GBString("01"), New GBasic.GBString("1"), 1, 1, Request), String.Join(" | ", boxes))
            Assert.True(Request.IsSpecimen)
            Assert.Equal("T1", Request.PrintingFormatCode.Value)
            Assert.Equal(GDevice.GDeclaration.EPaperSource.EPSPaper, Request.PaperSource)
            Assert.True(Request.Status = GDevice.GDeclaration.ERequestStatus.ERSSuccess, Request.Status.ToString() & " " & Request.StatusText)
            Assert.True(IO.File.Exists(IO.Path.Combine(Rights.Root, "Ticket.prn")))
            ' Only the choice of support was asked.
            Assert.True(boxes.Count = 1, String.Join(" | ", boxes))
            Assert.StartsWith(GGlobal.MMessage.FindMessage(23, 141) & ":", boxes(0))
            Editor.Close()
        Finally
            ' The print task ends on its stop file, before the install root goes.
            Dim Task As Diagnostics.Process = Diagnostics.Process.GetProcesses().FirstOrDefault(Function(p) IO.File.Exists("/proc/" & p.Id & "/cmdline") AndAlso IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains("GTSKPrinting.exe") AndAlso IO.File.ReadAllText("/proc/" & p.Id & "/environ").Contains(Rights.Root))
            IO.File.WriteAllText(IO.Path.Combine(Print, "Stop"), "")
            Try
                If Task IsNot Nothing Then Task.WaitForExit(10000)
            Catch ex As InvalidOperationException
                ' it ended already
            End Try
            MDB.ExecuteQuery("DELETE FROM PrintingFormat WHERE CompanyCode='1' AND Code='T1'")
        End Try
    End Sub

    ''' <summary>
    ''' An activity calendar is made in the new-calendar dialog, which opens it in its editor; the
    ''' editor saves the new label, the list opens it again by its code and deletes it.
    ''' </summary>
    <Fact>
    Public Sub ACalendarIsCreatedEditedAndDeletedThroughItsForms()
        StartMainWindow()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim Company As New GBasic.GBString("1")
        Dim Code As New GBasic.GBString("TC")
        Dim Activity As GData.GDeclaration.ECalendarType = GData.GDeclaration.ECalendarType.ECATActivity
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init(GD.DSN))
        Try
            Dim NewCalendar As New frmNewCalendar
            NewCalendar.CalendarType = Activity
            NewCalendar.Show()
            Application.DoEvents()
            NewCalendar.mskCode.Text = "TC"
            NewCalendar.mskLabel.Text = "Test calendar"
            NewCalendar.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Calendar As New GData.GCalendar
            Assert.True(GD.FindCalendar(Company, Code, Activity, Calendar))
            Assert.Equal("Test calendar", Calendar.Label.Value)

            Dim Editor As mdiCalendar = GGlobal.mdiMainForm.MDIs.OfType(Of mdiCalendarAuto)().Single()
            Editor.mskLabel.Text = "Test calendar 2"
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Calendar = New GData.GCalendar
            Assert.True(GD.FindCalendar(Company, Code, Activity, Calendar))
            Assert.Equal("Test calendar 2", Calendar.Label.Value)

            frmCalendarList.CalendarType = Activity
            Dim List As New frmCalendarList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "TC")
            List.cmdOpen.PerformClick()
            Application.DoEvents()
            Editor = GGlobal.mdiMainForm.MDIs.OfType(Of mdiCalendarAuto)().Single()
            Assert.Equal("Test calendar 2", Editor.mskLabel.Text)
            Editor.Close()
            Application.DoEvents()

            List = New frmCalendarList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "TC")
            List.cmdDelete.PerformClick()
            Application.DoEvents()
            Assert.False(GD.FindCalendar(Company, Code, Activity, New GData.GCalendar), String.Join(" | ", boxes))
            List.Close()
        Finally
            MDB.ExecuteQuery("DELETE FROM PeriodType WHERE CompanyCode='1' AND Calendar_Code='TC'")
            MDB.ExecuteQuery("DELETE FROM Calendar WHERE CompanyCode='1' AND Code='TC'")
        End Try
    End Sub

    ''' <summary>
    ''' A calendar whose high season ends the second before its low season starts is saved again by
    ''' its editor: the two periods stay contiguous.
    ''' </summary>
    <Fact>
    Public Sub ACalendarSavedAgainKeepsItsContiguousPeriods()
        StartMainWindow()
        Dim Activity As Integer = GData.GDeclaration.ECalendarType.ECATActivity
        Assert.True(Exec("INSERT INTO Calendar (CompanyCode, Code, Label, Type) VALUES ('1', 'TCS', 'Seasons', ?)", Activity))
        Assert.True(Exec("INSERT INTO PeriodType (CompanyCode, Calendar_Code, Calendar_Type, Code, Label) VALUES ('1', 'TCS', ?, 'HS', 'High'), ('1', 'TCS', ?, 'LS', 'Low')", Activity, Activity))
        Assert.True(Exec("INSERT INTO Period (CompanyCode, Calendar_Code, Calendar_Type, PeriodType_Code, StartDate, EndDate) VALUES ('1', 'TCS', ?, 'HS', '2027-01-01 00:00:00', '2027-01-31 23:59:59'), ('1', 'TCS', ?, 'LS', '2027-02-01 00:00:00', '2027-02-28 23:59:59')", Activity, Activity))
        Try
            Dim Editor As New mdiCalendarAuto
            Editor.CalendarCode.Value = "TCS"
            Editor.CalendarCompanyCode.Value = "1"
            Editor.CalendarType = Activity
            Editor.Show()
            Application.DoEvents()
            Editor.mskLabel.Text = "Seasons 2"
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal({"HS 2027-01-01 00:00:00 2027-01-31 23:59:59", "LS 2027-02-01 00:00:00 2027-02-28 23:59:59"},
                         ReadRows("SELECT PeriodType_Code, StartDate, EndDate FROM Period WHERE CompanyCode='1' AND Calendar_Code='TCS' ORDER BY StartDate",
                                  Function(RS) Trim(RS.rdoColumns("PeriodType_Code").Value) & " " & CDate(RS.rdoColumns("StartDate").Value).ToString("yyyy-MM-dd HH:mm:ss") & " " & CDate(RS.rdoColumns("EndDate").Value).ToString("yyyy-MM-dd HH:mm:ss")))
        Finally
            Exec("DELETE FROM Period WHERE CompanyCode='1' AND Calendar_Code='TCS'")
            Exec("DELETE FROM PeriodType WHERE CompanyCode='1' AND Calendar_Code='TCS'")
            Exec("DELETE FROM Calendar WHERE CompanyCode='1' AND Code='TCS'")
        End Try
    End Sub

    ''' <summary>
    ''' Makes in the new-ticket dialog the ticket of company 1's product type, customer type and
    ''' unit from MinUnit usages, which the dialog opens in the ticket editor.
    ''' </summary>
    Private Sub NewTicket(ByVal Product As String, ByVal Customer As String, ByVal Unit As String, ByVal MinUnit As Integer)
        Dim Dialog As New frmNewTicket
        Dialog.Show()
        Application.DoEvents()
        Assert.True(Dialog.GComboProduct.SelectItemByCodeAndSuffix(Product, "1"))
        Assert.True(Dialog.GComboCustomer.SelectItemByCodeAndSuffix(Customer, "1"))
        Assert.True(Dialog.GComboUnit.SelectItemByCodeAndSuffix(Unit, "1"))
        Dialog.mskMinUnit.Text = CStr(MinUnit)
        Dialog.cmdOK.PerformClick()
        Application.DoEvents()
        Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
    End Sub

    ''' <summary>
    ''' A ticket is made from a product type, a customer type and a unit in the new-ticket dialog,
    ''' which opens it in the ticket editor; the editor saves the new label and the list deletes it.
    ''' </summary>
    <Fact>
    Public Sub ATicketIsCreatedEditedAndDeletedThroughItsForms()
        StartMainWindow()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim Company As New GBasic.GBString("1")
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init(GD.DSN))
        Assert.True(MDB.ExecuteQuery("INSERT INTO ProductType (CompanyCode, Code, Label) VALUES ('1', 'P', 'Day')"))
        Assert.True(MDB.ExecuteQuery("INSERT INTO CustomerType (CompanyCode, Code, Label) VALUES ('1', 'C', 'Adult')"))
        Assert.True(MDB.ExecuteQuery("INSERT INTO Unit (CompanyCode, Code, Label) VALUES ('1', 'U', 'Pass')"))
        ' A new ticket takes the tax EXO (exempt, shipped with company 1), which its editor requires.
        Try
            NewTicket("P", "C", "U", 2)
            Dim Ticket As New GData.GTicket
            Assert.True(GD.FindTicket(Company, New GBasic.GBString("PCU"), 2, Ticket))
            Assert.Equal("Day Adult Pass", Ticket.Label.Value)

            Dim Editor As mdiTicket = GGlobal.mdiMainForm.MDIs.OfType(Of mdiTicket)().Single()
            Editor.mskLabel.Text = "Day pass"
            ' Its validity is not counted from the sale (no duration asked).
            Editor.cmbCalculMode.SelectedIndex = GData.GDeclaration.EValidityDateMode.EVDMNone
            Assert.True(Editor.cmdOk.Enabled)
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Ticket = New GData.GTicket
            Assert.True(GD.FindTicket(Company, New GBasic.GBString("PCU"), 2, Ticket))
            Assert.Equal("Day pass", Ticket.Label.Value)
            Assert.Equal(GData.GDeclaration.EValidityDateMode.EVDMNone, Ticket.ValidityDateType)

            Dim List As New frmTicketList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "PCU")
            List.cmdDelete.PerformClick()
            Application.DoEvents()
            Assert.False(GD.FindTicket(Company, New GBasic.GBString("PCU"), 2, New GData.GTicket), String.Join(" | ", boxes))
            List.Close()
        Finally
            MDB.ExecuteQuery("DELETE FROM Ticket WHERE CompanyCode='1' AND Code='PCU'")
            MDB.ExecuteQuery("DELETE FROM ParamTicket WHERE Ticket_CompanyCode='1' AND Ticket_Code='PCU'")
            MDB.ExecuteQuery("DELETE FROM ProductType WHERE CompanyCode='1' AND Code='P'")
            MDB.ExecuteQuery("DELETE FROM CustomerType WHERE CompanyCode='1' AND Code='C'")
            MDB.ExecuteQuery("DELETE FROM Unit WHERE CompanyCode='1' AND Code='U'")
        End Try
    End Sub

    ''' <summary>
    ''' A price group is made on a price calendar in its dialog, which opens it in its editor; a
    ''' price typed in the grid (ticket by period type) is saved, and the list deletes the group.
    ''' </summary>
    <Fact>
    Public Sub APriceGroupAndItsPriceAreCreatedEditedAndDeletedThroughTheirForms()
        StartMainWindow()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim Company As New GBasic.GBString("1")
        Dim Code As New GBasic.GBString("PG")
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init(GD.DSN))
        Dim Price As Integer = GData.GDeclaration.ECalendarType.ECATPrice
        Assert.True(MDB.ExecuteQuery("INSERT INTO Calendar (CompanyCode, Code, Label, Type) VALUES ('1', 'PC', 'Prices', ?)", Price))
        Assert.True(MDB.ExecuteQuery("INSERT INTO PeriodType (CompanyCode, Calendar_Code, Calendar_Type, Code, Label) VALUES ('1', 'PC', ?, 'HS', 'High season')", Price))
        Assert.True(MDB.ExecuteQuery("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label) VALUES ('1', 'TK', 1, 1, 'Day pass')"))
        Try
            Dim NewGroup As New frmNewPriceGroupDescribed
            NewGroup.Show()
            Application.DoEvents()
            NewGroup.mskCode.Text = "PG"
            NewGroup.mskLabel.Text = "Public"
            Assert.True(NewGroup.GComboCalendar.SelectItemByCodeAndSuffix("PC", "1"))
            NewGroup.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Group As New GData.GPriceGroup
            Assert.True(GD.FindPriceGroup(Company, Code, Group))
            Assert.Equal("PC", Group.Calendar_Code.Value)

            Dim Editor As mdiPriceGroupDescribed = GGlobal.mdiMainForm.MDIs.OfType(Of mdiPriceGroupDescribed)().Single()
            Editor.List.Bookmark = 0
            Editor.List(2, 0).Value = "12.5"
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim RS As GBasic.GMDBResultSet = Nothing
            Dim Rows As Integer
            Assert.True(MDB.ExecuteQueryWithResult("SELECT Price FROM Price WHERE CompanyCode='1' AND PriceGroup_Code='PG' AND Ticket_Code='TK' AND PeriodType_Code='HS'", RS, Rows))
            Assert.Equal(1, Rows)
            Assert.Equal(12.5, CDbl(RS.rdoColumns("Price").Value))
            RS.Close()

            Dim List As New frmPriceGroupList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "PG")
            List.cmdDelete.PerformClick()
            Application.DoEvents()
            Assert.False(GD.FindPriceGroup(Company, Code, New GData.GPriceGroup), String.Join(" | ", boxes))
            Assert.True(MDB.ExecuteQueryWithResult("SELECT Price FROM Price WHERE CompanyCode='1' AND PriceGroup_Code='PG'", RS, Rows))
            Assert.Equal(0, Rows)
            List.Close()
        Finally
            MDB.ExecuteQuery("DELETE FROM Price WHERE CompanyCode='1' AND PriceGroup_Code='PG'")
            MDB.ExecuteQuery("DELETE FROM PriceGroup WHERE CompanyCode='1' AND Code='PG'")
            MDB.ExecuteQuery("DELETE FROM Ticket WHERE CompanyCode='1' AND Code='TK'")
            MDB.ExecuteQuery("DELETE FROM PeriodType WHERE CompanyCode='1' AND Calendar_Code='PC'")
            MDB.ExecuteQuery("DELETE FROM Calendar WHERE CompanyCode='1' AND Code='PC'")
        End Try
    End Sub

    ''' <summary>
    ''' A tax is made from its list's New with one rate period, its rate is changed in the period
    ''' grid when it is opened again from the list (the period shows its start as a date and its
    ''' rate as a percentage, and the rate edits from its number), and the list deletes it with
    ''' its periods.
    ''' </summary>
    <Fact>
    Public Sub ATaxAndItsRateAreCreatedEditedAndDeletedThroughItsListAndEditor()
        StartMainWindow()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim Company As New GBasic.GBString("1")
        Dim Code As New GBasic.GBString("VAT20")
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init(GD.DSN))
        Try
            Dim List As New frmTaxList
            List.Show()
            Application.DoEvents()
            List.cmdNew.PerformClick()
            Application.DoEvents()
            Dim Editor As mdiTax = GGlobal.mdiMainForm.MDIs.OfType(Of mdiTax)().Single()
            Editor.mskCode.Text = "VAT20"
            Editor.mskLabel.Text = "Standard rate"
            Editor.cmdNew.PerformClick()
            TypeInCell(Editor.List, 1, 0, "20")
            Editor.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Tax As New GData.GTax
            Assert.True(GD.FindTax(Company, Code, Tax))
            Assert.Equal("Standard rate", Tax.Label.Value)
            Dim RS As GBasic.GMDBResultSet = Nothing
            Dim Rows As Integer
            Assert.True(MDB.ExecuteQueryWithResult("SELECT Rate FROM TaxPeriod WHERE CompanyCode='1' AND Tax_Code='VAT20'", RS, Rows))
            Assert.Equal(1, Rows)
            Assert.Equal(20.0, CDbl(RS.rdoColumns("Rate").Value))
            RS.Close()

            List = New frmTaxList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "VAT20")
            List.cmdOpen.PerformClick()
            Application.DoEvents()
            Editor = GGlobal.mdiMainForm.MDIs.OfType(Of mdiTax)().Single()
            Assert.Equal("Standard rate", Editor.mskLabel.Text)
            Assert.Equal(Today.ToShortDateString() & " 20.00 %", Editor.List.Columns(0).CellText(0) & " " & Editor.List.Columns(1).CellText(0))
            Editor.List.CurrentCell = Editor.List(1, 0)
            Editor.List.BeginEdit(True)
            Assert.Equal("20", Editor.List.EditingControl.Text)
            TypeInCell(Editor.List, 1, 0, "19.6")
            Editor.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.True(MDB.ExecuteQueryWithResult("SELECT Rate FROM TaxPeriod WHERE CompanyCode='1' AND Tax_Code='VAT20'", RS, Rows))
            Assert.Equal(1, Rows)
            Assert.Equal(19.6, CDbl(RS.rdoColumns("Rate").Value))
            RS.Close()

            List = New frmTaxList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "VAT20")
            List.cmdDelete.PerformClick()
            Application.DoEvents()
            Assert.False(GD.FindTax(Company, Code, New GData.GTax), String.Join(" | ", boxes))
            Assert.True(MDB.ExecuteQueryWithResult("SELECT Rate FROM TaxPeriod WHERE CompanyCode='1' AND Tax_Code='VAT20'", RS, Rows))
            Assert.Equal(0, Rows)
            List.Close()
        Finally
            MDB.ExecuteQuery("DELETE FROM TaxPeriod WHERE CompanyCode='1' AND Tax_Code='VAT20'")
            MDB.ExecuteQuery("DELETE FROM Tax WHERE CompanyCode='1' AND Code='VAT20'")
        End Try
    End Sub

    ''' <summary>
    ''' A profile of rights is made in its dialog with every right the company has, opened in its
    ''' editor, which saves the new label and keeps the rights (profiles are not deleted here).
    ''' </summary>
    <Fact>
    Public Sub AProfileIsCreatedWithTheCompanyRightsAndEditedThroughItsForms()
        StartMainWindow()
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN))
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim Rows, CompanyRights As Integer
        Assert.True(MDB.ExecuteQueryWithResult("SELECT Service_Code FROM CompanyService WHERE Company_Code='1'", RS, CompanyRights))
        Try
            Dim NewProfile As New frmNewProfile
            NewProfile.Show()
            Application.DoEvents()
            NewProfile.mskCode.Text = "CASH1"
            NewProfile.mskLabel.Text = "Cashiers"
            NewProfile.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.True(MDB.ExecuteQueryWithResult("SELECT Service_Code FROM ProfileService WHERE Profile_CompanyCode='1' AND Profile_Code='CASH1'", RS, Rows))
            Assert.Equal(CompanyRights, Rows)

            Dim Editor As mdiProfile = GGlobal.mdiMainForm.MDIs.OfType(Of mdiProfile)().Single()
            Assert.Equal("Cashiers", Editor.mskLabel.Text)
            Editor.mskLabel.Text = "Cash desk staff"
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.True(MDB.ExecuteQueryWithResult("SELECT Label FROM Profile WHERE CompanyCode='1' AND Code='CASH1'", RS, Rows))
            Assert.Equal(1, Rows)
            Assert.Equal("Cash desk staff", CStr(RS.rdoColumns("Label").Value))
            Assert.True(MDB.ExecuteQueryWithResult("SELECT Service_Code FROM ProfileService WHERE Profile_CompanyCode='1' AND Profile_Code='CASH1'", RS, Rows))
            Assert.Equal(CompanyRights, Rows)
        Finally
            MDB.ExecuteQuery("DELETE FROM ProfileService WHERE Profile_CompanyCode='1' AND Profile_Code='CASH1'")
            MDB.ExecuteQuery("DELETE FROM Profile WHERE CompanyCode='1' AND Code='CASH1'")
        End Try
    End Sub

    ''' <summary>
    ''' A cash desk model is made in its dialog (linked to the company), opened in its editor,
    ''' which saves the new label, and deleted from its list.
    ''' </summary>
    <Fact>
    Public Sub ACashDeskModelIsCreatedEditedAndDeletedThroughItsForms()
        StartMainWindow()
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN))
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim Rows As Integer
        Try
            Dim NewModel As New frmNewCashDeskModel
            NewModel.Show()
            Application.DoEvents()
            NewModel.mskCode.Text = "SHOP1"
            NewModel.mskLabel.Text = "Shop"
            NewModel.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.True(MDB.ExecuteQueryWithResult("SELECT Label FROM CashDeskModel WHERE CompanyCode='1' AND Code='SHOP1'", RS, Rows))
            Assert.Equal(1, Rows)

            Dim Editor As mdiCashDeskModel = GGlobal.mdiMainForm.MDIs.OfType(Of mdiCashDeskModel)().Single()
            Editor.mskLabel.Text = "Shop 2"
            Editor.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.True(MDB.ExecuteQueryWithResult("SELECT Label FROM CashDeskModel WHERE CompanyCode='1' AND Code='SHOP1'", RS, Rows))
            Assert.Equal("Shop 2", CStr(RS.rdoColumns("Label").Value))

            Dim List As New frmCashDeskModelList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "SHOP1")
            List.cmdDelete.PerformClick()
            Application.DoEvents()
            Assert.True(MDB.ExecuteQueryWithResult("SELECT Label FROM CashDeskModel WHERE CompanyCode='1' AND Code='SHOP1'", RS, Rows))
            Assert.True(Rows = 0, String.Join(" | ", boxes))
            List.Close()
        Finally
            For Each Table As String In {"CashDeskModelCompany", "CashDeskModelContractCustomer", "CashDeskModelGroup", "CashDeskModelPaper", "CashDeskModelPriceGroup"}
                MDB.ExecuteQuery("DELETE FROM " & Table & " WHERE CashDeskModel_Code='SHOP1'")
            Next
            MDB.ExecuteQuery("DELETE FROM CashDeskModel WHERE CompanyCode='1' AND Code='SHOP1'")
        End Try
    End Sub

    <Fact>
    Public Sub ACurrencyIsCreatedEditedAndDeletedThroughItsForms()
        StartMainWindow()
        ' The round rule combos list the catalogue's texts in the session's language.
        Dim GB As GBasic.GGBasic = UpgradeSupport.GBasicGBGlobal_definst.GB
        Dim Language As String = GB.Language
        GB.Language = "English"
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim Company As New GBasic.GBString("1")
        Dim Code As New GBasic.GBString("99901")
        Dim Found As New GData.GCurrency
        Try
            Dim Editor As New mdiCurrency
            Editor.Create = True
            Editor.Show()
            Application.DoEvents()
            Assert.Equal(4, Editor.GEComboRound.Items.Count)
            Editor.mskCode.Text = "99901"
            Editor.mskLabel.Text = "Test currency"
            Editor.mskCodeAlpha.Text = "TQZ"
            Editor.mskFormat.Text = "#,##0.00"
            Editor.mskCashPrecision.Text = "0.05"
            Editor.GEComboRound.BoundText = CStr(GBasic.GDeclaration.ERoundDoubleMode.ERDMNearest)
            Editor.GECmbCashRoundRule.BoundText = CStr(GBasic.GDeclaration.ERoundDoubleMode.ERDMLowest)
            Assert.True(Editor.cmdOK.Enabled)
            Editor.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.True(GD.FindCurrency(Company, Code, Found), GD.Error.ToString())
            Assert.Equal("Test currency", Found.Label.Value)
            Assert.Equal(0.05, Found.CashPrecision.Value)
            Assert.Equal(GBasic.GDeclaration.ERoundDoubleMode.ERDMNearest, Found.BusinessRoundRule)
            Assert.Equal(GBasic.GDeclaration.ERoundDoubleMode.ERDMLowest, Found.CashRoundRule)

            Editor = New mdiCurrency
            Editor.CurrencyCodes.Code = "99901"
            Editor.CurrencyCodes.CompanyCode = "1"
            Editor.Show()
            Application.DoEvents()
            Assert.Equal("Test currency", Editor.mskLabel.Text)
            Assert.Equal(CStr(GBasic.GDeclaration.ERoundDoubleMode.ERDMNearest), Editor.GEComboRound.BoundText)
            Editor.mskLabel.Text = "Test currency 2"
            Editor.GEComboRound.BoundText = CStr(GBasic.GDeclaration.ERoundDoubleMode.ERDMHighest)
            Editor.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Found = New GData.GCurrency
            Assert.True(GD.FindCurrency(Company, Code, Found))
            Assert.Equal("Test currency 2", Found.Label.Value)
            Assert.Equal(GBasic.GDeclaration.ERoundDoubleMode.ERDMHighest, Found.BusinessRoundRule)

            Dim List As New frmCurrencyList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "99901")
            Assert.True(List.cmdDelete.Enabled)
            List.cmdDelete.PerformClick()
            Application.DoEvents()
            Assert.False(GD.FindCurrency(Company, Code, New GData.GCurrency), String.Join(" | ", boxes))
            List.Close()
        Finally
            GB.Language = Language
            Dim MDB As New GBasic.GMDB
            Assert.True(MDB.Init(GD.DSN))
            MDB.ExecuteQuery("DELETE FROM TCurrency WHERE CompanyCode='1' AND Code='99901'")
        End Try
    End Sub

    ''' <summary>
    ''' The administrator, who may edit every company's currencies, saves a currency of company 2:
    ''' the change lands on that company's row.
    ''' </summary>
    <Fact>
    Public Sub AnAdministratorSavesACurrencyOfAnotherCompanyOnItsRow()
        StartMainWindow()
        Assert.True(Exec("INSERT INTO TCurrency (CompanyCode, Code, Label, CodeAlpha, Format, CurrencyPrecision, CashPrecision, BusinessRound) VALUES ('2', '99902', 'Other currency', 'TQY', '#,##0.00', 0.01, 0.05, 0.01)"))
        Try
            Dim Editor As New mdiCurrency
            Editor.CurrencyCodes.Code = "99902"
            Editor.CurrencyCodes.CompanyCode = "2"
            Editor.Show()
            Application.DoEvents()
            Editor.mskLabel.Text = "Other currency 2"
            Assert.True(Editor.cmdOK.Enabled)
            Editor.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.Equal({"2 Other currency 2"}, ReadRows("SELECT CompanyCode, Label FROM TCurrency WHERE Code='99902'", Function(RS) Trim(RS.rdoColumns("CompanyCode").Value) & " " & RS.rdoColumns("Label").Value))
        Finally
            Exec("DELETE FROM TCurrency WHERE Code='99902'")
        End Try
    End Sub

    <Fact>
    Public Sub AContractCustomerIsCreatedEditedAndDeletedThroughItsForms()
        StartMainWindow()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim Company As New GBasic.GBString("1")
        Dim Code As New GBasic.GBString("TCC1")
        Dim Found As New GData.GContractCustomer
        ' The contract type combo lists the catalogue's texts in the session's language.
        Dim GB As GBasic.GGBasic = UpgradeSupport.GBasicGBGlobal_definst.GB
        Dim Language As String = GB.Language
        GB.Language = "English"
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init(GD.DSN))
        Try
            ' Create: the new-customer dialog saves it and opens the customer's editor.
            Dim NewCustomer As New frmNewContractCustomer
            NewCustomer.Show()
            Application.DoEvents()
            NewCustomer.mskCode.Text = "TCC1"
            NewCustomer.mskLabel.Text = "Test customer"
            NewCustomer.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.True(GD.FindContractCustomer(Company, Code, Found), GD.Error.ToString())
            Assert.Equal("Test customer", Found.Name.Value)

            ' Edit: the editor saves the new name.
            Dim Editor As mdiContractCustomer = GGlobal.mdiMainForm.MDIs.OfType(Of mdiContractCustomer)().Single()
            Editor.mskLabel.Text = "Test customer 2"
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Found = New GData.GContractCustomer
            Assert.True(GD.FindContractCustomer(Company, Code, Found))
            Assert.Equal("Test customer 2", Found.Name.Value)

            ' Delete: from the customer list, once listed.
            Dim List As New frmContractCustomerList
            List.Show()
            Application.DoEvents()
            List.cmdList.PerformClick()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "TCC1")
            Assert.True(List.cmdDelete.Enabled)
            List.cmdDelete.PerformClick()
            Application.DoEvents()
            Assert.False(GD.FindContractCustomer(Company, Code, New GData.GContractCustomer), String.Join(" | ", boxes))
            List.Close()
        Finally
            GB.Language = Language
            MDB.ExecuteQuery("DELETE FROM ContractCustomerGroup WHERE CompanyCode='1' AND ContractCustomer_Code='TCC1'")
            MDB.ExecuteQuery("DELETE FROM ContractCustomer WHERE CompanyCode='1' AND Code='TCC1'")
        End Try
    End Sub

    ''' <summary>
    ''' The super-administrator's Companies menu opens the company list, which lists company 1.
    ''' </summary>
    <Fact>
    Public Sub TheGeneralCompanyLoginReachesTheCompanyList()
        StartGeneralCompanyWindow()
        ' The list is modal: it is read and closed here, not by the box watchdog.
        watchdog.Stop()
        Dim Listed As String = Nothing
        Dim Catcher As New Timer With {.Interval = 100}
        AddHandler Catcher.Tick, Sub()
                                     Dim List As frmCompanyList = Application.OpenForms.OfType(Of frmCompanyList)().FirstOrDefault()
                                     If List Is Nothing Then Return
                                     Catcher.Stop()
                                     Listed = String.Join(",", Enumerable.Range(0, List.TDBGrid1.RowCount).Select(Function(i) Trim(List.TDBGrid1.Columns(0).CellText(i))))
                                     List.Close()
                                 End Sub
        Catcher.Start()
        GGlobal.mdiMainForm.mnuCompanyList.PerformClick()
        Catcher.Dispose()
        Assert.Equal("1", Listed)
    End Sub

    ''' <summary>
    ''' The super-administrator opens the shipped company from the company list; its editor shows
    ''' it and saves the name changed there, and the services switched on its services tab by a
    ''' click on their ON/OFF pictures: after Article's (the editor's first click switches none),
    ''' Rental's switches Rental on, not Article.
    ''' </summary>
    <Fact>
    Public Sub TheCompanyEditorSavesTheShippedCompany()
        StartGeneralCompanyWindow()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init(GD.DSN))
        Dim Services = Function() ReadRows("SELECT Service_Code FROM CompanyService WHERE Company_Code='1'", Function(RS) CStr(RS.rdoColumns("Service_Code").Value))
        Dim Before As List(Of String) = Services()
        Try
            Dim List As New frmCompanyList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "1")
            List.cmdOpen.PerformClick()
            Application.DoEvents()
            Dim Editor As mdiCompany = GGlobal.mdiMainForm.MDIs.OfType(Of mdiCompany)().Single()
            Assert.Equal("Company 1", Editor.mskLabel.Text)
            Editor.mskLabel.Text = "Company one"
            Editor.SSTab1.SelectedTab = Editor._SSTab1_TabPage4
            Application.DoEvents()
            ClickPicture(Editor.TV1, "SArticle")
            ClickPicture(Editor.TV1, "SRental")
            Assert.Equal({"OFF", "ON"}, {Editor.TV1.Nodes("SArticle").Image, Editor.TV1.Nodes("SRental").Image})
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Found As New GData.GCompany
            Assert.True(GD.FindCompany(New GBasic.GBString("1"), Found))
            Assert.Equal("Company one", Found.Name.Value)
            Assert.Contains("SRental", Services())
            Assert.DoesNotContain("SArticle", Services())
        Finally
            MDB.ExecuteQuery("UPDATE Company SET Name='Company 1' WHERE Code='1'")
            For Each Service As String In Services().Except(Before)
                Exec("DELETE FROM CompanyService WHERE Company_Code='1' AND Service_Code=?", Service)
            Next
        End Try
    End Sub

    ''' <summary>A click on the ON/OFF picture of the node Key, taken by the tree as it takes the mouse's.</summary>
    Private Shared Sub ClickPicture(ByVal Tree As AxMSComctlLib.AxTreeView, ByVal Key As String)
        Dim Text As Drawing.Rectangle = Tree.Nodes(Key).Bounds
        ClickAt(Tree, Text.X - 3 - Tree.ImageList.ImageSize.Width \ 2, Text.Y + Text.Height \ 2)
    End Sub

    ''' <summary>
    ''' A new profile's rights (every right of the company): after a click on Account's picture, a
    ''' click on Adjustment's picture switches Adjustment off, not Account; OK stores it.
    ''' </summary>
    <Fact>
    Public Sub APictureClickInAProfilesRightsSwitchesItsNode()
        Const Rights As String = "SELECT Service_Code FROM ProfileService WHERE Profile_CompanyCode='1' AND Profile_Code='TPR' AND Service_Code='"
        Try
            StartMainWindow()
            Dim NewProfile As New frmNewProfile
            NewProfile.Show()
            Application.DoEvents()
            NewProfile.mskCode.Text = "TPR"
            NewProfile.mskLabel.Text = "Picture clicks"
            NewProfile.cmdOK.PerformClick()
            Application.DoEvents()
            Dim Editor As mdiProfile = GGlobal.mdiMainForm.MDIs.OfType(Of mdiProfile)().Single()
            ClickPicture(Editor.TreeView, "SAccount")
            ClickPicture(Editor.TreeView, "SAdjustment")
            Assert.Equal({"ON", "OFF"}, {Editor.TreeView.Nodes("SAccount").Image, Editor.TreeView.Nodes("SAdjustment").Image})
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Equal({1, 0}, {CountRows(Rights & "SAccount'"), CountRows(Rights & "SAdjustment'")})
        Finally
            Exec("DELETE FROM ProfileService WHERE Profile_CompanyCode='1' AND Profile_Code='TPR'")
            Exec("DELETE FROM Profile WHERE CompanyCode='1' AND Code='TPR'")
        End Try
    End Sub

    ''' <summary>The tables of GData that have a company column, with that column.</summary>
    Private Shared Function CompanyColumns(ByVal MDB As GBasic.GMDB) As DataTable
        Dim Columns As DataTable = Nothing
        Assert.True(MDB.ExecuteQueryWithResultNoNbr("SELECT table_name, column_name FROM information_schema.columns WHERE table_schema='public' AND column_name IN ('companycode', 'company_code')", Columns))
        Return Columns
    End Function

    <Fact>
    Public Sub ACompanyIsCreatedWithItsDefaultDataAndDeletedWithAllOfIt()
        StartMainWindow()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim MDB As New GBasic.GMDB
        Assert.True(MDB.Init(GD.DSN))
        Dim NumberOfCompany As Short = GD.NumberOfCompany
        Try
            ' Create: the new-company dialog saves it with its default data and opens its editor.
            Dim NewCompany As New frmNewCompany
            NewCompany.Show()
            Application.DoEvents()
            NewCompany.mskCode.Text = "901"
            NewCompany.mskLabel.Text = "Test company"
            NewCompany.cmdOK.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Found As New GData.GCompany
            Assert.True(GD.FindCompany(New GBasic.GBString("901"), Found))
            Assert.Equal("Test company", Found.Name.Value)
            Dim Services As DataTable = Nothing
            Assert.True(MDB.ExecuteQueryWithResultNoNbr("SELECT COUNT(*) FROM CompanyService WHERE Company_Code='901'", Services))
            Assert.True(CInt(Services.Rows(0)(0)) > 0)
            Dim Editor As mdiCompany = GGlobal.mdiMainForm.MDIs.OfType(Of mdiCompany)().Single()
            Assert.Equal("Test company", Editor.mskLabel.Text)
            Editor.Close()
            Application.DoEvents()

            ' Delete: from the company list; none of its rows stays.
            Dim List As New frmCompanyList
            List.Show()
            Application.DoEvents()
            SelectRow(List.TDBGrid1, "901")
            List.cmdDelete.PerformClick()
            Application.DoEvents()
            Assert.False(GD.FindCompany(New GBasic.GBString("901"), New GData.GCompany), String.Join(" | ", boxes))
            For Each Column As DataRow In CompanyColumns(MDB).Rows
                Dim Rows As DataTable = Nothing
                Assert.True(MDB.ExecuteQueryWithResultNoNbr("SELECT COUNT(*) FROM " & CStr(Column(0)) & " WHERE " & CStr(Column(1)) & "='901'", Rows))
                Assert.Equal(0, CInt(Rows.Rows(0)(0)))
            Next
            List.Close()
        Finally
            GD.NumberOfCompany = NumberOfCompany
            For Each Column As DataRow In CompanyColumns(MDB).Rows
                MDB.ExecuteQuery("DELETE FROM " & CStr(Column(0)) & " WHERE " & CStr(Column(1)) & "='901'")
            Next
            MDB.ExecuteQuery("DELETE FROM Company WHERE Code='901'")
        End Try
    End Sub
End Class
