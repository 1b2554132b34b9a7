' Edits one payment type, either a new one or the existing one named by PaymentTypeCC, as a child
' window of the main MDI form. Load reads Create and PaymentTypeCC, so callers set both after
' construction and before the form is shown. Load fills the currency combo and reads the record
' through GD.FindPaymentType. It then works out IsOwner, which decides whether any field can be
' edited, and copies the record's more-info links into the X array that feeds the ListMoreInfo
' grid. Change handlers set Modify and call UpdateContext, which decides whether OK is enabled.
' cmdOk writes the fields and rebuilds every more-info link inside one GD transaction. Closing
' asks before discarding unsaved edits, unregisters the window and can return to the payment type
' list.
Imports GUI
Imports GData
Friend Class mdiPaymentType
    Inherits System.Windows.Forms.Form

#Region " Codul generat de Windows Form Designer "
    ''' <summary>
    ''' The form becomes a child of the main form, which is shown first. Form_Initialize_Renamed
    ''' then registers it in the main form's MDIs collection under a fresh key.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.MdiParent = GGlobal.mdiMainForm
        GGlobal.mdiMainForm.Show()
        Form_Initialize_Renamed()
    End Sub
#End Region

    ''' <summary>
    ''' Code and company of the record being edited. The company is also compared with the current
    ''' company in Activated, and both values filter the available more-info list.
    ''' </summary>
    Public PaymentTypeCC As New GBasic.GCodeAndCompany

    ''' <summary>
    ''' True for a new record. It selects AddNew over Update, shows the editable code box and picks
    ''' the icon and title.
    ''' </summary>
    Public Create As Boolean
    ''' <summary>
    ''' Key under which this window sits in mdiMainForm.MDIs. Closing removes it again.
    ''' </summary>
    Private MDIKey As String       ' Clef de la MDI
    ''' <summary>
    ''' Dirty flag set by every change handler. Load clears it at the end, because filling the
    ''' controls fires those same handlers, and a successful save clears it too. OK writes only when
    ''' it is set, and Closing asks for confirmation only when it is set.
    ''' </summary>
    Private Modify As Boolean

    Private PaymentType As New GData.GPaymentType

    ''' <summary>
    ''' In-memory table of linked more-info rows, one row per link with five columns addressed by
    ''' the CMI constants. Rows are dimension 1, and NbrMoreInfo must always equal the row count.
    ''' The table is bound to the ListMoreInfo grid.
    ''' </summary>
    Private X As New GUI.GXArray

    Private NbrMoreInfo As Integer

    Const CFEATURES As Short = 0
    Const CMOREINFO As Short = 1

    'Colonnes du composants List de more Infos
    Const CMICODE As Short = 0
    ''' <summary>
    ''' The same indexes address both X and the grid columns. CMICOMPANY is hidden in the grid but
    ''' is still needed to find the MoreInfo record when saving.
    ''' </summary>
    Const CMILABEL As Short = 1
    Const CMIOBLIGATORY As Short = 2
    Const CMIORDER As Short = 3
    Const CMICOMPANY As Short = 4

    ''' <summary>
    ''' True for new records, for admins, and for records of the current company that have no
    ''' external reference. Editing, and the OK button, depend on it.
    ''' </summary>
    Private IsOwner As Boolean
    ''' <summary>
    ''' Cashier right SGDPaymentTypeUpd. OK needs both this and IsOwner.
    ''' </summary>
    Private AllowUpd As Boolean

    ''' <summary>
    ''' Message numbers within message group 59, passed to FindMessage for the captions and for the
    ''' order error.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ETitleNew = 1
        ELFraId = 5
        ElblfraCur = 8
        ElblChkMainCur = 9
        ElblCur = 10
        ElblChkEditCur = 11
        ElblTape = 12
        ElblOrder = 13
        EchkCash = 14
        EchkSale = 15
        EssTabFeatures = 16
        EssTabMoreInfo = 17
        ElblMoreInfos = 20
        ElblMorenfoLink = 21
        EColMICode = 22
        EColMIObligatory = 23
        EColMIOrder = 24
        EColMILabel = 25
        chkUseCashDrawer = 26
        ErrNumOrder = 27
    End Enum

    Private Sub chkCash_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles chkCash.CheckStateChanged
        Modify = True
    End Sub

    Private Sub chkUseCashDrawer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseCashDrawer.CheckedChanged
        Modify = True
    End Sub

    Private Sub chkEditCur_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles chkEditCur.CheckStateChanged
        Modify = True
    End Sub

    ''' <summary>
    ''' The cash drawer option depends on Sale, so UpdateContext must run again.
    ''' </summary>
    Private Sub chksale_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles chkSale.CheckStateChanged
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Code and label must both be non-empty for OK to enable, so each edit re-evaluates the
    ''' button.
    ''' </summary>
    Private Sub mskCode_Change(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub mskTape_Change(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mskTape.Change
        Modify = True
    End Sub

    ''' <summary>
    ''' Checked means the payment uses the main currency, so the specific currency combo is disabled
    ''' and cleared and currency editing is switched off.
    ''' </summary>
    Private Sub chkMainCurrency_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles chkMainCurrency.CheckStateChanged
        Modify = True

        If (chkMainCurrency.CheckState = System.Windows.Forms.CheckState.Checked) Then
            GCmbCurrency.GEnabled = False
            chkEditCur.Enabled = False
            chkEditCur.Checked = False

            'Désélection de la devise au règlement
            GCmbCurrency.SelectedItem = Nothing
        Else
            ' When main currency is unchecked, the combo is preselected with GD's main currency if
            ' it was empty, so the saved DefaultCurrency is never blank in that state.
            GCmbCurrency.GEnabled = True
            chkEditCur.Enabled = True
            If GCmbCurrency.SelectedItem Is Nothing Then
                GCmbCurrency.SelectItemByCodeAndSuffix(UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CodeAlpha.Value, UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value)
            End If
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_PaymentType.htm")
    End Sub

    ''' <summary>
    ''' When Modify is False, nothing is written: allOK stays True and the form simply closes.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim i As Short
        Dim aMoreInfo As New GData.GMoreInfo
        Dim MICodetmp As New GBasic.GBString
        Dim MICompanyCode As New GBasic.GBString
        Dim MIOrder As New GBasic.GBInteger
        Dim MIOblig As New GBasic.GBBoolean

        Dim allOK As Boolean = True

        '-> Validation des données du contrôleur
        If (Modify = True) Then
            '-> Afficher le curseur
            GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor

            '-> Début de la transaction
            UpgradeSupport.GDataGDGlobal_definst.GD.BeginTransaction()

            '-> Mise à jour des informations.
            PaymentType.Code.Value = mskCode.Text
            ' CompanyCode is set only on creation. An existing record keeps the company it was
            ' loaded with.
            If Create Then PaymentType.CompanyCode.Value = GGlobal.UI.Company.Code.Value
            PaymentType.Label.Value = mskLabel.Text
            PaymentType.Cash.Value = chkCash.Checked
            PaymentType.Sale.Value = chkSale.Checked
            PaymentType.UseCashDrawer.Value = chkUseCashDrawer.Checked
            ' Tape stores the character code of the first character of the trimmed text, so "A" is
            ' stored as 65. Empty text is stored as 0, which Load turns back into an empty box.
            If Trim(mskTape.Text) <> "" Then
                PaymentType.Tape = Asc(Trim(mskTape.Text))
            Else
                PaymentType.Tape = 0
            End If

            'controle de la modif de Number Order
            If Trim(mskOrder.Text) <> "" Then
                ' The conversion to Byte expects 0 to 255. mskOrder_Leave clears any text that
                ' does not parse as a Byte.
                PaymentType.DisplayOrder = CType(Trim(mskOrder.Text), Byte)
            Else
                PaymentType.DisplayOrder = 0
            End If

            If GCmbCurrency.SelectedIndex <> -1 Then
                Dim aCurrency As New GData.GCurrency
                ' The combo identifies a currency by alpha code and company suffix. The record
                ' found here supplies the Code and CompanyCode that are actually stored. With no
                ' selection, both stored fields are set to empty strings.
                allOK = UpgradeSupport.GDataGDGlobal_definst.GD.FindCurrencyByCodeAlpha(New GBasic.GBString(GCmbCurrency.GetSelectedSuffix()), New GBasic.GBString(GCmbCurrency.GetSelectedCode()), aCurrency)
                PaymentType.DefaultCurrency.Value = aCurrency.Code.Value
                PaymentType.DefaultCurrency_CompanyCode.Value = aCurrency.CompanyCode.Value
            Else
                PaymentType.DefaultCurrency.Value = ""
                PaymentType.DefaultCurrency_CompanyCode.Value = ""
            End If

            ' Both flags come straight from the check states. Checking main currency has already
            ' cleared the combo and unchecked chkEditCur.
            PaymentType.PrincipalCurrency.Value = (chkMainCurrency.CheckState = System.Windows.Forms.CheckState.Checked)
            PaymentType.SelectCurrency.Value = (chkEditCur.CheckState = System.Windows.Forms.CheckState.Checked)

            '-> S'il s'agit d'un ajout
            If Create Then
                '-> Ajouter le Payaement de caiise
                allOK = PaymentType.AddNew(False)
            Else '-> S'il s'agit d'une modif
                ' The record is written before any links are touched, and the links are only
                ' rebuilt when that write succeeded.
                allOK = PaymentType.Update(False)
            End If

            '-> Si pas d'erreur
            If allOK = True Then
                ' Links are replaced wholesale: all stored links are deleted, then each X row is
                ' linked again in row order. The first lookup or link failure stops the loop.
                allOK = PaymentType.DeleteAllLinkMoreInfo(False)
                'si PB on arete
                If allOK Then
                    ' Insert MoreInfo
                    For i = 0 To CShort(NbrMoreInfo - 1)
                        ' Order and the Obligatory flag come from X, so grid edits made through
                        ' AfterColUpdate are what get saved.
                        MIOrder.Value = X.Value(i, CMIORDER)
                        MICodetmp.Value = X.Value(i, CMICODE)
                        MIOblig.Value = X.Value(i, CMIOBLIGATORY)
                        MICompanyCode.Value = X.Value(i, CMICOMPANY)
                        ' The MoreInfo record is found by the hidden company column plus the code.
                        allOK = UpgradeSupport.GDataGDGlobal_definst.GD.FindMoreInfo(MICompanyCode, MICodetmp, aMoreInfo)
                        If allOK Then
                            allOK = PaymentType.LinkMoreInfo(aMoreInfo, MIOblig, MIOrder, False)
                        End If
                        If Not allOK Then Exit For
                    Next
                End If
            End If

            '-> Terminer la transaction
            UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(allOK)

            '-> Afficher le curseur
            GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
        End If

        ' On failure the form stays open with GD.Error displayed. Modify stays True, so a later
        ' close of an existing record asks for confirmation again.
        If allOK = True Then
            Modify = False
            Close()
        Else
            GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' A record of the current company gets focus on the code (new record) or the label (existing
    ''' record). Any other record focuses Cancel. Focus errors are ignored.
    ''' </summary>
    Private Sub mdiPaymentType_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next

        If Trim(PaymentTypeCC.CompanyCode) = GGlobal.UI.Company.Code.Value Then
            If Create Then
                mskCode.Focus()
            Else
                mskLabel.Focus()
            End If
        Else
            cmdCancel.Focus()
        End If

    End Sub

    ''' <summary>
    ''' The key is taken from the main form's counter, and the counter is then incremented, so each
    ''' window gets a different key. For example, counter 7 gives key "7" and leaves the counter at
    ''' 8; Trim strips the leading space that Str adds.
    ''' </summary>
    Private Sub Form_Initialize_Renamed()
        '******************** Code Smart Windows Factory *********************
        ' MDIKey doit avoir une valeur de départ unique pour chaque MDI.
        '
        MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
        GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
        GGlobal.mdiMainForm.MDIKey = (GGlobal.mdiMainForm.MDIKey + 1)
        '*********************************************************************
    End Sub

    ''' <summary>
    ''' Order matters here. The combo must be filled before a currency can be selected. The record
    ''' must be loaded before LoadMessage uses its code in the title and before loadGridMoreInfo
    ''' queries its links. UpdateContext needs IsOwner to be set. Modify is reset last.
    ''' </summary>
    Private Sub mdiPaymentType_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        AllowUpd = GGlobal.UI.Cashier.Allow("SGDPaymentTypeUpd")

        GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Call GGlobal.mdiMainForm.CenterMDI(Me)

        LoadCombo()

        'initialisation du Payaement de caisse
        If Not Create Then
            lblCodeValue.Visible = True
            mskCode.Visible = False
            ' If the record is not found, the fields stay empty and IsOwner stays False, which
            ' leaves the form read-only.
            If UpgradeSupport.GDataGDGlobal_definst.GD.FindPaymentType(New GBasic.GBString(PaymentTypeCC.CompanyCode), New GBasic.GBString(PaymentTypeCC.Code), PaymentType) Then
                ' An admin is always the owner. Anyone else is the owner only when the record
                ' belongs to the current company and ExternalRef is empty.
                IsOwner = GGlobal.UI.Cashier.IsAdmin OrElse (Trim(PaymentTypeCC.CompanyCode) = GGlobal.UI.Company.Code.Value And String.IsNullOrEmpty(PaymentType.ExternalRef.Value))

                lblCodeValue.BackColor = System.Drawing.SystemColors.Control

                ' For other companies' records, the owning company is shown and the text boxes get
                ' the disabled look.
                If Not IsOwner Then
                    lblCompanyCode.Text = PaymentTypeCC.CompanyCode
                    lblCompany.Visible = True
                    lblCompanyCode.Visible = True
                    mskLabel.BackColor = System.Drawing.SystemColors.Control
                    mskOrder.BackColor = System.Drawing.SystemColors.Control
                    mskTape.BackColor = System.Drawing.SystemColors.Control

                Else
                    lblCompany.Visible = False
                    lblCompanyCode.Visible = False
                End If
                lblCodeValue.Text = PaymentType.Code.Value
                mskCode.Text = PaymentType.Code.Value
                mskLabel.Text = PaymentType.Label.Value

                mskLabel.Enabled = IsOwner

                ' The configured term payment type always uses the main currency, and its whole
                ' currency frame is locked.
                If PaymentType.Code.Value = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.Value And PaymentType.CompanyCode.Value = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.TermPayment_CompanyCode.Value Then
                    fraCurrency.Enabled = False
                    chkMainCurrency.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    ' Uses the main currency: the combo and the edit option stay disabled even for
                    ' owners, because no specific currency applies.
                    If PaymentType.PrincipalCurrency.Value Then
                        chkMainCurrency.CheckState = System.Windows.Forms.CheckState.Checked
                        GCmbCurrency.GEnabled = Not PaymentType.PrincipalCurrency.Value
                        chkEditCur.Enabled = Not PaymentType.PrincipalCurrency.Value

                    Else
                        chkMainCurrency.CheckState = System.Windows.Forms.CheckState.Unchecked
                        GCmbCurrency.GEnabled = IsOwner
                        chkEditCur.Enabled = IsOwner
                    End If
                    chkMainCurrency.Enabled = IsOwner
                End If

                ' The stored default is a currency Code, but the combo is keyed by CodeAlpha, so
                ' the currency record is read first to get its alpha code.
                If PaymentType.DefaultCurrency.Value <> "" Then
                    Dim aCurrency As New GData.GCurrency
                    UpgradeSupport.GDataGDGlobal_definst.GD.FindCurrency(PaymentType.DefaultCurrency_CompanyCode, PaymentType.DefaultCurrency, aCurrency)
                    GCmbCurrency.SelectItemByCodeAndSuffix(aCurrency.CodeAlpha.Value, PaymentType.DefaultCurrency_CompanyCode.Value)
                End If

                chkCash.Checked = PaymentType.Cash.Value
                chkCash.Enabled = IsOwner
                chkSale.Checked = PaymentType.Sale.Value
                chkSale.Enabled = IsOwner
                chkUseCashDrawer.Checked = PaymentType.UseCashDrawer.Value
                chkUseCashDrawer.Enabled = IsOwner
                If PaymentType.SelectCurrency.Value Then
                    chkEditCur.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    chkEditCur.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If

                ' This reverses the save in cmdOk. 0 shows an empty box, and any other value shows
                ' its character, so 65 becomes "A".
                mskTape.Text = Chr(0)
                If PaymentType.Tape = 0 Then
                    mskTape.Text = ""
                Else
                    mskTape.Text = Chr(PaymentType.Tape)
                End If

                mskTape.Enabled = IsOwner

                mskOrder.Text = PaymentType.DisplayOrder
                mskOrder.Enabled = IsOwner

            End If
        Else
            ' Defaults for a new record: the user owns it, it uses the main currency (so the combo
            ' is disabled) and Sale is checked.
            IsOwner = True
            lblCompany.Visible = False
            lblCompanyCode.Visible = False

            lblCodeValue.Visible = False
            mskCode.Visible = True
            chkMainCurrency.CheckState = System.Windows.Forms.CheckState.Checked
            chkSale.CheckState = System.Windows.Forms.CheckState.Checked
            GCmbCurrency.GEnabled = False
            chkEditCur.Enabled = False
        End If

        LoadIcon()
        LoadMessage()
        loadLstMoreInfo()
        loadGridMoreInfo()

        UpdateContext()
        ' Runs after UpdateContext, which already disables OK for non-owners. The more-info
        ' editing controls are locked as well.
        If Not IsOwner Then
            lstMoreInfo.BackColor = System.Drawing.SystemColors.Control
            lstMoreInfo.Enabled = False
            cmdAddMoreInfo.Enabled = False
            cmdDeleteMoreInfo.Enabled = False
            cmdOK.Enabled = False
        End If

        ' The order field is hidden for the new cash desk, and mskOrder_Leave also skips the
        ' uniqueness check in that mode.
        If GBasic.GGBasic.IsNewCashDesk Then
            lblOrder.Visible = False
            mskOrder.Visible = False
        Else
            lblOrder.Visible = True
            mskOrder.Visible = True
        End If

        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

        Modify = False
        GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub mdiPaymentType_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Confirmation is asked only for an existing record with unsaved changes and the update
        ' right. Answering No cancels the close, and the window stays registered.
        If Modify And Not Create And AllowUpd Then
            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then
            GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
        End If

        ' When ReturnList is set and no window of this type is still open, this form hides and the
        ' payment type list is shown.
        If GGlobal.UI.ReturnList AndAlso Not GGlobal.mdiMainForm.IsOpen(Me.GetType) Then
            Me.Hide()

            GGlobal.ShowFormList(GetType(frmPaymentTypeList))

        End If

        'fin code smartFactory
    End Sub

    ''' <summary>
    ''' New and existing records use different icon and picture resources.
    ''' </summary>
    Private Sub LoadIcon()
        If Create Then
            Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Payment-New")
            Me.picPaymentType.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Payment-New", 32, 32)
        Else
            Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Payment")
            Me.picPaymentType.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Payment", 32, 32)
        End If
    End Sub

    ''' <summary>
    ''' Existing records show their code in the title. Either missing ownership or a missing right
    ''' appends the read-only marker.
    ''' </summary>
    Private Sub LoadMessage()
        If Create Then
            Me.Text = GGlobal.MMessage.FindMessage(59, ELabel.ETitleNew)
        Else
            Me.Text = GGlobal.MMessage.FindMessage(59, ELabel.ETitle) & " " & PaymentType.Code.Value
        End If
        If Not IsOwner Or Not AllowUpd Then
            Me.Text = Me.Text & " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
        End If
        cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)

        fraId.Text = GGlobal.MMessage.FindMessage(59, ELabel.ELFraId)
        lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUType)
        lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)

        lblTape.Text = GGlobal.MMessage.FindMessage(59, ELabel.ElblTape)
        lblOrder.Text = GGlobal.MMessage.FindMessage(59, ELabel.ElblOrder)

        fraCurrency.Text = GGlobal.MMessage.FindMessage(59, ELabel.ElblfraCur)
        chkMainCurrency.Text = GGlobal.MMessage.FindMessage(59, ELabel.ElblChkMainCur)
        lblCurrency.Text = GGlobal.MMessage.FindMessage(59, ELabel.ElblCur)
        chkEditCur.Text = GGlobal.MMessage.FindMessage(59, ELabel.ElblChkEditCur)

        chkCash.Text = GGlobal.MMessage.FindMessage(59, ELabel.EchkCash)
        chkSale.Text = GGlobal.MMessage.FindMessage(59, ELabel.EchkSale)
        chkUseCashDrawer.Text = GGlobal.MMessage.FindMessage(59, ELabel.chkUseCashDrawer)

        SSTab1.TabPages(0).Text = GGlobal.MMessage.FindMessage(59, ELabel.EssTabFeatures)
        SSTab1.TabPages(1).Text = GGlobal.MMessage.FindMessage(59, ELabel.EssTabMoreInfo)

        With Me
            cmdAddMoreInfo.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUAdd)
            cmdDeleteMoreInfo.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)

            lblMoreInfos.Text = GGlobal.MMessage.FindMessage(59, ELabel.ElblMoreInfos)
            lblMorenfoLink.Text = GGlobal.MMessage.FindMessage(59, ELabel.ElblMorenfoLink)

            .ListMoreInfo.Columns(CMICODE).Caption = GGlobal.MMessage.FindMessage(59, ELabel.EColMICode)
            .ListMoreInfo.Columns(CMIOBLIGATORY).Caption = GGlobal.MMessage.FindMessage(59, ELabel.EColMIObligatory)
            .ListMoreInfo.Columns(CMIORDER).Caption = GGlobal.MMessage.FindMessage(59, ELabel.EColMIOrder)

            .ListMoreInfo.Columns(CMILABEL).Caption = GGlobal.MMessage.FindMessage(59, ELabel.EColMILabel)
        End With

        lblCompany.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
    End Sub

    ''' <summary>
    ''' Cash drawer use requires Sale. For owners, unchecking Sale clears and disables the drawer
    ''' option. Non-owners' checkboxes are already disabled by Load and are left alone.
    ''' </summary>
    Private Sub UpdateContext()
        Dim aValide As Boolean

        If IsOwner Then
            If Not chkSale.Checked Then
                chkUseCashDrawer.Checked = False
                chkUseCashDrawer.Enabled = False
            Else
                chkUseCashDrawer.Enabled = True
            End If
        End If

        ' OK requires the update right, a non-empty code, a non-empty label and ownership. And
        ' does not short-circuit, so every IsFieldValid call runs, each with its label, on every
        ' update.
        aValide = AllowUpd
        ' For existing records the hidden mskCode was filled from the record in Load, so this
        ' check still passes.
        aValide = aValide And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
        aValide = aValide And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
        aValide = aValide And IsOwner
        cmdOK.Enabled = aValide
    End Sub

    ''' <summary>
    ''' Lists the currencies of the company configuration ordered by alpha code. Each item carries
    ''' CodeAlpha as its code, CompanyCode as its suffix and Label as its label, which matches what
    ''' cmdOk and Load expect.
    ''' </summary>
    Private Sub LoadCombo()
        Dim SQL As String

        SQL = "SELECT CodeAlpha , CompanyCode, Label As CodeLabel"
        SQL = SQL & " FROM TCurrency "
        SQL = SQL & " WHERE CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        SQL = SQL & " ORDER BY CodeAlpha"

        GCmbCurrency.SetItemList(GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, SQL, "CodeAlpha", "CompanyCode", "CodeLabel"))
    End Sub

    ''' <summary>
    ''' Fills the list of more-infos that can still be added. It takes non-system entries (InfoSys
    ''' false) of the configured companies that are not already linked to this payment type in the
    ''' database. Add and Delete then move items between this list and the grid, so each candidate
    ''' appears in only one of them.
    ''' </summary>
    Private Sub loadLstMoreInfo()
        Dim SQL As String
        Dim bol As New GBasic.GBBoolean
        Dim MoreInfoList As New GBasic.GItemList(True, True)

        bol.Value = False

        SQL = "SELECT Code,CompanyCode,Label"
        SQL = SQL & " FROM MoreInfo"
        SQL = SQL & " WHERE MoreInfo.CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        ' The False literal is rendered in the SQL form of the database type GD reports.
        SQL = SQL & " AND MoreInfo.InfoSys=" & bol.VBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
        SQL = SQL & " AND  NOT EXISTS ("
        SQL = SQL & " SELECT MoreInfo_Code"
        SQL = SQL & " FROM PaymentTypeMoreInfo"
        SQL = SQL & " WHERE PaymentType_CompanyCode " & New GBasic.GBString(PaymentTypeCC.CompanyCode).VBtoSQLEgal
        SQL = SQL & " AND PaymentType_Code " & New GBasic.GBString(PaymentTypeCC.Code).VBtoSQLEgal
        SQL = SQL & " AND MoreInfo.CompanyCode=PaymentTypeMoreInfo.MoreInfo_CompanyCode"
        SQL = SQL & " AND MoreInfo.Code=PaymentTypeMoreInfo.MoreInfo_Code"
        SQL = SQL & ")"
        SQL = SQL & " ORDER BY Code"

        MoreInfoList = GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, SQL, "Code", "CompanyCode", "Label")

        lstMoreInfo.Items.AddRange(MoreInfoList.ToArray)

    End Sub

    ''' <summary>
    ''' Double-click behaves like Add, but only while Add is enabled, that is while an item is
    ''' selected and the form is editable.
    ''' </summary>
    Private Sub lstMoreInfo_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles lstMoreInfo.DoubleClick
        If cmdAddMoreInfo.Enabled Then
            Call cmdAddMoreInfo_Click(cmdAddMoreInfo, New System.EventArgs)
        End If
    End Sub

    Private Sub lstMoreInfo_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles lstMoreInfo.SelectedIndexChanged
        ' Add is enabled by any selection. Load disables it afterwards for non-owners.
        cmdAddMoreInfo.Enabled = (lstMoreInfo.SelectedIndex <> -1)
    End Sub

    ''' <summary>
    ''' Appends the selected item as the last X row. The first row is created by Redim, later rows
    ''' by inserting at index NbrMoreInfo-1. The item then leaves the available list, and the grid
    ''' moves to the new row.
    ''' </summary>
    Private Sub cmdAddMoreInfo_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdAddMoreInfo.Click
        Dim aTicket As New GData.GTicket
        Dim aMoreInfo As New GData.GMoreInfo
        Dim MICode As New GBasic.GBString
        Dim Item As GBasic.GItem

        If lstMoreInfo.SelectedIndex <> -1 Then
            Item = lstMoreInfo.SelectedItem

            NbrMoreInfo = NbrMoreInfo + 1

            If NbrMoreInfo <> 1 Then
                '-> Insertion d'une nouvelle ligne
                Me.ListMoreInfo.Update()
                X.Insert(1, NbrMoreInfo - 1)
            Else
                X.Redim(0, NbrMoreInfo - 1, 0, 4)
            End If

            X.Value(NbrMoreInfo - 1, CMICODE) = Item.Code
            X.Value(NbrMoreInfo - 1, CMICOMPANY) = Item.Suffix
            X.Value(NbrMoreInfo - 1, CMIOBLIGATORY) = False
            ' The new row's order equals the new count: with two linked rows, the third one gets
            ' order 3.
            X.Value(NbrMoreInfo - 1, CMIORDER) = NbrMoreInfo
            X.Value(NbrMoreInfo - 1, CMILABEL) = Item.Label
            Modify = True

            ListMoreInfo.Bookmark = NbrMoreInfo - 1
            'Delete the more info from the list
            lstMoreInfo.Items.RemoveAt(lstMoreInfo.SelectedIndex)
            ' Unselect MoreInfo 
            lstMoreInfo.SelectedIndex = -1
            cmdAddMoreInfo.Enabled = False
            cmdDeleteMoreInfo.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Removes the grid row under the bookmark and returns its item to the available list. The
    ''' bookmark moves to the previous row, or to row 0. Any runtime error jumps to the empty
    ''' handler and leaves silently.
    ''' </summary>
    Private Sub cmdDeleteMoreInfo_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteMoreInfo.Click
        Dim MoreInfoB As Short

        On Error GoTo ErrorHandler

        ' Deleting the middle row of three sets the bookmark to 0 afterwards, and the remaining
        ' rows are renumbered 1 and 2.
        MoreInfoB = Me.ListMoreInfo.Bookmark

        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then

            MoreInfoB = Me.ListMoreInfo.Bookmark
            Dim aItem As New GBasic.GItem

            ' The item is rebuilt from the current grid row before X loses that row.
            aItem.Code = ListMoreInfo.Columns(CMICODE).Text
            aItem.Label = ListMoreInfo.Columns(CMILABEL).Text
            aItem.Suffix = ListMoreInfo.Columns(CMICOMPANY).Text

            NbrMoreInfo = NbrMoreInfo - 1

            If NbrMoreInfo <> 0 Then
                'Rafraichissement de l'affichage
                Me.ListMoreInfo.Update()
            End If

            ' Deletes the row at the bookmark index in dimension 1 of X.
            X.Delete(1, MoreInfoB)

            If NbrMoreInfo > 0 Then
                If MoreInfoB > 0 Then
                    Me.ListMoreInfo.Bookmark = MoreInfoB - 1
                Else
                    Me.ListMoreInfo.Bookmark = 0
                End If
            End If

            Modify = True
            lstMoreInfo.Items.Add(aItem)

            If NbrMoreInfo = 0 Then
                cmdDeleteMoreInfo.Enabled = False
            End If
        End If

        ' Update Order for all more info
        If (NbrMoreInfo > 0) Then
            ' Orders are renumbered 1..n after every click, even when deletion was declined, so a
            ' deletion never leaves a gap.
            Dim ii As Integer
            For ii = 0 To NbrMoreInfo - 1
                X.Value(ii, CMIORDER) = ii + 1
            Next
            Me.ListMoreInfo.Update()
            Me.ListMoreInfo.Refresh()
        End If
        ' Re-checks the orders for duplicates and refreshes OK and the link label colour.
        UpdateContextMoreInfo()

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Detects duplicate orders by using each order as a Collection key, since adding a key that
    ''' already exists throws. For example, orders 1, 2, 2 fail on the third add, which disables OK
    ''' and turns the link label red. Otherwise the label goes black and UpdateContext decides OK.
    ''' </summary>
    Private Sub UpdateContextMoreInfo()
        Dim ii As Integer
        Dim aCollection As New Collection
        Dim foundError As Boolean = False

        If Me.NbrMoreInfo > 0 Then
            For ii = 0 To NbrMoreInfo - 1
                Try
                    aCollection.Add(ii.ToString, X.Value(ii, CMIORDER))
                Catch ex As System.Exception
                    foundError = True
                End Try
            Next
        End If
        If foundError Then
            cmdOK.Enabled = False
            lblMorenfoLink.ForeColor = System.Drawing.Color.Red
        Else
            lblMorenfoLink.ForeColor = System.Drawing.Color.Black
            UpdateContext()
        End If
    End Sub

    ''' <summary>
    ''' Loads the stored links of PaymentType, with their labels, sorted by MIOrder. The query's row
    ''' count becomes NbrMoreInfo and sizes X, so X and the grid start with exactly the stored rows.
    ''' </summary>
    Private Sub loadGridMoreInfo()
        Dim SQL As String
        Dim RSTMoreInfo As GBasic.GMDBResultSet = Nothing
        Dim ii As Integer

        SQL = "SELECT PTMI.MoreInfo_CompanyCode,PTMI.MoreInfo_Code,PTMI.Obligatory,PTMI.MIOrder,MI.label"
        SQL = SQL & " FROM PaymentTypeMoreInfo as PTMI, MoreInfo MI"
        SQL = SQL & " WHERE PTMI.PaymentType_CompanyCode " & PaymentType.CompanyCode.VBtoSQLEgal
        SQL = SQL & " AND PTMI.PaymentType_Code " & PaymentType.Code.VBtoSQLEgal
        SQL = SQL & " AND PTMI.MoreInfo_Code=MI.Code"
        SQL = SQL & " AND PTMI.MoreInfo_CompanyCode=MI.CompanyCode"
        SQL = SQL & " ORDER BY PTMI.MIOrder"

        UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, RSTMoreInfo, NbrMoreInfo)

        X.Redim(0, NbrMoreInfo - 1, 0, 4)
        For ii = X.LowerBound(1) To X.UpperBound(1)
            X.Value(ii, CMICODE) = Trim(RSTMoreInfo.rdoColumns("MoreInfo_Code").Value)
            X.Value(ii, CMICOMPANY) = Trim(RSTMoreInfo.rdoColumns("MoreInfo_CompanyCode").Value)
            X.Value(ii, CMIORDER) = CStr(RSTMoreInfo.rdoColumns("MIOrder").Value)
            X.Value(ii, CMILABEL) = CStr(RSTMoreInfo.rdoColumns("Label").Value)
            X.Value(ii, CMIOBLIGATORY) = CBool(RSTMoreInfo.rdoColumns("Obligatory").Value)
            RSTMoreInfo.MoveNext()
        Next
        RSTMoreInfo.Close()

        ' The code and label columns get the grey look. The company column is hidden, but X keeps
        ' it for saving.
        ListMoreInfo.Splits(0).DisplayColumns(0).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
        ListMoreInfo.Splits(0).DisplayColumns(CMILABEL).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
        ListMoreInfo.Splits(0).DisplayColumns(CMICOMPANY).Visible = False

        X.BindToGrid(Me.ListMoreInfo)

        ' Delete is enabled only when at least one link is loaded.
        cmdDeleteMoreInfo.Enabled = (NbrMoreInfo > 0)
    End Sub

    ''' <summary>
    ''' Only the Obligatory and order columns are copied into X at the current row. The
    ''' duplicate-order check then runs, and the form is marked modified.
    ''' </summary>
    Private Sub ListMoreInfo_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles ListMoreInfo.AfterColUpdate
        Dim Bookmark As Short

        Bookmark = Me.ListMoreInfo.Bookmark
        If e.ColIndex = CMIOBLIGATORY Or e.ColIndex = CMIORDER Then
            X.Value(Bookmark, e.ColIndex) = Me.ListMoreInfo.Columns(e.ColIndex).Value
        End If

        Me.UpdateContextMoreInfo()
        Modify = True
    End Sub

    ''' <summary>
    ''' The order must convert to Short and be greater than zero. A conversion error or a value such
    ''' as 0 jumps to ErrorHandler, which puts the old value back in both the grid and X.
    ''' </summary>
    Private Sub ListMoreInfo_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles ListMoreInfo.BeforeColUpdate
        Dim lOrder As Integer

        lOrder = Me.ListMoreInfo.Bookmark
        If e.ColIndex = CMIORDER Then
            On Error GoTo ErrorHandler
            If CShort(Me.ListMoreInfo.Columns(e.ColIndex).Value) <= 0 Then GoTo ErrorHandler
        End If

        Me.UpdateContextMoreInfo()
        Exit Sub
