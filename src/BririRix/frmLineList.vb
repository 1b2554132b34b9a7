' A Windows form that lists the current company's Line records in a grid filled through a GTDBGrid
' wrapper, and lets the user open, create, copy or delete them, or pick one in select mode. On
' load it reads the "SEUpdate" permission, sets up the grid with the query from MakeReq, loads
' captions, fills the list and sets the buttons. Open, New and Create-from each show a GLine and
' then call RefreshList followed by UpdateContext, so the grid and the button states match the
' data. CurRow carries the current bookmark as text between refreshes. GSelect and TypeExpFilter
' are set by the caller before showing the form and are reset on close.
Imports GSDControl
Imports GData
Imports GBasic
Imports GUI
Imports GDeclaration

Friend Class frmLineList
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' When True the form works as a picker: Open becomes Select, writes the chosen code into
	''' CodeSelected and closes, Delete is disabled and MakeReq filters by TypeExpFilter.
	''' </summary>
	Public GSelect As Boolean 'Select a Line
	''' <summary>
	''' cmdOpen assigns its Value without creating it, so the caller must supply an instance before
	''' using select mode.
	''' </summary>
	Public CodeSelected As GBString 'Code Selected for a Line
	
	''' <summary>
	''' A value other than EETNone presets the export type of new lines; the query uses it only in
	''' select mode.
	''' </summary>
	Public TypeExpFilter As GDeclaration.EExportType
	
	Private MyList As New GUI.GTDBGrid
	Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	
	
	''' <summary>
	''' Each value is a message index within message group 18, read by LoadMessage.
	''' </summary>
	Private Enum EfrmBatchList
		ETitle = 0
		EcmdOpen = 1
		EcmdNew = 2
		EcmdDelete = 3
		EcmdClose = 4
		EcmdSelect = 5
		ECCode = 6
		ECLabel = 7
		ECTypeExp = 8
		EcmdCreateFrom = 9
	End Enum
	
	''' <summary>
	''' Grid column indexes, also used as ColOrder values; NBCOL is the column count passed to Init.
	''' </summary>
	Private Const CCODE As Short = 0
	Private Const CLABEL As Short = 1
	Private Const CTYPEEXP As Short = 2
	Private Const NBCOL As Short = 3
	
	Private ColOrder As Short 'Column use to order the list
	Private DescOrder As Boolean 'True for descending
	''' <summary>
	''' Starts empty on load; RefreshList turns it back into a bookmark with CInt.
	''' </summary>
	Private CurRow As String 'Current Row for position when refreshing
	
	Private AllowUpd As Boolean
	
	
	Private Sub LoadMessage()
		Me.Text = MMessage.FindMessage(18, EfrmBatchList.ETitle)
		' The same button is captioned Select (index 5) or Open (index 1), depending on the mode.
		Me.cmdOpen.Text = MMessage.FindMessage(18, IIf(GSelect, EfrmBatchList.EcmdSelect, EfrmBatchList.EcmdOpen))
		Me.cmdNew.Text = MMessage.FindMessage(18, EfrmBatchList.EcmdNew)
		Me.cmdDelete.Text = MMessage.FindMessage(18, EfrmBatchList.EcmdDelete)
		Me.cmdClose.Text = MMessage.FindMessage(18, EfrmBatchList.EcmdClose)
		Me.cmdCreateFrom.Text = MMessage.FindMessage(18, EfrmBatchList.EcmdCreateFrom)
		
		Me.TDBGrid1.Columns.Item(CCODE).Caption = MMessage.FindMessage(18, EfrmBatchList.ECCode)
		Me.TDBGrid1.Columns.Item(CLABEL).Caption = MMessage.FindMessage(18, EfrmBatchList.ECLabel)
		Me.TDBGrid1.Columns.Item(CTYPEEXP).Caption = MMessage.FindMessage(18, EfrmBatchList.ECTypeExp)
		
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	Private Sub cmdCreateFrom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCreateFrom.Click
		Dim MyLine As GLine
		Dim MyCode As GBString
		Dim Ok As Boolean
		
		MyLine = New GLine
		MyCode = New GBString
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' The current row's line is loaded with all its export columns, then its code is blanked
		' before showing it, so the copy keeps the source's settings but has no code.
		MyCode.Value = TL.Columns.Item(CCODE).Text
		Ok = MyLine.Find(GGlobal.GGEXPI.Company.Code, MyCode)
		
		If Ok Then
			MyLine.GetAllColExp()
			MyLine.Code.Value = ""
			MyLine.Show()
			
			Call Me.RefreshList()
			
			Call Me.UpdateContext()
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim MyLine As GLine
		
		MyLine = New GLine
		
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		If Me.TypeExpFilter <> EExportType.EETNone Then
			MyLine.TypeExp = Me.TypeExpFilter
		End If
		
		MyLine.Show()
		
		' Only when a code was entered does it scan the visible rows from the top for that code,
		' storing the matching bookmark in CurRow so the following RefreshList lands on the new
		' line.
		If MyLine.Code.Value <> "" Then
			MyList.Refresh()
			TL.MoveFirst()
			Do While TL.Row <= TL.VisibleRows
				If Trim(TL.Columns.Item(CCODE).CellText(TL.Bookmark)) = MyLine.Code.Value Then
					CurRow = TL.Bookmark
					Exit Do
				End If
				TL.MoveNext()
			Loop 
			
			Call Me.RefreshList()
			
			Call Me.UpdateContext()
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Dim MyLine As GLine
		Dim MyCode As GBString
		Dim Ok As Boolean
		
		MyLine = New GLine
		MyCode = New GBString
		
		If GSelect Then
			' With no rows, nothing is selected and the form stays open.
			If TL.VisibleRows > 0 Then
				CodeSelected.Value = TL.Columns.Item(CCODE).Text
				Me.Close()
			End If
		Else
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			
			MyCode.Value = TL.Columns.Item(CCODE).Text
			Ok = MyLine.Find(GGlobal.GGEXPI.Company.Code, MyCode)
			
			If Ok Then
				MyLine.Show()
				
				Call Me.RefreshList()
				
				Call Me.UpdateContext()
			End If
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
			
			' The error is shown after the cursor is restored.
			If Not Ok Then
				GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
			End If
			
		End If
		
	End Sub
	
	Private Sub frmLineList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.AllowUpd = GGlobal.GGEXPI.Cashier.Allow("SEUpdate")
		
		' InitGrid runs first because it assigns TL, which RefreshList and UpdateContext read.
		Call Me.InitGrid()
		CurRow = ""
		
		Call Me.LoadMessage()
		
		Call Me.RefreshList()
		
		' The size at load becomes the minimum, so the form can only grow.
		Me.MinimumSize = Me.Size
		
		Call Me.UpdateContext()
	End Sub
	
	Public Function MakeReq() As String
		Dim req As String
		
		' Example: with ColOrder = CLABEL and DescOrder True, the query ends with " ORDER BY Label
		' DESC"; index 0 or any other index sorts by Code.
		req = "SELECT Code, Label, TypeExp FROM Line WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
		
		If Me.GSelect Then
			req = req & "AND TypeExp=" & CStr(TypeExpFilter)
			
		End If
		
		req = req & " ORDER BY "
		Select Case ColOrder
			Case CLABEL
				req = req & "Label"
				
			Case CTYPEEXP
				req = req & "TypeExp"
				
			Case Else
				req = req & "Code"
				
		End Select
		
		req = req & IIf(DescOrder, " DESC", " ASC")
		
		MakeReq = req
		
	End Function
	
	Private Sub RefreshList()
		On Error Resume Next
		
		MyList.Refresh()
		
		' With one visible row the grid goes to the first row; otherwise it moves to the bookmark
		' held in CurRow at offset 0, and any error is ignored.
		If TL.VisibleRows = 1 Then
			TDBGrid1.MoveFirst()
		Else
			TDBGrid1.MoveRelative(0, CInt(CurRow))
		End If
		
	End Sub
	
	Private Sub frmLineList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		
		' Clearing both makes the next opening default to normal mode unless the caller sets them
		' again.
		GSelect = False
		TypeExpFilter = EExportType.EETNone
	End Sub
	
	Private Sub UpdateContext()
		' Example: with two rows selected and update rights, Delete stays enabled but Open is
		' disabled, because Open needs fewer than two selected bookmarks.
		Me.cmdDelete.Enabled = (TL.VisibleRows > 0) And Me.AllowUpd And (Not Me.GSelect)
		Me.cmdNew.Enabled = Me.AllowUpd
		Me.cmdCreateFrom.Enabled = Me.AllowUpd And (TL.VisibleRows > 0)
		Me.cmdOpen.Enabled = (TL.VisibleRows > 0) And (Me.MyList.SelBookmarks.Count < 2)
	End Sub
	
	Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
		'Order by the column selected
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' Clicking the same header twice gives ascending, then descending; a different column
		' always starts ascending.
		If eventArgs.ColIndex = ColOrder Then
			'Reverse The order
			DescOrder = Not DescOrder
		Else
			DescOrder = False
		End If
		
		ColOrder = eventArgs.ColIndex
		
		' The query is rebuilt before refreshing, so the new order takes effect.
		MyList.Req = Me.MakeReq()
		
		RefreshList()
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
		
		' Going through the button state applies the same rules as clicking Open or Select.
		If Me.cmdOpen.Enabled Then
			Me.cmdOpen_Click(Me.cmdOpen, New System.EventArgs())
		End If
	End Sub
	
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim MyLine As GLine
		Dim MyCode As GBString
		Dim Ok As Boolean
		Dim Rsp As Short
		Dim ToDelete As Integer
		
		
		MyLine = New GLine
		MyCode = New GBString
		
		Ok = True
		
		' Nothing is deleted unless the user answers Yes.
		Rsp = GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete)
		
		If Rsp = MsgBoxResult.Yes Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			
			' For each selected bookmark, the code cell is read, the line is found and it is
			' deleted only if IsDeleteValid allows; a refused line is skipped without stopping.
			' The first failed find or delete ends the loop, and earlier deletions remain.
			For Each ToDelete In MyList.SelBookmarks
				
				MyCode.Value = TL.Columns.Item(CCODE).CellText(ToDelete)
				
				Ok = MyLine.Find(GGlobal.GGEXPI.Company.Code, MyCode)
				
				If Ok Then
					If MLine.IsDeleteValid(MyLine) Then
						Ok = MyLine.Delete(True)
					End If
				End If
				
				If Not Ok Then
					Exit For
				End If
			Next
			
			If Not Ok Then
				GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "")
			End If
			
			
			Call Me.RefreshList()
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
			
		End If
		
		Call Me.UpdateContext()
		
	End Sub
	
	Private Sub TDBGrid1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
		' The current row is added to the selection while the selection is smaller than the row
		' count, then its bookmark is kept in CurRow.
		If MyList.SelBookmarks.Count < MyList.RowCount Then
			MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)
		End If
		
		CurRow = CStr(TDBGrid1.Bookmark)
		
		Call Me.UpdateContext()
		
	End Sub
	
	Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
		Call Me.UpdateContext()
		
	End Sub
	
	Private Sub InitGrid()
		Dim Ok As Boolean
		Dim Mess As New GMessage
		Dim VItem As C1.Win.C1TrueDBGrid.ValueItem
		Dim TCT As C1.Win.C1TrueDBGrid.C1DataColumn
		
		MyList.List = Me.TDBGrid1
		TL = MyList.List
		
		MyList.Req = Me.MakeReq()
		
		MyList.Init(GGlobal.GGEXPI.DSN, NBCOL, 0.3)
		
		'Adjust columns
		TL.RecordSelectors = True
		TL.AllowRowSelect = True
		TL.Splits.Item(0).DisplayColumns.Item(CTYPEEXP).AllowSizing = False
		
		TL.Columns.Item(CCODE).DataField = "Code"
		TL.Columns.Item(CLABEL).DataField = "Label"
		TL.Columns.Item(CTYPEEXP).DataField = "TypeExp"
		
		TDBGrid1.Splits.Item(0).DisplayColumns.Item(CCODE).Width = 53
		TDBGrid1.Splits.Item(0).DisplayColumns.Item(CLABEL).Width = 267
		
		
		
		'Vt Type Export
		TCT = Me.TDBGrid1.Columns.Item(CTYPEEXP)
		
		' Stored TypeExp codes are translated into display text taken from message group 14, read
		' until FindNextMessage returns False.
		With TCT.ValueItems
			.Translate = True
			.Validate = True
			
			Ok = MMessage.FindFirstMessage(14, Mess)
			Do While Ok
				VItem = New C1.Win.C1TrueDBGrid.ValueItem
				VItem.Value = CStr(Mess.Code)
				VItem.DisplayValue = Mess.Message
				.Values.Add(VItem)
				Ok = MMessage.FindNextMessage(Mess)
			Loop 
			
		End With
		
	End Sub
End Class
