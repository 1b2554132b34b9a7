''' <summary>
''' A print layout for a ticket printer, through the layout editor and the receipt window.
''' </summary>
Partial Public Class GuiDataTests

    ''' <summary>
    ''' A layout of no printer type is given the virtual printer (26) and a new text field in its
    ''' editor, whose font is typed in the grid's last column (shown at its width, the grid too
    ''' narrow for its columns): OK saves them and closes the editor.
    ''' </summary>
    <Fact>
    Public Sub TheLayoutEditorSavesItsPrinterTypeAndANewTextField()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Try
            Dim Editor As mdiPrintingFormat = NewLayoutEditor("TL1", 0)
            Editor.GComboPrinter.BoundText = "26"
            NewTextField(Editor)
            Assert.Equal(Editor.lstText.Splits(0).DisplayColumns(18).Width, CType(Editor.lstText, DataGridView).Columns(18).Width)
            TypeInCell(Editor.lstText, 18, 0, "Courier New")
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.True(Editor.IsDisposed)
            Dim Format As New GData.GPrintingFormat
            Assert.True(GD.FindPrintingFormat(New GBasic.GBString("1"), New GBasic.GBString("TL1"), Format))
            Assert.Equal(26, CInt(Format.PrinterType_Code))
            Dim Field As New GData.GTextField
            Assert.True(Format.FindFirstTextField(Field))
            Assert.Equal("Courier New", Field.Font.Value)
        Finally
            Exec("DELETE FROM TextField WHERE CompanyCode='1' AND PrintingFormat_Code='TL1'")
            Exec("DELETE FROM PrintingFormat WHERE CompanyCode='1' AND Code='TL1'")
        End Try
    End Sub

    ''' <summary>
    ''' A picture loaded for the virtual printer (Pictures > New) and a more info of the picture
    ''' type (as the catalogue import makes its PHOTO) are both listed in the picture column of a virtual-printer layout's
    ''' editor; picked for two new picture fields, OK saves each field with its picture's code.
    ''' </summary>
    <Fact>
    Public Sub TheLayoutEditorListsALoadedAndAMoreInfoPictureAndSavesThem()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        StartMainWindow()
        Try
            Dim Picture As New mdiPictureLoaded
            Picture.Create = True
            Picture.Show()
            Application.DoEvents()
            Picture.mskCode.Text = "TLP"
            Picture.GComboPrinter.BoundText = "26"
            Picture.mskLabel.Text = "Layout logo"
            Application.DoEvents()
            Picture.cmdOK.PerformClick()
            Application.DoEvents()
            ' The more info editor offers no picture type: the catalogue import makes its PHOTO so.
            Dim Info As New GData.GMoreInfo
            Info.CompanyCode.Value = "1"
            Info.Code.Value = "TLMI"
            Info.Label.Value = "Layout photo"
            Info.MultiLine.Value = False
            Info.FreeEdit.Value = False
            Info.ProcessType = GData.GDeclaration.EMoreInfoProcess.EMIPSingle
            Info.Visible.Value = True
            Info.MIType = GData.GDeclaration.EMoreInfoType.EMITPhoto
            Assert.True(Info.AddNew(False))
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))

            Dim Editor As mdiPrintingFormat = NewLayoutEditor("TL4", 26)
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Editor.SSTab1.SelectedTab = Editor._SSTab1_TabPage4
            Application.DoEvents()
            Dim Shown As List(Of String) = Editor.lstPicture.Columns(3).ValueItems.Values.Cast(Of C1.Win.C1TrueDBGrid.ValueItem)().Select(Function(v) CStr(v.DisplayValue)).ToList()
            Dim Logo As String = Shown.Single(Function(t) t.Contains("Layout logo"))
            Dim Photo As String = Shown.Single(Function(t) t.Contains("Layout photo"))
            PickPicture(Editor, 0, Logo)
            PickPicture(Editor, 1, Photo)
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Format As New GData.GPrintingFormat
            Assert.True(GD.FindPrintingFormat(New GBasic.GBString("1"), New GBasic.GBString("TL4"), Format))
            Dim Fields As New List(Of GData.GPictureField)
            Dim Field As New GData.GPictureField
            If Format.FindFirstPictureField(Field) Then
                Do
                    Fields.Add(Field)
                    Field = New GData.GPictureField
                Loop While Format.FindNextPictureField(Field)
            End If
            Assert.Equal({"", "TLP"}, Fields.Select(Function(f) Trim(f.PictureLoaded_Code.Value)).OrderBy(Function(c) c))
            Assert.Equal({"", "TLMI"}, Fields.Select(Function(f) Trim(f.MoreInfo_Code.Value)).OrderBy(Function(c) c))
        Finally
            Exec("DELETE FROM PictureField WHERE CompanyCode='1' AND PrintingFormat_Code='TL4'")
            Exec("DELETE FROM PrintingFormat WHERE CompanyCode='1' AND Code='TL4'")
            Exec("DELETE FROM MoreInfo WHERE CompanyCode='1' AND Code='TLMI'")
            Exec("DELETE FROM PictureLoaded WHERE CompanyCode='1' AND Code='TLP'")
        End Try
    End Sub

    ''' <summary>
    ''' A new picture field, whose picture is picked by the mouse in its list (column 3).
    ''' </summary>
    Private Sub PickPicture(ByVal Editor As mdiPrintingFormat, ByVal Row As Integer, ByVal Shown As String)
        Editor.cmdNewPicture.PerformClick()
        Application.DoEvents()
        Editor.lstPicture.CurrentCell = Editor.lstPicture(3, Row)
        Editor.lstPicture.BeginEdit(True)
        Dim List As ComboBox = CType(Editor.lstPicture.EditingControl, ComboBox)
        List.SelectedItem = Shown
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(List, {EventArgs.Empty})
        Editor.lstPicture.EndEdit()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The layout editor, opened on a new layout of company 1 for the printer type given.
    ''' </summary>
    Private Function NewLayoutEditor(ByVal Code As String, ByVal PrinterType As Integer) As mdiPrintingFormat
        StartMainWindow()
        Assert.True(Exec("INSERT INTO PrintingFormat (CompanyCode, Code, Label, XDim, YDim, PrinterType_Code, OPOSUsage) VALUES ('1', ?, 'Ticket layout', 50, 30, ?, 0)", Code, PrinterType))
        Dim Editor As New mdiPrintingFormat
        Editor.PrintingFormatCodes.Add(New GBasic.GCodeAndCompany(Code, "1"), "0")
        Editor.Show()
        Application.DoEvents()
        Return Editor
    End Function

    ''' <summary>
    ''' A new text field, added on the editor's texts tab.
    ''' </summary>
    Private Sub NewTextField(ByVal Editor As mdiPrintingFormat)
        Editor.SSTab1.SelectedTab = Editor._SSTab1_TabPage2
        Application.DoEvents()
        Editor.cmdNewText.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A new text field's X position typed as -3 in the layout editor's text grid is refused by the
    ''' editor's check (BeforeColUpdate resets it): OK saves the field at its position 1.
    ''' </summary>
    <Fact>
    Public Sub TheLayoutEditorRefusesANegativePosition()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Try
            Dim Editor As mdiPrintingFormat = NewLayoutEditor("TL3", 26)
            NewTextField(Editor)
            TypeInCell(Editor.lstText, 1, 0, "-3")
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Format As New GData.GPrintingFormat
            Assert.True(GD.FindPrintingFormat(New GBasic.GBString("1"), New GBasic.GBString("TL3"), Format))
            Dim Field As New GData.GTextField
            Assert.True(Format.FindFirstTextField(Field))
            Assert.Equal(1.0, CDbl(Field.XPos))
        Finally
            Exec("DELETE FROM TextField WHERE CompanyCode='1' AND PrintingFormat_Code='TL3'")
            Exec("DELETE FROM PrintingFormat WHERE CompanyCode='1' AND Code='TL3'")
        End Try
    End Sub

    ''' <summary>
    ''' A text field's information is picked in its list in the layout editor's text grid (the
    ''' ticket's label): OK saves the field with that information's code.
    ''' </summary>
    <Fact>
    Public Sub TheInformationPickedForATextFieldInTheLayoutEditorIsSavedWithItsCode()
        Dim GD As GData.GGData = UpgradeSupport.GDataGDGlobal_definst.GD
        Try
            Dim Editor As mdiPrintingFormat = NewLayoutEditor("TL2", 26)
            NewTextField(Editor)
            ' The information column (3) lists the reference informations by their labels; the
            ' mouse picks one.
            Editor.lstText.CurrentCell = Editor.lstText(3, 0)
            Editor.lstText.BeginEdit(True)
            Dim List As ComboBox = CType(Editor.lstText.EditingControl, ComboBox)
            List.SelectedItem = GD.MMessage.FindMessage(GData.GDeclaration.EGDDomain.ECNCRefInfoLabel, GData.GDeclaration.EInfoCode.EICTicketLabel)
            GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(List, {EventArgs.Empty})
            Editor.lstText.EndEdit()
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim Format As New GData.GPrintingFormat
            Assert.True(GD.FindPrintingFormat(New GBasic.GBString("1"), New GBasic.GBString("TL2"), Format))
            Dim Field As New GData.GTextField
            Assert.True(Format.FindFirstTextField(Field))
            Assert.Equal(GData.GDeclaration.EInfoCode.EICTicketLabel, Field.InfoCode)
        Finally
            Exec("DELETE FROM TextField WHERE CompanyCode='1' AND PrintingFormat_Code='TL2'")
            Exec("DELETE FROM PrintingFormat WHERE CompanyCode='1' AND Code='TL2'")
        End Try
    End Sub

    ''' <summary>
    ''' Tickets (the ticket parameter list) opens an entry in the ticket editor, whose print tab
    ''' opens on a ticket without variable support: the company's supports are offered to link.
    ''' </summary>
    <Fact>
    Public Sub TheTicketListOpensTheTicketEditorWhosePrintTabOffersTheSupports()
        Assert.True(Exec("INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label) VALUES ('1', 'TPS', 1, 1, 'Printed pass')"))
        Assert.True(Exec("INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable) VALUES ('1', '1', 'STAND', '1', 'TPS', 1, 1)"))
        Try
            Dim List As frmParamTicketList = ShowTicketList()
            List.TDBGrid1.SelectedRows.Clear()
            List.TDBGrid1.Bookmark = Enumerable.Range(0, List.TDBGrid1.RowCount).First(Function(i) Trim(List.TDBGrid1.Columns(2).CellText(i)) = "TPS")
            List.cmdOpen.PerformClick()
            Application.DoEvents()
            Dim Editor As mdiTicket = GGlobal.mdiMainForm.MDIs.OfType(Of mdiTicket)().Single()
            Editor.SSTab1.SelectedIndex = GDeclaration.EGGUIDmdiTicketTab.GGUIDmdiTicketTabTLPrint
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Assert.Contains("TP", Editor.lstSupportAll.Items.Cast(Of GBasic.GItem)().Select(Function(i) i.Code))
            Editor.Close()
        Finally
            Exec("DELETE FROM ParamTicket WHERE Ticket_CompanyCode='1' AND Ticket_Code='TPS'")
            Exec("DELETE FROM Ticket WHERE CompanyCode='1' AND Code='TPS'")
        End Try
    End Sub

    ''' <summary>
    ''' The receipt window (Display menu) lists a virtual-printer layout that has no support: added to the grid and
    ''' saved, it is a receipt printing format of the company.
    ''' </summary>
    <Fact>
    Public Sub TheReceiptWindowLinksALayoutThatHasNoSupport()
        StartMainWindow()
        Assert.True(Exec("INSERT INTO PrintingFormat (CompanyCode, Code, Label, XDim, YDim, PrinterType_Code, OPOSUsage) VALUES ('1', 'RL1', 'Receipt layout', 80, 100, 26, 0)"))
        Try
            GGlobal.mdiMainForm.mnuReceipt.PerformClick()
            Application.DoEvents()
            Dim Window As mdiReceipt = GGlobal.mdiMainForm.MDIs.OfType(Of mdiReceipt)().Single()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Window.lstRPrint.SelectedItem = Window.lstRPrint.Items.Cast(Of GBasic.GItem)().Single(Function(i) i.Code = "RL1")
            Window.cmdRAdd.PerformClick()
            Window.cmdOk.PerformClick()
            Application.DoEvents()
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Dim MDB As New GBasic.GMDB
            Assert.True(MDB.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN))
            Dim RS As GBasic.GMDBResultSet = Nothing
            Dim Rows As Integer
            Assert.True(MDB.ExecuteQueryWithResult("SELECT PrintingFormat_Code FROM Receipt WHERE Company_Code='1' AND PrintingFormat_CompanyCode='1' AND PrintingFormat_Code='RL1'", RS, Rows))
            Assert.Equal(1, Rows)
            RS.Close()
        Finally
            Exec("DELETE FROM Receipt WHERE Company_Code='1' AND PrintingFormat_Code='RL1'")
            Exec("DELETE FROM PrintingFormat WHERE CompanyCode='1' AND Code='RL1'")
        End Try
    End Sub

End Class
