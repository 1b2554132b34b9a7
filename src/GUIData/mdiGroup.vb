' Provides an MDI child form for editing one ticket group: its label and the set of tickets linked
' to it, shown as an available list (lstOut) and a member list (lstIn). Load decides ownership and
' permissions, looks up the group type, and fills both lists through LoadList. Add and delete move
' items between the two lists and their backing collections TicketsOUT and TicketsIN. OK then
' rewrites the group and, when links changed, all its ticket links inside one transaction. The
' caller must set Group, and optionally Model, before the form loads, since Load reads them.
Option Strict Off
Option Explicit On
Friend Class mdiGroup
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Group being edited; Load and cmdOk_Click read and write it, so it must be assigned before
	''' the form is shown.
	''' </summary>
	Public Group As GData.GGroup
    ''' <summary>
    ''' Optional template group; when set, the ticket lists are loaded from it and the form starts
    ''' as modified so OK writes the links to Group.
    ''' </summary>
    Public Model As GData.GGroup
	
	''' <summary>
	''' Filled in Load from Group.GroupType_Code; its Exclusive flag and Code shape the
	''' available-ticket query, and its label is used in the title.
	''' </summary>
	Private GroupType As New GData.GGroupType
	
	''' <summary>
	''' Key under which this form is registered in the main form's MDIs collection, removed again on
	''' closing.
	''' </summary>
	Dim MDIKey As String
    ''' <summary>
    ''' True when the member list changed, so OK must delete and recreate all ticket links.
    ''' </summary>
    Dim UpdLink As Boolean
	''' <summary>
	''' True when anything changed; drives both the save in OK and the discard prompt on closing.
	''' </summary>
	Dim Modify As Boolean
    Dim CreateFrom As Boolean

    ''' <summary>
    ''' Backing collections for the two lists; the list boxes may show only a filtered subset of
    ''' them.
    ''' </summary>
    Private TicketsOUT As GBasic.GItemList
    Private TicketsIN As GBasic.GItemList
    ''' <summary>
    ''' True for administrators, or when the group belongs to the current company and has no
    ''' external reference; otherwise the form is read-only.
    ''' </summary>
    Private IsOwner As Boolean
    Private AllowUpd As Boolean

    ''' <summary>
    ''' Message indexes within message group 31 used by LoadMessage for captions.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ELlblOut = 4
        ELlblIn = 5
        ELFraId = 8
        ELlblCode = 9
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The form is attached to the application's main MDI window and registers itself there
        ' before Load runs.
        Me.MdiParent = GGlobal.mdiMainForm
        GGlobal.mdiMainForm.Show()
        Call Form_Initialize_Renamed()
    End Sub

    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        ' Moves every selected available ticket into the group, but only tickets whose suffix
        ' equals the current company code; others stay selected and in place.
        Dim I As Short
        Dim J As Short
        Dim li As GBasic.GItem
        If lstOut.SelectedIndex <> -1 Then
            I = 0
            Do While I < lstOut.Items.Count
                If lstOut.GetSelected(I) Then
                    ' J keeps the index of the last moved item so a nearby row can be reselected
                    ' afterwards.
                    J = I
                    li = New GBasic.GItem
                    li = CType(lstOut.Items(I), GBasic.GItem)
                    If Trim(li.Suffix) = Trim(GGlobal.UI.Company.Code.Value) Then
                        lstOut.Items.RemoveAt(I)
                        TicketsOUT.Remove(li)
                        TicketsIN.Add(li)
                        lstIn.Items.Add(li)
                    Else
                        I = I + 1
                    End If
                Else
                    I = I + 1
                End If
            Loop
            lstOut.SelectedIndex = -1
            lstOut.Refresh()
            ' Reselects five rows past the last moved item, clamped to the list: last moved at 3
            ' with 10 items left gives 8; with 2 items left it gives 1; a result of 0 or less
            ' clears the selection.
            J = J + 5
            If J >= lstOut.Items.Count Then
                J = lstOut.Items.Count - 1
            End If
            If J <= 0 Then
                J = -1
            End If
            lstOut.SelectedIndex = J
            ' Disabled after the reselection so Add stays off until the user changes the selection
            ' again.
            cmdAdd.Enabled = False
            UpdLink = True
            Modify = True
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Call Close()
    End Sub
	
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		' Reverse of cmdAdd_Click: selected members whose suffix matches the current company go
		' back to TicketsOUT.
		Dim I As Short
		Dim li As GBasic.GItem
		
		If lstIn.SelectedIndex <> -1 Then
			I = 0
			Do While I < lstIn.Items.Count
				If lstIn.GetSelected(I) Then
					li = New GBasic.GItem
					li = CType(lstIn.Items(I), GBasic.GItem)
					If Trim(li.Suffix) = Trim(GGlobal.UI.Company.Code.Value) Then
						lstIn.Items.RemoveAt(I)
						TicketsOUT.Add(li)
						TicketsIN.Remove(li)
						' The returned ticket is shown in lstOut only if it passes the current out
						' filter, though it is in TicketsOUT either way.
						If TicketIsOUT(li.Code) Then
							lstOut.Items.Add(li)
						End If
					Else
						I = I + 1
					End If
				Else
					I = I + 1
				End If
			Loop
			lstIn.SelectedIndex = - 1
			lstIn.Refresh()
			cmdDelete.Enabled = False
			UpdLink = True
			Modify = True
		End If
	End Sub
	
	''' <summary>
	''' Prefix match of a ticket code against the out filter text; the text is trimmed, uppercased
	''' and given a trailing "*", so an empty filter becomes "*" and matches any code, and "ab "
	''' becomes "AB*" matching "AB12".
	''' </summary>
	Private Function TicketIsOUT(ByVal s As String) As Boolean
        Dim TourPattern As String
		
		TourPattern = UCase(Trim(txtFilterOut.Text)) & "*"
        TicketIsOUT = s Like TourPattern Or (TourPattern = "")
	End Function
	
	Private Function TicketIsIN(ByVal s As String) As Boolean
        Dim TourPattern As String
		
		TourPattern = UCase(Trim(txtFilterIN.Text)) & "*"
        TicketIsIN = s Like TourPattern Or (TourPattern = "")
	End Function
	
	Private Sub chkFilterOUT_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFilterOUT.CheckStateChanged
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Call ApplyFilterOut()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Rebuilds lstOut from TicketsOUT, keeping tickets that match the filter and are not already
	''' members (same code and suffix in TicketsIN).
	''' </summary>
	Private Sub ApplyFilterOut()
		Dim li As GBasic.GItem
		
		' CheckState compared with False means Unchecked; the filter text is cleared so every
		' ticket is listed.
		If chkFilterOUT.CheckState = False Then
			txtFilterOut.Text = ""
		End If
		
		cmdAdd.Enabled = False
		lstOut.Items.Clear()
		
		For	Each li In TicketsOUT
			If TicketIsOUT(li.Code) Then
                If TicketsIN.SearchItem(li.Code, li.Suffix) < 0 Then
                    lstOut.Items.Add(li)
                End If
			End If
		Next li
		' The tooltip switches between the remove and apply filter messages according to the check
		' state.
		ToolTip1.SetToolTip(chkFilterOUT, GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(IIf(chkFilterOUT.CheckState = CheckState.Unchecked, GUI.GDeclaration.EGGUIDglobalMessages.EGURemoveFilter, GUI.GDeclaration.EGGUIDglobalMessages.EGUApplyFilter)))
		' Restores OK as the Enter button, which the filter TextChanged handler clears while the
		' user types.
		Me.AcceptButton = cmdOk
	End Sub
	
	Private Sub chkFilterIN_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFilterIN.CheckStateChanged
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Call ApplyFilterIN()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Same rebuild for lstIn from TicketsIN, without any membership check.
	''' </summary>
	Private Sub ApplyFilterIN()
		Dim li As GBasic.GItem
		
		If chkFilterIN.CheckState = False Then
			txtFilterIN.Text = ""
		End If
		
		cmdDelete.Enabled = False
		lstIn.Items.Clear()
		
		For	Each li In TicketsIN
			If TicketIsIN(li.Code) Then
				lstIn.Items.Add(li)
			End If
		Next li
		ToolTip1.SetToolTip(chkFilterIN, GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(IIf(chkFilterIN.CheckState = CheckState.Unchecked, GUI.GDeclaration.EGGUIDglobalMessages.EGURemoveFilter, GUI.GDeclaration.EGGUIDglobalMessages.EGUApplyFilter)))
		Me.AcceptButton = cmdOk
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		Call GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_TGroup.htm")
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		' Ret is threaded through every step; the first failure skips the rest and is passed to
		' EndTransaction.
		Dim Ret As Boolean
        Dim li As GBasic.GItem
        Dim Code As GBasic.GBString
        Dim UsageCode As Short
        Dim Suffix As GBasic.GBString
        Dim tc As GBasic.GTicketCodeUsage
        Dim T As GData.GTicket
		
        Code = New GBasic.GBString
        Suffix = New GBasic.GBString
        Ret = True

		' Nothing is written when no change was made; the form just closes.
		If Modify Then
			GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
            GDataGDGlobal_definst.GD.BeginTransaction()
            ' Copies the edited fields back into Group before Update persists them.
            Group.CompanyCode.Value = lblCompanyCode.Text
            Group.Code.Value = lblCodeValue.Text
            Group.Label.Value = mskLabel.Text
			
			If Ret Then
                Ret = Group.Update(False)
            End If

            If Ret And UpdLink Then
                ' Links are replaced wholesale: all existing links are deleted and each ticket in
                ' TicketsIN is linked again.
                Ret = Group.DeleteAllLink(False)
                If Ret Then
                    For Each li In TicketsIN
                        ' GTicketCodeUsage splits the item code into a ticket code and a usage
                        ' value for the given suffix, which FindTicket needs to load the full
                        ' ticket.
                        tc = New GBasic.GTicketCodeUsage(li.Suffix, li.Code)
                        Code.Value = tc.Code
                        UsageCode = tc.Usage
                        Suffix.Value = li.Suffix
                        tc = Nothing
                        T = New GData.GTicket
                        Ret = GDataGDGlobal_definst.GD.FindTicket(Suffix, Code, UsageCode, T)
                        If Ret Then
                            Ret = Group.LinkTicket(T, False)
                        End If
                        If Not Ret Then
                            ' Stops at the first ticket that cannot be found or linked, so the
                            ' transaction ends with a failure.
                            Exit For
                        End If
                    Next li
                End If
            End If
            GDataGDGlobal_definst.GD.EndTransaction(Ret)
            GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
		End If
		If Ret Then
			' Cleared before closing so the Closing handler does not ask to discard changes.
			Modify = False
			Call Me.Close()
        Else
            ' On failure the form stays open with the data layer's error shown.
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
		End If
	End Sub
	
	Private Sub mdiGroup_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        GUIGUIGlobal_definst.GU.SetFocus(mskLabel)
	End Sub
	
    Private Sub Form_Initialize_Renamed()
        ' Takes the main form's running counter as this form's key, then increments it so the next
        ' form gets a new key.
        MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
        GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey, Nothing, Nothing)
        GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
    End Sub

	Private Sub mdiGroup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Permission to update ticket groups; without it the form stays read-only through
        ' UpdateContext and the title.
        AllowUpd = GGlobal.UI.Cashier.Allow("SGDTicketGroupUpd")
		GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Call GGlobal.mdiMainForm.CenterMDI(Me)
		
        CreateFrom = Not Model Is Nothing

        If GGlobal.UI.Cashier.IsAdmin() Then
            IsOwner = True
        Else
            ' A non-admin owns the group only when it belongs to the current company and has no
            ' external reference.
            IsOwner = (Group.CompanyCode.Value = GGlobal.UI.Company.Code.Value)
            IsOwner = IsOwner And String.IsNullOrEmpty(Group.ExternalRef.Value)
        End If

        lblCompanyCode.Text = Group.CompanyCode.Value
        ' The owning company is shown only when it is not the user's own group.
        lblCompany.Visible = Not IsOwner
        lblCompanyCode.Visible = Not IsOwner
        cmdAdd.Enabled = IsOwner
        cmdDelete.Enabled = IsOwner

        lblCodeValue.Text = Group.Code.Value
        mskLabel.Text = Group.Label.Value

        ' Must run before LoadList and LoadMessage, which read GroupType.
        GDataGDGlobal_definst.GD.FindGroupType(Group.GroupType_Code, GroupType)

        'Dans le cas d'un nouveau groupe, on charge les listes à partir du groupe modèle
        If CreateFrom Then
            Call LoadList(Model)
        Else
            Call LoadList(Group)
        End If

        Call LoadMessage()
        Call UpdateContext()
		
		picGroup.BackColor = System.Drawing.SystemColors.Control
		picTicket.BackColor = System.Drawing.SystemColors.Control

        ' A group created from a model counts as modified with changed links, so OK saves the
        ' copied ticket links even without edits.
        Modify = CreateFrom
        UpdLink = CreateFrom

        mskLabel.GEnabled = IsOwner
		' Fixes the designed size as the minimum before maximizing.
		Me.MinimumSize = Me.Size
        Me.WindowState = FormWindowState.Maximized
		GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
    Private Sub mdiGroup_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		' Asks for confirmation only when there are unsaved changes the user could have saved;
		' answering No cancels the close.
		Dim R As MsgBoxResult
		Dim O As GUI.GMessageBox

		O = New GUI.GMessageBox
		If Modify And AllowUpd Then
			R = GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel)
			If R = MsgBoxResult.No Then
                e.Cancel = True
				Exit Sub
			End If
		End If

        ' Unregisters the form from the main form's MDI collection by the key set in
        ' Form_Initialize_Renamed.
        If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then
            Call GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
        End If
		
        ' When configured, returns to the group list once no other form of this type remains open.
        If GGlobal.UI.ReturnList Then
            If Not GGlobal.mdiMainForm.IsOpen(Me.GetType) Then
                Me.Hide()
                Call GGlobal.ShowFormList(GetType(GUIData.frmGroupList))
            End If
        End If
	End Sub
	
	Private Sub LoadMessage()
        ' Title is message 31/0, the lowercased group type label and the group code, with a
        ' read-only marker when the user cannot save.
        Me.Text = GGlobal.MMessage.FindMessage(31, 0) & " " & LCase(GroupType.Label.Value) & " - " & Group.Code.Value

        If (Not IsOwner) Or (Not AllowUpd) Then
            Me.Text = Me.Text & " " & GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
        End If

        cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
		
        ToolTip1.SetToolTip(cmdAdd, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUAdd)))
        ToolTip1.SetToolTip(cmdDelete, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)))

        lblOut.Text = GGlobal.MMessage.FindMessage(31, ELabel.ELlblOut)
        lblIn.Text = GGlobal.MMessage.FindMessage(31, ELabel.ELlblIn)

        cmdOk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)

        fraId.Text = GGlobal.MMessage.FindMessage(31, ELabel.ELFraId)
        lblCode.Text = GGlobal.MMessage.FindMessage(31, ELabel.ELlblCode)
        lblLabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
        ToolTip1.SetToolTip(chkFilterOUT, GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGURemoveFilter))
        ToolTip1.SetToolTip(chkFilterIN, GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGURemoveFilter))
        lblCompany.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
	End Sub
	
	''' <summary>
	''' OK is enabled only with update permission, a non-blank label and ownership; And evaluates
	''' every operand, so IsFieldValid runs even when permission is missing.
	''' </summary>
	Private Sub UpdateContext()
		Dim ctrlOK As Boolean

        ctrlOK = AllowUpd
        ctrlOK = ctrlOK And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
        ctrlOK = ctrlOK And IsOwner
        cmdOk.Enabled = ctrlOK
	End Sub
	
	Private Sub lstOut_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOut.SelectedIndexChanged
		cmdAdd.Enabled = lstOut.SelectedIndex > -1
	End Sub
	
	Private Sub lstIn_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstIn.SelectedIndexChanged
		cmdDelete.Enabled = Not(lstIn.SelectedIndex = -1)
	End Sub
	
	Private Sub lstOut_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOut.DoubleClick
		' Double-click reuses the Add action only when it is currently enabled.
		If cmdAdd.Enabled = True Then
			cmdAdd_Click(cmdAdd, New System.EventArgs())
		End If
	End Sub
	
	Private Sub lstIn_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstIn.DoubleClick
        If cmdDelete.Enabled = True Then
            Call CmdDelete_Click(cmdDelete, New System.EventArgs())
        End If
	End Sub
	
	Private Sub txtFilterOut_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFilterOut.TextChanged
		' Clears the default button while typing so Enter in the filter box does not trigger OK;
		' the apply routines restore it.
		Me.AcceptButton = Nothing
		' Live filtering happens only while the filter is switched on.
		If chkFilterOUT.Checked Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			Call ApplyFilterOut()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	
	Private Sub txtFilterOut_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFilterOut.KeyDown
		' Enter turns the filter on for non-empty text and off for empty text, then applies it
		' explicitly so the list is refreshed even when the check state does not change.
		If e.KeyCode = System.Windows.Forms.Keys.Enter And Not e.Shift Then
			chkFilterOUT.CheckState = IIf(txtFilterOut.Text = "", System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
			Call chkFilterOUT_CheckStateChanged(chkFilterOUT, New System.EventArgs())
		End If
	End Sub
	
    Private Sub txtFilterOut_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFilterOut.KeyPress
        ' Typed characters are uppercased to match the uppercased filter pattern.
        e.KeyChar = UCase(e.KeyChar)
	End Sub
	
	Private Sub txtFilterIN_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFilterIN.TextChanged
		Me.AcceptButton = Nothing
		If chkFilterIN.Checked Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			Call ApplyFilterIN()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	
	Private Sub txtFilterIN_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFilterIN.KeyDown
		If e.KeyCode = System.Windows.Forms.Keys.Enter And Not e.Shift Then
			chkFilterIN.CheckState = IIf(txtFilterIN.Text = "", System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
			Call chkFilterIN_CheckStateChanged(chkFilterIN, New System.EventArgs())
		End If
	End Sub
	
	Private Sub txtFilterIN_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFilterIN.KeyPress
        e.KeyChar = UCase(e.KeyChar)
	End Sub
	
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        Call UpdateContext()
	End Sub
	
	Private Sub GComboType_Change() 
        Modify = True
        Call UpdateContext()
	End Sub
	
    ''' <summary>
    ''' The parameter shadows the Group field: called with Model, the member query uses the model's
    ''' company, type and code.
    ''' </summary>
    Private Sub LoadList(ByRef Group As GData.GGroup)
        Dim Sql As String
        Dim li As GBasic.GItem
        Dim LiList As GBasic.GItemList
		
        TicketsOUT = New GBasic.GItemList(True, True)
		TicketsIN = New GBasic.GItemList(True, True)
		
		' Member tickets: tickets joined to GroupTicket rows of this group on company, code and
		' MinUnit, limited to the configured company codes.
		Sql = "SELECT Ticket.Code,Ticket.MinUnit,Ticket.MaxUnit,Ticket.Label,Ticket.CompanyCode"
		Sql = Sql & " FROM Ticket,GroupTicket"
        Sql = Sql & " WHERE GroupTicket.CompanyCode " & Group.CompanyCode.VBtoSQLEgal
        Sql = Sql & " AND GroupTicket.Group_Type " & Group.GroupType_Code.VBtoSQLEgal
        Sql = Sql & " AND GroupTicket.Group_Code " & Group.Code.VBtoSQLEgal
        Sql = Sql & " AND GroupTicket.Ticket_CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		Sql = Sql & " AND GroupTicket.Ticket_CompanyCode=Ticket.CompanyCode"
		Sql = Sql & " AND GroupTicket.Ticket_Code=Ticket.Code"
		Sql = Sql & " AND GroupTicket.Ticket_MinUnit=Ticket.MinUnit"
        ' Sorts by code concatenated with MinUnit as text, then company and MaxUnit.
        Sql = Sql & " ORDER BY Ticket.Code +" & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GDataGDGlobal_definst.GD.BaseType, "Ticket.MinUnit") & " , Ticket.CompanyCode, Ticket.MaxUnit "
        ' Replaces the empty list created above with the query result.
        TicketsIN = GData.GTicket.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, Sql, "Code", "CompanyCode", "Label", "MinUnit", "MaxUnit")
		
		lstIn.Items.AddRange(TicketsIN.ToArray)
		
		Sql = "SELECT Code,MinUnit,MaxUnit,Label,CompanyCode"
		Sql = Sql & " FROM Ticket"
        Sql = Sql & " WHERE Ticket.CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        ' For an exclusive group type, tickets already linked to a different group of the same
        ' type are left out of the available list.
        If GroupType.Exclusive.Value Then
            Sql = Sql & " AND NOT EXISTS (SELECT  GT.Ticket_Code, GT.Ticket_MinUnit"
            Sql = Sql & " FROM GroupTicket as GT"
            Sql = Sql & " WHERE GT.Group_Type" & GroupType.Code.VBtoSQLEgal
            Sql = Sql & " AND GT.Ticket_CompanyCode = Ticket.CompanyCode"
            Sql = Sql & " AND GT.Ticket_Code = Ticket.Code"
            Sql = Sql & " AND GT.Ticket_MinUnit = Ticket.MinUnit"
            Sql = Sql & " AND GT.Group_Code" & Group.Code.VBtoSQLDiff
            Sql = Sql & ")"
        End If
		
        Sql = Sql & " ORDER BY Code +" & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GDataGDGlobal_definst.GD.BaseType, "MinUnit") & " , CompanyCode, MaxUnit "
		LiList = New GBasic.GItemList(True, True)
        LiList = GData.GTicket.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, Sql, "Code", "CompanyCode", "Label", "MinUnit", "MaxUnit")
		For	Each li In LiList
			' Tickets already in the group are not offered again; TicketsOUT holds only the
			' remaining ones.
			If TicketsIN.SearchItem(li.Code, li.Suffix) < 0 Then
				lstOut.Items.Add(li)
				TicketsOUT.Add(li)
			End If
		Next li
    End Sub
	
    Private Sub lstOut_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstOut.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Dividing KeyData by &H10000 leaves the modifier bits, where 2 means Control alone;
        ' together with key code 65 (A) this makes Ctrl+A select every item.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        Dim I As Short

        If Shift = 2 And KeyCode = 65 Then
            For I = 0 To lstOut.Items.Count - 1
                lstOut.SetSelected(I, True)
            Next I
        End If
    End Sub

    Private Sub lstIn_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstIn.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        Dim I As Short

        ' Same Ctrl+A select-all behaviour as lstOut_KeyUp, applied to the member list.
        If Shift = 2 And KeyCode = 65 Then
            For I = 0 To lstIn.Items.Count - 1
                lstIn.SetSelected(I, True)
            Next I
        End If
    End Sub

End Class
