' Builds an MDI child window that creates or edits one paylater linear contract: its code, label,
' a default ticket and a maximum ticket. The constructor registers the window in the main form's
' MDI collection under a counter key, and Init must be called before the window loads, because
' Load reads the contract's code and GCreateFrom to choose between create and edit mode. Load
' fills the captions and the two ticket combos, then UpdateContext decides whether OK is enabled;
' each edit sets Modify and re-runs UpdateContext. OK copies the screen values into the contract,
' saves it through AddNew or Update, and ends the data transaction with the result. Closing asks
' for confirmation when there are unsaved changes, drops the MDI key and can reopen the contract
' list.
Option Strict Off
Option Explicit On

Friend Class mdiPaylaterLinearContract
    Inherits Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The parent must be set before registration so the window opens inside the main form.
        Me.MdiParent = GGlobal.mdiMainForm
        GGlobal.mdiMainForm.Show()
        Form_Initialize_Renamed()
    End Sub

#Region "Friend Methods"

    ''' <summary>
    ''' Message indexes within message group 235: ETitle is not used by name, since LoadMessage
    ''' passes the literal 0 for the title.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        EDefaultTicket = 1
        EMaxTicket = 2
    End Enum

#Region "Friend Properties"

    ''' <summary>
    ''' When Contract is Nothing the getter falls through and returns Nothing.
    ''' </summary>
    Public ReadOnly Property PaylaterLinearContractCode() As String
        Get
            If Contract IsNot Nothing Then
                Return Contract.Code.Value
            End If
        End Get
    End Property

    Public ReadOnly Property PaylaterLinearContractCompanyCode() As String
        Get
            If Contract IsNot Nothing Then
                Return Contract.CompanyCode.Value
            End If
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The key is the counter's current value as text, for example 7 gives "7" (Trim drops the
    ''' leading space Str adds), and the counter then moves to 8, so each open window gets its own
    ''' key; Closing removes the window by this key.
    ''' </summary>
    Private Sub Form_Initialize_Renamed()

        'Incrémente le compteur de MDI
        MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
        Call GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey, Nothing, Nothing)
        GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
    End Sub

#End Region

#Region "Private"

    ''' <summary>
    ''' Must run before the window is shown, because the Load handler reads Contract and
    ''' GCreateFrom.
    ''' </summary>
    Public Sub Init(ByRef PaylaterLinearContract As GData.GPaylaterLinearContract, ByRef CreateFrom As Boolean)

        Contract = PaylaterLinearContract
        GCreateFrom = CreateFrom
    End Sub

    Private Sub LoadMessage()

        ' Title is set only in create mode, so an edit window shows the base message, a space and
        ' the contract code.
        Me.Text = GGlobal.MMessage.FindMessage(235, 0) & Title & " " & Contract.Code.Value
        If Not AllowUpd Then Me.Text = Me.Text & " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
        cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
        cmdOk.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        fraId.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIdentification)
        lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
        lblCompanyCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
        lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
        lblDefaultTicket.Text = GGlobal.MMessage.FindMessage(235, ELabel.EDefaultTicket)
        lblMaxTicket.Text = GGlobal.MMessage.FindMessage(235, ELabel.EMaxTicket)

    End Sub

    ''' <summary>
    ''' OK is enabled only when the user has update permission, label, code and default ticket are
    ''' all filled, and, when editing, the contract belongs to the current company.
    ''' </summary>
    Private Sub UpdateContext()

        Dim Ok As Boolean
        Ok = AllowUpd

        'Vérifie la saisie des champs obligatoire
        Ok = Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
        ' VB And does not short-circuit, so every field check runs even after an earlier one has
        ' failed.
        Ok = Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
        Ok = Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(GcmbDefaultTicket.Text) <> "", lblDefaultTicket)

        If Not GCreate And (GGlobal.UI.Company.Code.Value <> Contract.CompanyCode.Value) Then
            Ok = False
        End If

        cmdOk.Enabled = Ok
    End Sub

    ''' <summary>
    ''' Lists simple tickets of the configured companies that have a ParamTicket row with hour
    ''' permission for the reserved price group; DISTINCT keeps a ticket matched by several
    ''' ParamTicket rows from appearing more than once.
    ''' </summary>
    Private Sub LoadGcmbDefaultTicket()

        Dim Sql As String


        Sql = "SELECT DISTINCT Ticket.Code,Ticket.MinUnit,Ticket.MaxUnit,Ticket.Label,Ticket.CompanyCode"
        Sql = Sql & " FROM Ticket,ParamTicket"
        Sql = Sql & " WHERE ParamTicket.PermissionType=" & CInt(GData.GDeclaration.ETicketPermissionType.ETPTHour)
        Sql = Sql & " AND ParamTicket.CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Sql = Sql & " AND ParamTicket.PriceGroup_Code" & UpgradeSupport.GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLEgal
        Sql = Sql & " AND ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        Sql = Sql & " AND ParamTicket.Ticket_Code=Ticket.Code"
        Sql = Sql & " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"
        Sql = Sql & " AND Ticket.CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Sql = Sql & " AND Ticket.Type= " & CInt(GData.GDeclaration.ETicketType.ETTSimpleTicket)
        Sql = Sql & " ORDER BY Ticket.Code,Ticket.MinUnit,Ticket.CompanyCode"

        GcmbDefaultTicket.SetItemList(GData.GTicket.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, Sql, "Code", "CompanyCode", "Label", "MinUnit", "MaxUnit"))
        ' The first argument is the ticket code followed by its MinUnit as text, for example code
        ' "T1" with MinUnit 2 gives "T12"; the second is the company code. If the stored ticket is
        ' not found, nothing is selected.
        If Contract.Ticket_Code.Value <> "" Then
            Dim Ticket As GData.GTicket = New GData.GTicket
            If UpgradeSupport.GDataGDGlobal_definst.GD.FindTicket(Contract.Ticket_CompanyCode, Contract.Ticket_Code, Contract.Ticket_MinUnit, Ticket) Then
                GcmbDefaultTicket.SelectItemByCodeAndSuffix(Ticket.Code.Value & Trim(Str(Ticket.MinUnit)), Ticket.CompanyCode.Value)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike the default ticket list, this one takes every simple ticket of the configured
    ''' companies without the ParamTicket filter.
    ''' </summary>
    Private Sub LoadGcmbMaxTicket()

        Dim Sql As String

        Sql = "SELECT Code,MinUnit,MaxUnit,Label,CompanyCode"
        Sql = Sql & " FROM Ticket"
        Sql = Sql & " WHERE CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Sql = Sql & " AND Type= " & CInt(GData.GDeclaration.ETicketType.ETTSimpleTicket)
        ' Sorts on code concatenated with MinUnit as text, using the converter so the string cast
        ' suits the database type.
        Sql = Sql & " ORDER BY Code +" & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType, "MinUnit") & " , CompanyCode "

        GcmbMaxTicket.SetItemList(GData.GTicket.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, Sql, "Code", "CompanyCode", "Label", "MinUnit", "MaxUnit"))
        If Contract.Max_TicketCode.Value <> "" Then
            Dim Ticket As GData.GTicket = New GData.GTicket
            If UpgradeSupport.GDataGDGlobal_definst.GD.FindTicket(Contract.Max_TicketCompanyCode, Contract.Max_TicketCode, Contract.Max_TicketMinUnit, Ticket) Then
                GcmbMaxTicket.SelectItemByCodeAndSuffix(Ticket.Code.Value & Trim(Str(Ticket.MinUnit)), Ticket.CompanyCode.Value)
            End If
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Call Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click

    End Sub

    ''' <summary>
    ''' When nothing was modified, Ok stays True and the window simply closes without saving.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click

        Dim Ok As Boolean = True

        If Modify Then

            GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor

            Dim TicketUsage As GBasic.GTicketCodeUsage
            ' An empty selection clears all three default ticket fields, with MinUnit set to 0.
            If GcmbDefaultTicket.SelectedIndex = -1 Then
                Contract.Ticket_CompanyCode.Value = ""
                Contract.Ticket_Code.Value = ""
                Contract.Ticket_MinUnit = 0
            Else
                ' The selected entry is split back into company code, ticket code and usage; the
                ' usage becomes the contract's MinUnit.
                TicketUsage = New GBasic.GTicketCodeUsage(GcmbDefaultTicket.GetSelectedSuffix(), GcmbDefaultTicket.GetSelectedCode())
                Contract.Ticket_CompanyCode.Value = TicketUsage.CompanyCode
                Contract.Ticket_Code.Value = TicketUsage.Code
                Contract.Ticket_MinUnit = TicketUsage.Usage
                TicketUsage = Nothing
            End If

            Dim MaxTicketUsage As GBasic.GTicketCodeUsage
            If GcmbMaxTicket.SelectedIndex = -1 Then
                Contract.Max_TicketCompanyCode.Value = ""
                Contract.Max_TicketCode.Value = ""
                Contract.Max_TicketMinUnit = 0
            Else
                MaxTicketUsage = New GBasic.GTicketCodeUsage(GcmbMaxTicket.GetSelectedSuffix(), GcmbMaxTicket.GetSelectedCode())
                Contract.Max_TicketCompanyCode.Value = MaxTicketUsage.CompanyCode
                Contract.Max_TicketCode.Value = MaxTicketUsage.Code
                Contract.Max_TicketMinUnit = MaxTicketUsage.Usage
                MaxTicketUsage = Nothing
            End If

            Contract.Label.Value = mskLabel.Text

            ' Code and company are assigned only when creating; an existing contract keeps its
            ' key.
            If GCreate Then

                Contract.Code.Value = mskCode.Text
                Contract.CompanyCode.Value = GGlobal.UI.Company.Code.Value

                Ok = Contract.AddNew(False)

            Else

                Ok = Contract.Update(False)

            End If

            ' The save result is passed to EndTransaction before the outcome is handled.
            Call UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(Ok)

            GGlobal.mdiMainForm.Cursor = Cursors.Default

        End If

        ' On failure the window stays open with Modify still set, and the data layer's error is
        ' displayed.
        If Ok Then
            Modify = False
            Me.Close()
        Else
            Call GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Every edit marks the form modified and re-evaluates whether OK can be pressed.
    ''' </summary>
    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        Modify = True
        Call UpdateContext()
    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        Call UpdateContext()
    End Sub

    Private Sub GcmbDefaultTicket_SelectedItemChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles GcmbDefaultTicket.SelectedItemChanged
        Modify = True
        Call UpdateContext()
    End Sub

    Private Sub GcmbMaxTicket_SelectedItemChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles GcmbMaxTicket.SelectedItemChanged
        Modify = True
        Call UpdateContext()
    End Sub

    Private Sub mdiPaylaterLinearContract_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        Dim AllowSPending As Boolean
        AllowSPending = True

        AllowUpd = GGlobal.UI.Cashier.Allow("SGDPaylaterLinearUpd")


        ' A contract with no code, or a create-from request, opens in create mode; in create-from
        ' the code and label boxes start empty, but the ticket combos are still preselected from
        ' the source contract's tickets.
        GCreate = (Contract.Code.Value = "") Or (GCreateFrom)

        If GCreate Then

            lblCodevalue.Visible = False
            ' The title becomes the cleaned create-from or new message with a space on each side.
            Me.Title = " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(IIf(GCreateFrom, GUI.GDeclaration.EGGUIDglobalMessages.EGUCreateFrom, GUI.GDeclaration.EGGUIDglobalMessages.EGUNew))) & " "

            lblCompanyCode.Visible = False
            Me.lblCompanyCodeValue.Visible = False

        Else
            mskCode.Visible = False
            lblCodevalue.Text = Contract.Code.Value
            mskLabel.Text = Contract.Label.Value
            mskCode.Text = Contract.Code.Value


            ' AllowSPending is always True here, so a contract from another company is shown
            ' read-only: its fields are disabled, its company code is shown, and UpdateContext
            ' keeps OK disabled.
            If AllowSPending And (GGlobal.UI.Company.Code.Value <> Contract.CompanyCode.Value) Then
                mskLabel.GEnabled = False
                GcmbDefaultTicket.GEnabled = False
                GcmbMaxTicket.GEnabled = False

                lblCompanyCode.Visible = True
                lblCompanyCodeValue.Visible = True
                Me.lblCompanyCodeValue.Text = Contract.CompanyCode.Value
            Else
                lblCompanyCode.Visible = False
                Me.lblCompanyCodeValue.Visible = False
            End If

        End If

        ' LoadMessage relies on Title set above, and UpdateContext runs last so it sees the filled
        ' combos.
        Call LoadMessage()
        Call LoadGcmbDefaultTicket()
        Call LoadGcmbMaxTicket()
        Call UpdateContext()

        GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor
        GGlobal.mdiMainForm.CenterMDI(Me)
        ' Reset after loading so the window opens unmodified even if filling the fields above
        ' raised change events.
        Modify = False

        Me.WindowState = FormWindowState.Maximized
        GGlobal.mdiMainForm.Cursor = Cursors.Default
    End Sub

    Private Sub mdiPaylaterLinearContract_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim MessageBox As GUI.GMessageBox = New GUI.GMessageBox
        Dim Rep As MsgBoxResult

        ' Confirmation is asked only for unsaved changes by a user allowed to update; answering No
        ' cancels the close and keeps the MDI registration.
        If Modify And AllowUpd Then
            Rep = GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel)
            If Rep = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then
            Call GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
        End If

        ' The check for other open windows of this type runs after this window's own key has been
        ' removed; the list is reopened only when none remain.
        If GGlobal.UI.ReturnList Then
            If Not GGlobal.mdiMainForm.IsOpen(Me.GetType) Then
                Me.Hide()
                GGlobal.ShowFormList(GetType(frmPaylaterLinearContractList))
            End If
        End If
    End Sub
#End Region
#Region "Private Attributes"

    ''' <summary>
    ''' Starts as an empty contract so the properties have an object before Init replaces it.
    ''' </summary>
    Private Contract As GData.GPaylaterLinearContract = New GData.GPaylaterLinearContract
    Private MDIKey As String

    ''' <summary>
    ''' Set by every edit handler, cleared after Load and after a successful save; Closing reads it
    ''' to decide whether to ask.
    ''' </summary>
    Private Modify As Boolean
    Private AllowUpd As Boolean
    Private GCreate As Boolean
    Private GCreateFrom As Boolean
    Private Title As String

#End Region

End Class
