''' <summary>
''' The information window on this installation: g7/ (G7PATH) and the databases of db/setup
''' (needs a display: run under xvfb-run).
''' </summary>
Public Class GUIInfoTests

    Private Shared ReadOnly Form As frmInfo = OpenForm()

    ''' <summary>
    ''' Opens the window as Main does (its Load initialises GBasic, GData, the GUI and the messages
    ''' and fills the software tab).
    ''' </summary>
    Private Shared Function OpenForm() As frmInfo
        InitUpgradeSupport()
        Dim f As New frmInfo
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Private Shared Function Value(ByVal Row As Integer) As String
        Dim item As ListViewItem = Form.lstViewSoftware.Items(Row)
        If item.SubItems.Count < 2 Then Return Nothing
        Return item.SubItems(1).Text
    End Function

    <Fact>
    Public Sub SoftwareTabShowsTheInstalledVersionAndNoLockKey()
        Dim version As String = ""
        Dim ini As New GBasic.GConfig(IO.Path.Combine(Environment.GetEnvironmentVariable("G7PATH"), "Ini", "GBasic.ini"))
        ini.ReadString("IXNOREL", "VERSION", "", version)
        Assert.NotEqual("", version)
        Assert.Equal(version, Value(0))
        ' No lock key can be read here: its row has no value, and the key tab says so.
        Assert.Null(Value(2))
        Form.SSTab1.SelectedIndex = 0
        Assert.NotEqual("", Form.lblKey.Text)
        Form.SSTab1.SelectedIndex = 1
    End Sub

    <Fact>
    Public Sub DTAVersionSwitchIsOfferedUntilGuidtaIniHoldsTheNextVersion()
        ' g7/Ini has no Guidta.ini: the switch to version 9 is offered on the language tab.
        Form.SSTab1.SelectedIndex = 5
        Application.DoEvents()
        Assert.True(Form.cmdDTAVer.Visible)
        Assert.EndsWith("9", Form.cmdDTAVer.Text)
        Form.SSTab1.SelectedIndex = 1
    End Sub

    <Fact>
    Public Sub DatabaseInfoShowsTheDataSourceFoundForTheCompany()
        Dim sale As New DBInfo(GData.GDeclaration.EDatabaseDescriptor.GSale, (New GSale.GSLGlobal).GSL)
        Assert.Equal(GD.FindMsgDatabaseDescriptor(GData.GDeclaration.EDatabaseDescriptor.GSale), sale.Name)
        Assert.Equal("GSale : 127.0.0.1  (GSale)", sale.Db)
        Assert.False(sale.HasPhotoPath)
        ' The stock database has no data source on this machine.
        Dim stock As New DBInfo(GData.GDeclaration.EDatabaseDescriptor.GStock, GStock.GGStock.GetDatabaseConfigurator())
        Assert.Equal("", stock.Db)
    End Sub

    ''' <summary>
    ''' Print and Save as, Export and All, and the language tab's two check boxes lie on their tab
    ''' (the window is laid out in Arial: Mono scales a form whose font it lacks and then moves the
    ''' controls of a tab page a second time).
    ''' </summary>
    <Fact>
    Public Sub TheTabsShowTheirButtonsAndCheckBoxes()
        Dim Outside As New List(Of String)
        For Each c As Control In {Form.cmdPrint, Form.cmdSaveAs, Form.cmdExport, Form.chkAll, Form.chkNewCashDesk, Form.chkAutomaticUpdate}
            Form.SSTab1.SelectedTab = CType(c.Parent, TabPage)
            Application.DoEvents()
            If Not c.Parent.ClientRectangle.Contains(c.Bounds) Then Outside.Add(c.Name & " " & c.Bounds.ToString() & " in " & c.Parent.Size.ToString())
        Next
        Form.SSTab1.SelectedIndex = 1
        Assert.Empty(Outside)
    End Sub

End Class
