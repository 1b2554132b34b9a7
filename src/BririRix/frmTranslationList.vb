' Lists the current company's translation records (code, label, reference-info code) in a grid,
' either to browse and maintain them or, when GSelect is set before showing, to pick one code into
' CodeSelected with the list filtered by FilterRefInfo. On load it reads the update permission,
' binds the grid through MyList using the SQL from MakeReq, sets the captions and enables buttons
' through UpdateContext. Header clicks change ColOrder and DescOrder and rebuild the query. Open,
' New and Delete work through a GTranslation object and then refresh the list, returning to the
' row kept in CurRow.
Option Strict Off
Option Explicit On
Friend Class frmTranslationList
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Selection mode: the open button becomes a select button, Delete stays disabled, new records
	''' get FilterRefInfo and the query is filtered. It is reset to False on close, so a caller must
	''' set it again before each showing.
	''' </summary>
	Public GSelect As Boolean
	''' <summary>
	''' Receives the chosen code in selection mode; the form only assigns its Value, so the caller
	''' must supply the instance.
	''' </summary>
	Public CodeSelected As GBasic.GBString
	Public FilterRefInfo As GDeclaration.ERefInfoCode
	Private MyList As New GUI.GTDBGrid
	Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	''' <summary>
	''' Column indexes shared by the grid columns, the captions and the sort choice in MakeReq;
	''' NBCOL is the column count passed to MyList.Init.
	''' </summary>
	Private Const CCODE As Short = 0
	Private Const CLABEL As Short = 1
    Private Const CREFINFO As Short = 2
	Private Const NBCOL As Short = 3
	''' <summary>
	''' Current sort column and direction; both start at their defaults, giving Code ascending.
	''' </summary>
	Private ColOrder As Short
	Private DescOrder As Boolean
	''' <summary>
	''' Bookmark of the last current row, kept as text so RefreshList can move back to it; it is
	''' empty right after load.
	''' </summary>
	Private CurRow As String
	Private AllowUpd As Boolean
	''' <summary>
	''' Indexes of the form's texts in the message group passed to FindMessage.
	''' </summary>
	Private Enum EfrmBatchList
		ETitle = 0
		EcmdOpen = 1
		EcmdNew = 2
		EcmdDelete = 3
		EcmdClose = 4
		ECCode = 5
		ECLabel = 6
		ECRefInfo = 7
		EcmdPrint = 8
		EcmdSelect = 9
	End Enum
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	Private Sub LoadMessage()
		Me.Text = GGlobal.MMessage.FindMessage(19, EfrmBatchList.ETitle)
		Me.cmdOpen.Text = GGlobal.MMessage.FindMessage(19, CInt(IIf(GSelect, EfrmBatchList.EcmdSelect, EfrmBatchList.EcmdOpen)))
		Me.cmdNew.Text = GGlobal.MMessage.FindMessage(19, EfrmBatchList.EcmdNew)
		Me.cmdDelete.Text = GGlobal.MMessage.FindMessage(19, EfrmBatchList.EcmdDelete)
		Me.cmdClose.Text = GGlobal.MMessage.FindMessage(19, EfrmBatchList.EcmdClose)
		Me.cmdPrint.Text = GGlobal.MMessage.FindMessage(19, EfrmBatchList.EcmdPrint)
		Me.TDBGrid1.Columns(CCODE).Caption = GGlobal.MMessage.FindMessage(19, EfrmBatchList.ECCode)
		Me.TDBGrid1.Columns(CLABEL).Caption = GGlobal.MMessage.FindMessage(19, EfrmBatchList.ECLabel)
		Me.TDBGrid1.Columns(CREFINFO).Caption = GGlobal.MMessage.FindMessage(19, EfrmBatchList.ECRefInfo)
	End Sub
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	''' <summary>
	''' Deletes every selected row after confirmation, looking each one up by code. A failed lookup
	''' or delete stops the loop and shows the error. A row refused by IsDeleteValid is skipped
	''' silently, because B keeps the True from Find.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim MyTranslation As GTranslation
		Dim Val As GBasic.GBString
		Dim B As Boolean
		Dim I As Integer
        Dim vMsg As GUI.GDeclaration.ETypeMessageBox
		MyTranslation = New GTranslation
		Val = New GBasic.GBString
		B = True
		If GUI.GMessageBox.Display(vMsg) = MsgBoxResult.Yes Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			For	Each I In MyList.SelBookmarks
				Val.Value = TL.Columns(CCODE).CellText(I)
                B = MyTranslation.Find(GGlobal.GGEXPI.Company.Code, Val)
				If B Then
					If GGlobal.MTranslation.IsDeleteValid(MyTranslation) Then
                        B = MyTranslation.Delete(True)
					End If
				End If
				If Not B Then Exit For
			Next I
			If Not B Then GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "")
			RefreshList()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		UpdateContext()
	End Sub
	Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim MyTranslation As GTranslation
		MyTranslation = New GTranslation
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' In selection mode a new record is preset to the filtered reference-info code, so it will
		' appear in this filtered list.
		MyTranslation.RefInfo_Code = CType(IIf(GSelect, FilterRefInfo, GDeclaration.ERefInfoCode.ERINone), GDeclaration.ERefInfoCode)
		MyTranslation.Show()
		' A non-empty code after the detail form closes means a record was created. The scan over
		' visible rows stores its bookmark in CurRow so RefreshList lands on it.
		If MyTranslation.Code.Value <> "" Then
            MyList.Refresh()
            TL.MoveFirst()
            While TL.Row <= TL.VisibleRows
                If Trim(TL.Columns(CCODE).CellText(TL.Bookmark)) = MyTranslation.Code.Value Then
                    CurRow = CStr(TL.Bookmark)
                    Exit While
                End If
                TL.MoveNext()
            End While
			RefreshList()
			UpdateContext()
		End If
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Dim MyTranslation As GTranslation
		Dim Val As GBasic.GBString
		Dim B As Boolean
		MyTranslation = New GTranslation
		Val = New GBasic.GBString
		' Selection mode copies the current row's code and closes without loading the record.
		If GSelect Then
			If TL.VisibleRows > 0 Then
				CodeSelected.Value = TL.Columns(CCODE).Text
				Me.Close()
			End If
		Else
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			Val.Value = TL.Columns(CCODE).Text
            B = MyTranslation.Find(GGlobal.GGEXPI.Company.Code, Val)
			If B Then
				Dim J As Integer
				' Moves this form far above the screen while the detail form is shown, then
				' restores its position.
				J = Me.Top
				Me.Top = -500000
				MyTranslation.Show()
				Me.Top = J
				RefreshList()
				UpdateContext()
			End If
			Me.Cursor = System.Windows.Forms.Cursors.Default
            If Not B Then GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
		End If
	End Sub
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		Dim MyTranslation As GTranslation
		Dim Val As GBasic.GBString
		Dim B As Boolean
		MyTranslation = New GTranslation
		Val = New GBasic.GBString
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Val.Value = TL.Columns(CCODE).Text
        B = MyTranslation.Find(GGlobal.GGEXPI.Company.Code, Val)
		If B Then GGlobal.MTranslation.PrintReport(MyTranslation)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	Private Sub frmTranslationList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.AllowUpd = GGlobal.GGEXPI.Cashier.Allow("SEUpdate")
		InitGrid()
		LoadMessage()
		CurRow = ""
		RefreshList()
		Me.MinimumSize = Me.Size
		UpdateContext()
	End Sub
	''' <summary>
	''' Builds the grid query from the company, the optional filter and the sort state. For example,
	''' with ColOrder = CLABEL and DescOrder = True the query ends in ORDER BY Label DESC; any
	''' unknown column index falls back to Code.
	''' </summary>
	Public Function MakeReq() As String
		Dim S As String
        S = "SELECT Code, Label, RefInfo_Code FROM Translation"
        S = S & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()

		If GSelect Then
			S = S & " AND RefInfo_Code=" & CStr(FilterRefInfo)
		End If
		S = S & " ORDER BY "
		Select Case ColOrder
			Case CLABEL
				S = S & "Label"
            Case CREFINFO
                S = S & "RefInfo_Code"
			Case Else
				S = S & "Code"
		End Select
		S = S & CStr(IIf(DescOrder, " DESC", " ASC"))
		MakeReq = S
	End Function
	Private Sub RefreshList()
        ' At load CurRow is empty, so CInt(CurRow) raises an error; Resume Next skips the move and
        ' leaves the grid where the refresh put it.
        On Error Resume Next
		MyList.Refresh()
		If TL.VisibleRows = 1 Then
			TDBGrid1.MoveFirst()
		Else
			TDBGrid1.MoveRelative(0, CInt(CurRow))
		End If
	End Sub
	Private Sub frmTranslationList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		GSelect = False
	End Sub
	Private Sub UpdateContext()
        ' Delete needs rows, the update permission and browse mode. Open and Print also need at
        ' most one selected row, because they act on a single code.
        cmdDelete.Enabled = TL.VisibleRows > 0 And AllowUpd And Not GSelect
		cmdNew.Enabled = AllowUpd
		cmdOpen.Enabled = TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2
        cmdPrint.Enabled = TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2
	End Sub
	Private Sub TDBGrid1_DblClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
		If cmdOpen.Enabled Then cmdOpen_Click(cmdOpen, New System.EventArgs())
	End Sub
	''' <summary>
	''' Clicking the current sort column flips the direction; clicking another column sorts it
	''' ascending. For example, two clicks on Label give Label ASC, then Label DESC. The query is
	''' rebuilt before the refresh so the new order applies.
	''' </summary>
	Private Sub TDBGrid1_HeadClick(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		If eventArgs.ColIndex = ColOrder Then
			DescOrder = Not DescOrder
		Else
			DescOrder = False
		End If
		ColOrder = CShort(eventArgs.ColIndex)
		MyList.Req = MakeReq
		RefreshList()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

    Private Sub TDBGrid1_RowColChange(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        ' Adds the new current row to the selection unless every row is already selected, and
        ' records it as CurRow for later refreshes.
        If MyList.SelBookmarks.Count < MyList.RowCount Then
            MyList.SelBookmarks.Add(TL.Bookmark)
        End If
        CurRow = CStr(TDBGrid1.Bookmark)
        UpdateContext()
    End Sub

	Private Sub TDBGrid1_SelChange(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
		UpdateContext()
	End Sub
	''' <summary>
	''' Must run before the first RefreshList, since it binds MyList to the grid, sets the query and
	''' connects the columns to the query fields.
	''' </summary>
	Private Sub InitGrid()
		Dim MyMessage As GBasic.GMessage
        Dim B As Boolean
		Dim V As C1.Win.C1TrueDBGrid.ValueItem
		Dim Col As C1.Win.C1TrueDBGrid.C1DataColumn
		MyMessage = New GBasic.GMessage
        MyList.List = TDBGrid1
		TL = MyList.List
		MyList.Req = MakeReq
        MyList.Init(GGlobal.GGEXPI.DSN, NBCOL, 0.3)
		TL.RecordSelectors = True
		TL.AllowRowSelect = True
		TL.Splits(0).DisplayColumns(CREFINFO).AllowSizing = False
		TL.Columns(CCODE).DataField = "Code"
		TL.Columns(CLABEL).DataField = "Label"
		TL.Columns(CREFINFO).DataField = "RefInfo_Code"
		TDBGrid1.RecordSelectors = True
		TDBGrid1.AllowRowSelect = True
		TDBGrid1.Splits(0).DisplayColumns(CREFINFO).AllowSizing = False
		TDBGrid1.Splits(0).DisplayColumns(CCODE).Width = 53
		TDBGrid1.Splits(0).DisplayColumns(CLABEL).Width = 193
		' Fills the reference-info column with value items from the messages enumerated by
		' FindFirstMessage and FindNextMessage. Translate shows each stored code as its message
		' text, and Validate limits entries to the listed codes.
		Col = TDBGrid1.Columns(CREFINFO)
		Col.ValueItems.Translate = True
		Col.ValueItems.Validate = True
        B = GGlobal.MMessage.FindFirstMessage(CShort(0), MyMessage)
		Do While B
			V = New C1.Win.C1TrueDBGrid.ValueItem
			V.Value = CStr(MyMessage.Code)
			V.DisplayValue = MyMessage.Message
			Col.ValueItems.Values.Add(V)
            B = GGlobal.MMessage.FindNextMessage(MyMessage)
        Loop
        Col = Nothing
	End Sub
End Class
