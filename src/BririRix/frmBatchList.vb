' Lists the current company's batches in a grid and lets the user open, create, run, delete and
' print them. InitGrid binds the grid wrapper MyList to TDBGrid1, keeps TL as a shortcut to that
' grid, and gives MyList the SQL built by MakeReq. RefreshList reloads the grid and moves back to
' the bookmark kept in CurRow. Header clicks change ColOrder and DescOrder, which MakeReq turns
' into the ORDER BY clause. UpdateContext recomputes which buttons are enabled after each action,
' using the visible row count, the selection count and the AllowUpd permission read at load.
Option Strict Off
Option Explicit On

Imports GBasic

Friend Class frmBatchList
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' MyList owns the SQL request and the selected bookmarks; TL is only set in InitGrid, so every
	''' handler that uses TL depends on Load having run first.
	''' </summary>
	Dim MyList As New GUI.GTDBGrid

    Dim TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    ''' <summary>
    ''' Members take consecutive values from 0 and each one is the message index within group 12, so
    ''' inserting a member shifts the caption of every member after it.
    ''' </summary>
    Private Enum EfrmBatchList
        ETitle = 0
        EcmdOpen
        EcmdNew
        EcmdRun
        EcmdDelete
        EcmdClose
        ECCode
        ECLabel
    End Enum

    ' Variables de colonnes

    Const CCODE As Short = 0
    ''' <summary>
    ''' CCODE and CLABEL are both grid column indexes and the values ColOrder is compared against in
    ''' MakeReq.
    ''' </summary>
    Const CLABEL As Short = 1
    Const NBCOL As Short = 2

    ' Tri
    Dim ColOrder As Short  ' Numéro de colonne du tri
    ''' <summary>
    ''' ColOrder starts at 0 (CCODE) and DescOrder at False, so the first query sorts by Code
    ''' ascending.
    ''' </summary>
    Dim DescOrder As Boolean ' Ordre décroissant

    ''' <summary>
    ''' Bookmark of the current row kept as text; RefreshList converts it back with CInt to
    ''' reposition the grid.
    ''' </summary>
    Dim CurRow As String
    ''' <summary>
    ''' Read once in Load; it gates only New and Delete.
    ''' </summary>
    Dim AllowUpd As Boolean ' Can update Batch ?

    Private Sub LoadMessage()
        ' Charge les libellés de la fiche
        ' ---------------------------------------

        Text = GGlobal.MMessage.FindMessage(12, EfrmBatchList.ETitle)
        cmdOpen.Text = GGlobal.MMessage.FindMessage(12, EfrmBatchList.EcmdOpen)
        cmdNew.Text = GGlobal.MMessage.FindMessage(12, EfrmBatchList.EcmdNew)
        cmdRun.Text = GGlobal.MMessage.FindMessage(12, EfrmBatchList.EcmdRun)
        cmdDelete.Text = GGlobal.MMessage.FindMessage(12, EfrmBatchList.EcmdDelete)
        cmdClose.Text = GGlobal.MMessage.FindMessage(12, EfrmBatchList.EcmdClose)
        cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
        ' Columns 0 and 1 are the same indexes as CCODE and CLABEL.
        TDBGrid1.Columns(0).Caption = GGlobal.MMessage.FindMessage(12, EfrmBatchList.ECCode)
        TDBGrid1.Columns(1).Caption = GGlobal.MMessage.FindMessage(12, EfrmBatchList.ECLabel)
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		' Efface l'élemt sélectionné
		' -------------------------------
		
		
        Dim Batch As New GBatch
        Dim Code As New GBString
        ' Starts True so that an empty selection shows no error.
        Dim Delete As Boolean = True
        Dim b As Integer
		
		
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            For Each b In MyList.SelBookmarks

                ' Each code comes from column 0 of a selected row; the same Batch object is reused
                ' for every Find.
                Code.Value = TL.Columns(0).CellText(b)

                Delete = Batch.Find(GGlobal.GGEXPI.Company.Code, Code)
                If Delete Then
                    Delete = Batch.Delete(True)
                End If
                If Delete Then
                    GGlobal.MBatch.ClearHistory(Batch)
                End If
                ' Stops at the first failed find or delete, so rows processed before it stay
                ' deleted; the list is refreshed either way.
                If (Not Delete) Then Exit For
            Next b
            If Not Delete Then
                GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.[Error], True, "")
            End If
            RefreshList()

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

        ' Runs even when the user declines the confirmation.
        UpdateContext()

    End Sub

    Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        ' Crée un nouvel élément
        ' ------------------------------

        Dim Batch As New GBatch


        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Batch.Show(Me)

        ' A new row is only looked for when Code is non-empty after Show; otherwise the list is
        ' left as it was.
        If Batch.Code.Value <> "" Then
            MyList.Refresh()
            TL.MoveFirst()
            ' Walks the visible rows from the first one, looking for the row whose trimmed code
            ' matches, and stores its bookmark so RefreshList lands on the new batch; if no
            ' visible row matches, CurRow keeps its earlier value.
            Do While TL.Row <= TL.VisibleRows
                If Trim(TL.Columns(0).CellText(TL.Bookmark)) = Batch.Code.Value Then
                    CurRow = CStr(TL.Bookmark)
                    Exit Do
                End If
                TL.MoveNext()
            Loop
            RefreshList()
            UpdateContext()
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim Batch As GBatch
        Dim Code As GBString
        Dim OpenBatch As Boolean
       
        Batch = New GBatch
        Code = New GBString
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Ouvre l'élément sélectionné
        Code.Value = TL.Columns(0).Text
        OpenBatch = Batch.Find(GGlobal.GGEXPI.Company.Code, Code)
        If OpenBatch Then
            Batch.Show(Me)
            RefreshList()
            UpdateContext()
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If Not OpenBatch Then
            GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
        End If

    End Sub

    Private Sub cmdRun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRun.Click
        Dim Batch As GBatch
        Dim Code As GBString
        Dim OpenBatch As Boolean
		
		
        Batch = New GBatch
        Code = New GBString
		
        ' Ouvre l'élément sélectionné
        Code.Value = TL.Columns(0).Text
        ' A failed Find here shows no error and leaves the list untouched.
        OpenBatch = Batch.Find(GGlobal.GGEXPI.Company.Code, Code)
		
        If OpenBatch Then
            GGlobal.MBatch.RunNotAutomatic(Batch)
        End If
		
    End Sub

    Private Sub frmBatchList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Initialise la fiche
        ' ---------------------------

        AllowUpd = GGlobal.GGEXPI.Cashier.Allow("SEUpdate")

        InitGrid()

        LoadMessage()

        CurRow = ""
        RefreshList()

        ' The form's designed size becomes its minimum size.
        MinimumSize = Size

        UpdateContext()
    End Sub

    ''' <summary>
    ''' Example: with ColOrder = 1 and DescOrder True the request ends in "ORDER BY Label DESC"; any
    ''' column other than CLABEL sorts by Code.
    ''' </summary>
    Function MakeReq() As String
        ' Make the request for the List
        ' ---------------------------------------------

        MakeReq = "SELECT Code, Label FROM Batch WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal
        MakeReq = MakeReq & " ORDER BY "
        Select Case ColOrder
            Case CLABEL
                MakeReq = MakeReq & "Label"
            Case Else
                MakeReq = MakeReq & "Code"
        End Select

        MakeReq = MakeReq & IIf(DescOrder, " DESC", " ASC")

    End Function

    Private Sub RefreshList()
        ' Rafraîchit la liste
        ' Selon le bookmark courant
        ' ------------------------------
		On Error Resume Next

        MyList.Refresh()
        ' With a single visible row it goes to the first row; otherwise MoveRelative(0, bookmark)
        ' moves to the row saved in CurRow.
        If TL.VisibleRows = 1 Then
            TDBGrid1.MoveFirst()
        Else
            TDBGrid1.MoveRelative(0, CInt(CurRow))
        End If

    End Sub

    ''' <summary>
    ''' Delete needs rows and permission, New needs only permission, Open and Run need rows and at
    ''' most one selected row, Print needs rows.
    ''' </summary>
    Private Sub UpdateContext()
        '---- Context management
        cmdDelete.Enabled = ((TL.VisibleRows > 0) And AllowUpd)
        cmdNew.Enabled = AllowUpd
        cmdOpen.Enabled = ((TL.VisibleRows > 0) And (MyList.SelBookmarks.Count < 2))
		cmdRun.Enabled = ((TL.VisibleRows > 0) And (MyList.SelBookmarks.Count < 2))
        cmdPrint.Enabled = (TL.VisibleRows > 0)
    End Sub

    Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
        ' Goes through the Open button only when it is enabled, so a double-click follows the same
        ' rules.
        If cmdOpen.Enabled Then Call cmdOpen_Click(cmdOpen, New System.EventArgs())
    End Sub

    Private Sub TDBGrid1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange

        ' Maintient un bookmark valide
        If (MyList.SelBookmarks.Count < MyList.RowCount) Then
            MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)
        End If

        CurRow = CStr(TDBGrid1.Bookmark)
        ' Mets à jour le contexte
        UpdateContext()

    End Sub

    Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        ' Mets à jour le contexte
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Clicking the sorted column again flips the direction; clicking another column restarts
        ' in ascending order. Example: after sorting by Code ascending, a click on Code gives Code
        ' descending and a click on Label gives Label ascending.
        If eventArgs.ColIndex = ColOrder Then
            DescOrder = (Not DescOrder)
        Else
            DescOrder = False
        End If

        ColOrder = CShort(eventArgs.ColIndex)

        ' Last Called to Refresh the List
        MyList.Req = MakeReq()
        RefreshList()

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub InitGrid()
        ' Ajoute les colonnes
        ' On pose les formats des colonnes

        MyList.MultipleSelect = True
        ' The grid has to be attached to MyList before TL is read from MyList.List.
        MyList.List = TDBGrid1
        TL = MyList.List
        MyList.Req = MakeReq()

        MyList.Init(GGlobal.GGEXPI.DSN, NBCOL, 0.3)

        ' Record selectors and whole-row selection feed the multi-row SelBookmarks used by Delete
        ' and Print.
        TL.RecordSelectors = True
        TL.AllowRowSelect = True

        TL.Splits(0).DisplayColumns(1).AllowSizing = False

        ' Column Binding
        TL.Columns(CCODE).DataField = "Code"
        TL.Columns(CLABEL).DataField = "Label"

        ' Set Widths (Expressed on Pixels)
        TDBGrid1.Splits(0).DisplayColumns(CCODE).Width = 53
        TDBGrid1.Splits(0).DisplayColumns(CLABEL).Width = 267

    End Sub

    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        Dim Msg As New GMessage
        Dim Label As String
        Dim b As Integer

        Label = ""

        For Each b In MyList.SelBookmarks
            ' Joins the codes of the selected rows with commas, e.g. codes A and B give "A,B"; an
            ' empty selection passes an empty string.
            Label = Label & IIf(Label = "", "", ",") & TL.Columns(0).CellText(b)
        Next b

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        GGlobal.MBatch.PrintBatchTree(Label)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	
End Class
