' Edits one GLimit record and its list of criteria in a dialog, showing the criteria in a grid
' bound to an in-memory array. On load the form chooses between creating (empty code) and editing,
' fills the array from Limit.CriteriaList, then sets control texts, configures the grid and
' enables buttons. Add, Delete and Open change the criteria collection and the array together, so
' array row i always matches collection item i + 1. OK saves the limit, deletes its stored
' criteria and re-adds each one in a single transaction. The caller must set Limit before the form
' loads.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Imports GUIIxnorel.LorravoGlobal_definst
Imports GUI.GUIGlobal_definst
Imports GDeclaration
Friend Class frmLimit
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be assigned before Load runs, since Load reads Limit.Code at once; Closing sets it to
    ''' Nothing.
    ''' </summary>
    Public Limit As GLimit

    ''' <summary>
    ''' Zero-based rows by NBCOL columns, bound to the grid in InitGrid; row i mirrors the one-based
    ''' Limit.CriteriaList.Item(i + 1).
    ''' </summary>
    Private XTab As New GUI.GXArray

    ''' <summary>
    ''' Row count of XTab, kept equal to CriteriaList.Count by add and delete; UpdateContext uses it
    ''' to enable Delete and Open.
    ''' </summary>
    Private nbList As Short
    ''' <summary>
    ''' Column indexes shared by XTab and the grid.
    ''' </summary>
    Private Const CCRITERIA As Short = 0
    Private Const CCOMPARISON As Short = 1
    Private Const CVAL As Short = 2
    Private Const NBCOL As Short = 3

    ''' <summary>
    ''' GCreate is true when the form opened with an empty code; Modify is set by any edit and
    ''' cleared by a successful save; AllowUpd holds the cashier's "SEUpdate" right and gates every
    ''' editing control.
    ''' </summary>
    Private GCreate As Boolean
    Private Modify As Boolean
    Private AllowUpd As Boolean

    ''' <summary>
    ''' Each value is a message index within message group 24, read by LoadMessage.
    ''' </summary>
    Private Enum EfrmExport
        ETitle = 0
        EfraIdentification = 1
        ElblCode = 2
        ElblLabel = 3
        ENew = 4
        EcmdAdd = 5
        EcmdDelete = 6
        ECCriteria = 7
        ECVal = 8
        EcmdOK = 9
        EcmdCancel = 10
        EcmdOpen = 11
        EtabComment = 12
        EtabParam = 13
    End Enum
    Private Const TABPARAM As Short = 0
    Private Const TABCOMMENT As Short = 1

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub LoadMessage()
        ' The title becomes "<title> - <new>" for an empty code, otherwise "<title> - <code>".
        Me.Text = GGlobal.MMessage.FindMessage(24, EfrmExport.ETitle) & " - " & VB.IIf(Limit.Code.Value = "", GGlobal.MMessage.FindMessage(24, EfrmExport.ENew), Limit.Code.Value)
        Me.fraIdentification.Text = GGlobal.MMessage.FindMessage(24, EfrmExport.EfraIdentification)
        Me.lblCode.Text = GGlobal.MMessage.FindMessage(24, EfrmExport.ElblCode)
        Me.lblLabel.Text = GGlobal.MMessage.FindMessage(24, EfrmExport.ElblLabel)
        Me.cmdAdd.Text = GGlobal.MMessage.FindMessage(24, EfrmExport.EcmdAdd)
        Me.cmdDelete.Text = GGlobal.MMessage.FindMessage(24, EfrmExport.EcmdDelete)
        Me.List.Columns.Item(CCRITERIA).Caption = GGlobal.MMessage.FindMessage(24, EfrmExport.ECCriteria)
        Me.List.Columns.Item(CVAL).Caption = GGlobal.MMessage.FindMessage(24, EfrmExport.ECVal)
        Me.SSTab1.TabPages.Item(TABCOMMENT).Text = GGlobal.MMessage.FindMessage(24, EfrmExport.EtabComment)
        Me.SSTab1.TabPages.Item(TABPARAM).Text = GGlobal.MMessage.FindMessage(24, EfrmExport.EtabParam)
        Me.cmdOK.Text = GGlobal.MMessage.FindMessage(24, EfrmExport.EcmdOK)
        Me.cmdCancel.Text = GGlobal.MMessage.FindMessage(24, EfrmExport.EcmdCancel)
        Me.cmdOpen.Text = GGlobal.MMessage.FindMessage(24, EfrmExport.EcmdOpen)

        Me.lblComment.Text = GGlobal.MMsg.GetGlobalMessage(EGlobalMessage.EGMComment, False)
    End Sub

    ''' <summary>
    ''' Bookmark is the zero-based grid row, so + 1 selects the collection item. The row is redrawn
    ''' and the form marked modified only when the criterion's own editor reports a change.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click

        If (nbList > 0) Then

            Limit.CriteriaList.Item((List.Bookmark + 1)).Show()

            If (Limit.CriteriaList.Item((List.Bookmark + 1)).Modified) Then

                FillGridLine(CShort(List.Bookmark))
                List.Refresh()

                Modify = True

            End If

        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        ' Any error jumps to L0, ending the handler without running the remaining steps.
        On Error GoTo L0

        Dim Index As Short

        Index = List.Bookmark
        ' The count drops before removal, and List.Update is skipped when the last row is going
        ' away.
        nbList = nbList - 1

        If nbList <> 0 Then
            List.Update()
        End If

        ' The same entry leaves both stores: collection item Index + 1 and array row Index.
        Limit.CriteriaList.Remove(Index + 1)
        XTab.Delete(1, Index)

        ' Selection moves to the row above; deleting row 2 selects row 1, and deleting row 0 keeps
        ' row 0.
        If nbList > 0 Then
            If Index > 0 Then
                List.Bookmark = Index - 1
            Else
                List.Bookmark = 0
            End If
        End If

        List.Refresh()

        UpdateContext()
        Modify = True

        Exit Sub
