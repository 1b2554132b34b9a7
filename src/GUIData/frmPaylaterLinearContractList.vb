''' <summary>
''' Lists linear pay-later contracts from the PaylaterLinear table in a multi-select grid, limited
''' to the company configuration and an optional code typed in the combo, and sorted by whichever
''' column header was last clicked. MakeReq builds the grid's SQL from MakeQueryLimit and
''' MakeQueryOrderBy, and CountReq supplies the row count when the grid reports -1. The print path
''' repeats the same filter and sort in report-formula syntax. Open, New and Create-from pass a
''' contract object to an mdiPaylaterLinearContract editor and then close this list, while Delete
''' removes each selected contract that no editor has open. The sort state is Shared, so it persists
''' across instances, and the current row is saved under key 236 on deactivate and close, then
''' restored by RefreshList.
''' </summary>
Friend Class frmPaylaterLinearContractList
	Inherits System.Windows.Forms.Form
	
	Private Enum ELabel
		ETitle = 0
		EStatus = 1
		ELFrame = 2
		ELContract = 3
	End Enum
	
	''' <summary>
	''' Slots in CrForm.Formulas: cmdPrint_Click fills the first three through these names and slots
	''' 3 to 6 with literal indexes.
	''' </summary>
	Private Enum EReportPaylaterLinearContractList
		ERTitle = 0
		ERTicket = 1
		ERMaxTicket = 2
		EREdit = 3
	End Enum
	
	Private MyForm As New GUI.GForm
	Private MyList As New GUI.GTDBGrid
	''' <summary>
	''' The grid wrapped by MyList, assigned only in Load; UpdateContext checks formLoaded before it
	''' touches TL.
	''' </summary>
	Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Private formLoaded As Boolean = False
	Private StatusMessage As String
	''' <summary>
	''' Grid column positions, matching the Code, CompanyCode, Label order of the SELECT in MakeReq
	''' and the ColIndex values that HeadClick stores in colOrder.
	''' </summary>
	Private Const CCODE As Short = 0
	Private Const CCOMPANY As Short = 1
	Private Const CLABEL As Short = 2
	''' <summary>
	''' Read once in Load from the cashier's "SGDPaylaterLinearUpd" right; it gates New and Delete.
	''' </summary>
	Private AllowUpd As Boolean
	
	''' <summary>
	''' Shared, so the sort column and direction survive closing and reopening the form; the default
	''' is column 0 (Code) ascending.
	''' </summary>
	Private Shared colOrder As Short = 0
	Private Shared descOrder As Boolean = False
	
	
	''' <summary>
	''' Delete needs the update right, at least one visible row, no editor open on the current row,
	''' and ownership of every selected row. Open and Create-from need fewer than two selected
	''' bookmarks.
	''' </summary>
	Private Sub UpdateContext()
		If formLoaded Then
			cmdDelete.Enabled = AllowUpd And TL.VisibleRows > 0 And IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text) Is Nothing And OwnPaylaterLinearContract
			cmdNew.Enabled = AllowUpd
			cmdOpen.Enabled = TL.VisibleRows And (MyList.SelBookmarks.Count < 2)
			cmdNewCopy.Enabled = TL.VisibleRows And (MyList.SelBookmarks.Count < 2)
			cmdPrint.Enabled = TL.VisibleRows > 0
		End If
	End Sub
	
	''' <summary>
	''' Admins pass outright. Otherwise each selected bookmark is looked up. The result stays True
	''' only while every lookup succeeds and each contract found has the current company's code. The
	''' loop exits at the first company mismatch, and an empty selection gives True.
	''' </summary>
	Private Function OwnPaylaterLinearContract() As Boolean
		Dim Value As Boolean
		
		If GGlobal.UI.Cashier.IsAdmin Then
			Value = True
		Else
			Dim OwnPaylaterCon As Boolean = True
			Dim PaylaterLinear As New GData.GPaylaterLinearContract
			Dim Code As New GBasic.GBString
			Dim CompanyCode As New GBasic.GBString
			Dim RowIndex As Object
			
			For Each RowIndex In MyList.SelBookmarks
				Code.Value = TL.Columns(CCODE).CellText(CInt(RowIndex))
				CompanyCode.Value = TL.Columns(CCOMPANY).CellText(CInt(RowIndex))
				' VB's And does not short-circuit, so the lookup runs for every row; once a lookup
				' fails, the flag stays False for the rest of the loop.
				OwnPaylaterCon = GDataGDGlobal_definst.GD.FindPaylaterContract(GData.GDeclaration.ETicketPaylaterContractType.ETPCTLinear, CompanyCode, Code, PaylaterLinear) And OwnPaylaterCon
				If OwnPaylaterCon And GGlobal.UI.Company.Code.Value <> PaylaterLinear.CompanyCode.Value Then
					OwnPaylaterCon = False
					Exit For
				End If
			Next 
			Value = OwnPaylaterCon
		End If
		
		OwnPaylaterLinearContract = Value
	End Function
	
	''' <summary>
	''' Re-running the list after clearing the combo makes the grid drop its code filter.
	''' </summary>
	Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
		GComboContract.Text = ""
		CommandList_Click(CommandList, New System.EventArgs())
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' After confirmation, each selected row is deleted unless an editor has it open. The loop
	''' stops at the first failed lookup or delete and reports GD.Error. LoadCombo runs even when
	''' the user answers No.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim Paylater As GData.GPaylaterLinearContract = Nothing
		Dim Stat As Boolean = True
		Dim Code As New GBasic.GBString
		Dim CompanyCode As New GBasic.GBString
		Dim ErrorMsg As New GUI.GErrorMessage
		Dim MsgBox As New GUI.GMessageBox
		Dim RowIndex As Object
		
		If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
			Me.Cursor = Cursors.WaitCursor
			For Each RowIndex In MyList.SelBookmarks 
				Code.Value = TL.Columns(CCODE).CellText(CInt(RowIndex))
				CompanyCode.Value = TL.Columns(CCOMPANY).CellText(CInt(RowIndex))
				' A row skipped because it is open leaves Stat as it was, so it does not count as
				' a failure.
				If IsOpen(CompanyCode.Value, Code.Value) Is Nothing Then
					Stat = GDataGDGlobal_definst.GD.FindPaylaterContract(GData.GDeclaration.ETicketPaylaterContractType.ETPCTLinear, CompanyCode, Code, Paylater)
					If Stat Then
						Stat = Paylater.Delete(True)
					End If
					If Not Stat Then
						Exit For
					End If
				End If
			Next 
			If Not Stat Then
				GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True)
			End If
			
			' Stores the bookmark under the same key that RefreshList reads, so the cursor returns
			' near its previous position after the reload.
			GGlobal.ChangeCurRows(CStr(236), CStr(TL.Bookmark))
			RefreshList()
			UpdateContext()
			' Rebuilds Req from the current combo text and sort, then refreshes the row count in
			' the status bar.
			CommandList_Click(eventSender, eventArgs)
			Me.Cursor = Cursors.Default
		End If
		LoadCombo()
	End Sub
	
	''' <summary>
	''' The new contract carries the current company code and opens with the same False flag as
	''' Open; this list then closes.
	''' </summary>
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim Contract As GData.GPaylaterLinearContract = New GData.GPaylaterLinearContract
		
		Contract.CompanyCode.Value = GGlobal.UI.Company.Code.Value
		Dim editor As New mdiPaylaterLinearContract
		editor.Init(Contract, False)
		Me.Cursor = Cursors.Default
		editor.Show()
		Me.Close()
	End Sub
	
	''' <summary>
	''' Loads the current row's contract and passes True, the flag that separates this path from
	''' Open. If the lookup fails, nothing happens.
	''' </summary>
	Private Sub cmdNewCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewCopy.Click
		Dim PaylaterLinear As GData.GPaylaterLinearContract = Nothing
		
		If GDataGDGlobal_definst.GD.FindPaylaterContract(GData.GDeclaration.ETicketPaylaterContractType.ETPCTLinear, New GBasic.GBString(TL.Columns(CCOMPANY).Text), New GBasic.GBString(TL.Columns(CCODE).Text), PaylaterLinear) Then
			Dim PaylaterEditor As New mdiPaylaterLinearContract
			PaylaterEditor.Init(PaylaterLinear, True)
			Me.Cursor = Cursors.Default
			PaylaterEditor.Show()
			Me.Close()
		End If
	End Sub
	
	''' <summary>
	''' An editor already open on this company and code is restored and focused instead of being
	''' opened a second time. Both paths close the list; a failed lookup keeps the form open.
	''' </summary>
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Me.Cursor = Cursors.WaitCursor
		Dim Form As Form = IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text)
		If Not Form Is Nothing Then
			Me.Cursor = Cursors.Default
			Form.WindowState = FormWindowState.Normal
			Form.Focus()
			Me.Close()
		Else
			Dim PaylaterLinear As GData.GPaylaterLinearContract = Nothing
			If GDataGDGlobal_definst.GD.FindPaylaterContract(GData.GDeclaration.ETicketPaylaterContractType.ETPCTLinear, New GBasic.GBString(TL.Columns(CCOMPANY).Text), New GBasic.GBString(TL.Columns(CCODE).Text), PaylaterLinear) Then
				Dim PaylaterEditor As New mdiPaylaterLinearContract
				PaylaterEditor.Init(PaylaterLinear, False)
				Me.Cursor = Cursors.Default
				PaylaterEditor.Show()
				Me.Close()
			End If
		End If
	End Sub
	
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		Me.Cursor = Cursors.WaitCursor
		Dim CrForm As New GUI.GReportDoc
		Dim Title As String
		Dim i As Short
		
		Title = GGlobal.MMessage.FindMessage(237, 0) 'Paylater Linear Contract List
		' The criteria suffix is added only when a list item is selected. Typed text with no
		' selected item still filters the report through MakeQueryLimitForReport.
		If Me.GComboContract.SelectedIndex <> - 1 Then
			Title = Title & " " & GBasicGBGlobal_definst.GB.VBtoCR(GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUSelectionCriteria)))
		End If
		
		CrForm.WindowTitle = Title
		CrForm.ReportTitle = Title
		
		' Each formula is written as Name='text', with the text passed through VBtoCR first.
		CrForm.Formulas(EReportPaylaterLinearContractList.ERTitle) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(237, 3)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
		CrForm.Formulas(EReportPaylaterLinearContractList.ERTicket) = "FHRCode='" & GBasicGBGlobal_definst.GB.VBtoCR(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)) & "'"
		CrForm.Formulas(EReportPaylaterLinearContractList.ERMaxTicket) = "FHRLabel='" & GBasicGBGlobal_definst.GB.VBtoCR(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)) & "'"
		CrForm.Formulas(3) = "FPFCopyRight='" & GBasicGBGlobal_definst.GB.VBtoCR(GGPLApplication_definst.GetCopyright) & "'"
		CrForm.Formulas(4) = "FHRTicket='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(237, 1)) & "'"
		CrForm.Formulas(5) = "FHRMaxTicket='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(237, 2)) & "'"
		CrForm.Formulas(6) = "FHRCompany='" & GGlobal.UI.Company.Name.VBtoCR & " (" & GGlobal.UI.Company.Code.VBtoCR & ")'"

		' Passes the company's IsOtherConfigSuppliers flag as text inside the semicolon-separated
		' parameter string.
		CrForm.ParameterFields(0) = "PIsOtherConfigSuppliers;" & GGlobal.UI.Company.IsOtherConfigSuppliers.ToString & ";TRUE"

		' Reuses the grid's company and code filter so the report shows the same rows as the list.
		CrForm.SelectionFormula = MakeQueryLimitForReport()
		
		'---------------------------------------------------------------
		'Sort
		'---------------------------------------------------------------
		i = 0
		' Sort slots are filled in order: one field when sorting by Code, two otherwise.
		For Each Field As String In MakeQueryOrderByForReport()
			CrForm.SortFields(i) = Field
			i += 1
		Next
		
		Dim Report As String = Nothing
		' The report file name comes from the configuration section "PaylaterLinearContractList",
		' key "Report", and is resolved under G7Path.
		GGlobal.Config.ReadString("PaylaterLinearContractList", "Report", "", Report, False)
		CrForm.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & Report
		CrForm.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN _
			& ";UID=" & GBasicGBGlobal_definst.GB.UserName _
			& ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
		
		CrForm.WindowState = FormWindowState.Maximized
		CrForm.Destination = GUI.GReportViewer.DestinationEnum.crptToWindow
		' Set last, after the title, formulas, selection, sort, file and connection are all
		' assigned.
		CrForm.Action = 1
		Me.Cursor = Cursors.Default
	End Sub
	
	''' <summary>
	''' When RowCount is -1, the grid has no count yet, so CountReq runs a separate COUNT with the
	''' same WHERE clause.
	''' </summary>
	Private Sub CommandList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandList.Click
		MyList.Req = MakeReq
		MyList.Refresh()
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq
		End If
		GGlobal.mdiMainForm.MyStatusBar.State(GUI.GDeclaration.EStatusInfo.RowCount, CStr(MyList.RowCount) & " " & StatusMessage)
		UpdateContext()
	End Sub
	
	Private Sub frmPaylaterLinearContractList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		' Static First limits the full load to the first activation; returning from other MDI
		' children keeps the grid as it is. On Error Resume Next ignores errors during this first
		' load.
		Static First As Boolean = True
		If First Then
			First = False
			On Error Resume Next
			Me.Cursor = Cursors.WaitCursor
			RefreshList()
			UpdateContext()
			cmdOpen.Focus()
			Me.Cursor = Cursors.Default
		End If
	End Sub
	
	''' <summary>
	''' Reloads with the Req already set by the caller, then restores the position. With no saved
	''' value it moves to the first row; otherwise it moves to the saved bookmark, and if that move
	''' raises an error, control jumps to AfterLast and moves one row back.
	''' </summary>
	Private Sub RefreshList()
		MyList.Refresh()
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq
		End If
		GGlobal.mdiMainForm.MyStatusBar.State(GUI.GDeclaration.EStatusInfo.RowCount, CStr(MyList.RowCount) & " " & StatusMessage)
		If MyList.RowCount > 0 Then
			If GGlobal.GetCurRows(CStr(236)) = "" Then
				TL.MoveFirst()
			Else
				On Error GoTo AfterLast
				TL.MoveRelative(0, CInt(GGlobal.GetCurRows(CStr(236))))
				' Keeps the successful path from falling through into the AfterLast handler.
				Exit Sub
