' Handles the button and check-box events of the printing-format editor, which edits three
' parallel row tables (TXT, Pic, BAR) shown in lstText, lstPicture and lstBarCode. Each table's
' row count is kept in NbrText, NbrPicture or NbrBarCode, and the matching list's Bookmark is the
' current row. Editing handlers set Modify, change the count and the table in step, move the
' bookmark and then call UpdateContext and refresh the list. cmdOk and cmdTest both save through
' SavePF; cmdTest then prints one specimen request on a support the user picks, polling through
' WaitPrint.
Imports GBasic.Data
Imports GData.Global
Imports GData.GData
Imports GDevice.GDeclaration
Imports GDevice.GDevice
Imports GDevice.GTskPrinting
Imports GBasic
Imports GData
Imports GDevice
Imports GBasic.GBasic

Partial Friend Class mdiPrintingFormat
    Inherits System.Windows.Forms.Form

#Region "Members"
	
	' To save the last used support in memory cause it's most likely that the ist are using the same one.
	Private Shared lastUsedSupport As GData.GPrintSupport
	
#End Region

    Private Sub chkHeight_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkHeight.CheckStateChanged
        ' Any toggle marks the form dirty, even when the masked field's state does not change.
        Modify = True
        ' The CheckState is compared with the Boolean GEnabled through implicit conversion, so the
        ' field is only written when the two differ.
        If mskHeight.GEnabled <> chkHeight.CheckState Then mskHeight.GEnabled = chkHeight.CheckState
    End Sub

    Private Sub chkPrinter_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPrinter.CheckStateChanged
        Modify = True
        If GComboPrinter.GEnabled <> chkPrinter.CheckState Then GComboPrinter.GEnabled = chkPrinter.CheckState
        ' Unchecking clears both the shown printer and printercode, so a zero code is what a
        ' disabled printer choice leaves behind.
        If GComboPrinter.GEnabled = False Then
            GComboPrinter.Text = ""
            printercode = 0
        End If
        UpdateContext()
    End Sub

    Private Sub chkSupport_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSupport.CheckStateChanged
        Modify = True
        ' Unlike the printer box, only the support text is cleared here; no code variable is
        ' reset.
        If GComboSupport.GEnabled <> chkSupport.CheckState Then GComboSupport.GEnabled = chkSupport.CheckState
        If GComboSupport.GEnabled = False Then
            GComboSupport.Text = ""
        End If
        UpdateContext()
    End Sub

    Private Sub chkWidth_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkWidth.CheckStateChanged
        Modify = True
        If mskWidth.GEnabled <> chkWidth.CheckState Then mskWidth.GEnabled = chkWidth.CheckState
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        ' The lstText.Update call commits any pending grid edit; errors are ignored so that Cancel
        ' still closes the form.
        On Error Resume Next

        lstText.Update()

        On Error GoTo 0

        Close()

    End Sub

    Private Sub cmdCopyBarCode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopyBarCode.Click

        Dim posr As Short

        On Error Resume Next

        Modify = True
        ' The count is raised before the insert, so the table and NbrBarCode agree once the row
        ' exists.
        NbrBarCode += 1
        lstBarCode.Update()
        posr = lstBarCode.Bookmark
        ' The insert at posr + 1 places the copy directly after the current row. With the bookmark
        ' on row 2, the copy becomes row 3 and the old row 3 moves down.
        BAR.Insert(1, posr + 1)
        ' Columns 0 to 9 are copied one by one. Any column from 10 to 12 is not copied in this
        ' list.
        BAR.Value(posr + 1, 3) = BAR.Value(posr, 3)
        BAR.Value(posr + 1, 4) = BAR.Value(posr, 4)
        BAR.Value(posr + 1, 0) = BAR.Value(posr, 0)
        BAR.Value(posr + 1, 1) = BAR.Value(posr, 1)
        BAR.Value(posr + 1, 2) = BAR.Value(posr, 2)
        BAR.Value(posr + 1, 8) = BAR.Value(posr, 8)
        BAR.Value(posr + 1, 7) = BAR.Value(posr, 7)
        BAR.Value(posr + 1, 5) = BAR.Value(posr, 5)
        BAR.Value(posr + 1, 6) = BAR.Value(posr, 6)
        BAR.Value(posr + 1, 9) = BAR.Value(posr, 9)
        ' The bookmark moves to the new copy, so a second click duplicates the copy.
        lstBarCode.Bookmark = posr + 1
        UpdateContext()
        lstBarCode.Refresh()

    End Sub

    Private Sub cmdCopyPicture_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopyPicture.Click

        Dim posr As Short

        On Error Resume Next

        Modify = True
        NbrPicture += 1
        lstPicture.Update()
        posr = lstPicture.Bookmark
        ' Same pattern as the bar-code copy: the new row goes right after the bookmark and takes
        ' columns 0 to 9 of the current row.
        Pic.Insert(1, posr + 1)
        Pic.Value(posr + 1, 3) = Pic.Value(posr, 3)
        Pic.Value(posr + 1, 4) = Pic.Value(posr, 4)
        Pic.Value(posr + 1, 0) = Pic.Value(posr, 0)
        Pic.Value(posr + 1, 1) = Pic.Value(posr, 1)
        Pic.Value(posr + 1, 2) = Pic.Value(posr, 2)
        Pic.Value(posr + 1, 7) = Pic.Value(posr, 7)
        Pic.Value(posr + 1, 5) = Pic.Value(posr, 5)
        Pic.Value(posr + 1, 6) = Pic.Value(posr, 6)
        Pic.Value(posr + 1, 8) = Pic.Value(posr, 8)
        Pic.Value(posr + 1, 9) = Pic.Value(posr, 9)
        lstPicture.Bookmark = posr + 1
        UpdateContext()
        lstPicture.Refresh()

    End Sub

    Private Sub cmdCopyText_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopyText.Click

        Dim posr As Short

        On Error Resume Next

        Modify = True
        NbrText += 1
        lstText.Update()
        posr = lstText.Bookmark
        ' Text rows carry columns 0 to 18, and every one of them is copied into the inserted row
        ' posr + 1.
        TXT.Insert(1, posr + 1)
        TXT.Value(posr + 1, 3) = TXT.Value(posr, 3)
        TXT.Value(posr + 1, 4) = TXT.Value(posr, 4)
        TXT.Value(posr + 1, 5) = TXT.Value(posr, 5)
        TXT.Value(posr + 1, 0) = TXT.Value(posr, 0)
        TXT.Value(posr + 1, 1) = TXT.Value(posr, 1)
        TXT.Value(posr + 1, 2) = TXT.Value(posr, 2)
        TXT.Value(posr + 1, 9) = TXT.Value(posr, 9)
        TXT.Value(posr + 1, 8) = TXT.Value(posr, 8)
        TXT.Value(posr + 1, 17) = TXT.Value(posr, 17)
        TXT.Value(posr + 1, 6) = TXT.Value(posr, 6)
        TXT.Value(posr + 1, 7) = TXT.Value(posr, 7)
        TXT.Value(posr + 1, 12) = TXT.Value(posr, 12)
        TXT.Value(posr + 1, 13) = TXT.Value(posr, 13)
        TXT.Value(posr + 1, 10) = TXT.Value(posr, 10)
        TXT.Value(posr + 1, 11) = TXT.Value(posr, 11)
        TXT.Value(posr + 1, 14) = TXT.Value(posr, 14)
        TXT.Value(posr + 1, 15) = TXT.Value(posr, 15)
        TXT.Value(posr + 1, 16) = TXT.Value(posr, 16)
        TXT.Value(posr + 1, 18) = TXT.Value(posr, 18)
        lstText.Bookmark = posr + 1
        UpdateContext()
        lstText.Refresh()

    End Sub

    Private Sub cmdDeleteBarCode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteBarCode.Click

        Dim Msg As New GUI.GMessageBox
        Dim reply As GUI.GDeclaration.ETypeMessageBox
        Dim posr As Short

        Modify = True

        On Error GoTo err_cmdDeleteBarCode_Click

        ' The row is read before the confirmation box, so the deleted row is the one selected when
        ' the button was pressed.
        posr = lstBarCode.Bookmark
        reply = GUI.GDeclaration.ETypeMessageBox.ETMBDelete
        If GUI.GMessageBox.Display(reply) = MsgBoxResult.Yes Then

            NbrBarCode = NbrBarCode - 1
            ' A nonzero count converts to True. The grid's pending edit is committed only when
            ' rows remain after the delete.
            If NbrBarCode Then lstBarCode.Update()
            BAR.Delete(1, posr)
            ' After the delete, the selection moves to the row above, or stays at 0. With 3 rows
            ' and the bookmark on 2, the count becomes 2 and the bookmark 1. When the last row
            ' goes, the bookmark is left alone.
            If NbrBarCode > 0 Then
                If posr > 0 Then lstBarCode.Bookmark = posr - 1 Else lstBarCode.Bookmark = 0
            End If

            lstBarCode.Refresh()
            UpdateContext()
            RefreshPreview()

        End If

