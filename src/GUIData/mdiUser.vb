' Edits one or several cashier records in an MDI child window. The constructor registers the form
' with the main window. On Load the form reads Cashiers: a single entry is shown field by field,
' and several entries are listed by code, with each editor disabled until its matching 'multi'
' checkbox is ticked. Change handlers set Modify and rerun UpdateContext, which enables OK only
' when permission and required fields allow it. OK writes values back inside database
' transactions, one per cashier in multi mode; closing confirms unsaved edits, unregisters the
' form and may reopen the user list.
Option Strict Off
Option Explicit On

Friend Partial Class mdiUser
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Records to edit. Load reads this collection, so it must be filled between New and the first
    ''' Show; one item selects single mode, and any other count selects multi mode.
    ''' </summary>
    Public Cashiers As New GData.GCollectionGCashier
    ''' <summary>
    ''' Key under which this form sits in the main window's MDIs collection; Closing removes the
    ''' form with the same key.
    ''' </summary>
    Private MDIKey As String
    ''' <summary>
    ''' Set by every change handler and cleared at the end of Load and after a successful save; OK
    ''' saves nothing while it is False, and Closing asks for confirmation only while it is True.
    ''' </summary>
    Private Modify As Boolean
    ''' <summary>
    ''' True when exactly one cashier is edited. It is computed in Load and chooses between the
    ''' full-record save and the per-field multi save.
    ''' </summary>
    Private Simple As Boolean
    ''' <summary>
    ''' Stays False until Load has finished, so the chkMulti handlers ignore the check-state events
    ''' that happen while the controls are being set up.
    ''' </summary>
    Private formLoaded As Boolean = False
    ''' <summary>
    ''' Result of the "SGDUserUpd" permission check for the logged-in cashier. Without it, OK stays
    ''' disabled, the password is masked and the title gets a read-only suffix.
    ''' </summary>
    Private AllowUpd As Boolean
    '26/02/2004 1.7.12 Allowed Update added

    Private Enum ELabel
        ''' <summary>
        ''' Message indexes in group 91 passed to FindMessage by LoadMessage; ETitle's value 0
        ''' matches the title lookup FindMessage(91, 0). The numbering has gaps, so each value is a
        ''' fixed index, not a position.
        ''' </summary>
        ETitle = 0
        ELlblProfile = 1
        ELlblLabel = 6
        ELlblFax = 7
        ELlblMail = 8
        ELlblSurName = 9
        ELlblJob = 10
        ELlblCom = 11
        ELlblCalAct = 14
        EChkValid = 15
        EFraValid = 16
        ELlblTel = 17
        ELlblPass = 18
        ELlblPortable = 19
        ELGroupStartCash = 20
        ELlblStartCash = 21
        EChkAmountMonitoring = 22
    End Enum

    ''' <summary>
    ''' MdiParent is set and the main window is shown before Form_Initialize_Renamed, so the form is
    ''' registered under its key as soon as it is constructed, even before Load runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.MdiParent = GGlobal.mdiMainForm
        GGlobal.mdiMainForm.Show()
        Form_Initialize_Renamed()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Closing still runs, so unsaved edits trigger the confirmation prompt.
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' Opens the help topic for this form, anchored to the form's window handle.
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_User.htm")
    End Sub

    ''' <summary>
    ''' Saves the edits. When Modify is False the database is not touched and the form just closes;
    ''' otherwise the outcome of Update decides between closing and showing the data layer's error.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim Success As Boolean
        Dim Cashier As GData.GCashier = Nothing

        ' Starts True so that a click with no changes counts as success and closes the form.
        Success = True

        If Modify Then

            ' The wait cursor is set on the main window, not on this form, and is reset to Default
            ' once both save branches finish.
            GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor

            If Not Simple Then
                ' Multi mode: each cashier gets its own transaction. After one Update fails,
                ' Success stays False, so later cashiers skip Update, but their transaction is
                ' still opened and ended with False.
                For Each Cashier In Cashiers

                    GDataGDGlobal_definst.GD.BeginTransaction()

                    ' Only fields whose multi checkbox is ticked are copied, so unticked fields
                    ' keep each cashier's own stored value.
                    If CType(chkMultiProfile, GXCheckBox.GCheckBox).CheckState = System.Windows.Forms.CheckState.Checked Then
                        '02/01/04 1.4.10 Profil facultatif
                        If gComboProfile.BoundText <> "" Then
                            Cashier.Profile_CompanyCode.Value = GGlobal.UI.Company.Code.Value
                            Cashier.Profile_Code.Value = gComboProfile.BoundText
                        Else
                            ' An empty profile selection clears both the company and code parts of
                            ' the profile reference.
                            Cashier.Profile_CompanyCode.Value = ""
                            Cashier.Profile_Code.Value = ""
                        End If
                    End If

                    If chkMultiName.CheckState = System.Windows.Forms.CheckState.Checked Then
                        Cashier.Name.Value = mskLabel.Text
                        '29/04/03 1.4.0(A047)
                    End If

                    If chkMultiSurname.CheckState = System.Windows.Forms.CheckState.Checked Then
                        Cashier.Surname.Value = mskSurname.Text
                    End If

                    If chkMultiPassword.CheckState = System.Windows.Forms.CheckState.Checked Then
                        Cashier.Password.Value = mskPassword.Text
                    End If

                    If chkMultiJob.CheckState = System.Windows.Forms.CheckState.Checked Then
                        Cashier.Job.Value = mskJob.Text
                    End If

                    If chkMultiMobile.CheckState = System.Windows.Forms.CheckState.Checked Then
                        Cashier.PortableNumber.Value = mskPortable.Text
                    End If

                    If chkMultiPhone.CheckState = System.Windows.Forms.CheckState.Checked Then
                        Cashier.TelephonNumber.Value = mskTel.Text
                    End If

                    If chkMultiFax.CheckState = System.Windows.Forms.CheckState.Checked Then
                        Cashier.FaxNumber.Value = mskFax.Text
                    End If

                    If chkMultiMail.CheckState = System.Windows.Forms.CheckState.Checked Then
                        Cashier.Mail.Value = mskMail.Text
                    End If

                    If chkMultiComment.CheckState = System.Windows.Forms.CheckState.Checked Then
                        Cashier.Comment.Value = mskComment.Text
                    End If

                    If chkMultiValid.CheckState = System.Windows.Forms.CheckState.Checked Then
                        ' Stores the state of the shared chkValid box, not a per-cashier value,
                        ' into every selected cashier.
                        Cashier.Valid.Value = chkValid.CheckState = System.Windows.Forms.CheckState.Checked
                    End If

                    If chkMultiCalendar.CheckState = System.Windows.Forms.CheckState.Checked Then
                        ' An empty calendar selection clears code, company and type together; type
                        ' 0 stands for no calendar, and ECATActivity is set only when a code is
                        ' chosen.
                        If gComboAct.BoundText <> "" Then
                            Cashier.Calendar_CompanyCode.Value = GGlobal.UI.Company.Code.Value
                            Cashier.Calendar_Code.Value = gComboAct.BoundText
                            Cashier.Calendar_Type.Value = GData.GDeclaration.ECalendarType.ECATActivity
                        Else
                            Cashier.Calendar_CompanyCode.Value = ""
                            Cashier.Calendar_Code.Value = ""
                            Cashier.Calendar_Type.Value = 0
                        End If
                    End If
                    '01/04/2004 1.7.14
                    If chkMultiAmountMonitoring.CheckState = System.Windows.Forms.CheckState.Checked Then
                        Cashier.AmountMonitoring.Value = (chkAmountMonitoring.CheckState = System.Windows.Forms.CheckState.Checked)
                        '01/04/2004 1.7.14
                    End If

                    If chkMultiStartCash.CheckState = System.Windows.Forms.CheckState.Checked Then
                        ' CDbl converts the text of the start-cash field; text it cannot parse
                        ' raises an exception before Update is reached.
                        Cashier.StartCash.Value = CDbl(mskStartCash.Text)
                        '01/04/2004 1.7.14
                    End If


                    ' Update runs only while every earlier cashier succeeded; its False result
                    ' rolls back through EndTransaction.
                    If Success Then Success = Cashier.Update(False)

                    ' EndTransaction receives the success flag, so a failed Update ends this
                    ' cashier's transaction with False.
                    GDataGDGlobal_definst.GD.EndTransaction(Success)
                Next Cashier
            Else
                '... Simple
                GDataGDGlobal_definst.GD.BeginTransaction()

                '11/02/2004 1.7.5
                Cashier = Cashiers.Item(1)

                ' Single mode writes every field unconditionally, taking the company from the
                ' current UI company and the code from the read-only label filled in Load.
                Cashier.CompanyCode.Value = GGlobal.UI.Company.Code.Value
                Cashier.Code.Value = lblCodeValue.Text
                Cashier.Name.Value = mskLabel.Text
                Cashier.TelephonNumber.Value = mskTel.Text
                Cashier.FaxNumber.Value = mskFax.Text
                Cashier.Mail.Value = mskMail.Text
                Cashier.Surname.Value = mskSurname.Text
                Cashier.Job.Value = mskJob.Text
                Cashier.Comment.Value = mskComment.Text
                Cashier.Password.Value = mskPassword.Text
                Cashier.PortableNumber.Value = mskPortable.Text

                ' The Valid flag mirrors the checkbox exactly: Checked gives True, and any other
                ' state gives False.
                If CType(chkValid, System.Windows.Forms.CheckBox).CheckState = System.Windows.Forms.CheckState.Checked Then
                    '30/05/00
                    Cashier.Valid.Value = True
                Else
                    Cashier.Valid.Value = False
                End If

                '01/04/2004 1.7.14
                If chkAmountMonitoring.CheckState = System.Windows.Forms.CheckState.Checked Then
                    ' AmountMonitoring follows the same rule: True only when the box is Checked.
                    Cashier.AmountMonitoring.Value = True
                Else
                    Cashier.AmountMonitoring.Value = False
                End If

                ' Same profile rule as in multi mode: an empty selection clears both reference
                ' parts.
                If gComboProfile.BoundText <> "" Then
                    '02/01/04 1.4.10 Profil facultatif
                    Cashier.Profile_CompanyCode.Value = GGlobal.UI.Company.Code.Value
                    Cashier.Profile_Code.Value = gComboProfile.BoundText
                Else
                    Cashier.Profile_CompanyCode.Value = ""
                    Cashier.Profile_Code.Value = ""
                End If

                ' Same calendar rule as in multi mode: an empty selection resets the code, company
                ' and type (0).
                If gComboAct.BoundText <> "" Then
                    Cashier.Calendar_CompanyCode.Value = GGlobal.UI.Company.Code.Value
                    Cashier.Calendar_Code.Value = gComboAct.BoundText
                    '1.6.0 S009 [17/05/2006]
                    Cashier.Calendar_Type.Value = GData.GDeclaration.ECalendarType.ECATActivity
                Else
                    Cashier.Calendar_CompanyCode.Value = ""
                    Cashier.Calendar_Code.Value = ""
                    Cashier.Calendar_Type.Value = 0
                End If

                '01/04/2004 1.7.14
                Cashier.StartCash.Value = CDbl(mskStartCash.Text)
                ' Only this single Update decides Success in single mode.
                Success = Cashier.Update(False)


                ' Ends the transaction with the Update result.
                GDataGDGlobal_definst.GD.EndTransaction(Success)
            End If

            ' Reset here for both branches, so an exception thrown earlier would leave the wait
            ' cursor on the main window.
            GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default

        End If

        If Success Then
            ' Modify is cleared before Close so that Closing does not ask to discard changes that
            ' were just saved.
            Modify = False
            Me.Close()
        Else
            ' Shows the last error held by the data layer; the form stays open so the user can
            ' correct the values and retry.
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True)
        End If
    End Sub

    Private Sub mdiUser_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Any error raised by Focus, for example on a disabled field, is ignored.
        On Error Resume Next
        mskLabel.Focus()
    End Sub

    Private Sub Form_Initialize_Renamed()
        ' Str puts a leading space before a positive number and Trim removes it, so a counter of 5
        ' gives the key "5".
        MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
        GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
        ' Incrementing after Add gives the next form a different key.
        GGlobal.mdiMainForm.MDIKey += 1
    End Sub

    Private Sub mdiUser_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The current design size becomes the minimum before the window is maximized below.
        Me.MinimumSize = Me.Size
        '07/08/03 1.4.0 bug
        Me.AllowUpd = GGlobal.UI.Cashier.Allow("SGDUserUpd")
        Dim Cashier As GData.GCashier = Nothing
        GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor


        GGlobal.mdiMainForm.CenterMDI(Me)

        ' Decides the single or multi layout; Cashiers must already be filled at this point.
        Simple = (Cashiers.Count = 1)

        ' Runs before the BoundText assignments below, so the combos have their query and data
        ' source before a value is selected in them.
        LoadCombo()

        'Edition d'un enregistrement
        If Simple Then

            ' Item is indexed from 1, as in the other single-mode code.
            Cashier = Cashiers.Item(1)


            lblCodeValue.Text = Cashier.Code.Value

            '07/08/03 1.4.0 bug
            If Me.AllowUpd Then
                ' Users with update permission see the password in clear text; others see
                ' asterisks.
                mskPassword.PasswordChar = ""
            Else
                mskPassword.PasswordChar = "*"
            End If

            '07/08/03 1.4.0 bug
            With Cashier
                '02/01/04 1.4.10 Profil facultatif
                If Cashier.Profile_Code.Value <> "" Then
                    ' BoundText is assigned only for a non-empty code, so a cashier without a
                    ' profile leaves the combo unselected.
                    gComboProfile.BoundText = Cashier.Profile_Code.Value
                End If
                '08/01/04 1.4.10 Profil
                mskLabel.Text = Cashier.Name.Value
                mskTel.Text = Cashier.TelephonNumber.Value
                mskFax.Text = Cashier.FaxNumber.Value
                mskMail.Text = Cashier.Mail.Value
                mskSurname.Text = Cashier.Surname.Value
                mskJob.Text = Cashier.Job.Value
                mskComment.Text = Cashier.Comment.Value
                mskPortable.Text = Cashier.PortableNumber.Value
                mskPassword.Text = Cashier.Password.Value

                ' Filling the controls fires their change handlers, which set Modify; Load resets
                ' Modify to False at its end.
                If Cashier.Valid.Value Then
                    chkValid.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    chkValid.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If

                '01/04/2004 1.7.14
                If Cashier.AmountMonitoring.Value Then
                    chkAmountMonitoring.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    chkAmountMonitoring.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If



                '31/08/00
                If Cashier.Calendar_Code.Value <> "" Then
                    '27/04/2002 1.1.5 positionnement du combo lorsqu'il est vide
                    gComboAct.BoundText = Cashier.Calendar_Code.Value
                End If

                ' The display format comes from the main currency before the value is assigned.
                mskStartCash.ViewFormat = GDataGDGlobal_definst.GD.MainCurrency.GetFormatCurr(True)
                '01/04/2004 1.7.14
                mskStartCash.Text = Cashier.StartCash.Value
            End With
        Else
            ' Multi mode lists the codes of all selected cashiers instead of loading one cashier's
            ' values.
            For Each Cashier In Cashiers
                lstCodes.Items.Add(Cashier.Code.Value)
            Next Cashier
        End If

        ' Only the background colour is set here; the image box is not otherwise used in this
        ' file.
        picCashier.BackColor = System.Drawing.SystemColors.Control

        '01/04/2004 1.7.14

        groupBoxStartCash.Visible = False

        '... Multi modif
        loadMultiSimple()

        'Affichage du titre de la fenetre + message traduit
        LoadMessage()

        ' Runs before formLoaded and the Modify reset, so OK starts in the correct state.
        UpdateContext()
        Me.formLoaded = True
        ' Clears the Modify flag that was set by the handlers fired while the fields were being
        ' filled.
        Modify = False
        'Taille maximale de l'écran
        Me.WindowState = FormWindowState.Maximized
        GGlobal.mdiMainForm.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets which controls are visible and enabled. In multi mode every editor starts disabled and
    ''' the chkMulti handlers enable them one by one. In single mode editors are enabled only when
    ''' the cashier belongs to the current UI company.
    ''' </summary>
    Private Sub loadMultiSimple()
        Dim multicompany As Boolean
        If Not Me.simple Then
            ' In multi mode the flag is False, so every "simple And multicompany" below evaluates
            ' to False.
            multicompany = False

        Else
            ' True when the edited cashier belongs to the company now selected in the UI.
            multicompany = GGlobal.UI.Company.Code.Value = Me.Cashiers.Item(1).CompanyCode.Value
        End If

        ' The code list appears in multi mode and the single code label in single mode.
        lstCodes.Visible = Not Me.simple
        lblCodeValue.Visible = Me.simple

        ' Only these multi checkboxes have their visibility switched here;
        ' chkMultiAmountMonitoring and chkMultiStartCash are not set in this method.
        chkMultiCalendar.Visible = Not Me.simple
        chkMultiComment.Visible = Not Me.simple
        chkMultiFax.Visible = Not Me.simple
        chkMultiJob.Visible = Not Me.simple
        chkMultiMail.Visible = Not Me.simple
        chkMultiMobile.Visible = Not Me.simple
        chkMultiName.Visible = Not Me.simple
        chkMultiPassword.Visible = Not Me.simple
        chkMultiPhone.Visible = Not Me.simple
        chkMultiProfile.Visible = Not Me.simple
        chkMultiSurname.Visible = Not Me.simple
        chkMultiValid.Visible = Not Me.simple
        ' Example: in single mode with the cashier in company "A" and the UI on "B", every editor
        ' is disabled, and UpdateContext also keeps OK disabled.
        gComboProfile.GEnabled = Me.simple And multicompany
        mskLabel.GEnabled = Me.simple And multicompany
        mskSurname.GEnabled = Me.simple And multicompany
        mskPassword.GEnabled = Me.simple And multicompany
        mskJob.GEnabled = Me.simple And multicompany
        mskPortable.GEnabled = Me.simple And multicompany
        mskTel.GEnabled = Me.simple And multicompany
        mskFax.GEnabled = Me.simple And multicompany
        mskMail.GEnabled = Me.simple And multicompany
        mskComment.GEnabled = Me.simple And multicompany
        chkValid.Enabled = Me.simple And multicompany
        gComboAct.GEnabled = Me.simple And multicompany
        chkAmountMonitoring.Enabled = Me.simple And multicompany
        mskStartCash.GEnabled = Me.simple And multicompany

    End Sub

    ''' <summary>
    ''' Asks for confirmation only when there are unsaved edits and the user could have saved them;
    ''' answering No cancels the close and skips the cleanup below.
    ''' </summary>
    Private Sub mdiUser_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Modify And Me.AllowUpd Then
            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBExit) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        '30/06/; sécu
        On Error Resume Next
        Me.gComboAct.GConnectClose()
        Me.gComboProfile.GConnectClose()
        On Error GoTo 0

        ' Contains is checked first so that removing an absent key raises no error.
        If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then
            GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
        End If

        '13/05/2004 1.7.20 Optimisation
        If UI.ReturnList Then
            If Not GGlobal.mdiMainForm.IsOpen(Me.GetType()) Then
                Me.Hide()
                GGlobal.ShowFormList(GetType(frmUserList))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads every caption from message group 91 and the global translator; the title adds the code
    ''' in single mode or "..." in multi mode.
    ''' </summary>
    Private Sub LoadMessage()
        'Initialisation des libellés de la forme
        Me.Text = GGlobal.MMessage.FindMessage(91, 0) & " " & IIf(Simple, Cashiers.Item(1).Code.Value, "...")
        '20/02/2004 1.7.12 Mode consult
        If Not Me.AllowUpd Then Me.Text = Me.Text & " " & GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
        ' Each ELabel value selects one message in group 91.
        lblProfile.Text = GGlobal.MMessage.FindMessage(91, ELabel.ELlblProfile)
        lbllabel.Text = GGlobal.MMessage.FindMessage(91, ELabel.ELlblLabel)
        lblSurname.Text = GGlobal.MMessage.FindMessage(91, ELabel.ELlblSurName)
        lblPassword.Text = GGlobal.MMessage.FindMessage(91, ELabel.ELlblPass)
        lblJob.Text = GGlobal.MMessage.FindMessage(91, ELabel.ELlblJob)
        lblportable.Text = GGlobal.MMessage.FindMessage(91, ELabel.ELlblPortable)
        lblTel.Text = GGlobal.MMessage.FindMessage(91, ELabel.ELlblTel)
        lblFax.Text = GGlobal.MMessage.FindMessage(91, ELabel.ELlblFax)
        lblMail.Text = GGlobal.MMessage.FindMessage(91, ELabel.ELlblMail)
        lblCom.Text = GGlobal.MMessage.FindMessage(91, ELabel.ELlblCom)

        groupBoxValid.Text = GGlobal.MMessage.FindMessage(91, ELabel.EFraValid)
        chkValid.Text = GGlobal.MMessage.FindMessage(91, ELabel.EChkValid)
        lblCalact.Text = GGlobal.MMessage.FindMessage(91, ELabel.ELlblCalAct)
        groupBoxStartCash.Text = GGlobal.MMessage.FindMessage(91, ELabel.ELGroupStartCash)
        LblStartCash.Text = GGlobal.MMessage.FindMessage(91, ELabel.ELlblStartCash)
        chkAmountMonitoring.Text = GGlobal.MMessage.FindMessage(91, ELabel.EChkAmountMonitoring)

        ' Generic captions such as buttons and frames come from the translator's global messages
        ' rather than group 91.
        groupBoxFeatures.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUFeatures)

        lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)

        cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
        cmdOk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        fraId.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIdentification)

    End Sub

    ''' <summary>
    ''' Enables OK only when all of these hold: update permission, a usable profile, a usable name,
    ''' and in single mode a cashier from the current company. VB's And does not short-circuit, so
    ''' every IsFieldValid call runs with its caption label even when Allowed is already False.
    ''' </summary>
    Private Sub UpdateContext()
        Dim Allowed As Boolean

        Allowed = Me.AllowUpd

        If Simple Then
            ' Single mode requires a profile selection; an empty or blank BoundText makes this
            ' check fail.
            Allowed = Allowed And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(gComboProfile.BoundText) <> "", lblProfile)
        Else
            ' Multi mode requires a profile only when the profile field is ticked; an unticked box
            ' satisfies the check.
            Allowed = Allowed And GUIGUIGlobal_definst.GU.IsFieldValid(chkMultiProfile.CheckState = System.Windows.Forms.CheckState.Unchecked Or Trim(gComboProfile.BoundText) <> "", lblProfile)
        End If
        ' The name must be non-blank, except in multi mode when the name field is unticked.
        ' Example: multi mode, chkMultiName ticked and mskLabel "  " gives False, so OK is
        ' disabled.
        Allowed = Allowed And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "" Or (Not Simple And chkMultiName.CheckState = System.Windows.Forms.CheckState.Unchecked), lbllabel)

        ' In single mode a cashier from another company can never be saved, whatever the other
        ' checks give.
        If Simple And UI.Company.Code.Value <> Cashiers.Item(1).CompanyCode.Value Then
            Allowed = False
        End If


        ' The result is applied directly, so any change to the checks above immediately changes
        ' whether saving is possible.
        cmdOk.Enabled = Allowed
    End Sub

    ''' <summary>
    ''' Profile changes rerun UpdateContext because the profile feeds the OK check.
    ''' </summary>
    Private Sub gComboProfil_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gComboProfile.Change
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' The calendar is not part of the OK check, so only Modify is set.
    ''' </summary>
    Private Sub GComboAct_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gComboAct.Change
        Modify = True
    End Sub

    Private Sub mskComment_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskComment.Change
        Modify = True
    End Sub

    Private Sub mskJob_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskJob.Change
        Modify = True
    End Sub

    ''' <summary>
    ''' Name changes rerun UpdateContext because a blank name disables OK.
    ''' </summary>
    Private Sub mskLabel_Change() Handles mskLabel.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub mskPassword_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskPassword.Change
        Modify = True
    End Sub

    Private Sub mskPortable_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskPortable.Change
        Modify = True
    End Sub

    ''' <summary>
    ''' Uses the numeric control's own ChangeEventArgs; it only marks the form modified.
    ''' </summary>
    Private Sub mskStartCash_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles mskStartCash.Change
        Modify = True
    End Sub

    Private Sub mskSurname_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskSurname.Change
        Modify = True
    End Sub

    Private Sub mskFax_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskFax.Change
        Modify = True
    End Sub

    ''' <summary>
    ''' Also handles mskLabel.Change: it marks the form modified and reruns UpdateContext.
    ''' </summary>
    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Configures both combos with a query, data source, bound column and display column. Each
    ''' query returns the trimmed code as CalCode for binding and "code label" as CodeLabel for
    ''' display, limited to the current company.
    ''' </summary>
    Private Sub LoadCombo()
        Dim SQL As String

        SQL = " SELECT ltrim(rtrim(Code)) AS CalCode,Code+' '+Label AS CodeLabel"
        SQL = SQL & " FROM Calendar "
        SQL = SQL & " WHERE CompanyCode " & UI.Company.Code.VBtoSQLEgal
        ' Only activity-type calendars are offered, which matches the ECATActivity type written on
        ' save.
        SQL = SQL & " AND Type=" & GData.GDeclaration.ECalendarType.ECATActivity
        SQL = SQL & " ORDER BY Code,Label"

        gComboAct.DSN = GDataGDGlobal_definst.GD.DSN
        gComboAct.SQL = SQL
        gComboAct.BoundColumn = "CalCode"
        gComboAct.ListField = "CodeLabel"

        '02/01/04 1.4.10 Profil facultatif
        SQL = " SELECT ltrim(rtrim(Code)) AS CalCode,Code+' '+Label AS CodeLabel"
        SQL = SQL & " FROM Profile "
        SQL = SQL & " WHERE CompanyCode " & UI.Company.Code.VBtoSQLEgal
        SQL = SQL & " ORDER BY Code,Label"

        ' The profile combo reads from GSA's data source, while the calendar combo uses GD's.
        gComboProfile.DSN = GSafeGSGlobal_definst.GSA.DSN
        gComboProfile.SQL = SQL
        ' The profile query reuses the CalCode alias, so both combos bind the same column name.
        gComboProfile.BoundColumn = "CalCode"
        gComboProfile.ListField = "CodeLabel"
    End Sub

    Private Sub mskMail_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskMail.Change
        Modify = True
    End Sub

    Private Sub mskTel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskTel.Change
        Modify = True
    End Sub

    Private Sub ChkAmountMonitoring_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkAmountMonitoring.CheckStateChanged
        Modify = True
    End Sub


    Private Sub chkValid_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkValid.CheckStateChanged
        Modify = True
    End Sub

    ''' <summary>
    ''' Each chkMulti handler follows one pattern: ignore events before Load finishes, mark the form
    ''' modified, enable the matching editor when ticked, and move focus to it.
    ''' </summary>
    Private Sub chkMultiProfile_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiProfile.CheckStateChanged
        If Not formLoaded Then Exit Sub
        Modify = True
        gComboProfile.GEnabled = chkMultiProfile.CheckState = CheckState.Checked
        ' Profile and name are the two multi handlers that rerun UpdateContext, because their tick
        ' state changes the OK check.
        Me.updateContext()
        If Me.gComboProfile.GEnabled Then Me.gComboProfile.Focus()
    End Sub

    Private Sub chkMultiName_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiName.CheckStateChanged
        If Not formLoaded Then Exit Sub
        Modify = True
        mskLabel.GEnabled = chkMultiName.CheckState = CheckState.Checked
        Me.updateContext()
        If Me.mskLabel.GEnabled Then Me.mskLabel.Focus()
    End Sub

    Private Sub chkMultiSurname_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiSurname.CheckStateChanged
        If Not formLoaded Then Exit Sub
        Modify = True
        ' The surname is not validated, so this handler does not rerun UpdateContext.
        mskSurname.GEnabled = chkMultiSurname.CheckState = CheckState.Checked
        If Me.mskSurname.GEnabled Then Me.mskSurname.Focus()
    End Sub

    Private Sub chkMultiPassword_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiPassword.CheckStateChanged
        If Not formLoaded Then Exit Sub
        Modify = True
        mskPassword.GEnabled = chkMultiPassword.CheckState = CheckState.Checked
        If Me.mskPassword.GEnabled Then Me.mskPassword.Focus()
    End Sub


    Private Sub chkMultiJob_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiJob.CheckStateChanged
        If Not Me.formLoaded Then Exit Sub
        Modify = True
        mskJob.GEnabled = chkMultiJob.CheckState = CheckState.Checked
        If Me.mskJob.GEnabled Then Me.mskJob.Focus()
    End Sub

    Private Sub chkMultiMobile_CheckedStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiMobile.CheckStateChanged
        If Not formLoaded Then Exit Sub
        Modify = True
        mskPortable.GEnabled = chkMultiMobile.CheckState = CheckState.Checked
        If Me.mskPortable.GEnabled Then Me.mskPortable.Focus()
    End Sub

    Private Sub chkMultiPhone_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiPhone.CheckStateChanged
        If Not formLoaded Then Exit Sub
        Modify = True
        mskTel.GEnabled = chkMultiPhone.CheckState = CheckState.Checked
        If Me.mskTel.GEnabled Then Me.mskTel.Focus()
    End Sub

    Private Sub chkMultiFax_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiFax.CheckStateChanged
        If Not formLoaded Then Exit Sub
        Modify = True
        mskFax.GEnabled = chkMultiFax.CheckState = CheckState.Checked
        If Me.mskFax.GEnabled Then Me.mskFax.Focus()
    End Sub


    Private Sub chkMultiMail_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiMail.CheckStateChanged
        If Not formLoaded Then Exit Sub
        Modify = True
        mskMail.GEnabled = chkMultiMail.CheckState = CheckState.Checked
        If Me.mskMail.GEnabled Then Me.mskMail.Focus()
    End Sub


    Private Sub chkMultiComment_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiComment.CheckStateChanged
        If Not formLoaded Then Exit Sub
        Modify = True
        mskComment.GEnabled = chkMultiComment.CheckState = CheckState.Checked
        If Me.mskComment.GEnabled Then Me.mskComment.Focus()
    End Sub


    Private Sub chkMultiValid_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiValid.CheckStateChanged
        If Not formLoaded Then Exit Sub
        Modify = True
        ' chkValid is a plain CheckBox, so Enabled is used here instead of GEnabled.
        chkValid.Enabled = chkMultiValid.CheckState = CheckState.Checked
        If Me.chkValid.Enabled Then Me.chkValid.Focus()
    End Sub


    Private Sub chkMultiCalendar_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiCalendar.CheckStateChanged
        If Not formLoaded Then Exit Sub
        Modify = True
        gComboAct.GEnabled = chkMultiCalendar.CheckState = CheckState.Checked
        If Me.gComboAct.GEnabled Then Me.gComboAct.Focus()
    End Sub


    Private Sub chkMultiAmountMonitoring_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiAmountMonitoring.CheckStateChanged
        If Not formLoaded Then Exit Sub
        Modify = True
        ' Enables the shared amount-monitoring box, whose state is then copied into every selected
        ' cashier on save.
        chkAmountMonitoring.Enabled = chkMultiAmountMonitoring.CheckState = CheckState.Checked
        If Me.chkAmountMonitoring.Enabled Then Me.chkAmountMonitoring.Focus()
    End Sub

    Private Sub chkMultiStartCash_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiStartCash.CheckStateChanged
        If Not formLoaded Then Exit Sub
        Modify = True
        ' Enables the start-cash field; on save its text goes through CDbl for each cashier.
        mskStartCash.GEnabled = chkMultiStartCash.CheckState = CheckState.Checked
        If Me.mskStartCash.GEnabled Then Me.mskStartCash.Focus()

    End Sub

End Class
