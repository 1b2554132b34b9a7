''' <summary>
''' The back-office program on the suite's database (GData), as its user drives it: the login,
''' then the main window and the forms of two master-data families. Run under xvfb-run.
''' </summary>
Public Class GuiDataTests
    ' Message boxes and error windows are closed (answering Yes or OK) and their text kept, so a
    ' test never waits for a click.
    Private ReadOnly boxes As New List(Of String)
    Private ReadOnly watchdog As New Timer With {.Interval = 200}
    Private Shared started As Boolean

    ' The rights the company's administrator needs here: to log in, to change units and support
    ' types (given to company 01 as the company editor gives them).
    Private Shared ReadOnly Rights() As String = {"SGeneralData", "SGDUnitUpd", "SGDSupportTypeUpd"}

    Public Sub New()
        If Not started Then
            started = True
            GGlobal.UI = New GGUIData()
            Assert.True(GGlobal.UI.Init())
            ' An editor that closes leaves the main window as it is (no list comes back).
            GGlobal.UI.ReturnList = False
            Dim MDB As New GBasic.GMDB
            Assert.True(MDB.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN))
            ' Company 01 reads its own configuration, as the company's creation links it.
            Assert.True(MDB.ExecuteQuery("DELETE FROM CompanyLink WHERE CompanyCode='01' AND SupplierCompany_Code='01'"))
            Assert.True(MDB.ExecuteQuery("INSERT INTO CompanyLink (CompanyCode, SupplierCompany_Code, UseConfigData, UseExploitationData) VALUES ('01', '01', 1, 1)"))
            For Each Right As String In Rights
                Assert.True(MDB.ExecuteQuery("DELETE FROM CompanyService WHERE Company_Code='01' AND Service_Code=?", Right))
                Assert.True(MDB.ExecuteQuery("DELETE FROM Service WHERE Code=?", Right))
                Assert.True(MDB.ExecuteQuery("INSERT INTO Service (Code, Flag, Label) VALUES (?, '00000000000000000000000000000000', '')", Right))
                Assert.True(MDB.ExecuteQuery("INSERT INTO CompanyService (Company_Code, Service_Code) VALUES ('01', ?)", Right))
            Next
        End If
        AddHandler watchdog.Tick, AddressOf CloseBoxes
        watchdog.Start()
    End Sub

    Private Sub CloseBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If frm.Modal AndAlso Not TypeOf frm Is frmConnect Then
                boxes.Add(frm.Text & ": " & String.Join(" ", frm.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                Dim yes As Button = frm.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.Yes OrElse b.DialogResult = DialogResult.OK OrElse {"Yes", "OK"}.Contains(b.Text.Replace("&", "")))
                If yes IsNot Nothing Then yes.PerformClick() Else frm.Close()
            End If
        Next
    End Sub

    Private Shared Sub Login(ByVal Password As String, ByRef f As frmConnect)
        f.GComboExp.BoundText = "01"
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

    ''' <summary>Makes the row of Code (first column) the only selected one, as a click does.</summary>
    Private Shared Sub SelectRow(ByVal Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal Code As String)
        Dim Rows As IEnumerable(Of Integer) = Enumerable.Range(0, Grid.RowCount)
        Dim Row As Integer = Rows.First(Function(i) Trim(Grid.Columns(0).CellText(i)) = Code)
        Grid.SelectedRows.Clear()
        Grid.Bookmark = Row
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
        Assert.Equal("01", GGlobal.UI.Company.Code.Value)
    End Sub

    <Fact>
    Public Sub AUnitIsCreatedEditedAndDeletedThroughItsForms()
        StartMainWindow()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Dim Code As New GBasic.GBString("Q")
        Dim Company As New GBasic.GBString("01")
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

    <Fact>
    Public Sub ASupportTypeIsCreatedEditedAndDeletedThroughItsForms()
        StartMainWindow()
        Dim Found As GData.GSupportType = GData.GSupportType.Find("01", "TS1")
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
        Found = GData.GSupportType.Find("01", "TS1")
        Assert.NotNull(Found)
        Assert.Equal("Test support", Found.Label)
        Assert.Equal(GDevice.GDeclaration.MediaKindEnum.Keycard, Found.Kind.Value)

        Editor = New mdiSupportType
        Editor.SupportTypeCode = "TS1"
        Editor.SupportTypeCompanyCode = "01"
        Editor.Show()
        Application.DoEvents()
        Assert.Equal("Test support", Editor.mskLabel.Text)
        Editor.mskLabel.Text = "Test support 2"
        Editor.mskEraseLength.Text = "7"
        Editor.cmdOK.PerformClick()
        Application.DoEvents()
        Found = GData.GSupportType.Find("01", "TS1")
        Assert.Equal("Test support 2", Found.Label)
        Assert.Equal(7, Found.EraseLength)

        Dim List As New frmSupportTypeList
        List.Show()
        Application.DoEvents()
        SelectRow(List.TDBGrid1, "TS1")
        List.cmdDelete.PerformClick()
        Application.DoEvents()
        Assert.Null(GData.GSupportType.Find("01", "TS1"))
        List.Close()
    End Sub
End Class
