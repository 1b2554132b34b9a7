''' <summary>
''' A list screen that shows SupportType records (code, company code, label) in a multi-select grid,
''' filtered by the company's configuration and an optional code pattern typed in GComboFormat, and
''' sorted by the last clicked column header. Load sets up the grid wrapper, column bindings,
''' captions and permissions. The first Activated event does the initial fill, and later refreshes
''' go through MakeReq, which builds the SELECT, and CountReq, which counts rows when the wrapper
''' reports -1. Open and New hand off to an mdiSupportType window and close this list, while Delete
''' removes selected rows that are not open elsewhere. UpdateContext recomputes which buttons are
''' available after each selection change, but only once Load has set formLoaded. The grid position
''' is saved under key 232 when the form deactivates or closes, and RefreshList restores it.
''' </summary>
Public Class frmSupportTypeList

	' column of grid
	Private Const CCODE As Short = 0
	''' <summary>
	''' Index 1 is also the display column that Load hides when IsOtherConfigSuppliers is false, but
	''' its cell text is still read for lookups and deletes.
	''' </summary>
	Private Const CCOMPANY As Short = 1
	Private Const CLABEL As Short = 2

	'labels in MESSAGE Table
	Private Enum ELabel
		''' <summary>
		''' Each member's ordinal value is passed to FindMessage under group 232, so member order
		''' decides which text is fetched, and inserting a member shifts every later label.
		''' </summary>
		ELCaption
		ELStatus
        SupportTypeFilter
	End Enum

	' labels for report in MESSAGE table
	Private Enum EReport
		''' <summary>
		''' Members are looked up by ordinal under group 248, so adding or reordering members
		''' changes which report heading each formula receives.
		''' </summary>
		Title
		FHCashDesk
		FHCoderFamily
		FHPrintStrobe
		FHEraseStrobe
		FHFastEraseStrobe
        FHPressure
		FEraseLength
	End Enum

	' Form management
	Private StatusMessage As String
	Private MyForm As New GUI.GForm
	Private MyList As New GUI.GTDBGrid
	''' <summary>
	''' Set in Load to the grid that MyList wraps, and used afterwards by the handlers to read
	''' column text, bookmarks and visible rows.
	''' </summary>
	Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	''' <summary>
	''' Guards UpdateContext, which exits until Load has bound TL and finished setup.
	''' </summary>
	Private formLoaded As Boolean = False

	' authorizations
	Private AllowUpd As Boolean

	' sort order
	Private Shared colOrder As Short = 0 ' number of column to order by
	''' <summary>
	''' Both sort fields are Shared, so the chosen sort is common to every instance and is still
	''' applied the next time the list opens, starting from column 0 ascending.
	''' </summary>
	Private Shared descOrder As Boolean = False ' decrescent order

	' shortcuts functions for MESSAGE and login dataviews
	Private Shared Function FindMsg(ByVal label As ELabel) As String
		' Wraps the message lookup for group 232, used for this form's caption, status text and
		' filter label.
		FindMsg = GGlobal.MMessage.FindMessage(232, label)
	End Function
	Private Shared Function FindMsgReport(ByVal label As EReport) As String
		FindMsgReport = GGlobal.MMessage.FindMessage(248, label)
	End Function

	' reset 
	Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
		' Emptying the filter and running the list command reloads the grid with only the company
		' condition.
		GComboFormat.Text = ""
		CommandList_Click(CommandList, New System.EventArgs())
	End Sub

	' quit
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Close()
	End Sub

	' delete record
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim response As Short
		Dim Bookmark As Object
		Dim NewRows As String
		Dim Code, CompanyCode As String
		Dim SupportType As GData.GSupportType

		' Any answer other than Yes deletes nothing and only reloads the filter combo.
		response = GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete)

		If response <> MsgBoxResult.Yes Then
			LoadCombo()
			Exit Sub
		End If

		Cursor = System.Windows.Forms.Cursors.WaitCursor

		' Rows whose record is open in an editor window, or is no longer found, are skipped
		' without notice. The first failed Delete shows the error and leaves at once, so earlier
		' deletions stay done and the grid is not refreshed.
		For	Each Bookmark In MyList.SelBookmarks
			Code = TL.Columns(CCODE).CellText(Bookmark)
			CompanyCode = TL.Columns(CCOMPANY).CellText(Bookmark)
			If IsOpen(CompanyCode, Code) Is Nothing Then
				SupportType = GData.GSupportType.Find(CompanyCode, Code)
				If Not SupportType Is Nothing Then
					If Not SupportType.Delete(True) Then
						Cursor = System.Windows.Forms.Cursors.Default
						GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
						Exit Sub
					End If
				End If
			End If
		Next Bookmark
		' The current bookmark is stored under key 232 so that the refresh below can try to
		' reposition the grid.
		NewRows = TL.Bookmark

		GGlobal.ChangeCurRows(232, NewRows)

		RefreshList()
		UpdateContext()

		' Rebuilding the query and recounting makes the grid and status bar reflect the removed
		' rows.
		CommandList_Click(eventSender, eventArgs)

		Cursor = System.Windows.Forms.Cursors.Default
		' The combo items come from the support types of the current company, so they are reloaded
		' after deletion.
		LoadCombo()
	End Sub

	' create new disp type
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim NewForm As mdiSupportType
		NewForm = New mdiSupportType
		' Create = True opens an empty editor, and the list closes itself once the editor is
		' shown.
		NewForm.Create = True
		NewForm.Show()
		Close()
	End Sub

	' open existing record
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Dim es As System.Windows.Forms.Form
		Dim OpenForm As mdiSupportType

		Cursor = System.Windows.Forms.Cursors.Default

		' This window is open : raise it
		es = IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text)
		' An editor already showing this company/code pair is restored and focused, so a second
		' editor for the same record is not created.
		If Not (es Is Nothing) Then

			Cursor = System.Windows.Forms.Cursors.Default
			es.WindowState = System.Windows.Forms.FormWindowState.Normal
			es.Focus()
			Close()
		Else

			' The editor receives the keys of the current grid row and opens in edit mode.
			OpenForm = New mdiSupportType
            OpenForm.SupportTypeCode = TL.Columns(CCODE).Text
            OpenForm.SupportTypeCompanyCode = TL.Columns(CCOMPANY).Text
            OpenForm.Create = False

			Cursor = System.Windows.Forms.Cursors.Default
			OpenForm.Show()
			Close()
		End If
	End Sub

	' Is the disp type already open
	Private Function IsOpen(ByVal CompanyCode As String, ByVal Code As String) As Object
		Dim mdi As System.Windows.Forms.Form

		' Codes are compared after trimming, so padded values still match. The function returns
		' the first matching editor window, or Nothing.
		For	Each mdi In GGlobal.mdiMainForm.MDIs
			If TypeName(mdi) = "mdiSupportType" Then
				If Trim(CType(mdi, mdiSupportType).SupportTypeCode) = Trim(Code) And Trim(CType(mdi, mdiSupportType).SupportTypeCompanyCode) = Trim(CompanyCode) Then
					IsOpen = mdi
					Exit Function
				End If
			End If
		Next mdi
        IsOpen = Nothing
    End Function

    ' print
    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        Dim MyReportForm As New GUI.GReportDoc
        Dim FileName As String = Nothing
        Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' The same translated title is used for the viewer window and the report heading.
        Dim Title As String = FindMsgReport(EReport.Title)
        MyReportForm.WindowTitle = Title
        MyReportForm.ReportTitle = Title

        With MyReportForm
            ' Each formula is a name='text' assignment, with its text passed through GB.VBtoCR
            ' before quoting. This one joins the edition-date label, the current time and the
            ' active season label.
            .Formulas(0) = "FRHNow='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUEditionDate) & " ") & Now() & " - " & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
            .Formulas(1) = "FHCashDesk='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(FindMsgReport(EReport.FHCashDesk)) & "'"
            .Formulas(2) = "FHCoderFamily='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(FindMsgReport(EReport.FHCoderFamily)) & "'"
            .Formulas(3) = "FHEraseStrobe='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(FindMsgReport(EReport.FHEraseStrobe)) & "'"
            .Formulas(4) = "FHFastEraseStrobe='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(FindMsgReport(EReport.FHFastEraseStrobe)) & "'"
            .Formulas(5) = "FHPressure='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(FindMsgReport(EReport.FHPressure)) & "'"
            .Formulas(6) = "FHPrintStrobe='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(FindMsgReport(EReport.FHPrintStrobe)) & "'"
            ' These formulas pass the enum member names as text rather than translated labels.
            .Formulas(7) = "FMediaPaper='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GDevice.MediaKind.Paper.ToString) & "'"
            .Formulas(8) = "FMediaKeycard='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GDevice.MediaKind.KeyCard.ToString) & "'"
            .Formulas(9) = "FMediaKeyTicket='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GDevice.MediaKind.KeyTicket.ToString) & "'"
            .Formulas(10) = "FMediaSwatch='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GDevice.MediaKind.SwatchGlove.ToString) & "'"
            .Formulas(11) = "FCoderTX='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GDevice.CoderFamily.Coder370TX.ToString) & "'"
            .Formulas(12) = "FCoderUnlimited='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GDevice.CoderFamily.CoderUnlimited.ToString) & "'"
            .Formulas(13) = "FEraseLength='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(FindMsgReport(EReport.FEraseLength)) & "'"
            ' The parameter string has the form name;value;TRUE, and its value is the same flag
            ' that hides the company column.
            .ParameterFields(0) = "PIsOtherConfigSuppliers;" & GGlobal.UI.Company.IsOtherConfigSuppliers().ToString & ";TRUE"
            ' The report file name is read from configuration, falls back to
            ' DesignReport\SupportTypeList.rpt, and is resolved against G7Path.
            GGlobal.Config.ReadString("SupportTypeList", "Report", "DesignReport\SupportTypeList.rpt", FileName, False)
            .ReportFileName = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & FileName
            .WindowState = System.Windows.Forms.FormWindowState.Maximized
            .Destination = GUI.GReportViewer.DestinationEnum.crptToWindow

            ' The connection string is built from the global DSN and the logged-in user's name and
            ' password.
            .Connect = "DSN=" & UpgradeSupport.GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
            ' Action is set last, after the file, destination, formulas and connection are in
            ' place.
            .Action = 1
        End With

        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

	Private Sub CommandList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandList.Click
		' The request is rebuilt here so that the current filter text and sort take effect.
		MyList.Req = MakeReq
		MyList.Refresh()
		' A row count of -1 means the wrapper has no count. CountReq then runs a COUNT with the
		' same WHERE clause as MakeReq, so both agree.
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq
		End If

		' The status bar shows the count followed by the translated status text, for example "12 "
		' plus that text.
		GGlobal.mdiMainForm.MyStatusBar.State(1, MyList.RowCount & " " & StatusMessage)
		UpdateContext()
	End Sub

	' activate form
	Private Sub frmSupportTypeList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' The Static flag makes only the first activation fill the grid, so switching back to the
		' form keeps its current rows and position.
		Static AlreadyActivate As Boolean = False

		If AlreadyActivate Then
			Exit Sub
		Else
			AlreadyActivate = True
		End If

		' Errors raised during the initial refresh and focus change are ignored.
		On Error Resume Next
		Cursor = System.Windows.Forms.Cursors.WaitCursor

		RefreshList()

		UpdateContext()

        cmdOpen.Focus()

		Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Refreshes the grid, recounts rows when needed, and moves to the first row if no position is
	''' saved under 232. Otherwise it moves to the saved bookmark, and falls back to MovePrevious if
	''' that move raises an error.
	''' </summary>
	Private Sub RefreshList()
		MyList.Refresh()

		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq()
		End If

		GGlobal.mdiMainForm.MyStatusBar.State(1, MyList.RowCount & " " & StatusMessage)

		If MyList.RowCount > 0 Then
			If GGlobal.GetCurRows(232) = "" Then
				TL.MoveFirst()
			Else
				On Error GoTo UseDefault
                TL.MoveRelative(0, GGlobal.GetCurRows(232))
                Exit Sub
UseDefault:
                TL.MovePrevious()
            End If
		End If
	End Sub

	Private Sub frmSupportTypeList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
		' Saves the row count and current bookmark so that RefreshList can reposition the grid
		' later.
		GGlobal.SaveCurRows(232, MyList.RowCount, TL.Bookmark)
		GGlobal.mdiMainForm.MyStatusBar.State(1, "")
	End Sub

	' load forms elements texts
	Private Sub frmSupportTypeList_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
		MyForm.Frm = Me
		Cursor = System.Windows.Forms.Cursors.WaitCursor

		' This permission decides whether New is enabled and is one of the conditions for Delete.
		AllowUpd = GGlobal.UI.Cashier.Allow("SGDSupportTypeUpd")

		' grid load
		MyList.List = TDBGrid1
		TL = MyList.List
		' Multi-select lets Delete act on several rows, while Open is disabled once two or more
		' rows are selected.
		MyList.MultipleSelect = True
		MyList.Req = MakeReq
		MyList.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN, 3, 0.3)
		TL.RecordSelectors = True
		TL.AllowRowSelect = True

		' These DataField names must match the column names selected in MakeReq.
		TL.Columns(CCODE).DataField = "Code"
		TL.Columns(CCOMPANY).DataField = "CompanyCode"
		TL.Columns(CLABEL).DataField = "Label"


        If Not GGlobal.UI.Company.IsOtherConfigSuppliers() Then
            TL.Splits(0).DisplayColumns(1).Visible = False
        End If

        LoadIcon()
        LoadMessage()

		LoadCombo()

		' The flag is set only after the grid, captions and combo are ready, so UpdateContext does
		' nothing before this point.
		formLoaded = True

		UpdateContext()

		Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	' load form icon
	Private Sub LoadIcon()
        Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ObjectPad-Medium")
	End Sub

	Private Sub LoadMessage()
		Text = FindMsg(ELabel.ELCaption)

        TL.Columns(CCODE).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
        TL.Columns(CCOMPANY).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
        TL.Columns(CLABEL).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColLabel)

		' buttons load
		cmdOpen.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
		cmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
		cmdDelete.Text =  UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
		cmdPrint.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
		cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)

		' labels load
		StatusMessage = FindMsg(ELabel.ELStatus)
		Frame.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUSelectionCriteria)
        lblSupportTypeFilter.Text = FindMsg(ELabel.SupportTypeFilter)

		' buttons load
		CommandList.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUList)
		cmdClear.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear)
	End Sub

	''' <summary>
	''' Builds the grid query. For example, with an empty filter and a descending sort on Label it
	''' yields SELECT Code, CompanyCode, Label FROM SupportType WHERE CompanyCode &lt;company
	''' condition&gt; ORDER BY SupportType.Label DESC, SupportType.Code ASC.
	''' </summary>
	Private Function MakeReq() As String
		Dim LoadSelect As String
		Dim NewLoadOrder, BeginOrderBy As String

		Dim B As New GBasic.GBString


		' make select
		LoadSelect = "SELECT Code, CompanyCode, Label"
		LoadSelect = LoadSelect & " FROM SupportType"

		' ConfigCodeToSQLEgal supplies the condition text placed after CompanyCode, and CountReq
		' repeats it so the count matches the listed rows.
		LoadSelect = LoadSelect & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)

		' make limitation
		LoadSelect = LoadSelect & MakeQueryLimit()

		BeginOrderBy = " ORDER BY "

		NewLoadOrder = MakeQueryOrderBy

		MakeReq = LoadSelect & BeginOrderBy & NewLoadOrder
	End Function

	Private Function MakeQueryOrderBy() As String
		Dim LoadOrder As String
		Dim NewLoadOrder As String

		' Case Else covers CCOMPANY and any other header index, all of which sort by CompanyCode.
		Select Case colOrder
			Case CCODE
				NewLoadOrder = "Code"
			Case CLABEL
				NewLoadOrder = "Label"
			Case Else
				NewLoadOrder = "CompanyCode"
		End Select

		' For example, colOrder = CCODE with descOrder true gives "Code DESC", which becomes
		' "SupportType.Code DESC, SupportType.Code ASC".
		NewLoadOrder = NewLoadOrder & IIf(descOrder, " DESC", " ASC")

		NewLoadOrder = NewLoadOrder & ", SupportType.Code ASC" ' secondary

		' Only the primary column gets the table prefix here, because the secondary key already
		' carries it.
		LoadOrder = "SupportType." & NewLoadOrder
		MakeQueryOrderBy = LoadOrder
	End Function

	Private Function MakeQueryLimit() As String
		Dim result As String
		Dim LoadSelect As String
		Dim B As New GBasic.GBString

		LoadSelect = Nothing

		' A blank or whitespace-only filter adds no condition. LoadSelect then stays Nothing,
		' which concatenates as empty text.
		If Trim(GComboFormat.Text) <> "" Then
			B.Value = GComboFormat.Text
            ' The combo text goes through TranslateLikeCriteria before CreateSQLLimitation builds
            ' the condition on SupportType.Code.
            LoadSelect = " AND " & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "SupportType.Code", B.TranslateLikeCriteria(True), False)
		End If

		result = LoadSelect
		MakeQueryLimit = result
	End Function

	''' <summary>
	''' Counts rows with the same FROM, company condition and filter as MakeReq, and returns 0 when
	''' the query reports no records.
	''' </summary>
	Private Function CountReq() As Integer
		Dim lrdoCustomers As GBasic.GMDBResultSet
		Dim sSQL As String
		Dim res As Integer
		Dim HasRecords As Boolean

		lrdoCustomers = Nothing

		sSQL = "SELECT count(*) as Nbr "
		sSQL = sSQL & " FROM SupportType "

		sSQL = sSQL & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)

		sSQL = sSQL & MakeQueryLimit()

        HasRecords = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(sSQL, lrdoCustomers, res)

		If HasRecords Then
			' The result set is closed only on this branch, after the count has been read.
			CountReq = lrdoCustomers.rdoColumns("Nbr").Value
			lrdoCustomers.Close()
		Else
			CountReq = 0
		End If
	End Function

	' close
	Private Sub frmSupportTypeList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' The Cancel value is copied and restored unchanged, so saving the position never cancels
		' the close.
		Dim Cancel As Short = eventArgs.Cancel
		GGlobal.SaveCurRows(232, MyList.RowCount, TL.Bookmark)
		eventArgs.Cancel = Cancel
	End Sub

	Private Sub frmSupportTypeList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		GGlobal.mdiMainForm.MyStatusBar.State(1, "")
	End Sub

	Private Sub GComboFormat_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboFormat.Enter
		' While the filter has focus, pressing Enter runs the list. On leaving it, Enter opens the
		' current row again.
		AcceptButton = CommandList
	End Sub

	Private Sub GComboFormat_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboFormat.Leave
		AcceptButton = cmdOpen
	End Sub

	Private Sub TDBGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
		' A double-click opens a record only when Open is enabled, which needs visible rows and
		' fewer than two selected.
		If cmdOpen.Enabled Then
			cmdOpen.PerformClick()
		End If
	End Sub

	' update visibles objects
	Private Sub UpdateContext()
		If Not formLoaded Then Exit Sub

		' Delete needs the update permission, at least one visible row, no open editor for the
		' current row, and every selected row belonging to the user's company.
		cmdDelete.Enabled = (AllowUpd) And (TL.VisibleRows > 0) And (IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text) Is Nothing) And OwnSupportType()
		cmdNew.Enabled = AllowUpd
		cmdOpen.Enabled = (TL.VisibleRows > 0) And (MyList.SelBookmarks.Count < 2)
		cmdPrint.Enabled = TL.VisibleRows > 0
	End Sub

	' cashier in same company as support type
	Private Function OwnSupportType() As Boolean
		Dim Bookmark As Object
		Dim Code As String
		Dim SupportType As GData.GSupportType

		' The result stays True when nothing is selected, because the loop does not run. It
		' becomes False at the first selected row that is not found or belongs to another company.
		' Each call performs one Find per selected row.
		OwnSupportType = True

		For	Each Bookmark In MyList.SelBookmarks
			Code = TL.Columns(CCODE).CellText(Bookmark)
			SupportType = GData.GSupportType.Find(TL.Columns(CCOMPANY).CellText(Bookmark), Code)
			If SupportType Is Nothing Then
				OwnSupportType = False
				Exit For
			ElseIf GGlobal.UI.Company.Code.Value <> SupportType.CompanyCode Then
				OwnSupportType = False
				Exit For
			End If
		Next
	End Function

	' select event
	Private Sub TDBGrid1_RowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
		' Moving to a row adds it to the selection only while fewer bookmarks are selected than
		' the grid has rows.
		If MyList.SelBookmarks.Count < MyList.RowCount Then
			MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)
		End If
		UpdateContext()
	End Sub

	' select event
	Private Sub TDBGrid1_SelChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
		UpdateContext()
	End Sub

	' sorted by column
	Private Sub TDBGrid1_HeadClick(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Cursor = System.Windows.Forms.Cursors.WaitCursor
		' Clicking the sorted column again toggles direction, while a new column starts ascending.
		' For example, two clicks on Label give Label ASC and then Label DESC.
		If e.ColIndex = colOrder Then
			descOrder = Not descOrder
		Else
			descOrder = False
		End If
		colOrder = e.ColIndex

		' make select
		MyList.Req = MakeReq()

		RefreshList()

        Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub LoadCombo()
		' Fills the filter combo from the support types of the current company.
		GComboFormat.SetItemList(GData.GSupportType.MakeItemList(GGlobal.UI.Company, True))
	End Sub

    Private Sub TDBGrid1_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        ' KeyData divided by &H10000 keeps the modifier bits, so Shift gives 1, Ctrl gives 2 and
        ' Alt gives 4. The value 0 means no modifier, and 2 means Ctrl alone.
        Dim ShiftKey As Short = CShort(e.KeyCode)
        Dim Shift As Short = e.KeyData \ &H10000

        ' Delete with no modifier acts like the Delete button, but only while that button is
        ' enabled.
        If (cmdDelete.Enabled) And (Shift = 0) Then
            If ShiftKey = Keys.Delete Then
                cmdDelete.PerformClick()
            End If
        ElseIf ShiftKey = Keys.A And Shift = 2 Then
            If TL.VisibleRows > 0 Then
                TL.MoveFirst()
                MyList.SelectAllRows()
                UpdateContext()
            End If
        End If
    End Sub
End Class
