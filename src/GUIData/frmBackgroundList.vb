' Lists background records joined with their printer type in a multi-select grid, and lets the
' user open, create, delete or print them. Load binds the grid wrapper to the grid, gives it the
' SQL from MakeReq and maps the grid columns to the query aliases. The first activation fills the
' list through RefreshList. UpdateContext then recomputes which buttons are enabled after every
' selection or row change. The sort column and direction are Shared, so they carry over to the
' next instance of this form. The current row is saved under key "20" on deactivate, close and
' delete, and RefreshList restores it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Friend Class frmBackgroundList
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Message indexes passed to FindMessage. EPGRPrinter follows EPGRLabel and so has the value 5.
	''' </summary>
	Private Enum EBackground
		ERTitle = 0
		EREdit = 1
		EPGRCode = 3
		EPGRLabel = 4
		EPGRPrinter
	End Enum
	
	''' <summary>
	''' ELCaption through ELLabel take the values 0 to 4, and the tooltip constants start at 10.
	''' LoadMessage reads these values from message set 20, while cmdPrint reads them from set 117.
	''' </summary>
	Private Enum ELabel
		'Label Constant for the context menu
		ELCaption
		ELStatus
		ELPrinterCode
		ELCode
		ELLabel
		'ToolTipConstant
		ETTTList = 10
		ETTTOpen
		ETTTNew
		ETTTDelete
		ETTTPrint
		ETTTClose
	End Enum
	
	''' <summary>
	''' Grid column indexes. Column 0 shows the printer label, 1 the code, 2 the company, 3 the
	''' label, and 4 holds the printer code, which Load hides.
	''' </summary>
	Private Const CPRINTERCODE As Short = 4
	Private Const CPRINTERLABEL As Short = 0


	Private Const CCODE As Short = 1
	Private Const CCOMPANY As Short = 2
	Private Const CLABEL As Short = 3

	Dim MyForm As New GUI.GForm
	  Dim MyList As New GUI.GTDBGrid
	Dim TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	
	Dim StatusMessage As String
	Dim ReportSort As String
	
	Dim AllowUpd As Boolean
	Dim formLoaded As Boolean = False
	
	''' <summary>
	''' Shared, so clicking a header also sets the order used by later instances of this form.
	''' </summary>
	Private Shared descOrder As Boolean = False
	''' <summary>
	''' A value of 4 is not matched in MakeReq or MakeQueryOrderByForReport, so it falls to Case
	''' Else and sorts by PrinterType.Label, as column 0 does.
	''' </summary>
	Private Shared colOrder As Short = 4 ' default order by printerLabel
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' Asks for confirmation, then deletes each selected row in turn and stops at the first
	''' failure, which is reported from GD.Error. A row whose editor is open is skipped and leaves
	''' Result as it was.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim MyBackground As New GData.GBackground
		Dim Result As Boolean
		Dim Scode As New GBasic.GBString
		Dim SCompanyCode As New GBasic.GBString
		Dim MyMessageBox As New GUI.GMessageBox
		Dim MyError As New GUI.GErrorMessage
		Dim bmk As Object
		Dim bte As Byte
		
		Result = True
		If GUI.GMessageBox.Display(0) = MsgBoxResult.Yes Then
			
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			For	Each bmk In MyList.SelBookmarks
				
				Scode.Value = TL.Columns(CCODE).CellText(CInt(bmk))
				
				' The printer code is part of the lookup key; CByte fails on text that is not a
				' number from 0 to 255.
				bte = CByte(TL.Columns(CPRINTERCODE).CellText(CInt(bmk)))
				SCompanyCode.Value = TL.Columns(CCOMPANY).CellText(CInt(bmk))
				If IsOpen(SCompanyCode.Value, Scode.Value, CStr(bte)) Is Nothing Then
					Result = GDataGDGlobal_definst.GD.FindBackground(SCompanyCode, bte, Scode, MyBackground)
					If Result Then Result = MyBackground.Delete(True)
				End If
				If Not Result Then
					Exit For
				End If
			Next bmk
			If Not Result Then
				GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True)
			End If
			' Stores the current bookmark so RefreshList can return near this position once the
			' deleted rows are gone.
			GGlobal.ChangeCurRows("20", CStr(TL.Bookmark))
			RefreshList()
			UpdateContext()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		UpdateContext()
	End Sub
	
	
	''' <summary>
	''' Opens an empty editor in create mode and closes the list.
	''' </summary>
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim MyForm As New mdiBackground
		
		
		MyForm.Create = True
		MyForm.Show()
		Me.Close()
	End Sub
	
	
	''' <summary>
	''' Opens the current row. If an editor for the same company, code and printer code already
	''' exists, that editor is restored and focused instead of a second one being made. The list
	''' closes in both cases.
	''' </summary>
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Dim F As System.Windows.Forms.Form
		F = CType(IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text, TL.Columns(CPRINTERCODE).Text), System.Windows.Forms.Form)
		If Not F Is Nothing Then
			Me.Cursor = System.Windows.Forms.Cursors.Default
			F.WindowState = System.Windows.Forms.FormWindowState.Normal
			F.Focus()
			Me.Close()
			Exit Sub
		End If
		Dim MyForm As New mdiBackground
		With MyForm
			.BackGroundCode.Value = TL.Columns(CCODE).Text
			.BackGroundCompanyCode.Value = TL.Columns(CCOMPANY).Text
			.printercode = CByte(TL.Columns(CPRINTERCODE).Text)
			.Create = False
			Me.Cursor = System.Windows.Forms.Cursors.Default
			.Show()
			Me.Close()
		End With
		
	End Sub
	
	''' <summary>
	''' Scans the main window's MDI children for an mdiBackground with the same key and returns the
	''' first match, or Nothing. Codes are compared after Trim, and the printer code is compared as
	''' a number, so "03" matches 3.
	''' </summary>
	Private Function IsOpen(ByVal CompanyCode As String, ByVal Code As String, ByVal printercode As String) As Object
		Dim F As System.Windows.Forms.Form
		For	Each F In GGlobal.mdiMainForm.MDIs
			If TypeName(F) = "mdiBackground" Then
				'Test the key of the mdiForm
				
				If Trim(CType(F, mdiBackground).BackGroundCode.Value) = Trim(Code) And Trim(CType(F, mdiBackground).BackGroundCompanyCode.Value) = Trim(CompanyCode) And CType(F, mdiBackground).printercode = CDbl(printercode) Then
					IsOpen = F
					Exit Function
				End If
			End If
		Next F
		IsOpen = Nothing
	End Function
	
	''' <summary>
	''' Fills the report from message set 117 and the current company, selects rows with the same
	''' company filter as the list, and sorts them as the grid is sorted. The report file name comes
	''' from the BackgroundList/Report config entry.
	''' </summary>
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		Dim NomEtat As String
		Dim Report As New GUI.GReportDoc
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Report.WindowTitle = GGlobal.MMessage.FindMessage(117, EBackground.ERTitle)
		Report.ReportTitle = GGlobal.MMessage.FindMessage(117, EBackground.ERTitle)
		Report.Formulas(0) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(117, EBackground.EREdit)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
		Report.Formulas(1) = "FHRCode='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(117, ELabel.ELCode)) & "'"
		Report.Formulas(2) = "FHRLabel='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(117, ELabel.ELLabel)) & "'"
		Report.Formulas(3) = "FPFCopyRight='" & GBasicGBGlobal_definst.GB.VBtoCR(GGPLApplication_definst.GetCopyright) & "'"
		Report.Formulas(4) = "FHRPrinter='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(117, EBackground.EPGRPrinter)) & "'"
		Report.Formulas(5) = "FHRCompany='" & GGlobal.UI.Company.Name.VBtoCR() & " (" & GGlobal.UI.Company.Code.VBtoCR() & ")'"
		Report.ParameterFields(0) = "PIsOtherConfigSuppliers;" & GGlobal.UI.Company.IsOtherConfigSuppliers().ToString() & ";TRUE"
		Report.SelectionFormula = "{Background.CompanyCode}" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		Dim I As Short = 0
		' Gets one or two sort fields from MakeQueryOrderByForReport, stored at consecutive
		' indexes from 0.
		For Each MySort As String In MakeQueryOrderByForReport()
			Report.SortFields(I) = MySort
			I = I + 1
		Next MySort
		GGlobal.Config.ReadString("BackgroundList", "Report", "", NomEtat, False)
		Report.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & NomEtat
		
		Report.WindowState = System.Windows.Forms.FormWindowState.Maximized
		Report.Destination = GUI.GReportViewer.DestinationEnum.Screen
		Report.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
		Report.Action = 1 ' Print the report
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' The Static flag lets the body run only on the first activation, so returning to this form
	''' does not reload the list.
	''' </summary>
	Private Sub frmBackgroundList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		
		Static XX As Boolean = True
		If XX Then
			XX = False
		Else
			Exit Sub
		End If
		
		' Errors in the loading steps below are ignored, and the cursor is still reset.
		On Error Resume Next
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Me.Refresh()
		RefreshList()
		UpdateContext()
		cmdOpen.Focus()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Reloads the grid and then puts the cursor back on the saved row.
	''' </summary>
	Private Sub RefreshList()
		MyList.Refresh()
		' A RowCount of -1 means the count is unknown, so it is fetched with CountReq.
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq()
		End If
		GGlobal.mdiMainForm.MyStatusBar.State(1, CStr(MyList.RowCount) & " " & StatusMessage)
		If MyList.RowCount > 0 Then
			
			' With no saved position, the first row is selected.
			If GGlobal.GetCurRows("20") = "" Then
				TL.MoveFirst()
			Else
				' If moving to the saved bookmark raises an error, the handler moves to the
				' previous row instead.
				On Error GoTo LocalError
				TL.MoveRelative(0, CInt(GGlobal.GetCurRows("20")))
				Exit Sub
LocalError: 
				TL.MovePrevious()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Saves the row count and bookmark so the position survives switching windows, and clears the
	''' row count from the status bar.
	''' </summary>
	Private Sub frmBackgroundList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
		GGlobal.SaveCurRows("20", CShort(MyList.RowCount), CStr(TL.Bookmark))
		GGlobal.mdiMainForm.MyStatusBar.State(1, "")
	End Sub
	
	
	''' <summary>
	''' Order matters here. MyList.List must be set before TL is read from it, Req before Init, and
	''' the DataField names must match the aliases in MakeReq.
	''' </summary>
	Private Sub frmBackgroundList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		MyForm.Frm = Me
		MyForm.CenterScreen()
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		AllowUpd = GGlobal.UI.Cashier.Allow("SGDBackgroundUpd")
		
		MyList.List = TDBGrid1
		TL = MyList.List
		MyList.MultipleSelect = True
		'UPGRADE_WARNING: Couldn't resolve default property of object MyList.Req. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		MyList.Req = MakeReq()
		'UPGRADE_WARNING: Couldn't resolve default property of object MyList.Init. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		MyList.Init(GDataGDGlobal_definst.GD.DSN, 5, 0.3)
		TL.RecordSelectors = True
		TL.AllowRowSelect = True
		
		TL.Columns(CCODE).DataField = "BCode"
		TL.Columns(CCOMPANY).DataField = "BCompanyCode"
		TL.Columns(CLABEL).DataField = "BLabel"
		TL.Columns(4).DataField = "PTCode"
		TL.Columns(0).DataField = "PTLabel"
		TL.Splits(0).DisplayColumns(4).Visible = False
		' The company column is shown only when the company uses another configuration's
		' suppliers.
		If Not GGlobal.UI.Company.IsOtherConfigSuppliers() Then
			TL.Splits(0).DisplayColumns(CCOMPANY).Visible = False
		End If
		
		LoadIcon()
		LoadMessage()
		' UpdateContext does nothing until this flag is set, because the grid events can fire
		' during loading.
		formLoaded = True
		UpdateContext()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub frmBackgroundList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' Passes Cancel through unchanged; the handler only saves the position.
		Dim Cancel As Short = eventArgs.Cancel
		GGlobal.SaveCurRows("20", CShort(MyList.RowCount), CStr(TL.Bookmark))
		eventArgs.Cancel = Cancel
	End Sub
	
	Private Sub frmBackgroundList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		GGlobal.mdiMainForm.MyStatusBar.State(1, "")
	End Sub
	
	''' <summary>
	''' A double click acts like Open, but only when Open is enabled.
	''' </summary>
	Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
		If cmdOpen.Enabled Then
			cmdOpen.PerformClick()
		End If
	End Sub
	
	Private Sub LoadIcon()
		
		Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ObjectPad-Background")
		
	End Sub
	
	''' <summary>
	''' The title and printer and label captions come from message set 20; the button texts and the
	''' code and company captions come from the global translator.
	''' </summary>
	Private Sub LoadMessage()
		
		Me.Text = GGlobal.MMessage.FindMessage(20, EBackground.ERTitle)
		TL.Columns(CPRINTERLABEL).Caption = GGlobal.MMessage.FindMessage(20, ELabel.ELPrinterCode)
		TL.Columns(CCODE).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
		TL.Columns(CCOMPANY).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
		TL.Columns(CLABEL).Caption = GGlobal.MMessage.FindMessage(20, EBackground.EPGRLabel)
		
		
		cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
		cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
		cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
		cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
		cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
		StatusMessage = GGlobal.MMessage.FindMessage(20, ELabel.ELStatus)
	End Sub
	
	''' <summary>
	''' Joins Background to PrinterType, filters by the company configuration, and sorts by the
	''' clicked column with Background.Code ascending as a tie-breaker. For example, colOrder 3 with
	''' descOrder True gives "ORDER BY Background.Label DESC ,Background.Code ASC". ReportSort gets
	''' the same first key without the tie-breaker.
	''' </summary>
	Private Function MakeReq() As String
		Dim SQL As String
		
		SQL = "SELECT PrinterType.Label As PTLabel, Background.PrinterType_Code as PTCode"
		SQL = SQL & ", Background.Code As BCode, Background.CompanyCode As BCompanyCode, Background.Label As BLabel"
		SQL = SQL & " FROM Background ,PrinterType"
		
		'Qualifier
		SQL = SQL & " WHERE Background.CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		
		SQL = SQL & " AND Background.PrinterType_Code= PrinterType.Code"
		
		
		SQL = SQL & " ORDER BY "
		Select Case colOrder
			Case CCODE
				SQL = SQL & "Background.Code"
				ReportSort = "Background.Code"
			Case CLABEL
				SQL = SQL & "Background.Label"
				ReportSort = "Background.Label"
			Case CCOMPANY
				SQL = SQL & "Background.CompanyCode"
				ReportSort = "Background.CompanyCode"
			Case Else
				SQL = SQL & "PrinterType.Label"
				ReportSort = "PrinterType.Label"
		End Select
		
		SQL = SQL & IIf(descOrder, " DESC", " ASC")
		SQL = SQL & " ,Background.Code ASC"
		ReportSort = ReportSort & IIf(descOrder, " DESC", " ASC")
		
		MakeReq = SQL
		
	End Function
	
	''' <summary>
	''' Builds report sort fields in {Table.Field} form with a + or - suffix. Sorting by code
	''' descending (colOrder 1) gives only "{Background.Code}-". Any other column adds
	''' "{Background.Code}+" as a second key.
	''' </summary>
	Private Function MakeQueryOrderByForReport() As GBasic.GGenericCollection(Of String)
		Dim Sortfield As String
		
		MakeQueryOrderByForReport = New GBasic.GGenericCollection(Of String)
		
		Select Case colOrder
			Case CCODE
				Sortfield = "{Background.Code}"
			Case CLABEL
				Sortfield = "{Background.Label}"
			Case CCOMPANY
				Sortfield = "{Background.CompanyCode}"
			Case Else
				Sortfield = "{PrinterType.Label}"
		End Select
		Sortfield &= IIf(descOrder, "-", "+")
		MakeQueryOrderByForReport.Add(Sortfield)
		If colOrder <> CCODE Then MakeQueryOrderByForReport.Add("{Background.Code}+")
		
	End Function
	
	''' <summary>
	''' Uses the same FROM and WHERE as MakeReq, so the count matches the rows listed. It returns 0
	''' when the query fails.
	''' </summary>
	Private Function CountReq() As Integer
		Dim Result As Boolean
		Dim Rs As GBasic.GMDBResultSet
		Dim SQL As String
		
		Rs = Nothing
		SQL = "SELECT count(*) as Nbr "
		SQL = SQL & " FROM Background ,PrinterType "
		
		'Qualifier
		SQL = SQL & " WHERE Background.CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		
		SQL = SQL & " AND Background.PrinterType_Code= PrinterType.Code "
		
		'ToExecute
		Result = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQL, Rs)
		
		If Result Then
			CountReq = CInt(Rs.rdoColumns("Nbr").Value)
			Rs.Close()
		Else
			CountReq = 0
		End If
	End Function
	
	''' <summary>
	''' Delete needs update rights, visible rows, no open editor for the current row, and ownership
	''' of every selected row. Open is allowed only when fewer than two rows are selected.
	''' </summary>
	Private Sub UpdateContext()
		If formLoaded Then
			cmdDelete.Enabled = AllowUpd And TL.VisibleRows > 0 And IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text, TL.Columns(CPRINTERCODE).Text) Is Nothing And OwnBackground()
			cmdOpen.Enabled = TL.VisibleRows > 0 And MyList.SelBookmarks.Count() < 2
			cmdPrint.Enabled = TL.VisibleRows > 0
			cmdNew.Enabled = AllowUpd
		End If
	End Sub
	
	''' <summary>
	''' Admins always pass. Otherwise every selected row must be found and belong to the current
	''' company, and the loop stops at the first row that fails. An empty selection returns True.
	''' </summary>
	Private Function OwnBackground() As Boolean
		If GGlobal.UI.Cashier.IsAdmin() Then
			OwnBackground = True
			Exit Function
		End If
		Dim Result As Boolean = True
		Dim MyBackground As New GData.GBackground
		Dim Scode As New GBasic.GBString
		Dim SCompanyCode As New GBasic.GBString
		
		For Each bmk As Object In MyList.SelBookmarks
			Scode.Value = TL.Columns(CCODE).CellText(CInt(bmk))
			SCompanyCode.Value = TL.Columns(CCOMPANY).CellText(CInt(bmk))
			
			Dim bte As Byte
			'UPGRADE_WARNING: Couldn't resolve default property of object bmk. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			bte = CByte(TL.Columns(CPRINTERCODE).CellText(CInt(bmk)))
			
			Result = GDataGDGlobal_definst.GD.FindBackground(SCompanyCode, bte, Scode, MyBackground)
			If Not Result Then Exit For
			' A row shared from another company's configuration fails here, so it cannot be
			' deleted from this company.
			If Result And GGlobal.UI.Company.Code.Value <> MyBackground.CompanyCode.Value Then
				Result = False
				GoTo OverBackground
			End If
		Next bmk
OverBackground: 
		OwnBackground = Result
	End Function
	
	''' <summary>
	''' Moving to a row adds it to the selection unless every row is already selected.
	''' </summary>
	Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
		If MyList.SelBookmarks.Count < MyList.RowCount Then
			MyList.SelBookmarks.Add(TL.Bookmark)
		End If
		UpdateContext()
	End Sub
	
	Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Clicking the sorted column again flips the direction; clicking another column sorts it
	''' ascending. The query is then rebuilt and the list reloaded.
	''' </summary>
	Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		If e.ColIndex = colOrder Then
			descOrder = Not descOrder
		Else
			descOrder = False
		End If
		colOrder = e.ColIndex
		'UPGRADE_WARNING: Couldn't resolve default property of object MyList.Req. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		MyList.Req = MakeReq()
		RefreshList()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
		Dim KeyCode As Short = e.KeyCode
		' Dividing KeyData by &H10000 keeps the modifier bits: Shift gives 1, Control 2 and Alt 4.
		' For Ctrl+A, KeyData is &H20041, so the result is 2.
		Dim Shift As Short = CShort(e.KeyData \ &H10000)
		
		
		' Delete with no modifier acts like the Delete button, but only when that button is
		' enabled.
		If cmdDelete.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
			cmdDelete.PerformClick()
		Else
			' Ctrl+A selects all rows and then updates the buttons for the new selection.
			If Shift = 2 And KeyCode = System.Windows.Forms.Keys.A Then
				If TL.VisibleRows > 0 Then
					TL.MoveFirst()
					MyList.SelectAllRows()
					UpdateContext()
				End If
			End If
		End If
	End Sub
End Class
