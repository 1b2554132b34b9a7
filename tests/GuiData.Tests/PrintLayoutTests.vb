''' <summary>
''' A print layout for a ticket printer, through the layout editor and the receipt window.
''' </summary>
Partial Public Class GuiDataTests

    ''' <summary>
    ''' A layout of no printer type is given the virtual printer (26) and a new text field in its
    ''' editor, whose font is typed in the grid's last column (shown at its width, the grid too
    ''' narrow for its columns), whose style is ticked in the style dialog of its Style button
    ''' (shown in words), whose background and text colours are picked in the colour dialog of
    ''' their buttons (shown as the cell's colour, no number) and whose Editable box is ticked: OK
    ''' saves them and closes the editor.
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
            ClickButton(Editor.lstText, 13, 0, Sub(Dialog As frmPrintingFormatStyle)
                                                   Dialog.chkBold.Checked = True
                                                   Dialog.chkReverse.Checked = True
                                                   Dialog.cmdOK.PerformClick()
                                               End Sub)
            Assert.Equal(GGlobal.MMessage.FindMessage(23, 45) & "+" & GGlobal.MMessage.FindMessage(23, 48), Editor.lstText.Columns(13).CellText(0))
            ClickButton(Editor.lstText, 14, 0, Sub(Dialog As Form) PickColor(Dialog, Drawing.Color.Yellow))
            ClickButton(Editor.lstText, 15, 0, Sub(Dialog As Form) PickColor(Dialog, Drawing.Color.Red))
            Assert.Equal("", Editor.lstText.Columns(14).CellText(0))
            Assert.Equal(Drawing.Color.Yellow.ToArgb(), CellColor(Editor.lstText, 14, 0).ToArgb())
            ClickContent(Editor.lstText, 16, 0)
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
            Assert.Equal({3, Drawing.ColorTranslator.ToOle(Drawing.Color.Yellow), Drawing.ColorTranslator.ToOle(Drawing.Color.Red)}, {Field.Style, Field.BackColor, Field.TextColor})
            Assert.True(Field.Editable.Value)
        Finally
            Exec("DELETE FROM TextField WHERE CompanyCode='1' AND PrintingFormat_Code='TL1'")
            Exec("DELETE FROM PrintingFormat WHERE CompanyCode='1' AND Code='TL1'")
        End Try
    End Sub

    ''' <summary>
    ''' A picture loaded for the virtual printer (Pictures > New) and a more info of the picture
    ''' type (as the catalogue import makes its PHOTO) are both listed in the picture column of a virtual-printer layout's
    ''' editor; picked for two new picture fields, the first given a format picked in its list and
    ''' a style ticked in the style dialog of its Style button (shown in words), OK saves each field
    ''' with its picture's code, the first with its format and style.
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
            PickInList(Editor.lstPicture, 7, 0, "*." & GGlobal.MMessage.FindMessage(172, 2))
            ClickButton(Editor.lstPicture, 8, 0, Sub(Dialog As frmPrintingFormatStyle)
                                                     Dialog.chkReverse.Checked = True
                                                     Dialog.chkSideBar.Checked = True
                                                     Dialog.cmdOK.PerformClick()
                                                 End Sub)
            Assert.Equal("bold+side bar", Editor.lstPicture.Columns(8).CellText(0))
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
            Dim Loaded As GData.GPictureField = Fields.Single(Function(f) Trim(f.PictureLoaded_Code.Value) = "TLP")
            Assert.Equal(GData.GDeclaration.EPictureFormat.EPFJpeg, Loaded.Format_Renamed)
            Assert.Equal(3, CInt(Loaded.Style))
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
        PickInList(Editor.lstPicture, 3, Row, Shown)
    End Sub

    ''' <summary>An item picked by the mouse in a cell's list.</summary>
    Private Shared Sub PickInList(ByVal Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal Col As Integer, ByVal Row As Integer, ByVal Shown As String)
        Grid.CurrentCell = Grid(Col, Row)
        Grid.BeginEdit(True)
        Dim List As ComboBox = CType(Grid.EditingControl, ComboBox)
        List.SelectedItem = Shown
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(List, {EventArgs.Empty})
        Grid.EndEdit()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A click on a grid's button cell, whose modal dialog Answer fills and closes (Mono's modal
    ''' loop runs the timer that finds it).
    ''' </summary>
    Private Sub ClickButton(Of T As Form)(ByVal Grid As DataGridView, ByVal Col As Integer, ByVal Row As Integer, ByVal Answer As Action(Of T))
        watchdog.Stop()
        Dim Catcher As New Timer With {.Interval = 100}
        AddHandler Catcher.Tick, Sub()
                                     Dim Dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Modal)
                                     If Dialog Is Nothing Then Return
                                     Catcher.Stop()
                                     Answer(Dialog)
                                 End Sub
        Try
            Catcher.Start()
            ClickContent(Grid, Col, Row)
        Finally
            Catcher.Dispose()
            watchdog.Start()
        End Try
    End Sub

    ''' <summary>
    ''' A click on a cell's content (a button, a check box), which the grid takes as the mouse's
    ''' click that follows the press and the release.
    ''' </summary>
    Private Shared Sub ClickContent(ByVal Grid As DataGridView, ByVal Col As Integer, ByVal Row As Integer)
        ClickCell(Grid, Col, Row)
        Dim Cell As Drawing.Rectangle = Grid.GetCellDisplayRectangle(Col, Row, False)
        GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grid, {New MouseEventArgs(MouseButtons.Left, 1, Cell.X + Cell.Width \ 2, Cell.Y + Cell.Height \ 2, 0)})
        Application.DoEvents()
    End Sub

    ''' <summary>The colour dialog's base colour clicked, then its OK.</summary>
    Private Shared Sub PickColor(ByVal Dialog As Form, ByVal Color As Drawing.Color)
        Dim All As Func(Of Control, IEnumerable(Of Control)) = Function(c) c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(All(k)))
        Dim Swatch As Control = All(Dialog).First(Function(c) c.GetType().Name = "SmallColorControl" AndAlso CType(c.GetType().GetProperty("InternalColor").GetValue(c), Drawing.Color).ToArgb() = Color.ToArgb())
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Swatch, {EventArgs.Empty})
        All(Dialog).OfType(Of Button)().First(Function(b) b.DialogResult = DialogResult.OK OrElse b.Text = "OK").PerformClick()
    End Sub

    ''' <summary>The colour that the grid paints in a cell, left of its button.</summary>
    Private Shared Function CellColor(ByVal Grid As DataGridView, ByVal Col As Integer, ByVal Row As Integer) As Drawing.Color
        Dim Cell As Drawing.Rectangle = Grid.GetCellDisplayRectangle(Col, Row, False)
        Using Shot As New Drawing.Bitmap(Grid.Width, Grid.Height), g As Drawing.Graphics = Drawing.Graphics.FromImage(Shot)
            GetType(Control).GetMethod("OnPaint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grid, {New PaintEventArgs(g, Grid.ClientRectangle)})
            Return Shot.GetPixel(Cell.X + Cell.Width \ 4, Cell.Y + Cell.Height \ 2)
        End Using
    End Function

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
    ''' Preview ticked on a Windows printer's layout (50 x 30 mm) opens the panel beside the tabs
    ''' with the layout drawn at the screen's size, its text field's text in black, drawn bold
    ''' once Bold is ticked in its style dialog and on the background colour picked for it; a
    ''' picture whose file lies in PRINT/PHOTO and a bar code whose text holds letters are drawn
    ''' too and the editor stays; unticked, the panel is closed and cleared.
    ''' </summary>
    <Fact>
    Public Sub TheLayoutEditorsPreviewShowsTheLayoutBesideItsTabs()
        Try
            Dim Editor As mdiPrintingFormat = NewLayoutEditor("TL5", 16)
            NewTextField(Editor)
            TypeInCell(Editor.lstText, 5, 0, "HELLO")
            TypeInCell(Editor.lstText, 6, 0, "4")
            TypeInCell(Editor.lstText, 7, 0, "5")
            Editor.chkPreview.Checked = True
            Application.DoEvents()
            Assert.True(Editor.pictPreview.Visible AndAlso Editor.pictPreview.Width > 0)
            Assert.Equal(New Drawing.Size(189, 113), Editor.pictPreview.Image.Size)
            Dim Regular As Integer = Pixels(Editor, Function(c) c.GetBrightness() < 0.3)
            Assert.True(Regular > 0)
            ClickButton(Editor.lstText, 13, 0, Sub(Dialog As frmPrintingFormatStyle)
                                                   Dialog.chkBold.Checked = True
                                                   Dialog.cmdOK.PerformClick()
                                               End Sub)
            Assert.True(Pixels(Editor, Function(c) c.GetBrightness() < 0.3) > Regular * 1.3)
            ClickButton(Editor.lstText, 14, 0, Sub(Dialog As Form) PickColor(Dialog, Drawing.Color.Yellow))
            Assert.True(Pixels(Editor, Function(c) c.R > 200 AndAlso c.G > 200 AndAlso c.B < 100) > 20)
            Dim Photo As String = IO.Path.Combine(Environment.GetEnvironmentVariable("G7PATH"), "PRINT", "PHOTO")
            IO.Directory.CreateDirectory(Photo)
            Using Logo As New Drawing.Bitmap(40, 40), g As Drawing.Graphics = Drawing.Graphics.FromImage(Logo)
                g.Clear(Drawing.Color.Red)
                Logo.Save(IO.Path.Combine(Photo, "TL5LOGO.JPG"), Drawing.Imaging.ImageFormat.Jpeg)
            End Using
            Editor.SSTab1.SelectedTab = Editor._SSTab1_TabPage4
            Application.DoEvents()
            Editor.cmdNewPicture.PerformClick()
            Application.DoEvents()
            TypeInCell(Editor.lstPicture, 1, 0, "2")
            TypeInCell(Editor.lstPicture, 2, 0, "20")
            TypeInCell(Editor.lstPicture, 4, 0, "TL5LOGO.JPG")
            Assert.True(Pixels(Editor, Function(c) c.R > 200 AndAlso c.G < 80 AndAlso c.B < 80) > 100)
            Dim Grey As Func(Of Drawing.Color, Boolean) = Function(c) c.R < 160 AndAlso c.G < 160 AndAlso c.B < 160
            Dim Ink As Integer = Pixels(Editor, Grey)
            Editor.SSTab1.SelectedTab = Editor._SSTab1_TabPage3
            Application.DoEvents()
            Editor.cmdNewBarCode.PerformClick()
            Application.DoEvents()
            TypeInCell(Editor.lstBarCode, 1, 0, "18")
            TypeInCell(Editor.lstBarCode, 6, 0, "6")
            TypeInCell(Editor.lstBarCode, 4, 0, "LY123456")
            Assert.True(Pixels(Editor, Grey) > Ink + 100)
            Assert.False(Editor.IsDisposed)
            Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
            Editor.chkPreview.Checked = False
            Application.DoEvents()
            Assert.False(Editor.pictPreview.Visible)
            Assert.Null(Editor.pictPreview.Image)
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
        Finally
            IO.File.Delete(IO.Path.Combine(Environment.GetEnvironmentVariable("G7PATH"), "PRINT", "PHOTO", "TL5LOGO.JPG"))
            Exec("DELETE FROM TextField WHERE CompanyCode='1' AND PrintingFormat_Code='TL5'")
            Exec("DELETE FROM PictureField WHERE CompanyCode='1' AND PrintingFormat_Code='TL5'")
            Exec("DELETE FROM BarCodeField WHERE CompanyCode='1' AND PrintingFormat_Code='TL5'")
            Exec("DELETE FROM PrintingFormat WHERE CompanyCode='1' AND Code='TL5'")
        End Try
    End Sub

    ''' <summary>
    ''' A text "L" as New makes it is previewed unturned, its ink leaning left and down; typed
    ''' RightToLeft (0), the same text is drawn upside down, its ink leaning right and up, and still
    ''' so after many more drawings.
    ''' </summary>
    <Fact>
    Public Sub TheLayoutEditorsPreviewTurnsATextByItsWritingDirection()
        Try
            Dim Editor As mdiPrintingFormat = NewLayoutEditor("TL6", 16)
            NewTextField(Editor)
            TypeInCell(Editor.lstText, 1, 0, "15")
            TypeInCell(Editor.lstText, 2, 0, "25")
            TypeInCell(Editor.lstText, 5, 0, "L")
            TypeInCell(Editor.lstText, 6, 0, "4")
            TypeInCell(Editor.lstText, 7, 0, "5")
            Editor.chkPreview.Checked = True
            Application.DoEvents()
            Dim Unturned As Drawing.PointF = InkLean(Editor)
            Assert.True(Unturned.X < -1 AndAlso Unturned.Y > 1, Unturned.ToString())
            TypeInCell(Editor.lstText, 8, 0, "0")
            Dim Turned As Drawing.PointF = InkLean(Editor)
            Assert.True(Turned.X > 1 AndAlso Turned.Y < -1, Turned.ToString())
            ' Turned back and forth 32 times more (each drawing makes and deletes a font), it is still drawn.
            For i = 1 To 32
                TypeInCell(Editor.lstText, 8, 0, "2")
                TypeInCell(Editor.lstText, 8, 0, "0")
            Next
            Assert.Equal(Turned, InkLean(Editor))
            Editor.cmdOk.PerformClick()
            Application.DoEvents()
        Finally
            Exec("DELETE FROM TextField WHERE CompanyCode='1' AND PrintingFormat_Code='TL6'")
            Exec("DELETE FROM PrintingFormat WHERE CompanyCode='1' AND Code='TL6'")
        End Try
    End Sub

    ''' <summary>How far the preview's ink lies from the middle of the box that holds it, in pixels.</summary>
    Private Shared Function InkLean(ByVal Editor As mdiPrintingFormat) As Drawing.PointF
        Dim Drawn As Drawing.Bitmap = CType(Editor.pictPreview.Image, Drawing.Bitmap)
        Dim Dark As List(Of Drawing.Point) = (From x In Enumerable.Range(0, Drawn.Width) From y In Enumerable.Range(0, Drawn.Height) Where Drawn.GetPixel(x, y).GetBrightness() < 0.5 Select New Drawing.Point(x, y)).ToList()
        Return New Drawing.PointF(CSng(Dark.Average(Function(p) p.X) - (Dark.Min(Function(p) p.X) + Dark.Max(Function(p) p.X)) / 2), CSng(Dark.Average(Function(p) p.Y) - (Dark.Min(Function(p) p.Y) + Dark.Max(Function(p) p.Y)) / 2))
    End Function

    ''' <summary>The preview's pixels whose colour Fits.</summary>
    Private Shared Function Pixels(ByVal Editor As mdiPrintingFormat, ByVal Fits As Func(Of Drawing.Color, Boolean)) As Integer
        Dim Drawn As Drawing.Bitmap = CType(Editor.pictPreview.Image, Drawing.Bitmap)
        Return Enumerable.Range(0, Drawn.Width * Drawn.Height).Count(Function(i) Fits(Drawn.GetPixel(i Mod Drawn.Width, i \ Drawn.Width)))
    End Function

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

    ''' <summary>
    ''' A layout's text that ends with a macro, "Company ^{1}", prints the macro's value, the code
    ''' of the company printed for.
    ''' </summary>
    <Fact>
    Public Sub ATextEndingWithAMacroPrintsItsValue()
        Dim Field As New GData.GTextField
        Field.Info.Value = "Company ^{1}"
        UpgradeSupport.GDataGDGlobal_definst.GD.CompanyToEdit.Value = "1"
        Dim Request As New GDevice.GRequest
        Field.PrepareToEdit(Request, False, True)
        Assert.Equal("Company 1", Request.RFields(1).Info)
    End Sub

End Class
