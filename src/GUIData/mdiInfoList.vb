' MDI child form that shows one info list (its code, label and owning company) and a grid of its
' items, and lets the user rename the list and add, open or delete items. On load the list is
' fetched by InfoListCompanyCode and InfoListCode, which the caller must set before the form
' loads; ownership and the update right then decide which controls are enabled. The grid is bound
' through a GTDBGrid wrapper to a query on InfoListItem filtered by the same two codes. Each item
' action that runs reloads the grid and recomputes the buttons through UpdateContextPT. OK saves
' the label only when it was edited, and Closing asks before discarding edits and removes the form
' from the main form's MDI collection.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports GUI.GDeclaration
Imports GData.GDeclaration
Imports GUI.GConstantes

Partial Friend Class mdiInfoList
	' Global messages (GTranslator.GetGlobalMessage) of the form's captions and buttons.
	Private Const CMListReadOnly_USRI As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly
	Private Const CMHelp_USRI As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp
	Private Const CMCancel_USRI As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel
	Private Const CMOK_USRI As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUOK
	Private Const CMCode_USRI As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUCode
	Private Const CMCompanyCode_USRI As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode
	Private Const CMLabel_USRI As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGULabel
	Private Const CMNew_USRI As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUNew
	Private Const CMOpen_USRI As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen
	Private Const CMDelete_USRI As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete

	''' <summary>
	''' Set by the caller before Load; together they select the list in mdiInfoList_Load and filter
	''' the item queries in CountReq and LoadListItem.
	''' </summary>
	Public InfoListCode As New GBasic.GBString
	Public InfoListCompanyCode As New GBasic.GBString

    ''' <summary>
    ''' Filled by FindInfoList in Load, handed to frmInfoListItem, and saved by cmdOk_Click; it
    ''' stays a fresh object if the list is not found.
    ''' </summary>
    Private InfoList As New GData.GInfoList
    ''' <summary>
    ''' Key under which this form is stored in mdiMainForm.MDIs; taken in Form_Initialize_Renamed
    ''' and used in Closing to unregister the form.
    ''' </summary>
    Private MDIKey As String
	''' <summary>
	''' Set by label edits; it drives the save in cmdOk_Click and the prompt in Closing, and Load
	''' resets it after filling the label.
	''' </summary>
	Private Modify As Boolean
	Private MyList As New GUI.GTDBGrid
    ''' <summary>
    ''' Alias of the grid bound in LoadListItem; it is Nothing until then, which is why LoadMessage
    ''' checks it before setting captions.
    ''' </summary>
    Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    ''' <summary>
    ''' Grid column indexes: code in column 0, label in column 1.
    ''' </summary>
    Private Const CCODE As Short = 0
    Private Const CLABEL As Short = 1

    ''' <summary>
    ''' Message numbers within message group 104 passed to MMessage.FindMessage.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ELFraId = 4
        EFraItem = 7
        EColCode = 11
        EColLabel = 12
        ErrNotDate = 13
    End Enum

    ''' <summary>
    ''' Attaches the form to the main MDI window and registers its key before Load runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        MdiParent = mdiMainForm
        mdiMainForm.Show()
        Form_Initialize_Renamed()
    End Sub

	''' <summary>
	''' Uses the same filter as LoadListItem and returns 0 when the query fails.
	''' </summary>
	Private Function CountReq() As Integer
		Dim ReqRes As GBasic.GMDBResultSet
        Dim req As String
        Dim Cpt As GBasic.GBString
        ReqRes = Nothing
        Cpt = New GBasic.GBString

        req = " SELECT count(*) as Nbr "
        req = req & " FROM InfoListItem "
        req = req & " WHERE CompanyCode " & InfoListCompanyCode.VBtoSQLEgal
        req = req & " AND InfoList_Code " & InfoListCode.VBtoSQLEgal

        If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(req, ReqRes, 0) Then
            CountReq = CInt(ReqRes.rdoColumns("Nbr").Value)
        Else
            CountReq = 0
        End If
    End Function
    ''' <summary>
    ''' After a reload, a row count of -1 from the wrapper is replaced by CountReq; the cursor then
    ''' goes to the first row when there is one.
    ''' </summary>
    Private Sub RefreshList()
        On Error GoTo L0
        MyList.Refresh()
        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If
        If MyList.RowCount > 0 Then
            TL.MoveFirst()
        End If
        Exit Sub