ErrorHandler:
        lOrder = Me.ListMoreInfo.Bookmark
        Me.ListMoreInfo.Columns(e.ColIndex).Value = e.OldValue
        X.Value(lOrder, e.ColIndex) = e.OldValue

    End Sub

    Private Sub GCmbCurrency_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles GCmbCurrency.Change
        Modify = True
    End Sub

    ''' <summary>
    ''' Returns False when another payment type of the current company, with a different Code,
    ''' already uses this display order. Keeping your own order, say 3, passes.
    ''' </summary>
    Private Function ControlOrder(ByVal NumOrder As Byte) As Boolean
        Dim ColPaymentType As New List(Of GData.GPaymentType)

        If UpgradeSupport.GDataGDGlobal_definst.GD.FindAllPaymentTypes(GGlobal.UI.Company.Code, ColPaymentType) Then
            If Not ColPaymentType Is Nothing Then
                For Each PTUser As GData.GPaymentType In ColPaymentType
                    If PTUser.Code.Value <> PaymentType.Code.Value AndAlso PTUser.DisplayOrder = NumOrder Then
                        Return False
                    End If
                Next
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Text that is not a Byte, such as "300" or "x", is cleared. A valid order marks the form
    ''' modified when it is unique or when the new cash desk is in use. Otherwise the order error is
    ''' shown and the text is left as typed.
    ''' </summary>
    Private Sub mskOrder_Leave(sender As Object, e As System.EventArgs) Handles mskOrder.Leave
        Dim convOrder As Byte
        If (Not String.IsNullOrEmpty(mskOrder.Text)) And Byte.TryParse(mskOrder.Text, convOrder) Then
            If GBasic.GGBasic.IsNewCashDesk OrElse ControlOrder(convOrder) Then
                Modify = True
            Else
                GUI.GErrorMessage.DisplaySingleMessage(GGlobal.MMessage.FindMessage(59, ELabel.ErrNumOrder))
            End If
        Else
            mskOrder.Text = String.Empty
        End If

    End Sub
End Class
