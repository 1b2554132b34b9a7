' Runs an MDI child form for creating or editing one advert: its code, its label and a grid of
' dated message periods. On load, an existing advert is looked up and its periods are read into
' the in-memory array Y, which is bound to the grid; a new advert binds an empty Y instead. The
' New and Delete buttons add and remove rows of Y, and NbrP holds the row count. OK writes the
' advert and then rewrites every period inside one transaction. Ownership and a cashier permission
' decide what can be edited, and Modify tracks unsaved changes for the close prompt.
Option Strict Off
Option Explicit On
Imports GUI
Friend Class mdiAdvert
	''' <summary>
	''' Values are message indexes that LoadMessage passes to FindMessage to get the title, frame
	''' and column captions.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		ETitleNew
		ELFraId = 5
		EColStartDate = 8
		EColEndDate = 9
		EColMessage = 10
		ELfraper = 11
	End Enum
	
	Public AdvertCode As New GBasic.GBString
	Public AdvertCompanyCode As New GBasic.GBString
	Public Create As Boolean
	
	Private Advert As New GData.GAdvert
	Private MDIKey As String
	Private Modify As Boolean
	''' <summary>
	''' Row count of Y. LoadGrid sets it from the query, New and Delete change it by one, and cmdOk
	''' saves rows 0 to NbrP - 1.
	''' </summary>
	Private NbrP As Integer
	
	''' <summary>
	''' Four-column grid array whose column indexes CREF to CMESSAGE match the grid's column
	''' indexes, which List_AfterColUpdate relies on.
	''' </summary>
	Private Y As New GUI.GXArray
	Private Const CREF As Short = 0
	Private Const CSTART As Short = 1
	Private Const CEND As Short = 2
	Private Const CMESSAGE As Short = 3
	''' <summary>
	''' True for admins, and otherwise only for an advert with no external ref that belongs to the
	''' current company; it gates every editing control.
	''' </summary>
	Private IsOwner As Boolean
	Private AllowUpd As Boolean
	
	
	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		'Init the first MDI.
		MdiParent = GGlobal.mdiMainForm
		GGlobal.mdiMainForm.Show()
		' Registers the form in the main form's MDI collection before Load runs.
		Form_Initialize_Renamed()
	End Sub
	
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
	
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim NRec As Short
		Dim MMessage As New GUI.GMessageBox
		On Error GoTo LError
		
		' The grid bookmark is the index of the current row in Y.
		NRec = List.Bookmark
		If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
			NRec = List.Bookmark
			NbrP = NbrP - 1
			' A nonzero count is True, so the pending edit is committed only when rows remain. For
			' example, deleting the only row takes NbrP from 1 to 0 and skips Update.
			If NbrP Then List.Update()
			Y.Delete(GXArray.EDirection.Line, NRec)
			If NbrP > 0 Then
				' Moves the selection to the row above the deleted one, or to row 0 when the first
				' row was removed.
				If NRec > 0 Then
					List.Bookmark = NRec - 1
				Else 
					List.Bookmark = 0
				End If
			End If
			List.Refresh()
			Modify = True
			If NbrP = 0 Then
				cmdDelete.Enabled = False
			End If
		End If
		
		Exit Sub
' Any error in the deletion is silently ignored.
LError: 
		
	End Sub
	
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click

        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_Advert.htm")

	End Sub
	
    Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNew.Click

        NbrP = NbrP + 1
		If NbrP <> 1 Then
			List.Update()
			Y.Insert(GXArray.EDirection.Line, NbrP - 1)
		Else 
			Y.Redim(0, NbrP - 1, 0, 3)
		End If
		' New row: reference 0, start date set to now, blank end date and message.
		Y.Value(NbrP - 1, CREF) = 0
		Y.Value(NbrP - 1, CSTART) = Now
		Y.Value(NbrP - 1, CEND) = ""
		Y.Value(NbrP - 1, CMESSAGE) = ""
		
		List.Bookmark = NbrP - 1
		Modify = True
		List.Refresh()
		cmdDelete.Enabled = True
	End Sub
	
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim MMessage As New GUI.GErrorMessage
		Dim i As Short
		Dim RT As Boolean
		Dim DTMessage As New GBasic.GBString
		Dim DTDate As New GBasic.GBDate
		
		RT = True
		
		' Commits a pending cell edit so that Y holds what the user typed before it is saved.
		List.Update()
		
		'L'entrete a ete modifiee
		If Modify Then
			GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor
			
			If Create Then Advert.CompanyCode.Value = GGlobal.UI.Company.Code.Value
			Advert.Code.Value = mskCode.Text
			Advert.Label.Value = mskLabel.Text
			
			' All writes go through one transaction. RT carries the first failure through to
			' EndTransaction below, which is also reached when nothing was modified.
			RT = UpgradeSupport.GDataGDGlobal_definst.GD.BeginTransaction()
			If RT Then
				If Create Then 
					RT = Advert.AddNew(False)
				Else 
					' An existing advert has its periods replaced as a whole: all are deleted,
					' then each row of Y is added back.
					RT = Advert.Update(False)
					If RT Then
						Advert.DeleteAllPeriod(False)
					End If
				End If
				If RT Then
					For i = 0 To NbrP - 1
						' A start cell that is not a date is saved as a null date; only the start
						' date and the message of each row are written.
						If IsDate(Y.Value(i, CSTART)) Then
							DTDate.Value = CDate(Y.Value(i, CSTART))
						Else
							DTDate.SetDateNull()
						End If
						
						DTMessage.Value = CStr(Y.Value(i, CMESSAGE))
						If RT Then
							RT = Advert.AddNewPeriod(DTDate, DTMessage, False)
						End If
						If Not RT Then Exit For
					Next 
				End If
			End If
			GGlobal.mdiMainForm.Cursor = Cursors.Default
		End If
		
		UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(RT)
		' On success, Modify is cleared so Closing does not ask to discard changes. On failure,
		' the GD error is shown and the form stays open.
		If RT Then
			Modify = False
			Me.Close()
		Else 
			MMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error)
		End If
		
	End Sub
	
    Private Sub mdiAdvert_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Focus errors are ignored. In create mode the code box is focused; when editing, the code
        ' box is hidden, so the label box gets focus instead.
        On Error Resume Next
        If Create Then
            mskCode.Focus()
        Else
            mskLabel.Focus()
        End If

        ' Every activation resets the selection to the first row.
        If NbrP > 0 Then
            List.Bookmark = 0
            List.Refresh()
        End If
    End Sub

    Private Sub Form_Initialize_Renamed()
        ' Takes the main form's counter as the key, trimmed because Str adds a leading space to
        ' positive numbers, then increments the counter so each form gets its own key. Closing
        ' removes the form by this key.
        MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
        GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
        GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
    End Sub

    Private Sub mdiAdvert_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        AllowUpd = GGlobal.UI.Cashier.Allow("SGDAdvertUpd")
        GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor
        GGlobal.mdiMainForm.CenterMDI(Me)

		' When editing, the code is shown read-only. If FindAdvert fails, the fields stay blank
		' and no grid is bound.
		If Not Create Then
			lblCodeValue.BackColor = SystemColors.Control
			lblCodeValue.Visible = True
			mskCode.Visible = False
			If UpgradeSupport.GDataGDGlobal_definst.GD.FindAdvert(AdvertCompanyCode, AdvertCode, Advert) Then
				
				lblCodeValue.Text = Advert.Code.Value
				mskCode.Text = Advert.Code.Value
				mskLabel.Text = Advert.Label.Value
				LoadGrid()
                If (GGlobal.UI.Cashier.IsAdmin()) Then
                    IsOwner = True
                Else
                    IsOwner = String.IsNullOrEmpty(Advert.ExternalRef.Value) And GGlobal.UI.Company.Code.Value = Advert.CompanyCode.Value
                End If

                ' A non-owner gets a read-only view that also shows the company owning the advert.
                If Not IsOwner Then
                    CmdNew.Enabled = False
                    cmdDelete.Enabled = False
                    List.AllowUpdate = False
                    mskLabel.GEnabled = False
                    lblCompanyCode.Visible = True
                    lblCompanyCodeValue.Visible = True
                    lblCompanyCodeValue.Text = Advert.CompanyCode.Value
                Else
                    lblCompanyCode.Visible = False
                    lblCompanyCodeValue.Visible = False
				End If
			End If
		Else 
            IsOwner = True
			lblCodeValue.Visible = False
			mskCode.Visible = True
			' In create mode NbrP is still 0, so the array has rows 0 to -1, which means empty.
			Y.Redim(0, NbrP - 1, 0, 3)
			Y.BindToGrid(List)
			lblCompanyCode.Visible = False
			lblCompanyCodeValue.Visible = False
		End If
		' Runs after IsOwner is known, because both the title suffix and the enabled state depend
		' on it.
		LoadMessage()
		UpdateContext()
		
		picBoy.BackColor = SystemColors.Control
		
		' Overrides UpdateContext, which may have enabled Delete even though there are no rows.
		If NbrP = 0 Then
			cmdDelete.Enabled = False
		End If
		' Values filled into the fields during load are not counted as user changes.
		Modify = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		
		GGlobal.mdiMainForm.Cursor = Cursors.Default
	End Sub
	
	Private Sub mdiAdvert_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Dim MMessage As New GUI.GMessageBox
		
        ' Commits a pending grid edit first, so that Modify reflects it.
        List.Update()
		
		' Only an existing advert being edited with permission prompts. Answering No cancels the
		' close; create mode never prompts.
		If Modify And Not Create And AllowUpd Then
			If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If
		
		If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then
			GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
		End If
		
		'entrer pour ne pas reveiller la fenetre
		If GGlobal.UI.ReturnList Then
			If Not GGlobal.mdiMainForm.IsOpen(Me.GetType) Then
				Me.Hide()
                GGlobal.ShowFormList(GetType(frmAdvertList))
			End If
		End If
	End Sub
	
	Private Sub LoadMessage()
		If Create Then
            Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAdvert, CShort(ELabel.ETitleNew))
		Else 
            Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAdvert, CShort(ELabel.ETitle)) & " " & Advert.Code.Value
		End If
		
		' A global message is appended to the title when the user is not the owner or lacks the
		' update permission.
		If Not IsOwner Or Not AllowUpd Then Me.Text = Me.Text & " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(((60)))
		
		cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(((15)))
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(((4)))
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(((5)))
		
        fraId.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAdvert, CShort(ELabel.ELFraId))
		lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(((9)))
		lblCompanyCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(((GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)))
		lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(((10)))
		
        ' Only grid columns 1 to 3 get captions here; the reference column 0 is left as it is.
        List.Columns(1).Caption = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAdvert, CShort(ELabel.EColStartDate))
        List.Columns(2).Caption = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAdvert, CShort(ELabel.EColEndDate))
        List.Columns(3).Caption = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAdvert, CShort(ELabel.EColMessage))
		
        FraPeriod.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAdvert, CShort(ELabel.ELfraper))
		cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(((11)))
		CmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(((12)))
	End Sub
	
	Private Sub UpdateContext()
		Dim Valid As Boolean
		
		' OK needs the permission, ownership, and a non-blank code and label. When editing, the
		' advert's company must also equal the current company, so an admin who is the owner of
		' another company's advert still cannot save it.
		Valid = AllowUpd And IsOwner
		Valid = Valid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
		Valid = Valid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
        If Not Create And GGlobal.UI.Company.Code.Value <> Advert.CompanyCode.Value Then
            Valid = False
        End If
		
		List.AllowUpdate = AllowUpd And IsOwner
		cmdDelete.Enabled = AllowUpd And IsOwner
		cmdOK.Enabled = Valid
		
	End Sub
	
    ''' <summary>
    ''' Each edit of the code or label re-checks whether OK can be enabled.
    ''' </summary>
    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub LoadGrid()
        Dim SQLQuery As String
        Dim RsAux As GBasic.GMDBResultSet = Nothing
        Dim DoubleAux As Double
        Dim DTDate As New GBasic.GBDate
        Dim DTMessage As New GBasic.GBString

        SQLQuery = "SELECT InternalRef,StartDate,Message "
        SQLQuery = SQLQuery & " FROM AdvertPeriod "
        ' VBtoSQLEgal builds the comparison after each column name. Rows come back ordered by
        ' start date.
        SQLQuery = SQLQuery & " WHERE CompanyCode " & Advert.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Advert_Code " & Advert.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " ORDER BY StartDate "

        ' NbrP is passed in and then used as the number of returned rows to size Y.
        UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLQuery, RsAux, NbrP)

        Y.Redim(0, NbrP - 1, 0, 3)

        ' Reads one record per array row, moving the cursor forward once per row.
        For i As Integer = Y.LowerBound(GXArray.EDirection.Line) To Y.UpperBound(GXArray.EDirection.Line)
            DoubleAux = RsAux.rdoColumns("InternalRef").Value
            Y.Value(i, CREF) = DoubleAux

            DTDate.Value = CDate(RsAux.rdoColumns("StartDate").Value)
            ' A null start date leaves the cell empty, and a null message becomes an empty string.
            If Not DTDate.DateIsNull Then
                Y.Value(i, CSTART) = DTDate.Value
            End If

            If IsDBNull(RsAux.rdoColumns("Message").Value) Then
                DTMessage.Value = ""
            Else
                DTMessage.Value = CStr(RsAux.rdoColumns("Message").Value)
            End If
            Y.Value(i, CMESSAGE) = DTMessage.Value

            RsAux.MoveNext()
        Next

        RsAux.Close()
        Y.BindToGrid(List)
    End Sub

    ''' <summary>
    ''' Copies only an edited start date or message back into Y for the current row, but any column
    ''' edit marks the form modified.
    ''' </summary>
    Private Sub List_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles List.AfterColUpdate
		Dim LineRecNbr As Short
		LineRecNbr = List.Bookmark
		
		If (e.ColIndex = CMESSAGE) Or (e.ColIndex = CSTART) Then
			Y.Value(LineRecNbr, e.ColIndex) = List.Columns(e.ColIndex).Value
		End If
		
		Modify = True
	End Sub
	
	''' <summary>
	''' The conversions only test the typed value. A start date that CDate cannot convert jumps to
	''' LError, which puts the old value back in both the grid cell and Y. An empty message is
	''' accepted as it is.
	''' </summary>
	Private Sub List_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles List.BeforeColUpdate
		Dim LineRecNbr As Short
		Dim MessageText As String
		Dim StartDate As Date
		
		On Error GoTo LError
		
		If e.ColIndex = CMESSAGE Then
			If List.Columns(e.ColIndex).Value = "" Then
				Exit Sub
			Else
				MessageText = CStr(List.Columns(e.ColIndex).Value)
			End If
		End If
		
		If e.ColIndex = CSTART Then
			StartDate = CDate(List.Columns(e.ColIndex).Value)
		End If
		Exit Sub
		
LError: 
		LineRecNbr = List.Bookmark
		
		List.Columns(e.ColIndex).Value = e.OldValue
		Y.Value(LineRecNbr, e.ColIndex) = e.OldValue
	End Sub
End Class