L0:
    End Sub

    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click

        Dim CriteriaN As GLimitCriteria

        Dim Rst As Boolean

        ' A new criterion starts as a payment-type criterion with its reference data looked up
        ' before its editor opens.
        CriteriaN = New GLimitCriteria
        CriteriaN.Criteria = ERefCriteria.ERCPaymentType
        CriteriaN.RefCriteria = New GRefCriteria

        Rst = CriteriaN.RefCriteria.Find(ERefCriteria.ERCPaymentType)

        CriteriaN.Show()

        ' An empty company code after the editor closes means nothing was confirmed, so the
        ' criterion is dropped.
        If CriteriaN.CompanyCode.Value <> "" Then

            Limit.CriteriaList.Add(CriteriaN, Nothing, Nothing, Nothing)
            AddGridLine()

            UpdateContext()
            Modify = True

        End If

    End Sub

    ''' <summary>
    ''' Appends a grid row for the last collection item. The first row needs Redim because the array
    ''' may have no rows; later rows are inserted at the end, e.g. with two rows nbList becomes 3
    ''' and row 2 is filled from item 3.
    ''' </summary>
    Private Sub AddGridLine()
        nbList = nbList + 1

        If nbList = 1 Then
            XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
        Else
            List.Update()
            XTab.Insert(1, nbList - 1)
        End If

        FillGridLine(nbList - 1)
        List.Bookmark = nbList - 1
        List.Refresh()

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim i As Short
        Dim Rst As Boolean

        ' Commits any pending grid edit before values are read.
        Me.List.Update()

        ' Rst carries success through each step, so every later write is skipped after the first
        ' failure, and EndTransaction(Rst) receives the final outcome.
        Rst = GGlobal.MDB.BeginTransaction()
        If Rst Then
            Limit.Label.Value = txtLabel.Text
            Limit.Comment.Value = txtComment.Text
            ' Company and code are set only on creation; an existing limit keeps its key.
            If GCreate Then
                Limit.CompanyCode.Value = GGlobal.GGEXPI.Company.Code.Value
                Limit.Code.Value = Me.mskCode.Text

                Rst = Limit.AddNew(False)
            Else
                Rst = Limit.Update(False)
            End If

        End If

        ' Stored criteria are replaced rather than compared: all are deleted, then every criterion
        ' in the collection is added again under the limit's code.
        If Rst Then Rst = GGlobal.MLimitCriteria.DeleteAllCriteriaFromLimit(Limit, False)

        If Rst Then
            For i = 1 To Limit.CriteriaList.Count
                Limit.CriteriaList.Item(i).Limit_Code.Value = Limit.Code.Value
                Rst = GGlobal.MLimitCriteria.AddNew(Limit.CriteriaList.Item(i), False)
                If Not Rst Then Exit For
            Next i
        End If

        GGlobal.MDB.EndTransaction(Rst)

        ' On failure the form stays open with Modify still set, so the user can retry.
        If Rst Then
            Modify = False
            Call Me.Close()
        Else
            GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True)
        End If

    End Sub

    Private Sub frmLimit_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim Rst As Boolean

        nbList = 0
        Rst = True

        ' An empty code means a new limit whose code is typed into mskCode; an existing limit's
        ' code is shown read-only in lblCodeValue.
        GCreate = (Limit.Code.Value = "")

        AllowUpd = GGlobal.GGEXPI.Cashier.Allow("SEUpdate")

        If GCreate Then

            lblCodeValue.Visible = False

        Else

            ' Must run before LoadGrid, which reads the collection filled here.
            Rst = Limit.GetAllCriteria()

            mskCode.Visible = False

            lblCodeValue.Text = Limit.Code.Value

            txtLabel.Text = Limit.Label.Value
            txtComment.Text = Limit.Comment.Value

        End If

        LoadGrid()

        LoadMessage()

        InitGrid()

        UpdateContext()

        Me.MinimumSize = Me.Size

        ' Cleared after the text boxes are filled, because their change handlers set it during
        ' load.
        Modify = False

        ' A failed criteria load still opens the form, then shows the error.
        If Not Rst Then GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")

    End Sub

    ''' <summary>
    ''' The comparison column translates stored numeric codes into texts from message group 4; the
    ''' value column translates "SYS_LIMIT" plus a code into texts from group 53.
    ''' </summary>
    Private Sub InitGrid()
        Dim Bmanage As Boolean
        Dim Message As New GBasic.GMessage
        Dim RefInfo As New GRefInfo
        Dim ValueItem As C1.Win.C1TrueDBGrid.ValueItem

        XTab.BindToGrid(List)

        Me.List.Splits(0).DisplayColumns(CVAL).AllowSizing = False

        Me.List.Splits(0).DisplayColumns(CCRITERIA).Width = 220
        Me.List.Splits(0).DisplayColumns(CCOMPARISON).Width = 23
        Me.List.Splits(0).DisplayColumns(CVAL).Width = 100

        With Me.List.Columns(CCOMPARISON)

            .ValueItems.Translate = True
            .ValueItems.Validate = False
            .ValueItems.CycleOnClick = False
            .ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.Normal
            Bmanage = GGlobal.MMessage.FindFirstMessage(4, Message)
            ' Loops until FindNextMessage returns False, reusing one Message object for each
            ' entry.
            Do While (Bmanage)

                ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
                ValueItem.Value = CStr(Message.Code)
                ValueItem.DisplayValue = Message.Message

                .ValueItems.Values.Add(ValueItem)

                Bmanage = GGlobal.MMessage.FindNextMessage(Message)
            Loop

        End With

        With Me.List.Columns(CVAL).ValueItems
            .Translate = True
            Bmanage = GGlobal.MMessage.FindFirstMessage(53, Message)
            Do While (Bmanage)


                ValueItem = New C1.Win.C1TrueDBGrid.ValueItem

                ValueItem.Value = "SYS_LIMIT" & Message.Code
                ValueItem.DisplayValue = Message.Message

                .Values.Add(ValueItem)

                Bmanage = GGlobal.MMessage.FindNextMessage(Message)
            Loop

        End With

    End Sub

    Private Sub LoadGrid()
        Dim i As Short

        ' With no criteria the array is sized with an upper bound of -1 and the loop does not run.
        nbList = Limit.CriteriaList.Count

        XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
        For i = 1 To nbList

            FillGridLine(i - 1)

        Next i

    End Sub

    ''' <summary>
    ''' i is the zero-based row; the criterion name comes from message group 3, and the comparison
    ''' is stored as an integer so InitGrid's value items can show its text.
    ''' </summary>
    Private Sub FillGridLine(ByRef i As Short)

        XTab.Value(i, CCRITERIA) = GGlobal.MMessage.FindMessage(3, Limit.CriteriaList.Item(i + 1).Criteria)
        XTab.Value(i, CCOMPARISON) = CInt(Limit.CriteriaList.Item(i + 1).Comparison)

        ' The only branch is Case Else, so every criterion type shows its Val unchanged.
        Select Case Limit.CriteriaList.Item(i + 1).Criteria

            Case Else
                XTab.Value(i, CVAL) = Limit.CriteriaList.Item(i + 1).Val.Value

        End Select

    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        UpdateContext()
        Modify = True
    End Sub

    Private Sub txtComment_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtComment.TextChanged
        Modify = True
    End Sub

    Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
        UpdateContext()
        Modify = True
    End Sub

    ''' <summary>
    ''' A code is required only when creating and a label always; OK needs both fields valid plus
    ''' AllowUpd.
    ''' </summary>
    Private Sub UpdateContext()
        Dim Fvalid As Boolean

        Fvalid = True

        Fvalid = Fvalid And GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And mskCode.Text = ""), lblCode)
        Fvalid = Fvalid And GUIGUIGlobal_definst.GU.IsFieldValid(txtLabel.Text <> "", lblLabel)

        Me.cmdOK.Enabled = Fvalid And AllowUpd
        ' Delete and Open need at least one row.
        Me.cmdDelete.Enabled = nbList > 0 And AllowUpd
        Me.cmdAdd.Enabled = AllowUpd
        Me.cmdOpen.Enabled = nbList > 0 And AllowUpd
        Me.txtLabel.Enabled = AllowUpd
        Me.List.Enabled = AllowUpd
    End Sub


    Private Sub List_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List.DoubleClick
        ' Double-click does nothing while Open is disabled.
        If (cmdOpen.Enabled) Then
            cmdOpen_Click(cmdOpen, New System.EventArgs())
        End If
    End Sub

    Private Sub frmLimit_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Closing after a successful OK does not prompt because Modify was cleared there;
        ' answering No cancels the close.
        If Modify And AllowUpd Then

            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If

        End If

        ' Releases the limit, its criteria and the array, so the form cannot be shown again for
        ' the same limit.
        Limit.CriteriaList = Nothing
        Limit = Nothing

        XTab = Nothing

    End Sub
End Class
