' A child window for creating or editing one support record. The constructor registers the form in
' the main window's MDI collection under a numeric key. Load fills the ticket and support-type
' combos and, in edit mode, reads the record through FindSupport into the shared Support object.
' Edits to the controls raise the Modify flag, and OK writes the controls back into Support and
' calls AddNew or Update only when that flag is set. Closing asks before dropping unsaved edits,
' removes the MDI key and may return to the support list.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Friend Class mdiSupport
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Key of the record to load in edit mode; the caller must set this, SupportCompanyCode and
    ''' Create before the form loads.
    ''' </summary>
    Public SupportCode As New GBasic.GBString
    Public SupportCompanyCode As New GBasic.GBString
    Public Create As Boolean
    ''' <summary>
    ''' Raised by every input change handler and cleared at the end of Load and after a successful
    ''' save; it decides whether OK saves and whether Closing prompts.
    ''' </summary>
    Dim Modify As Boolean
    ''' <summary>
    ''' Filled by FindSupport in Load and written back and saved by cmdOk_Click, so the same object
    ''' carries the record through the form's life.
    ''' </summary>
    Dim Support As New GData.GSupport
    Dim StatusMessage As String
    Dim MDIKey As String
    ''' <summary>
    ''' Stays False if FindSupport fails in edit mode, which keeps OK disabled through
    ''' UpdateContext.
    ''' </summary>
    Dim IsOwner As Boolean
    Dim AllowUpd As Boolean
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.MdiParent = GGlobal.mdiMainForm
        GGlobal.mdiMainForm.Show()
        Form_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Values are message numbers passed with group 9 to FindMessage to get the captions.
    ''' </summary>
    Private Enum ELabel
        ELCaptionNew = 0
        ELCaption = 1
        ELStatus = 2
        ELIdentify = 3
        ETTTIdentify = 8
        ETTTCode = 9
        ETTTLabel = 10
        ETTTOK = 11
        ETTTCancel = 12
        ElblTicket = 13
        echkduplicata = 14
        lblSupportType = 15
    End Enum
    Private Sub chkDuplicate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDuplicate.CheckStateChanged
        Modify = True
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_Support.htm")
    End Sub
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Res As Boolean
        Dim Er As New GUI.GErrorMessage
        Dim TicketCodeUsage As GBasic.GTicketCodeUsage

        ' Starting at True means an OK with no edits just closes the form without saving.
        Res = True
        If Modify Then
            ' Check the validity first
            GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor
            ' The company code always comes from the current UI company, not from the record that
            ' was loaded.
            Support.CompanyCode.Value = GGlobal.UI.Company.Code.Value
            Support.Code.Value = Me.mskCode.Text
            Support.Label.Value = Me.mskLabel.Text
            Support.Duplicate.Value = IIf(Me.chkDuplicate.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
            ' With no ticket selected the three ticket fields are cleared to empty codes and
            ' MinUnit 0, which removes the link.
            If Me.GComboTicket.SelectedIndex <> -1 Then
                ' Load selects ticket items by ticket code followed by MinUnit text, so company,
                ' code and MinUnit are read back through GTicketCodeUsage rather than straight
                ' from the combo.
                TicketCodeUsage = New GBasic.GTicketCodeUsage(GComboTicket.GetSelectedSuffix(), GComboTicket.GetSelectedCode())
                Support.Ticket_CompanyCode.Value = TicketCodeUsage.CompanyCode
                Support.Ticket_Code.Value = TicketCodeUsage.Code
                Support.Ticket_MinUnit.Value = TicketCodeUsage.Usage
                TicketCodeUsage = Nothing
            Else
                Support.Ticket_CompanyCode.Value = ""
                Support.Ticket_Code.Value = ""
                Support.Ticket_MinUnit.Value = 0
            End If
            Support.SupportType_CompanyCode.Value = Me.gcomboSupportType.GetSelectedSuffix
            Support.SupportType_Code.Value = Me.gcomboSupportType.GetSelectedCode
            ' Then make the update and verify errors
            If Create Then
                Res = Support.AddNew(True)
            Else
                Res = Support.Update(True)
            End If
            GGlobal.mdiMainForm.Cursor = Cursors.Default
        End If
        If Res Then
            ' Clearing the flag before Close stops Closing from asking about unsaved changes that
            ' were just saved.
            Modify = False
            Me.Close()
        Else
            ' On a failed save the form stays open and the error held by GD is shown.
            Call GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If

    End Sub
    Private Sub mdiSupport_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' In edit mode mskCode is hidden, so focus goes to the label field; any focus error is
        ' ignored.
        On Error Resume Next
        If Create Then
            mskCode.Focus()
        Else
            mskLabel.Focus()
        End If
    End Sub
    Private Sub Form_Initialize_Renamed()
        ' Str puts a leading space before a positive number (5 gives " 5"), so Trim yields "5".
        ' The counter is then raised so the next form gets its own key.
        MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
        GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
        GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
    End Sub
    Private Sub mdiSupport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Read first because LoadMessage and UpdateContext both depend on this permission.
        AllowUpd = GGlobal.UI.Cashier.Allow("SGDSupportUpd")
        GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor
        GGlobal.mdiMainForm.CenterMDI(Me)
        ' Load tickets
        LoadTicket()
        ' Load cmb_Type
        gcomboSupportType.SetItemList(GData.GSupportType.MakeItemList(GGlobal.UI.Company, True))
        ' Loadind support if it is a modification
        If Not Create Then
            ' In edit mode the code is shown as a read-only label and cannot be changed.
            Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
            Me.lblCodeValue.Visible = True
            Me.mskCode.Visible = False
            ' Retrieving the datas
            If UpgradeSupport.GDataGDGlobal_definst.GD.FindSupport(SupportCompanyCode, SupportCode, Support) Then
                Me.lblCodeValue.Text = Support.Code.Value
                Me.mskCode.Text = Support.Code.Value
                Me.mskLabel.Text = Support.Label.Value
                If Support.Duplicate.Value Then
                    Me.chkDuplicate.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    Me.chkDuplicate.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If
                If Support.Ticket_Code.Value <> "" Then
                    Dim Tic As New GData.GTicket
                    If UpgradeSupport.GDataGDGlobal_definst.GD.FindTicket(Support.Ticket_CompanyCode, Support.Ticket_Code, Support.Ticket_MinUnit.Value, Tic) Then
                        ' The combo key is the ticket code joined with its trimmed MinUnit, so
                        ' code "T1" with MinUnit 3 is selected as "T13".
                        Me.GComboTicket.SelectItemByCodeAndSuffix(Tic.Code.Value & Trim(Str(Tic.MinUnit)), Tic.CompanyCode.Value)
                    End If
                End If
                Me.gcomboSupportType.SelectItemByCodeAndSuffix(Support.SupportType_Code.Value, Support.SupportType_CompanyCode.Value)
                ' A record owned by another company is shown read-only: its editing controls are
                ' disabled and its company code is displayed.
                Me.IsOwner = (GGlobal.UI.Company.Code.Value = Support.CompanyCode.Value)
                If Me.IsOwner Then
                    lblCompanyCode.Visible = False
                    lblCompanyCodeValue.Visible = False
                Else
                    Me.mskLabel.GEnabled = False
                    Me.GComboTicket.GEnabled = False
                    Me.gcomboSupportType.GEnabled = False
                    Me.chkDuplicate.Enabled = False
                    lblCompanyCode.Visible = True
                    Me.lblCompanyCodeValue.Visible = True
                    Me.lblCompanyCodeValue.Text = Support.CompanyCode.Value
                End If
            End If
        Else
            ' A new record always belongs to the current company.
            Me.IsOwner = True
            Me.lblCodeValue.Visible = False
            Me.mskCode.Visible = True
            lblCompanyCode.Visible = False
            lblCompanyCodeValue.Visible = False
        End If
        ' These steps read Create, IsOwner and the loaded code, so they must run after the branch
        ' above.
        LoadIcon()
        LoadMessage()
        UpdateContext()
        Me.picSupport.BackColor = System.Drawing.SystemColors.Control
        ' Setting the text and check boxes above fired the change handlers, so the flag is reset
        ' to make a freshly opened form count as unchanged.
        Me.Modify = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        GGlobal.mdiMainForm.Cursor = Cursors.Default
    End Sub
    Private Sub mdiSupport_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim msgBox As GUI.GDeclaration.ETypeMessageBox
        Dim Cancel As New GUI.GMessageBox
        ' Only unsaved edits to an existing record, made with update permission, prompt; answering
        ' No cancels the close. New records close without asking.
        If Me.Modify And (Not Create) And AllowUpd Then
            msgBox = GUI.GDeclaration.ETypeMessageBox.ETMBCancel
            If GUI.GMessageBox.Display(msgBox) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        ' Removing this page from in MDI form collection.
        If GGlobal.mdiMainForm.MDIs.Contains(Me.MDIKey) Then GGlobal.mdiMainForm.MDIs.Remove(Me.MDIKey)
        ' When IsOwner reports no form of this type open, this one is hidden and the support list
        ' is shown.
        If GGlobal.UI.ReturnList Then
            If Not GGlobal.mdiMainForm.IsOpen(Me.GetType) Then
                Me.Hide()
                GGlobal.ShowFormList(GetType(frmSupportList))
            End If
        End If
    End Sub
    Private Sub LoadIcon()
        If Me.Create Then
            Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Medium-New")
            Me.picSupport.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Medium-New", 32, 32)
        Else
            Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Medium")
            Me.picSupport.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Medium", 32, 32)
        End If
    End Sub
    Private Sub LoadMessage()
        Dim Index As Integer
        If Me.Create Then
            Me.Text = GGlobal.MMessage.FindMessage(9, ELabel.ELCaptionNew)
        Else
            Me.Text = GGlobal.MMessage.FindMessage(9, ELabel.ELCaption) & " " & Support.Code.Value
        End If
        ' The caption gets the read-only suffix when the record belongs to another company or the
        ' cashier lacks update permission.
        If Not (Me.IsOwner And AllowUpd) Then Me.Text = Me.Text & " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
        Me.fraId.Text = GGlobal.MMessage.FindMessage(9, ELabel.ELIdentify)
        Me.lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
        Me.lblCompanyCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
        Me.lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
        Me.cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        Me.cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        Me.cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
        Me.lblTicket.Text = GGlobal.MMessage.FindMessage(9, ELabel.ElblTicket)
        Me.chkDuplicate.Text = GGlobal.MMessage.FindMessage(9, ELabel.echkduplicata)
        Me.lblSupportType.Text = GGlobal.MMessage.FindMessage(9, ELabel.lblSupportType)
    End Sub
    Private Sub UpdateContext()
        Dim Allow As Boolean
        Allow = Me.AllowUpd
        ' VB's And does not short-circuit, so both IsFieldValid calls always run and each field
        ' label is marked even when Allow is already False.
        Allow = Allow And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(Me.mskCode.Text) <> "", Me.lblCode)
        Allow = Allow And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(Me.mskLabel.Text) <> "", Me.lblLabel)
        Allow = Allow And Me.IsOwner
        ' OK is enabled only with update permission, a non-blank code and label, and ownership of
        ' the record.
        Me.cmdOK.Enabled = Allow
    End Sub
    Private Sub GComboTicket_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboTicket.Change
        ' Combo and check-box changes only raise the flag; only the two text fields re-check
        ' whether OK is enabled.
        Me.Modify = True
    End Sub
    Private Sub gcomboSupportType_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gcomboSupportType.Change
        Me.Modify = True
    End Sub
    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        Me.Modify = True
        UpdateContext()
    End Sub
    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Me.Modify = True
        UpdateContext()
    End Sub
    Private Sub LoadTicket()
        Dim Sql As String
        Sql = "SELECT Code,MinUnit,MaxUnit,Label,CompanyCode"
        Sql = Sql & " FROM Ticket "
        ' ConfigCodeToSQLEgal supplies the comparison that follows the CompanyCode column name,
        ' limiting the list to the companies of the current configuration.
        Sql = Sql & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Sql = Sql & " AND Type= " & 1
        ' MinUnit is turned into a string for the database type so it can be joined to Code,
        ' ordering rows the same way the combo keys are built.
        Sql = Sql & " ORDER BY Code +" & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType, "MinUnit") & " , CompanyCode "
        ' The column names tell MakeItemList which fields form each item's code, suffix, label and
        ' unit range.
        Me.GComboTicket.SetItemList(GData.GTicket.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers(), Sql, "Code", "CompanyCode", "Label", "MinUnit", "MaxUnit"))
    End Sub

End Class
