' Shows the current company's limit records (code and label) in a grid, either for maintenance or,
' when GSelect is set, to pick one code and return it through CodeSelected. On load it reads the
' update permission, binds the grid through InitGrid using the query from MakeReq, sets captions,
' then refreshes and sets button states. Clicking a header rebuilds the query with a new sort
' column and direction. Each action calls RefreshList and then UpdateContext, and CurRow keeps the
' last bookmark so a refresh can return to that row.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmLimitList
	Inherits System.Windows.Forms.Form
    Private MyList As New GUI.GTDBGrid
    Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid

	Public GSelect As Boolean
	Public CodeSelected As GBasic.GBString
	'
	'PRIVATE
	'
	
	Const CCODE As Short = 0
	Const CLABEL As Short = 1
	Const NBCOL As Short = 2
	
	Private ColOrder As Short
	Private DescOrder As Boolean
	Private CurRow As String
	Private AllowUpd As Boolean
	
	
	Private Enum EfrmBatchList
		ETitle = 0
		EcmdOpen = 1
		EcmdNew = 2
		EcmdDelete = 3
		EcmdClose = 4
        EcmdSelect = 5
		ECCode = 6
		ECLabel = 7
	End Enum
	'
	
	
	Private Sub LoadMessage()
        Text = GGlobal.MMessage.FindMessage(20, 0)
        ' In select mode the open button gets the select caption instead of the open one.
        cmdOpen.Text = GGlobal.MMessage.FindMessage(20, IIf(GSelect, EfrmBatchList.EcmdSelect, EfrmBatchList.EcmdOpen))
        cmdNew.Text = GGlobal.MMessage.FindMessage(20, EfrmBatchList.EcmdNew)
        cmdDelete.Text = GGlobal.MMessage.FindMessage(20, EfrmBatchList.EcmdDelete)
        cmdClose.Text = GGlobal.MMessage.FindMessage(20, EfrmBatchList.EcmdClose)
        TDBGrid1.Columns(0).Caption = GGlobal.MMessage.FindMessage(20, EfrmBatchList.ECCode)
        TDBGrid1.Columns(1).Caption = GGlobal.MMessage.FindMessage(20, EfrmBatchList.ECLabel)
    End Sub
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Close()
	End Sub
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		
		Dim MyBatch As New GLimit
		Dim BatchCode As New GBasic.GBString
		Dim Exist As Boolean
		Dim i As Integer
		
        ' Starting at True means a cancelled confirmation or an empty selection reports no error.
        Exist = True
        If GUI.GMessageBox.Display(0) = MsgBoxResult.Yes Then
            Cursor = Cursors.WaitCursor


            ' Selected rows are deleted in turn; the loop stops at the first code not found or
            ' whose delete fails, and that error is shown after the loop. A row refused by
            ' IsDeleteValid is skipped without a message.
            For Each i In MyList.SelBookmarks
                BatchCode.Value = TL.Columns(0).CellText(i)
                Exist = MyBatch.Find(GGlobal.GGEXPI.Company.Code, BatchCode)
                If Exist Then
                    If (GGlobal.MLimit.IsDeleteValid(MyBatch)) Then
                        Exist = MyBatch.Delete(True)
                    End If
                End If
                If Not Exist Then Exit For
            Next

            If Not Exist Then GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "")
            RefreshList()

            Cursor = Cursors.Default
        End If

        UpdateContext()

    End Sub
	Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		
		Dim MyLimit As New GLimit
		
		Cursor = Cursors.WaitCursor
		MyLimit.Show(Me)
		' A non-empty code after Show means a record was saved; the grid is scanned from the top
		' for that code so CurRow points at the new row before RefreshList.
		If MyLimit.Code.Value <> "" Then
			MyList.Refresh()
			TL.MoveFirst()

            ' The scan stops once the row index passes VisibleRows, so the new code is found only
            ' within that many rows.
            Do Until TL.Row > TL.VisibleRows
                If Trim(TL.Columns(0).CellText(TL.Bookmark)) = MyLimit.Code.Value Then
                    CurRow = TL.Bookmark
                    Exit Do
                End If
                TL.MoveNext()
            Loop

			RefreshList()
			UpdateContext()
		End If
		
		Cursor = Cursors.Default
		
	End Sub
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		
		Dim MyBatch As New GLimit
		Dim BatchCode As New GBasic.GBString
		Dim Exist As Boolean
		
		' Select mode closes the form with the current row's code; with an empty grid nothing
		' happens and the form stays open.
		If GSelect Then
			If TL.VisibleRows > 0 Then
				CodeSelected.Value = TL.Columns(0).Text
				Me.Close()
			End If
		Else
			Cursor = System.Windows.Forms.Cursors.WaitCursor
			BatchCode.Value = TL.Columns(0).Text
			Exist = MyBatch.Find(GGlobal.GGEXPI.Company.Code, BatchCode)
			If Exist Then
				MyBatch.Show(Me)
			End If
			RefreshList()
			UpdateContext()
			Cursor = System.Windows.Forms.Cursors.Default
		End If
        
    End Sub

    Private Sub frmLimitList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Cursor = Cursors.WaitCursor

        ' AllowUpd gates the New and Delete buttons in UpdateContext.
        AllowUpd = GGlobal.GGEXPI.Cashier.Allow("SEUpdate")

        InitGrid()
        LoadMessage()

        Refresh()

        RefreshList()
        UpdateContext()

        ' The size after loading becomes the smallest size the user can shrink the form to.
        Me.MinimumSize = Me.Size

        Cursor = Cursors.Default
    End Sub
	Function MakeReq() As String
		Dim SQLstring As String
		
        SQLstring = "SELECT Code, Label"
        SQLstring = SQLstring & " FROM [Limit]"
        SQLstring = SQLstring & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal
        SQLstring = SQLstring & " ORDER BY "


		' ColOrder 1 sorts by Label and any other value sorts by Code, so ColOrder 1 with
		' DescOrder True ends the query with "ORDER BY Label DESC".
		Select Case ColOrder
			Case 1
				SQLstring = SQLstring & "Label"
			Case Else
				SQLstring = SQLstring & "Code"
		End Select
		SQLstring = SQLstring & IIf(DescOrder, " DESC", " ASC")
		MakeReq = SQLstring
	End Function
	Private Sub RefreshList()
		
		' Errors are ignored here, so a CurRow that CInt cannot convert, such as before any row
		' change, just leaves the grid unpositioned.
		On Error Resume Next
		
		MyList.Refresh()
		' With a single row the grid goes straight to it instead of using the saved bookmark.
		If TL.VisibleRows = 1 Then
			TDBGrid1.MoveFirst()
		Else
			TDBGrid1.MoveRelative(0, CInt(CurRow))
		End If
	End Sub
	Private Sub frmLimitList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		GSelect = False
	End Sub
	Private Sub UpdateContext()
		
		' Delete needs rows, permission and maintenance mode; Open needs rows and at most one
		' selected row.
		cmdDelete.Enabled = (TL.VisibleRows > 0) And AllowUpd And Not GSelect
		cmdNew.Enabled = AllowUpd
		cmdOpen.Enabled = (TL.VisibleRows > 0) And MyList.SelBookmarks.Count < 2
		
	End Sub
	Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
		
		If cmdOpen.Enabled = True Then
			cmdOpen_Click(cmdOpen, New System.EventArgs())
		End If
	End Sub
	Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
		
		Cursor = Cursors.WaitCursor
		
		' Clicking the same header again flips the direction, while a different header starts
		' ascending; clicking Label twice gives ASC, then DESC.
		If eventArgs.ColIndex = ColOrder Then
			DescOrder = Not DescOrder
		Else
			DescOrder = False
		End If
		ColOrder = eventArgs.ColIndex
		
		' The query must be rebuilt before RefreshList so the grid reloads with the new order.
		MyList.Req = MakeReq
		RefreshList()
		
		Cursor = Cursors.Default
		
	End Sub
	
	Private Sub TDBGrid1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
		
		' The current row joins the selection unless every row is already selected, and its
		' bookmark becomes CurRow.
		If MyList.SelBookmarks.Count < MyList.RowCount Then
			MyList.SelBookmarks.Add(TL.Bookmark)
		End If
		CurRow = TDBGrid1.Bookmark
		UpdateContext()
	End Sub
	Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
		UpdateContext()
	End Sub
	Private Sub InitGrid()
		
		MyList.List = TDBGrid1
        TL = MyList.List

		MyList.Req = MakeReq
		MyList.Init(GGlobal.GGEXPI.DSN, NBCOL, 0.3)
        TL.RecordSelectors = True
        TL.AllowRowSelect = True

        ' The Label column cannot be resized by the user.
        TL.Splits(0).DisplayColumns(1).AllowSizing = False

        TL.Columns(CCODE).DataField = "Code"
        TL.Columns(CLABEL).DataField = "Label"

		TDBGrid1.Splits(0).DisplayColumns(0).Width = 53
		TDBGrid1.Splits(0).DisplayColumns(1).Width = 267
		
	End Sub
End Class
