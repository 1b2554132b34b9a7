' Provides a dialog for creating or editing an export: its code, label, grouping flag and an
' ordered list of table exports. On load, an empty export code selects create mode; otherwise the
' export's linked table exports are read into XTab, which is bound to the List grid. Add, delete,
' up and down change only XTab and nbList, and each change sets Modify. cmdOK_Click then writes
' everything in one database transaction: it saves the export, unlinks all of its table exports,
' and relinks them in grid order. UpdateContext recomputes which controls are enabled after each
' change.
Imports GUI.GDeclaration
Imports C1.Win.C1TrueDBGrid
Friend Class frmExport
    Inherits System.Windows.Forms.Form

    'Class Attribute
    Public Export As GExport
    ''' <summary>
    ''' In-memory rows shown by List, with column CCODE holding the table export code and CLABEL its
    ''' label; row order is the link order saved by cmdOK_Click.
    ''' </summary>
    Private XTab As New GUI.GXArray
    ''' <summary>
    ''' Number of rows currently held in XTab; every add, delete and button-state decision relies on
    ''' it.
    ''' </summary>
    Private nbList As Short

    Private Enum EfrmExport
        ETitle = 0
        EfraIdentification = 1
        ElblCode = 2
        ElblLabel = 3
        ElblMove = 4
        EcmdAdd = 5
        EcmdDelete = 6
        ECCode = 7
        ECLabel = 8
        EcmdOK = 9
        EcmdCancel = 10
        ENew = 11
        EchkGroupTableExp = 12
        EfraTableExp = 13
    End Enum

    'List control columns
    Private Const CCODE As Short = 0
    Private Const CLABEL As Short = 1
    Private Const NBCOL As Short = 2

    'Class variables
    Private GCreate As Boolean
    ''' <summary>
    ''' Set by every edit and cleared after load and after a successful save; frmExport_Closing asks
    ''' for confirmation while it is set.
    ''' </summary>
    Private Modify As Boolean
    ''' <summary>
    ''' Read once on load from the cashier's "SEUpdate" right; when false, every editing control
    ''' stays disabled.
    ''' </summary>
    Private AllowUpd As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills captions from message group 21; when creating, the title shows message 11 in place of
    ''' the still empty export code.
    ''' </summary>
    Private Sub LoadMessage()

        'Titre de la feuille
        Me.Text = GGlobal.MMessage.FindMessage(21, 0) & " - " & IIf(Export.Code.Value = "", GGlobal.MMessage.FindMessage(21, 11), Export.Code.Value)
        'Cadre Identification
        Me.fraIdentification.Text = GGlobal.MMessage.FindMessage(21, 1)
        Me.lblCode.Text = GGlobal.MMessage.FindMessage(21, 2)
        Me.lblLabel.Text = GGlobal.MMessage.FindMessage(21, 3)
        Me.lblMove.Text = GGlobal.MMessage.FindMessage(21, 4)
        Me.cmdAdd.Text = GGlobal.MMessage.FindMessage(21, 5)
        Me.cmdDelete.Text = GGlobal.MMessage.FindMessage(21, 6)
        Me.chkGroupTableExp.Text = GGlobal.MMessage.FindMessage(21, 12)

        Me.fraTableExp.Text = GGlobal.MMessage.FindMessage(21, 13)

        'List titles
        Me.List.Columns.Item(CCODE).Caption = GGlobal.MMessage.FindMessage(21, 7)
        Me.List.Columns.Item(CLABEL).Caption = GGlobal.MMessage.FindMessage(21, 8)
        '------------------------------------------------------------

        'Bouton Valider et Annuler
        Me.cmdOK.Text = GGlobal.MMessage.FindMessage(21, 9)
        Me.cmdCancel.Text = GGlobal.MMessage.FindMessage(21, 10)

    End Sub

    ''' <summary>
    ''' Opens frmTableExpList in selection mode, which returns the chosen code through the shared
    ''' CodeSelected object; an empty value means nothing was chosen.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click

        Dim currentGTableExp As GTableExp
        Dim CodeSelected As GBasic.GBString
        Dim currentFrmTableExpList As frmTableExpList
        Dim Found As Boolean

        'Condition for adding
        '--------------------
        currentGTableExp = New GTableExp

        'Display table selection list
        CodeSelected = New GBasic.GBString
        currentFrmTableExpList = New frmTableExpList
        currentFrmTableExpList.CodeSelected = CodeSelected
        currentFrmTableExpList.GSelect = True
        currentFrmTableExpList.ShowDialog()

        'if one index is selected
        If CodeSelected.Value <> "" Then
            'Tests Already in table
            Found = currentGTableExp.Find(GGlobal.GGEXPI.Company.Code, CodeSelected)

            ' Find loads the chosen table export for the current company, and a row is appended
            ' only when that lookup succeeds.
            If Found Then
                'Put a default label
                If txtLabel.Text = "" Then
                    txtLabel.Text = currentGTableExp.Label.Value
                End If

                ' The first row creates the array with a single row; later rows are inserted after
                ' calling List.Update so the grid's pending edit is committed before the array
                ' changes shape.
                nbList = nbList + 1
                If nbList <> 1 Then
                    List.Update()
                    XTab.Insert(1, nbList - 1)
                Else
                    XTab.Redim(0, nbList - 1, 0, 1)
                End If
                FillRow(nbList - 1, currentGTableExp)

                ' Selects the new last row; for example, after a third add the bookmark is 2.
                Me.List.Bookmark = nbList - 1
                Me.List.Refresh()

                Call UpdateContext()
                Modify = True

            End If

        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Errors are ignored: the handler jumps to the end, leaving nbList and Modify as far as they
    ''' had got.
    ''' </summary>
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click

        '--------------------------------------------------------------------
        ' Don't delete if there in no line in the array
        '--------------------------------------------------------------------

        On Error GoTo ErrorHandler
        Dim J As Short
        ' J is the selected row index before deletion.
        J = List.Bookmark

        nbList = nbList - 1

        If nbList <> 0 Then
            List.Update()
        End If
        XTab.Delete(1, J)

        ' Selection moves to the previous row, or stays at row 0; deleting row 2 of 3 selects row
        ' 1.
        If nbList > 0 Then
            If J > 0 Then
                List.Bookmark = J - 1
            Else
                List.Bookmark = 0
            End If
        End If
        List.Refresh()

        Call UpdateContext()
        Modify = True

        Exit Sub

ErrorHandler:
    End Sub

    ''' <summary>
    ''' The export is saved first, then all its links are removed, then one link is added per grid
    ''' row; ok carries the first failure through every remaining step.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim i As Short
        Dim ok As Boolean
        Dim currentCCode As GBasic.GBString

        currentCCode = New GBasic.GBString

        ' All writes below are made only when a transaction could be started.
        ok = GGlobal.MDB.BeginTransaction

        'Update of the table group
        '-------------------
        If ok Then
            Export.Label.Value = Me.txtLabel.Text()
            Export.GroupTableExp.Value = (Me.chkGroupTableExp.CheckState = System.Windows.Forms.CheckState.Checked)
            If GCreate Then
                Export.Code.Value = Me.mskCode.Text
                Export.CompanyCode.Value = GGlobal.GGEXPI.Company.Code.Value
                ok = Export.AddNew(False)
            Else
                ok = Export.Update(False)
            End If

            If ok Then
                ok = GGlobal.MExport.UnlinkAllTableExpFromExport(Export, False)
            End If

            If ok Then
                ' Positions are 1-based in grid order: rows with codes A, B and C are linked as
                ' positions 1, 2 and 3.
                For i = 0 To nbList - 1
                    'load the code with the value from the array.
                    currentCCode.Value = XTab.Value(i, CCODE)

                    ok = GGlobal.MExport.LinkTableExpToExport(Export, currentCCode, i + 1, False)
                    If Not ok Then
                        Exit For
                    End If
                Next i
            End If

            ' The transaction is ended with the final success flag.
            Call GGlobal.MDB.EndTransaction(ok)
        End If

        ' On failure the form stays open with its edits and the last recorded error is shown.
        If ok Then
            Modify = False
            Me.Close()
        Else
            GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
        End If

    End Sub

    ''' <summary>
    ''' Order matters here: the create/edit decision and the right check must come before
    ''' UpdateContext, and the grid must be loaded before it is bound in InitGrid.
    ''' </summary>
    Private Sub frmExport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        nbList = 0
        ' Starts with an empty row range because nbList is 0.
        XTab.Redim(0, nbList - 1, 0, 1)
        ' An export without a code is treated as new, which shows mskCode for entering one instead
        ' of the read-only lblCodeValue.
        GCreate = Export.Code.Value = ""
        AllowUpd = GGlobal.GGEXPI.Cashier.Allow("SEUpdate")

        If GCreate Then
            lblCodeValue.Visible = False
        Else
            LoadGrid()
            mskCode.Visible = False
            lblCodeValue.Text = Export.Code.Value
            txtLabel.Text = Export.Label.Value
            chkGroupTableExp.CheckState = IIf(Export.GroupTableExp.Value, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        End If
        Call InitGrid()
        Call LoadMessage()
        Call UpdateContext()
        ' The loaded size becomes the smallest size the form can be resized to.
        Me.MinimumSize = Me.Size
        ' Cleared last because the text and check state assignments above fire change handlers
        ' that set Modify.
        Modify = False
    End Sub

    ''' <summary>
    ''' Recomputes every control's enabled state from the field values, nbList, the selected row and
    ''' AllowUpd.
    ''' </summary>
    Private Sub UpdateContext()

        Dim OK As Boolean

        OK = True
        ' IsFieldValid is given whether each required field is filled, along with that field's
        ' label; in edit mode the code always counts as valid because mskCode is not used.
        OK = OK And GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And mskCode.Text = ""), Me.lblCode)
        OK = OK And GUIGUIGlobal_definst.GU.IsFieldValid(Not (txtLabel.Text = ""), Me.lblLabel)

        'Validate button
        '---------------
        Me.cmdOK.Enabled = OK And AllowUpd

        'Delete button
        '---------------
        Me.cmdDelete.Enabled = nbList > 0 And AllowUpd

        'Add buton
        '---------------
        Me.cmdAdd.Enabled = AllowUpd


        txtLabel.Enabled = AllowUpd

        'Up and down
        '-----------
        If Not IsDBNull(List.Bookmark) Then
            ' Up needs a row above the selection and Down a row below it; with 3 rows and row 2
            ' selected, only Up is enabled.
            cmdUp.Enabled = List.Bookmark > 0 And AllowUpd
            cmdDown.Enabled = List.Bookmark < nbList - 1 And AllowUpd
        End If

        'chkGroupTableExp
        '---------------
        If nbList < 2 Then
            ' Grouping needs at least two table exports, so with 0 or 1 rows the box is forced
            ' unchecked and disabled.
            Me.chkGroupTableExp.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Me.chkGroupTableExp.Enabled = nbList > 1 And AllowUpd

    End Sub

    ''' <summary>
    ''' Walks the export's table exports in the order FindFirstTableExp and FindNextTableExp return
    ''' them, growing XTab by one row before filling each.
    ''' </summary>
    Private Sub LoadGrid()

        Dim Found As Boolean
        Dim currentGTableExp As GTableExp

        currentGTableExp = New GTableExp

        Found = Export.FindFirstTableExp(currentGTableExp)

        While Found

            XTab.Redim(0, nbList, 0, 1)
            FillRow(nbList, currentGTableExp)

            nbList = nbList + 1

            Found = Export.FindNextTableExp(currentGTableExp)

        End While

    End Sub

    ''' <summary>
    ''' Copies the table export's code and label into row i of XTab.
    ''' </summary>
    Private Sub FillRow(ByRef i As Short, ByRef TableExp As GTableExp)

        XTab.Value(i, CCODE) = TableExp.Code.Value
        XTab.Value(i, CLABEL) = TableExp.Label.Value

    End Sub

    Private Sub InitGrid()

        XTab.BindToGrid(List)

        ' Turns off user resizing of the label column.
        List.Splits(0).DisplayColumns(CLABEL).AllowSizing = False
    End Sub

    ''' <summary>
    ''' Swaps the selected row with the one below it and keeps the same item selected; the button is
    ''' enabled only when a row below exists.
    ''' </summary>
    Private Sub cmdDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDown.Click

        Dim i As Short

        i = List.Bookmark
        Call Permut(i, i + 1)
        List.Bookmark = i + 1
        List.Refresh()

        Modify = True

    End Sub

    ''' <summary>
    ''' Mirror of cmdDown_Click, swapping the selected row with the row above it.
    ''' </summary>
    Private Sub cmdUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUp.Click

        Dim i As Short

        i = List.Bookmark
        Call Permut(i - 1, i)
        List.Bookmark = i - 1
        List.Refresh()

        Modify = True

    End Sub

    ''' <summary>
    ''' Swaps both columns of two XTab rows; the grid shows the change only after a refresh.
    ''' </summary>
    Private Sub Permut(ByRef lineA As Short, ByRef lineB As Short)

        Dim currentString As String

        currentString = XTab.Value(lineA, CCODE)
        XTab.Value(lineA, CCODE) = XTab.Value(lineB, CCODE)
        XTab.Value(lineB, CCODE) = currentString
        currentString = XTab.Value(lineA, CLABEL)
        XTab.Value(lineA, CLABEL) = XTab.Value(lineB, CLABEL)
        XTab.Value(lineB, CLABEL) = currentString

    End Sub


    ''' <summary>
    ''' Keeps Up and Down availability in step with the selected row.
    ''' </summary>
    Private Sub List_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles List.RowColChange

        Call UpdateContext()

    End Sub

    ''' <summary>
    ''' Reloads the selected table export by its code and shows it.
    ''' </summary>
    Private Sub List_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List.DoubleClick

        Dim currentGTableExp As GTableExp
        Dim currentCodeExp As GBasic.GBString
        Dim ok As Boolean

        'Condition for adding
        '--------------------
        currentGTableExp = New GTableExp
        currentCodeExp = New GBasic.GBString

        if nbList > 0 then
            Me.Cursor = Cursors.WaitCursor

            currentCodeExp.Value = XTab.Value(List.Bookmark, CCODE)

            ok = currentGTableExp.Find(GGlobal.GGEXPI.Company.Code, currentCodeExp)

            If ok Then
                currentGTableExp.Show(Me)
                ' After Show returns, the row is rewritten from the object so the grid shows its
                ' current code and label.
                FillRow(List.Bookmark, currentGTableExp)
            End If

            Me.Cursor = Cursors.Default

            If Not ok Then
                GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
            End If
        End If

    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change

        Call UpdateContext()
        Modify = True

    End Sub

    Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged

        Call UpdateContext()
        Modify = True

    End Sub

    ''' <summary>
    ''' Shows exactly one of the two group images to match the check state.
    ''' </summary>
    Private Sub chkGroupTableExp_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGroupTableExp.CheckStateChanged

        Modify = True

        'picGroupChecked loading
        picGroupChecked.Visible = chkGroupTableExp.CheckState = System.Windows.Forms.CheckState.Checked

        'picGroupUnchecked loading
        picGroupUnchecked.Visible = chkGroupTableExp.CheckState = System.Windows.Forms.CheckState.Unchecked

        Call UpdateContext()

    End Sub

    ''' <summary>
    ''' Closing with unsaved edits asks for confirmation, and a No answer cancels the close.
    ''' </summary>
    Private Sub frmExport_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Modify And AllowUpd Then
            If GUI.GMessageBox.Display(ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' References are cleared only when the close goes ahead.
        Export = Nothing
        XTab = Nothing
    End Sub
End Class
