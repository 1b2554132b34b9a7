' Shows the current company's export definitions in a grid and lets the user open, create or
' delete them, or pick one when GSelect is set. Load reads the update permission, binds the grid
' to MyList with the SQL built by MakeReq, sets the captions, then refreshes the list and the
' button states. CurRow keeps the current row's bookmark so each RefreshList returns to it after
' the data reloads. In selection mode Open writes the code into CodeSelected and closes the form,
' and Closed clears GSelect again.
Option Strict Off
Option Explicit On
Friend Class frmExportList
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Members are message indexes within group 16 of FindMessage; ETitle is 0, the index used for
	''' the form title.
	''' </summary>
	Private Enum EfrmBatchList
		ETitle
		EcmdOpen
		EcmdNew
		EcmdDelete
		EcmdClose
		EcmdSelect
		ECCode
		ECLabel
	End Enum
	
	
	Public GSelect As Boolean
	''' <summary>
	''' Declared without New, so the caller must supply an instance before selection mode writes to
	''' it.
	''' </summary>
	Public CodeSelected As GBasic.GBString
	
	Private MyList As New GUI.GTDBGrid
	Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	
	''' <summary>
	''' Grid column indexes, also compared against ColOrder when MakeReq picks the sort column.
	''' </summary>
	Private Const CCODE As Short = 0
	Private Const CLABEL As Short = 1
	Private Const NBCOL As Short = 2
	
	''' <summary>
	''' Starts at 0, so the first load sorts by Code ascending.
	''' </summary>
	Private ColOrder As Short
	Private DescOrder As Boolean
	
	Private CurRow As String
	
	Private AllowUpd As Boolean
	
	Private Sub LoadMessage()
		
		With GGlobal.MMessage
			Me.Text = .FindMessage(16, 0)
			' The caption depends on GSelect, so GSelect must be set before the form loads.
			cmdOpen.Text = .FindMessage(16, IIf(GSelect, frmExportList.EfrmBatchList.EcmdSelect, frmExportList.EfrmBatchList.EcmdOpen))
			cmdNew.Text = .FindMessage(16, EfrmBatchList.EcmdNew)
			cmdDelete.Text = .FindMessage(16, EfrmBatchList.EcmdDelete)
			cmdClose.Text = .FindMessage(16, EfrmBatchList.EcmdClose)
			TDBGrid1.Columns(CCODE).Caption = .FindMessage(16, EfrmBatchList.ECCode)
			TDBGrid1.Columns(CLABEL).Caption = .FindMessage(16, EfrmBatchList.ECLabel)
		End With
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim MyExport As New GExport
		Dim MyCode As New GBasic.GBString()
		Dim Result As Boolean = True
		Dim BokNo As Integer
		
		If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			With MyList
				' Deletes each selected row in turn. It stops at the first failed Find or Delete
				' and reports that error. A row refused by IsDeleteValid leaves Result True, so it
				' is skipped silently and the loop goes on.
				For	Each BokNo In .SelBookmarks
					MyCode.Value = TL.Columns(CCODE).CellText(BokNo)
					Result = MyExport.Find(GGlobal.GGEXPI.Company.Code, MyCode)
					If Result Then
						If GGlobal.MExport.IsDeleteValid(MyExport) Then
							Result = MyExport.Delete(True)
						End If
					End If
					If Not Result Then
						Exit For
					End If
				Next 
				If Not Result Then
					GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "")
				End If
				
				' Refreshes even after a failure, so rows already deleted drop out of the grid.
				Call RefreshList()
			End With
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		Call UpdateContext()
	End Sub
	
	Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim MyExport As New GExport
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		MyExport.Show((Me))
		' A non-empty code after the dialog means a record to locate. The loop walks from the
		' first row and stores the matching bookmark in CurRow, so RefreshList lands on the new
		' record.
		If MyExport.Code.Value <> "" Then
			With TL
				MyList.Refresh()
				.MoveFirst()
				Do While .Row <= .VisibleRows
					If Trim(.Columns(CCODE).CellText(.Bookmark)) = MyExport.Code.Value Then
						CurRow = .Bookmark
						Exit Do
					Else
						.MoveNext()
					End If
				Loop 
				
				Call RefreshList()
				Call UpdateContext()
			End With
		End If
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Dim MyExport As New GExport
		Dim MyCode As New GBasic.GBString()
		Dim Result As Boolean
		
		If GSelect Then
			If TL.VisibleRows > 0 Then
				' Returns the code of the current row rather than of any multiple selection.
				CodeSelected.Value = TL.Columns(CCODE).Text
				Me.Close()
			End If
		Else
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			MyCode.Value = TL.Columns(CCODE).Text
			Result = MyExport.Find(GGlobal.GGEXPI.Company.Code, MyCode)
			If Result Then
				MyExport.Show((Me))
				
				Call RefreshList()
				Call UpdateContext()
			End If
			Me.Cursor = System.Windows.Forms.Cursors.Default
			If Not Result Then
				GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
			End If
		End If
	End Sub
	
	Private Sub frmExportList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		AllowUpd = GGlobal.GGEXPI.Cashier.Allow("SEUpdate")
		
		Call InitGrid()
		Call LoadMessage()
		CurRow = ""
		Call RefreshList()
		Me.MinimumSize = Me.Size
		Call UpdateContext()
	End Sub
	
	Public Function MakeReq() As String
		Dim Req As String
		
		Req = "SELECT Code, Label"
		Req = Req & " FROM Export"
		
		' Limits the list to the current company; VBtoSQLEgal supplies the comparison.
		Req = Req & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal
		
		' For example, ColOrder = 1 with DescOrder True gives "ORDER BY Label DESC"; any other
		' column sorts by Code.
		Req = Req & " ORDER BY "
		Select Case ColOrder
			Case CLABEL
				Req = Req & "Label"
			Case Else
				Req = Req & "Code"
		End Select
		Req = Req & IIf(DescOrder, " DESC", " ASC")
		
		MakeReq = Req
	End Function
	
	Private Sub RefreshList()
		' Errors are ignored, so an empty or stale CurRow leaves the grid where Refresh put it.
		On Error Resume Next
		
		With MyList
			.Refresh()
			If TL.VisibleRows = 1 Then
				TDBGrid1.MoveFirst()
			Else
				TDBGrid1.MoveRelative(0, CurRow)
			End If
		End With
	End Sub
	
	Private Sub frmExportList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		GSelect = False
	End Sub
	
	Private Sub UpdateContext()
		' Delete needs rows, permission and normal mode. Open is disabled once two or more rows
		' are selected.
		cmdDelete.Enabled = (TL.VisibleRows > 0) And AllowUpd And Not GSelect
		cmdNew.Enabled = AllowUpd
		cmdOpen.Enabled = (TL.VisibleRows > 0) And MyList.SelBookmarks.Count < 2
	End Sub
	
	Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
		If cmdOpen.Enabled Then
			Call cmdOpen_Click(cmdOpen, New System.EventArgs())
		End If
	End Sub
	
	Private Sub TDBGrid1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
		With MyList
			' Each row change adds the current bookmark to the selection, until the selection
			' holds every row.
			If .SelBookmarks.Count < .RowCount Then
				.SelBookmarks.Add(TL.Bookmark)
			End If
		End With
		CurRow = TDBGrid1.Bookmark
		Call UpdateContext()
	End Sub
	
	Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
		Call UpdateContext()
	End Sub
	
	Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' Clicking the same header again flips the direction; a different header restarts
		' ascending.
		If eventArgs.ColIndex = ColOrder Then
			DescOrder = Not DescOrder
		Else
			DescOrder = False
		End If
		ColOrder = eventArgs.ColIndex
		' MyList keeps its own copy of the query, so the new ORDER BY takes effect only once it is
		' reassigned before the refresh.
		MyList.Req = MakeReq
		Call RefreshList()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub InitGrid()
		MyList.List = TDBGrid1
		TL = MyList.List
		MyList.Req = MakeReq
		' Connects through the application DSN with NBCOL columns; the grid columns exist only
		' after this call.
		MyList.Init(GGlobal.GGEXPI.DSN, NBCOL, 0.3)
		
		TL.RecordSelectors = True
		TL.AllowRowSelect = True
		
		' Column 1, the label, cannot be resized by the user.
		TL.Splits(0).DisplayColumns(1).AllowSizing = False
		
		TL.Columns(CCODE).DataField = "Code"
		TL.Columns(CLABEL).DataField = "Label"
		
		TDBGrid1.Splits(0).DisplayColumns(0).Width = 53
		TDBGrid1.Splits(0).DisplayColumns(1).Width = 267
	End Sub
End Class