' Any error in the reload or move ends here, and the cursor steps back one row instead.
L0:
        TL.MovePrevious()
    End Sub
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Close()
	End Sub
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_InfoList.htm")
	End Sub
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim MyError As New GUI.GErrorMessage
		Dim OK As Boolean

        OK = True
		' For the list configured as EndValidityList_Code, every item must be a date; otherwise an
		' info error with the details from SErr is shown and the form stays open.
		If InfoList.Code.Value = GDataGDGlobal_definst.GD.GDConfig.EndValidityList_Code.Value Then
            Dim SErr As String

            SErr = String.Empty
            If Not GDataGDGlobal_definst.GD.ChecKIfInfoListItemAreAllDate(InfoList.CompanyCode, InfoList.Code, SErr) Then
                GDataGDGlobal_definst.GD.Error.InitWithString(MMessage.FindMessage(104, ELabel.ErrNotDate), GBasic.GDeclaration.EErrorLevel.EInfo, "InfoList", "Check Date", SErr, "", 0, "")
                GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
                Exit Sub
            End If
        End If

		' Only the label is written, and only when edited; with no edit OK simply closes.
		If Modify Then
			mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
			InfoList.Label.Value = mskLabel.Text
			OK = InfoList.Update(True)
			mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
		End If

		' On a failed save the form stays open and the error held in GD.Error is shown.
		If OK Then
			Modify = False
			Close()
		Else
			GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
		End If
	End Sub
	Private Sub mdiInfoList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Errors are ignored so a failed focus or refresh does not block activation.
        On Error Resume Next
        mskLabel.Focus()
        RefreshList()
    End Sub
	Private Sub Form_Initialize_Renamed()
		' The counter's current value becomes this form's key, e.g. 5 gives "5" (Trim drops the
		' sign space Str adds), and the counter moves to 6 for the next form.
		MDIKey = Trim(Str(mdiMainForm.MDIKey))
		mdiMainForm.MDIs.Add(Me, MDIKey)
		mdiMainForm.MDIKey = mdiMainForm.MDIKey + 1
	End Sub
    Private AllowUpd As Boolean
    Private IsOwner As Boolean
	Private Sub mdiInfoList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
		mdiMainForm.CenterMDI(Me)
		' Identification
		AllowUpd = UI.Cashier.Allow("SGDInfoListUpd")
		lblCodeValue.BackColor = System.Drawing.SystemColors.Control
		lblCodeValue.Visible = True
		' If the list is not found, the fields stay empty, the grid is not bound and IsOwner stays
		' False, so OK stays disabled and the title gets the read-only suffix.
		If GDataGDGlobal_definst.GD.FindInfoList(InfoListCompanyCode, InfoListCode, InfoList) Then
			lblCodeValue.Text = InfoList.Code.Value
			mskLabel.Text = InfoList.Label.Value
			LoadListItem()

            If UI.Cashier.IsAdmin() Then
                IsOwner = True
            Else
                ' A non-admin owns the list only when it has no external reference and belongs to
                ' the current company.
                IsOwner = String.IsNullOrEmpty(InfoList.ExternalRef.Value) And UI.Company.Code.Value = InfoList.CompanyCode.Value
            End If
            ' Non-owners see the owning company and get a locked label, a read-only grid and no
            ' New or Delete.
            If Not IsOwner Then
                mskLabel.GEnabled = False
                TDBGrid1.AllowUpdate = False
                cmdNew.Enabled = False
                cmdDelete.Enabled = False
                lblCompanyCode.Visible = True
                lblCompanyCodeValue.Visible = True
                lblCompanyCodeValue.Text = InfoList.CompanyCode.Value
            Else
                lblCompanyCode.Visible = False
                lblCompanyCodeValue.Visible = False
            End If
		End If
		LoadMessage()
		UpdateContext()
		picInfo.BackColor = System.Drawing.SystemColors.Control
		Modify = False
		' The design size becomes the minimum before the form is maximized.
		Me.MinimumSize = Me.Size
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	Private Sub mdiInfoList_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
		Dim Res As MsgBoxResult
		Dim MyMsg As New GUI.GMessageBox

		' The prompt appears only for unsaved edits by a user with the update right; answering No
		' cancels the close.
		If Modify And UI.Cashier.Allow("SGDInfoListUpd") Then
			Res = GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel)
			If Res = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If

        If mdiMainForm.MDIs.Contains(MDIKey) Then mdiMainForm.MDIs.Remove(MDIKey)
        ' With UI.ReturnList set and no other form of this type still open, the user is sent back
        ' to the list of info lists.
        If UI.ReturnList Then
            If Not mdiMainForm.IsOpen(Me.GetType()) Then
                Me.Hide()
                GUIData.GGlobal.ShowFormList(GetType(GUIData.frmInfoListList))
            End If
        End If
	End Sub
	Private Sub LoadMessage()
		Text = MMessage.FindMessage(104, ELabel.ETitle) & " " & InfoList.Code.Value
        ' The read-only suffix is added when the user is not the owner or lacks the update right.
        If Not IsOwner Or Not AllowUpd Then
            Text = Text & " " & GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(CMListReadOnly_USRI)
        End If
        cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(CMHelp_USRI)
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(CMCancel_USRI)
		cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(CMOK_USRI)
		Me.fraId.Text = MMessage.FindMessage(104, ELabel.ELFraId)
		lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(CMCode_USRI)
		lblCompanyCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(CMCompanyCode_USRI)
		lblLabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(CMLabel_USRI)
		Me.fraItem.Text = MMessage.FindMessage(104, ELabel.EFraItem)

        cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(CMNew_USRI)
        cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(CMOpen_USRI)
        cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(CMDelete_USRI)
        ' Column captions can only be set once LoadListItem has bound the grid.
        If TL IsNot Nothing Then
            TL.Columns(CCODE).Caption = MMessage.FindMessage(104, ELabel.EColCode)
            TL.Columns(CLABEL).Caption = MMessage.FindMessage(104, ELabel.EColLabel)
        End If
	End Sub
	Private Sub UpdateContext()
		Dim EnableButton As Boolean
		EnableButton = AllowUpd
		' OK needs the update right, ownership and a non-blank label; lblLabel is passed along
		' with the test result.
		EnableButton = EnableButton And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
        EnableButton = EnableButton And IsOwner
        cmdOK.Enabled = EnableButton
    End Sub
    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		Modify = True
		UpdateContext()
	End Sub
	''' <summary>
	''' Binds the grid to the current list's items sorted by code, with multiple selection; column
	''' DataFields are mapped after Init.
	''' </summary>
	Private Sub LoadListItem()
		Dim req As String
		req = "SELECT Code, Label "
		req = req & " FROM InfoListItem "
		req = req & " WHERE CompanyCode " & InfoListCompanyCode.VBtoSQLEgal
		req = req & " AND InfoList_Code " & InfoListCode.VBtoSQLEgal
		req = req & " ORDER BY Code"
		MyList.List = TDBGrid1
        TL = MyList.List
		MyList.MultipleSelect = True
		MyList.Req = req
		MyList.Init(GDataGDGlobal_definst.GD.DSN, 3, 0.3)
		TL.Columns(CCODE).DataField = "Code"
		TL.Columns(CLABEL).DataField = "Label"
    End Sub
    ''' <summary>
    ''' One confirmation covers all selected rows; the loop stops at the first item that cannot be
    ''' found or deleted. Items deleted before that stay deleted, and the grid is reloaded either
    ''' way.
    ''' </summary>
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim Item As New GData.GInfoListItem
        Dim Res As Boolean
        Dim sKey As New GBasic.GBString
        Dim MyMsg As New GUI.GMessageBox
        Dim MyError As New GUI.GErrorMessage
        Dim V As Object

        Res = True
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            For Each V In MyList.SelBookmarks
                ' Each selection bookmark is used as a row index to read that row's code cell.
                sKey.Value = TL.Columns(CCODE).CellText(CInt(V))
                Res = GDataGDGlobal_definst.GD.FindInfoListItem(InfoList.CompanyCode, InfoList.Code, sKey, Item)
                If Res Then
                    Res = Item.Delete(True)
                End If
                If Not Res Then
                    Exit For
                End If
            Next V
            If Not Res Then
                GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            End If
            RefreshList()
            UpdateContextPT()
        End If
    End Sub
    Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        ' The dialog gets the list with Create set; once it closes, the grid is reloaded and the
        ' buttons are recomputed.
        Dim Pile_form As New frmInfoListItem

        Pile_form.InfoList = InfoList
        Pile_form.Create = True
        Pile_form.ShowDialog()
        Me.Refresh()
        RefreshList()
        UpdateContextPT()
    End Sub
    Private Sub UpdateContextPT()
        ' Open needs a single selected row at most. Delete and New depend on ownership and on the
        ' list's company matching the current one.
        cmdOpen.Enabled = AllowUpd And TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2
        ' Example: an owner with the right and 3 visible rows gets Delete; after switching to
        ' another company, New and Delete turn off while Open depends only on the right, the rows
        ' and the selection.
        cmdDelete.Enabled = AllowUpd And IsOwner And TL.VisibleRows > 0 And UI.Company.Code.Value = InfoList.CompanyCode.Value
        cmdNew.Enabled = AllowUpd And IsOwner And UI.Company.Code.Value = InfoList.CompanyCode.Value
    End Sub
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim Pile_form As New frmInfoListItem

        ' Opens the item in the current row; UpdateContextPT keeps Open disabled when two or more
        ' rows are selected.
        Pile_form.InfoListItemCode.Value = TL.Columns(CCODE).Text
        Pile_form.InfoListItemCompanyCode.Value = InfoListCompanyCode.Value
        Pile_form.InfoList = InfoList
        Pile_form.Create = False

        Pile_form.ShowDialog()
        Me.Refresh()
        RefreshList()
        UpdateContextPT()
    End Sub
    Private Sub TDBGrid1_KeyDown1(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        ' Delete without Shift acts as the Delete button when it is enabled; Ctrl+A selects every
        ' row when any are visible.
        If Not e.Shift And e.KeyCode = System.Windows.Forms.Keys.Delete And cmdDelete.Enabled Then
            cmdDelete.PerformClick()
        ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0 Then
            MyList.SelectAllRows()
            UpdateContextPT()
        End If
    End Sub

    Private Sub TDBGrid1_RowColChange(sender As Object, e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        ' Pb not trap by TDBGrid.SelChange
        If MyList.SelBookmarks.Count < MyList.RowCount Then
            MyList.SelBookmarks.Add(TL.Bookmark)
        End If
        UpdateContextPT()
    End Sub
    Private Sub TDBGrid1_SelChange(sender As Object, e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContextPT()
    End Sub

    Private Sub TDBGrid1_DoubleClick(sender As Object, e As EventArgs) Handles TDBGrid1.DoubleClick
        ' The double click opens an item only when Open is enabled, that is, with at most one row
        ' selected.
        If cmdOpen.Enabled Then
            cmdOpen_Click(cmdOpen, New EventArgs())
        End If
    End Sub
End Class