' Any error jumps here, so a failed delete ends the handler silently, after the count may already
' have been lowered.
err_cmdDeleteBarCode_Click:

    End Sub

    Private Sub cmdDeletePicture_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeletePicture.Click

        Dim Msg As New GUI.GMessageBox
        Dim reply As GUI.GDeclaration.ETypeMessageBox
        Dim posr As Short

        Modify = True

        On Error GoTo err_cmdDeletePicture_Click

        posr = lstPicture.Bookmark
        reply = GUI.GDeclaration.ETypeMessageBox.ETMBDelete
        If GUI.GMessageBox.Display(reply) = MsgBoxResult.Yes Then

            ' The bookmark is read again after the dialog closes. The earlier read is overwritten.
            posr = lstPicture.Bookmark
            NbrPicture = NbrPicture - 1
            ' As with bar codes, the grid's pending edit is committed only while pictures remain,
            ' and the bookmark then moves up one row or stays at 0.
            If NbrPicture Then lstPicture.Update()
            Pic.Delete(1, posr)
            If NbrPicture > 0 Then
                If posr > 0 Then lstPicture.Bookmark = posr - 1 Else lstPicture.Bookmark = 0
            End If

            lstPicture.Refresh()
            UpdateContext()
            RefreshPreview()

        End If

