' Lists the TableExp records of the current company in a grid driven by a SQL query. When GSelect
' is set, it returns one chosen code to the caller; otherwise it opens, creates and deletes
' records. MakeReq builds the query, RefreshList reloads the grid and returns to the row in
' CurRow, and UpdateContext re-enables buttons after each row or selection change. GSelect must be
' set before the form loads, because LoadMessage and UpdateContext read it.
Partial Friend Class frmTableExpList
    Inherits System.Windows.Forms.Form

    Public GSelect As Boolean
    Public CodeSelected As GBasic.GBString

    ''' <summary>
    ''' Indexes of the texts in message group 17, used for the title, the button captions and the
    ''' column headers.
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
    End Enum


    ''' <summary>
    ''' Wraps TDBGrid1; InitGrid gives it the grid, the query and the column count, and its
    ''' SelBookmarks holds the selected rows.
    ''' </summary>
    Private MyList As GUI.GTDBGrid = New GUI.GTDBGrid
    Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid

	''' <summary>
	''' Column indexes used for both data fields and captions; NBCOL is the column count passed to
	''' MyList.Init.
	''' </summary>
	Private Const CCODE As Short = 0
    Private Const CLABEL As Short = 1
    Private Const CTYPEEXP As Short = 2
    Private Const NBCOL As Short = 3

    ''' <summary>
    ''' Index of the sorted column; any value other than 1 or 2 sorts by Code.
    ''' </summary>
    Private ColOrder As Short
    Private DescOrder As Boolean
    ''' <summary>
    ''' Bookmark of the current row, so RefreshList can move back to it; it is empty at load.
    ''' </summary>
    Private CurRow As String

    Private AllowUpd As Boolean

    Private Sub LoadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(17, 0)
        ' In selection mode the open button takes the EcmdSelect text (5) instead of EcmdOpen (1).
        Me.cmdOpen.Text = GGlobal.MMessage.FindMessage(17, IIf(GSelect, EfrmBatchList.EcmdSelect, EfrmBatchList.EcmdOpen))
        Me.cmdNew.Text = GGlobal.MMessage.FindMessage(17, EfrmBatchList.EcmdNew)
        Me.cmdDelete.Text = GGlobal.MMessage.FindMessage(17, EfrmBatchList.EcmdDelete)
        Me.cmdClose.Text = GGlobal.MMessage.FindMessage(17, EfrmBatchList.EcmdClose)

        Me.TDBGrid1.Columns.Item(CCODE).Caption = GGlobal.MMessage.FindMessage(17, EfrmBatchList.ECCode)
        Me.TDBGrid1.Columns.Item(CLABEL).Caption = GGlobal.MMessage.FindMessage(17, EfrmBatchList.ECLabel)
        Me.TDBGrid1.Columns.Item(CTYPEEXP).Caption = GGlobal.MMessage.FindMessage(17, EfrmBatchList.ECTypeExp)
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim MyTableExp As GTableExp = New GTableExp
        Dim Key As GBasic.GBString = New GBasic.GBString
        Dim Res As Boolean = True
        Dim LruBookmark As Integer

        ' Each selected row is looked up by code within the company and deleted only if
        ' IsDeleteValid accepts it; a refused record leaves Res True and is skipped. The loop
        ' stops at the first failed lookup or delete, the error is shown once, and the list
        ' reloads either way.
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            For Each LruBookmark In MyList.SelBookmarks
                Key.Value = TL.Columns.Item(CCODE).CellText(LruBookmark)
                Res = MyTableExp.Find(GGEXPI.Company.Code, Key)
                If Res = True Then
                    If GGlobal.MTableExp.IsDeleteValid(MyTableExp) Then Res = MyTableExp.Delete(True)
                End If
                If Res = False Then
                    Exit For
                End If
            Next LruBookmark
            If Not Res Then GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "")
            RefreshList()
            Me.Cursor = Cursors.Default
        End If
        UpdateContext()
    End Sub

    Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click

        Dim MyTableExp As GTableExp = New GTableExp
        Cursor = Cursors.WaitCursor
        MyTableExp.Show(Me)
        ' A non-empty code after the editor returns means a record was saved; the rows are scanned
        ' for that code (cell trimmed) so CurRow points at it before RefreshList.
        If MyTableExp.Code.Value <> "" Then
            MyList.Refresh()
            TL.MoveFirst()
            Do While TL.Row <= TL.VisibleRows
                If Trim(TL.Columns.Item(CCODE).CellText(TL.Bookmark)) = MyTableExp.Code.Value Then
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
        Dim MyTableExp As GTableExp = New GTableExp
        Dim Key As GBasic.GBString = New GBasic.GBString
        Dim Res As Boolean

        ' The current row's code is written into CodeSelected.Value, so the caller must have
        ' supplied CodeSelected.
        If GSelect Then
            If TL.VisibleRows > 0 Then
                CodeSelected.Value = TL.Columns.Item(CCODE).Text
                Close()
            End If
        Else
            Cursor = Cursors.WaitCursor
            Key.Value = TL.Columns.Item(CCODE).Text
            ' A failed lookup leaves the list untouched and reports GGEXPI.Error.
            Res = MyTableExp.Find(GGEXPI.Company.Code, Key)
            If Res Then
                MyTableExp.Show(Me)
                RefreshList()
                UpdateContext()
            End If
            Cursor = Cursors.Default
            If Res = False Then
                GUI.GErrorMessage.Display(GGEXPI.Error, True, "")
            End If
        End If
    End Sub

    Private Sub frmTableExpList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' AllowUpd is read once here, before the final UpdateContext.
        AllowUpd = GGEXPI.Cashier.Allow("SEUpdate")

        InitGrid()
        LoadMessage()
        CurRow = ""
        RefreshList()
        Me.MinimumSize = Me.Size
        UpdateContext()
    End Sub

    Public Function MakeReq() As String
        Dim Req As String

        Req = "SELECT Code, Label, TypeExp FROM TableExp"
        ' Nothing follows CompanyCode, so the text from VBtoSQLEgal must supply the comparison.
        Req = Req & " WHERE CompanyCode" & GGEXPI.Company.Code.VBtoSQLEgal
        Req = Req & " ORDER BY "
        ' Example: ColOrder 1 with DescOrder True gives "ORDER BY Label DESC"; ColOrder 0 with
        ' DescOrder False gives "ORDER BY Code ASC".
        Select Case ColOrder
            Case 1
                Req = Req & "Label"
            Case 2
                Req = Req & "TypeExp"
            Case Else
                Req = Req & "Code"
        End Select
        Req = Req & IIf(DescOrder, " DESC", " ASC")

        MakeReq = Req
    End Function

    Private Sub RefreshList()
        ' Any error during reload or repositioning is ignored and the next line runs.
        On Error Resume Next
        MyList.Refresh()
        ' With one row the grid goes to it; otherwise it moves zero rows from the CurRow bookmark.
        If TL.VisibleRows = 1 Then
            TDBGrid1.MoveFirst()
        Else
            TDBGrid1.MoveRelative(0, CurRow)
        End If
    End Sub

    Private Sub frmTableExpList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' A reused instance opens in normal mode unless GSelect is set again.
        GSelect = False
    End Sub

    Private Sub UpdateContext()
        ' Delete needs rows, the update right and normal mode; Open allows at most one selected
        ' row, so a multi-row selection can only be deleted.
        cmdDelete.Enabled = TL.VisibleRows > 0 And AllowUpd And Not GSelect
        cmdNew.Enabled = AllowUpd
        cmdOpen.Enabled = TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2
    End Sub

    Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
        ' Double-click follows the same rule that enables the Open button.
        If cmdOpen.Enabled Then cmdOpen_Click(cmdOpen, New System.EventArgs)
    End Sub

    Private Sub TDBGrid1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        ' The current row joins the selection unless the selection already has as many bookmarks
        ' as the list has rows.
        If MyList.SelBookmarks.Count < MyList.RowCount Then
            MyList.SelBookmarks.Add(TL.Bookmark)
        End If
        CurRow = TDBGrid1.Bookmark
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Cursor = Cursors.WaitCursor
        ' Clicking the sorted column again flips the direction; a new column starts ascending, so
        ' clicking Label twice gives "Label ASC", then "Label DESC".
        If eventArgs.ColIndex = ColOrder Then
            DescOrder = Not DescOrder
        Else
            DescOrder = False
        End If
        ColOrder = eventArgs.ColIndex
        ' The new query is stored before RefreshList calls MyList.Refresh.
        MyList.Req = MakeReq()
        RefreshList()
        Cursor = Cursors.Default

    End Sub

    Private Sub InitGrid()
        Dim Code As GBasic.GMessage = New GBasic.GMessage
        Dim Found As Boolean

        MyList.List = TDBGrid1
        TL = MyList.List

        MyList.Req = MakeReq()
        ' Req must be set before Init.
        MyList.Init(GGEXPI.DSN, NBCOL, 0.3)

        TL.Columns.Item(CCODE).DataField = "Code"
        TL.Columns.Item(CLABEL).DataField = "Label"
        TL.Columns.Item(CTYPEEXP).DataField = "TypeExp"

        TDBGrid1.RecordSelectors = True
        TDBGrid1.AllowRowSelect = True
        ' The literal display indexes 0, 1 and 2 match CCODE, CLABEL and CTYPEEXP.
        TDBGrid1.Splits(0).DisplayColumns(2).AllowSizing = False
        TDBGrid1.Splits(0).DisplayColumns(0).Width = 53
        TDBGrid1.Splits(0).DisplayColumns(1).Width = 267

        With Me.TDBGrid1.Columns.Item(CTYPEEXP)
            ' TypeExp cells show the message-group-14 text for each stored code; messages are
            ' walked until FindNextMessage finds none.
            .ValueItems.Translate = True
            .ValueItems.Validate = True
            Found = GGlobal.MMessage.FindFirstMessage(14, Code)
            While Found
                Dim Val As C1.Win.C1TrueDBGrid.ValueItem = New C1.Win.C1TrueDBGrid.ValueItem()
                Val.Value = Code.Code
                Val.DisplayValue = Code.Message
                .ValueItems.Values.Add(Val)
                Found = GGlobal.MMessage.FindNextMessage(Code)
            End While
        End With
    End Sub

End Class