AfterLast: 
				TL.MovePrevious()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Saves the row count and bookmark under key 236 and clears the status-bar count, so another
	''' form does not show this list's count.
	''' </summary>
	Private Sub frmPaylaterLinearContractList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
		GGlobal.SaveCurRows(CStr(236), MyList.RowCount, CStr(TL.Bookmark))
		GGlobal.mdiMainForm.MyStatusBar.State(GUI.GDeclaration.EStatusInfo.RowCount, "")
	End Sub
	
	''' <summary>
	''' Order matters here. TL must be taken from MyList before columns are configured, Req must be
	''' set before Init loads the grid, and formLoaded is set only after the captions and combo
	''' exist, so UpdateContext can run.
	''' </summary>
	Private Sub frmPaylaterLinearContractList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		MyForm.Frm = Me
		MyForm.CenterScreen()
		
		AllowUpd = GGlobal.UI.Cashier.Allow("SGDPaylaterLinearUpd")
		
		Me.Cursor = Cursors.WaitCursor
		MyList.List = TDBGrid1
		MyList.MultipleSelect = True
		TL = MyList.List
		
		MyList.Req = MakeReq
		MyList.Init(GDataGDGlobal_definst.GD.DSN, 3, 0.3)
		TL.RecordSelectors = True
		TL.AllowRowSelect = True
		TL.Columns(CCODE).DataField = "Code"
		TL.Columns(CCOMPANY).DataField = "CompanyCode"
		TL.Columns(CLABEL).DataField = "Label"
		
		' Only the display column is hidden; it stays bound to CompanyCode, so CellText reads on
		' CCOMPANY still work.
		If Not GGlobal.UI.Company.IsOtherConfigSuppliers Then
			TL.Splits(0).DisplayColumns(CCOMPANY).Visible = False
		End If

		LoadMessage()
		LoadCombo()
		formLoaded = True
		UpdateContext()
		Me.Cursor = Cursors.Default
	End Sub
	
	''' <summary>
	''' Captions come from the global translator and form texts from message group 236.
	''' StatusMessage is appended after the row count in the status bar.
	''' </summary>
	Private Sub LoadMessage()
		TL.Columns(CCODE).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
		TL.Columns(CCOMPANY).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
		TL.Columns(CLABEL).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColLabel)
		
		cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
		cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
		cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
		cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
		cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
		cmdNewCopy.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCreateFrom)
		CommandList.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUList)
		cmdClear.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear)
		
		Me.Text = GGlobal.MMessage.FindMessage(236, 0) 'Title
		StatusMessage = GGlobal.MMessage.FindMessage(236, 1)
		Frame.Text = GGlobal.MMessage.FindMessage(236, 2)
		LabelContract.Text = GGlobal.MMessage.FindMessage(236, 3)
	End Sub
	
	''' <summary>
	''' For example, with Label sorted descending and "AB" typed: SELECT Code, CompanyCode, Label
	''' FROM PaylaterLinear WHERE CompanyCode &lt;company condition&gt; AND &lt;Code limitation&gt;
	''' ORDER BY PaylaterLinear.Label DESC, PaylaterLinear.Code ASC.
	''' </summary>
	Private Function MakeReq() As String
		Dim Req As String = "SELECT Code, CompanyCode, Label" _
			  & " FROM PaylaterLinear" _
			  & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True) _
			  & MakeQueryLimit() _
			  & " ORDER BY " & MakeQueryOrderBy()
		MakeReq = Req
	End Function
	
	''' <summary>
	''' Column 0 maps to Code and 2 to Label; any other index, in practice 1, maps to CompanyCode.
	''' The "PaylaterLinear." prefix is added only to the first term, since the Code tie-breaker is
	''' already qualified.
	''' </summary>
	Private Function MakeQueryOrderBy() As String
		Dim query As String = vbNullString
		
		Select Case colOrder
			Case 0
				query = query & "Code"
			Case 2
				query = query & "Label"
			Case Else
				query = query & "CompanyCode"
		End Select
		
		query = query & IIf(descOrder, " DESC", " ASC")
		
		query = query & ", PaylaterLinear.Code ASC"
		
		MakeQueryOrderBy = "PaylaterLinear." & query
	End Function
	
	''' <summary>
	''' A blank or whitespace-only combo gives an empty string, so no condition is added. Otherwise
	''' CreateSQLLimitation builds an " AND " condition on PaylaterLinear.Code from the combo text.
	''' </summary>
	Private Function MakeQueryLimit() As String
		Dim query As String = vbNullString
		
		If Trim(GComboContract.Text) <> "" Then
			Dim CodeContract As New GBasic.GBString(GComboContract.Text)
			query = query & " AND " & _
				GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "PaylaterLinear.Code", CodeContract.TranslateLikeCriteria(True), False)
		End If
		
		MakeQueryLimit = query
	End Function
	
	''' <summary>
	''' Same column mapping as MakeQueryOrderBy, with +/- for direction. The Code tie-breaker is
	''' added only when the primary field is not Code. For example, column 1 descending gives
	''' "{PaylaterLinear.CompanyCode}-" then "{PaylaterLinear.Code}+".
	''' </summary>
	Private Function MakeQueryOrderByForReport() As GBasic.GGenericCollection(Of String)
		Dim resColl As New GBasic.GGenericCollection(Of String)
		Dim query As String = String.Empty
		
		Select Case colOrder
			Case 0
				query = "{PaylaterLinear.Code}"
			Case 2
				query = "{PaylaterLinear.Label}"
			Case Else
				query = "{PaylaterLinear.CompanyCode}"
		End Select
		
		query = query & IIf(descOrder, "-", "+")
		
		resColl.Add(query)
		If colOrder <> 0 Then resColl.Add("{PaylaterLinear.Code}+")
		Return resColl
	End Function
	
	''' <summary>
	''' The company condition is always present; the Code limitation is added only when the combo
	''' text is not blank, as in MakeQueryLimit.
	''' </summary>
	Private Function MakeQueryLimitForReport() As String
		Dim query As String = String.Empty
		
		query = "{PaylaterLinear.CompanyCode}" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		
		If Trim(GComboContract.Text) <> "" Then
			Dim CodeContract As New GBasic.GBString
			CodeContract.Value = GComboContract.Text
			query = query & " AND " & _
				GBasicGBGlobal_definst.GB.CreateCRLimitation(True, "{PaylaterLinear.Code}", CodeContract.TranslateLikeCRCriteria(True), False)
		End If
		
		MakeQueryLimitForReport = query
	End Function
	
	''' <summary>
	''' Uses the same WHERE clause as MakeReq, without ORDER BY, so it must change whenever the
	''' filter changes. A failed query yields 0.
	''' </summary>
	Private Function CountReq() As Integer
		Dim Req As String
		Dim RC As GBasic.GMDBResultSet = Nothing
		Dim RowAffected As Integer
		Req = "SELECT COUNT(Code) as Nbr"
		Req = Req & " FROM PaylaterLinear"
		Req = Req & " WHERE CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		Req = Req & MakeQueryLimit()
		
		If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Req, RC, RowAffected) Then
			CountReq = RC.rdoColumns("Nbr").Value
			RC.Close()
		Else
			CountReq = 0
		End If
	End Function
	
	Private Sub frmPaylaterLinearContractList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		' Cancel is copied and written back unchanged, so closing is never blocked; the handler
		' only saves the position for the next opening.
		Dim Cancel As Short = eventArgs.Cancel
		GGlobal.SaveCurRows(CStr(236), MyList.RowCount, CStr(TL.Bookmark))
		eventArgs.Cancel = Cancel
	End Sub
	
	Private Sub frmPaylaterLinearContractList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
		GGlobal.mdiMainForm.MyStatusBar.State(GUI.GDeclaration.EStatusInfo.RowCount, "")
	End Sub
	
	''' <summary>
	''' While the combo has focus, Enter runs the List command; elsewhere, Enter opens the current
	''' row.
	''' </summary>
	Private Sub GComboContract_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboContract.Enter
		Me.AcceptButton = CommandList
	End Sub
	
	Private Sub GComboContract_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboContract.Leave
		Me.AcceptButton = cmdOpen
	End Sub

	Private Sub TDBGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
		If cmdOpen.Enabled Then
			cmdOpen.PerformClick()
		End If
	End Sub
	
	''' <summary>
	''' Returns the first open editor whose code and company code match after trimming both sides,
	''' or Nothing. Delete gating, Delete itself and Open all rely on it.
	''' </summary>
	Public Function IsOpen(ByVal companyCode As String, ByVal code As String) As Object
		Dim MDI As Form
		For Each MDI In GGlobal.mdiMainForm.MDIs
			If TypeName(MDI) = "mdiPaylaterLinearContract" Then
				If Trim(CType(MDI, mdiPaylaterLinearContract).PaylaterLinearContractCode) = Trim(code) And Trim(CType(MDI, mdiPaylaterLinearContract).PaylaterLinearContractCompanyCode) = Trim(companyCode) Then
					IsOpen = MDI
					Exit Function
				End If
			End If
		Next 
		IsOpen = Nothing
	End Function
	
	''' <summary>
	''' While not every row is selected, moving to a row adds its bookmark to the selection, so Open
	''' and Delete act on it.
	''' </summary>
	Private Sub TDBGrid1_RowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
		If MyList.SelBookmarks.Count < MyList.RowCount Then
			MyList.SelBookmarks.Add(TL.Bookmark)
		End If
		UpdateContext()
	End Sub
	
	Private Sub TDBGrid1_SelChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Clicking the current sort header toggles the direction, and a different header starts
	''' ascending. For example, while sorted by Code, a click on Label gives Label ASC and a second
	''' click gives Label DESC.
	''' </summary>
	Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
		Me.Cursor = Cursors.WaitCursor
		If e.ColIndex = colOrder Then
			descOrder = Not descOrder
		Else
			descOrder = False
		End If
		colOrder = e.ColIndex
		MyList.Req = MakeReq
		RefreshList()
		Me.Cursor = Cursors.Default
	End Sub
	
	''' <summary>
	''' Lists every contract the company configuration allows, whatever the current combo text.
	''' Delete calls it again so removed codes disappear from the combo.
	''' </summary>
	Private Sub LoadCombo()
		Dim Req As String
		
		Req = "SELECT Code, CompanyCode, Label "
		Req = Req & "FROM PaylaterLinear "
		Req = Req & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		Req = Req & " ORDER BY Code, CompanyCode"
		
		Me.GComboContract.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, Req, "Code", "CompanyCode", "Label"))
	End Sub
	
	Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TDBGrid1.KeyDown
		Dim KeyCode As Short = e.KeyCode
		' Dividing KeyData by &H10000 moves the modifier bits down to VB6 mask values: Shift 1,
		' Ctrl 2, Alt 4. A plain Delete therefore gives 0, and Ctrl alone gives CtrlMask.
		Dim Shift As Short = e.KeyData \ &H10000
		If cmdDelete.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
			cmdDelete.PerformClick()
		ElseIf Shift = Microsoft.VisualBasic.Compatibility.VB6.ShiftConstants.CtrlMask And KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0 Then
			TL.MoveFirst()
			MyList.SelectAllRows()
			UpdateContext()
		End If
	End Sub
End Class