err_cmdDeletePicture_Click:

    End Sub

    Private Sub cmdDeleteText_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteText.Click

        Dim Msg As New GUI.GMessageBox
        Dim reply As GUI.GDeclaration.ETypeMessageBox
        Dim posr As Short

        Modify = True

        On Error GoTo err_cmdDeleteText_Click

        posr = lstText.Bookmark
        reply = GUI.GDeclaration.ETypeMessageBox.ETMBDelete
        If GUI.GMessageBox.Display(reply) = MsgBoxResult.Yes Then

            NbrText = NbrText - 1
            ' Text rows follow the same delete sequence: confirm, lower the count, commit only if
            ' rows remain, delete at posr, then move the selection up.
            If NbrText Then lstText.Update()
            TXT.Delete(1, posr)
            If NbrText > 0 Then
                If posr > 0 Then lstText.Bookmark = posr - 1 Else lstText.Bookmark = 0
            End If

            lstText.Refresh()
            UpdateContext()
            RefreshPreview()

        End If

err_cmdDeleteText_Click:

    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' The window handle is passed as a 32-bit integer together with the help page name.
        MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_PrintingFormat.htm")
    End Sub

    Private Sub cmdInsertBarCode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsertBarCode.Click

        Dim posr As Short

        On Error Resume Next

        Modify = True
        NbrBarCode += 1
        ' The first row creates the table with Redim: rows 0 to 0 and columns 0 to 12. Later rows
        ' are inserted into the existing table.
        If NbrBarCode = 1 Then
            BAR.Redim(0, NbrBarCode - 1, 0, 12)
            posr = 0
        Else
            lstBarCode.Update()
            posr = lstBarCode.Bookmark
            ' Insert puts the new row at the bookmark, pushing the selected row down by one,
            ' whereas cmdNewBarCode appends at the end.
            BAR.Insert(1, posr)
        End If
        ' The default name uses the new count, not the position. Inserting into 2 existing rows
        ' names the row "… 3" even at row 0.
        BAR.Value(posr, 0) = LabelBar & " " & CStr(NbrBarCode)
        BAR.Value(posr, 1) = 1
        BAR.Value(posr, 2) = 1
        BAR.Value(posr, 8) = 0L
        BAR.Value(posr, 7) = 2L
        BAR.Value(posr, 5) = 2
        BAR.Value(posr, 6) = 1
        BAR.Value(posr, 9) = 0L
        lstBarCode.Bookmark = posr
        UpdateContext()
        lstBarCode.Refresh()

    End Sub

    Private Sub cmdInsertPicture_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsertPicture.Click

        Dim posr As Short

        On Error Resume Next

        Modify = True
        NbrPicture += 1
        If NbrPicture = 1 Then
            Pic.Redim(0, NbrPicture - 1, 0, 12)
            posr = 0
        Else
            lstPicture.Update()
            posr = lstPicture.Bookmark
            Pic.Insert(1, posr)
        End If
        ' The bookmark is set before the defaults are written here, the reverse of the bar-code
        ' insert.
        lstPicture.Bookmark = posr
        Pic.Value(posr, 0) = LabelPictu & " " & CStr(NbrPicture)
        Pic.Value(posr, 1) = 1
        Pic.Value(posr, 2) = 1
        ' Columns 5 and 6 start as empty strings, and 3 and 4 are not set.
        Pic.Value(posr, 5) = ""
        Pic.Value(posr, 6) = ""
        Pic.Value(posr, 7) = 0L
        Pic.Value(posr, 8) = 0
        Pic.Value(posr, 9) = 0
        UpdateContext()
        lstPicture.Refresh()

    End Sub

    Private Sub cmdNewText_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewText.Click

        On Error Resume Next

        Modify = True
        NbrText += 1
        If NbrText = 1 Then
            ' Text tables are sized with 19 columns (0 to 18), matching the columns InitNewText
            ' and the copy handler use.
            TXT.Redim(0, NbrText - 1, 0, 18)
        Else
            lstText.Update()
            ' Appending uses index NbrText - 1, which after the increment is one past the old last
            ' row.
            TXT.Insert(1, NbrText - 1)
        End If
        InitNewText(NbrText - 1)
        lstText.Bookmark = NbrText - 1
        UpdateContext()
        lstText.Refresh()

    End Sub

    Private Sub cmdInsertText_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsertText.Click

        Dim posr As Short

        On Error Resume Next

        Modify = True
        NbrText += 1
        If NbrText = 1 Then
            TXT.Redim(0, NbrText - 1, 0, 18)
            posr = 0
        Else
            lstText.Update()
            posr = lstText.Bookmark
            ' Inserts at the current bookmark, then fills that row with the same defaults as an
            ' appended text.
            TXT.Insert(1, posr)
        End If
        InitNewText(posr)
        lstText.Bookmark = posr
        UpdateContext()
        lstText.Refresh()

    End Sub
    ''' <summary>
    ''' Writes the default values for a fresh text row. Columns 3 and 5 and 11 are not set here and
    ''' keep whatever the insert gave them.
    ''' </summary>
    Private Sub InitNewText(ByVal row As Integer)
        TXT.Value(row, 0) = LabelName & " " & CStr(NbrText)
        TXT.Value(row, 1) = 1
        TXT.Value(row, 2) = 1
        TXT.Value(row, 9) = 0
        TXT.Value(row, 8) = 2L
        TXT.Value(row, 17) = 0
        TXT.Value(row, 6) = 2
        TXT.Value(row, 7) = 1
        TXT.Value(row, 12) = 0L
        TXT.Value(row, 13) = 0
        TXT.Value(row, 10) = 1
        ' Column 14 gets the white RGB value and column 15 the black one, both built with the VB
        ' RGB function.
        TXT.Value(row, 14) = RGB(255, 255, 255)
        TXT.Value(row, 15) = RGB(0, 0, 0)
        TXT.Value(row, 16) = 0
        TXT.Value(row, 4) = 0
        TXT.Value(row, 18) = "Arial"
    End Sub

    Private Sub cmdNewBarCode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewBarCode.Click

        On Error Resume Next

        Modify = True
        NbrBarCode += 1
        If NbrBarCode = 1 Then
            BAR.Redim(0, NbrBarCode - 1, 0, 12)
        Else
            lstBarCode.Update()
            ' Appends at the end. With 4 bar codes already, the count becomes 5 and the new row is
            ' index 4.
            BAR.Insert(1, NbrBarCode - 1)
        End If

        BAR.Value(NbrBarCode - 1, 0) = LabelBar & " " & CStr(NbrBarCode)
        BAR.Value(NbrBarCode - 1, 1) = 1
        BAR.Value(NbrBarCode - 1, 2) = 1
        BAR.Value(NbrBarCode - 1, 8) = 0L
        BAR.Value(NbrBarCode - 1, 7) = 2L
        BAR.Value(NbrBarCode - 1, 5) = 2
        BAR.Value(NbrBarCode - 1, 6) = 1
        BAR.Value(NbrBarCode - 1, 9) = 0L
        lstBarCode.Bookmark = NbrBarCode - 1
        UpdateContext()
        lstBarCode.Refresh()

    End Sub

    Private Sub cmdNewPicture_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewPicture.Click

        On Error Resume Next

        Modify = True
        NbrPicture += 1
        If NbrPicture = 1 Then
            Pic.Redim(0, NbrPicture - 1, 0, 12)
        Else
            lstPicture.Update()
            ' Appends a picture after the last row and sets the same defaults as cmdInsertPicture.
            Pic.Insert(1, NbrPicture - 1)
        End If

        Pic.Value(NbrPicture - 1, 0) = LabelPictu & " " & CStr(NbrPicture)
        Pic.Value(NbrPicture - 1, 1) = 1
        Pic.Value(NbrPicture - 1, 2) = 1
        Pic.Value(NbrPicture - 1, 5) = ""
        Pic.Value(NbrPicture - 1, 6) = ""
        Pic.Value(NbrPicture - 1, 7) = 0L
        Pic.Value(NbrPicture - 1, 8) = 0
        Pic.Value(NbrPicture - 1, 9) = 0
        lstPicture.Bookmark = NbrPicture - 1
        UpdateContext()
        lstPicture.Refresh()

    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click

        Dim ret As Boolean
        Dim Msg As New GUI.GErrorMessage

        On Error Resume Next

        ' Commits any pending text-grid edit before saving. A failure here is ignored so that the
        ' save is still attempted.
        lstText.Update()

        On Error GoTo 0

        mdiMainForm.Cursor = Cursors.WaitCursor

        ret = True
        ' ret takes the result of SavePF. The form closes only when the save succeeds; otherwise
        ' the stored error is shown and the form stays open.
        ret = SavePF()

        mdiMainForm.Cursor = Cursors.Default

        If ret Then

            ' Modify is cleared before Close, so the closing path sees no unsaved changes.
            Modify = False
            Close()

        Else
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If

    End Sub

    Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click

        Dim i As Integer
        Dim You As GItem
        You = New GItem

        Modify = True

        i = 0
        ' The count is re-read on every pass, and i only advances past unselected items, because
        ' removing an item shifts the rest down. With A(selected), B, C(selected): A moves at i=0,
        ' then B is skipped to i=1, then C moves.
        Do While i <= lstDispo.Items.Count - 1
            If lstDispo.GetSelected(i) Then
                You = lstDispo.Items.Item(i)
                lstSelect.Items.Add(You)
                lstDispo.Items.Remove(You)
            Else
                i = i + 1
            End If
        Loop
        UpdateContext()

    End Sub

    Private Sub cmdSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectAll.Click

        Dim i As Integer
        Dim You As GItem
        You = New GItem

        Modify = True

        ' The upper bound is fixed at the start, and item 0 is taken each time, so every item is
        ' moved even though the list shrinks.
        For i = 0 To lstDispo.Items.Count - 1
            You = lstDispo.Items.Item(0)
            lstSelect.Items.Add(You)
            lstDispo.Items.Remove(You)
        Next i
        UpdateContext()

    End Sub

    Private Sub cmdTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTest.Click
        Dim Format As GPrintingFormat
        Dim supports() As GPrintSupport
        Dim list As System.Collections.Generic.List(Of GPrintSupport)
        Dim Supp As GPrintSupport

        ' The test prints the first format in Formats.
        Format = Formats.Item(1)
        mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' The support cache is reset before reading, so supports added since the last read are
        ' listed.
        GPrintSupport.ResetCache()

        supports = GPrintSupport.GetSupports(SupportTypeEnum.Print)

        ' Removes electronic printer such as cards encoders
        ' If the supports array is empty, then there is no paper or TKT printer, thus no printing format can be tested.
        list = New System.Collections.Generic.List(Of GData.GPrintSupport)
        For Each sup As GData.GPrintSupport In supports
            ' A support is kept when its source is a key card, key ticket or paper, and not swatch
            ' gloves.
            If (sup.PrinterSource.IsKeycardOrKeyTicket Or sup.PrinterSource.IsPaper) And Not sup.PrinterSource.IsSwatchGloves Then
                list.Add(sup)
            End If
        Next
        supports = list.ToArray()
        If supports.Length = 0 Then
            mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
            GUI.GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(MyDomain, 140), GGlobal.MMessage.FindMessage(MyDomain, 133))
            Exit Sub
        End If


        'on CE start the tsk printing facility
        Dim bSTart As Boolean
        ' The wait cursor stays on until the printing facility has started or failed.
        bSTart = StartTskPrinting()
        mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
        If bSTart = False Then
            'The Tsk printing facility failed to start
            MsgBox(GGlobal.MMessage.FindMessage(MyDomain, 5), , GGlobal.MMessage.FindMessage(MyDomain, 133))
            Exit Sub
        End If

        ' The format is saved before printing so that the test uses the edited values. On failure,
        ' the save error is shown instead.
        If SavePF() Then
            Modify = False
            If lastUsedSupport IsNot Nothing Then
                ' The remembered support is looked up again by code and company after the cache
                ' reset, so the default selection is a current object; the lookup may give
                ' Nothing.
                lastUsedSupport = (GData.GPrintSupport.FindValidPrintSupport(New GBasic.GCodeAndCompany(lastUsedSupport.Support.Code.Value, lastUsedSupport.Support.CompanyCode.Value), GDevice.GDeclaration.SupportTypeEnum.Print))
            End If
            Dim askParams As New GUI.AskItemsParams
            With askParams
                .List = supports
                If lastUsedSupport Is Nothing Then
                    ' None selected during this session. Then we just select the first one.
                    .SelectFirstItem = True
                Else
                    ' BRN-1891 On the first Ask items, if no default items are given, no items are selected (Exept the first selected when SelectFirstItem is set to True)
                    ' The method return no items if the user chose no item or if the list is empty (whatever SelectFirstItem to false or true)
                    .DefaultSelectedItems = New GData.GPrintSupport() {lastUsedSupport}
                End If
                .FormTitle = GGlobal.MMessage.FindMessage(MyDomain, 141) 'Select a support to test the printing format
                .SelectionMode = SelectionMode.One
                .SortList = True
                .Icon = Me.Icon
            End With
            Dim res As Object() = GUIGUIGlobal_definst.GU.AskItems(askParams)
            ' Cancelling or picking nothing ends the test without printing, leaving Modify already
            ' cleared by the save.
            If res Is Nothing OrElse res.Length = 0 Then Exit Sub
            Supp = res(0)

            ' Stored in the shared field, so later test runs in any instance of this form default
            ' to this support.
            lastUsedSupport = Supp

            Dim Request As New GRequest
            Request.Support = New GBasic.GCodeAndCompany(Supp.Support.Code.Value, Supp.Support.CompanyCode.Value)
            ' The request uses the cash desk code from UI when one is present, and "01" otherwise.
            If Not UI.CashDesk Is Nothing AndAlso Not UI.CashDesk.Code Is Nothing AndAlso Not String.IsNullOrEmpty(UI.CashDesk.Code.Value) Then
                Request.CashDeskCode.Value = UI.CashDesk.Code.Value
            Else
                Request.CashDeskCode.Value = "01"
            End If
            Request.CashDeskModelCode.Value = "TEST"
            Request.Code.Value = CStr(1)
            Request.CompanyCode.Value = UI.Company.Code.Value
            Request.UserCode.Value = UI.Cashier.Code.Value
            Request.PrintingFormatCode.Value = Format.Code.Value
            Request.Quantity = 1
            Request.LocalPrinterCode = Supp.Printer.LocalPrinterCode
            Request.DistantPrinterCode = Supp.Printer.DistantPrinterCode
            Request.TicketCode.Value = "FAJ1"
            Request.RequestType = ERequestType.ERTPrint
            Request.PaperSource = Supp.PrinterSource.Value

            ' The request is flagged as a specimen, and its validity starts and ends today.
            Request.IsSpecimen = True
            Request.StartValidityDate.Value = Today
            Request.StopValidityDate.Value = Today

            Format.PrepareToEdit(Request, True)

            Enabled = False
            Cursor = Cursors.WaitCursor

            ' Failure messages are shown only when the request is no longer waiting for Tsk
            ' printing, so a request still queued after the timeout gives no box.
            If Not WaitPrint(Request) Then
                If Not Request.WaitForTskPrinting Then
                    MsgBox(Request.GetStatus() & vbNewLine & Request.StatusText, MsgBoxStyle.Exclamation, Supp.Printer.PrinterName & " - " & Supp.PrinterSource.ToString)
                End If
            End If

            Cursor = Cursors.Default
            Enabled = True

            UpdateContext()

        Else
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Polls every 250 ms, repainting the form between polls. The request is refilled by
    ''' FindRequestInProcess. It returns True only when the request is found, not waiting for Tsk
    ''' printing, and has the success status, and False on any other finished status.
    ''' </summary>
    Private Function WaitPrint(ByVal Request As GDevice.GRequest) As Boolean

        Dim T As Date

        T = Now

        Do
            System.Threading.Thread.Sleep(250)
            Me.Refresh()

            If GDeviceGDevGlobal_definst.GDev.FindRequestInProcess((Request.CashDeskCode), (Request.Code), (Request.LocalPrinterCode), (Request.DistantPrinterCode), Request) Then
                If Not Request.WaitForTskPrinting Then
                    If Request.Status = GDevice.GDeclaration.ERequestStatus.ERSSuccess Then
                        Return (True)
                    Else
                        Return (False)
                    End If
                End If
            End If

            ' Gives up after 8000 ms, which is about 32 polls of 250 ms.
            If Now.Subtract(T).TotalMilliseconds > 8000 Then Return (False)
        Loop

    End Function

    Private Sub cmdUnselect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUnselect.Click

        Dim i As Integer
        Dim You As GItem
        You = New GItem

        Modify = True

        i = 0
        ' Mirror of cmdSelect: moves the selected items back to lstDispo, advancing i only past
        ' items that stay.
        Do While i <= lstSelect.Items.Count - 1
            If lstSelect.GetSelected(i) Then
                You = lstSelect.Items.Item(i)
                lstDispo.Items.Add(You)
                lstSelect.Items.Remove(You)
            Else
                i = i + 1
            End If
        Loop
        UpdateContext()

    End Sub

    Private Sub cmdUnselectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUnselectAll.Click

        Dim i As Integer
        Dim You As GItem
        You = New GItem

        Modify = True

        ' Mirror of cmdSelectAll, always moving item 0 of lstSelect so that the whole list moves.
        For i = 0 To lstSelect.Items.Count - 1
            You = lstSelect.Items.Item(0)
            lstDispo.Items.Add(You)
            lstSelect.Items.Remove(You)
        Next i
        UpdateContext()

    End Sub

    Private Sub mdiPrintingFormat_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        On Error Resume Next

        ' Focus goes to the label field in simple mode and to the width field otherwise.
        If Simple Then mskLabel.Focus() Else mskWidth.Focus()
        ' Every activation resets each non-empty list to its first row, so switching back to the
        ' window loses the previous selection.
        If NbrText > 0 Then
            lstText.Bookmark = 0
            lstText.Refresh()
        End If
        If NbrBarCode > 0 Then
            lstBarCode.Bookmark = 0
            lstBarCode.Refresh()
        End If
        If NbrPicture > 0 Then
            lstPicture.Bookmark = 0
            lstPicture.Refresh()
        End If
        LastSupportIndex = 0

    End Sub

    Private Sub Form_Initialize_Renamed()

        ' Str gives positive numbers a leading space that Trim removes. A counter of 5 gives " 5"
        ' and then the key "5".
        MDIKey = Trim(Str(mdiMainForm.MDIKey))
        mdiMainForm.MDIs.Add(Me, MDIKey)

        ' The shared counter is raised after the form is registered, so the next window gets a
        ' different key.
        mdiMainForm.MDIKey = mdiMainForm.MDIKey + 1

        LastSupportIndex = 0

    End Sub
End Class
