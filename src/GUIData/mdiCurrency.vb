''' <summary>
''' Edits one currency record in an MDI child window, either creating it or changing an existing
''' one, as chosen by the caller through Create and CurrencyCodes before the form loads. Load fills
''' the combos and reads the record into TCurrency. It then decides from company, admin status and
''' ExternalRef whether the user may edit, and locks the controls if not. Every field change sets
''' the Modify flag and runs UpdateContext, which re-validates all fields, redraws the format
''' preview, enables OK and refreshes the delete-prices button. OK copies the controls back into
''' TCurrency, saves it, and reloads the global main or euro currency when the saved record is one
''' of them; Closing asks before discarding unsaved edits, unregisters the window and can return to
''' the currency list.
''' </summary>
Friend Class mdiCurrency
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the caller before Load: its CompanyCode and Code pick the currency to edit, and its
    ''' CompanyCode also decides ownership and whether the delete-prices button can appear.
    ''' </summary>
    Public CurrencyCodes As New GBasic.GCodeAndCompany
    ''' <summary>
    ''' Working copy of the record: filled by FindCurrency in Load, written from the controls in
    ''' cmdOk_Click, then added or updated.
    ''' </summary>
    Dim TCurrency As New GData.GCurrency

    ''' <summary>
    ''' Set by the caller before Load; True opens an empty form for a new currency, False loads the
    ''' one named by CurrencyCodes.
    ''' </summary>
    Public Create As Boolean

    ''' <summary>
    ''' Key under which this window is registered in mdiMainForm.MDIs; Closing removes it by the
    ''' same key.
    ''' </summary>
    Dim MDIKey As String
    ''' <summary>
    ''' Dirty flag set by the change handlers; it is cleared at the end of Load because filling the
    ''' controls fires those handlers.
    ''' </summary>
    Dim Modify As Boolean
    ''' <summary>
    ''' Holds the cashier's SGDCurrencyUpd right; without it OK stays disabled and the delete-prices
    ''' button stays hidden.
    ''' </summary>
    Dim AllowUpd As Boolean
    ''' <summary>
    ''' True when the user may edit this record; together with AllowUpd it gates OK and the
    ''' read-only title suffix.
    ''' </summary>
    Dim IsOwner As Boolean

    ''' <summary>
    ''' Each value is the message number passed with group 56 to FindMessage, so renumbering a
    ''' member changes which text is shown.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ETitleNew = 1
        EchkWithBlank = 2
        ELFraId = 5
        ELlblCode = 6
        ELlblCodeAlpha = 8
        ELfraType = 9
        ELoptIn = 10
        ELoptOut = 11
        ELlblRound = 12
        ELlblRoundRule = 13
        ELlblCashPrecision = 14
        ELlblPrecision = 15
        ELlblFormat = 16
        ELlblRate = 17
        ELlblRate2a = 18
        ELlblRate2b = 19
        ElblFraBusiness = 20
        ElblFraPrecision = 21
        EmsgCashPrecisionNotValid = 22
        ETitleInvalidParameters = 23
        ELblCommandDel = 24
        ELblConfirmation = 25
        ELblConfirmationTitle = 26
        ELblDeleteError = 27
        ELblCodeIso = 28
        EchkAfter = 29
        ElblDisplay = 30
    End Enum

    ' Cancel
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()

    End Sub

    ' Help
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' Opens the help topic for this screen, passing the window handle as a 32-bit integer.
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_TCurrency.htm")
    End Sub

    'OK Button
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim errorMessage As New GUI.GErrorMessage
        Dim Ret As Boolean = True


        ' When no field changed nothing is written; Ret stays True, so the form just closes.
        If Modify Then

            TCurrency.CashPrecision.Value = CDbl(mskCashPrecision.Text)
            ' Precision is taken from the text of the selected combo item, so it is one of the
            ' values 1, 0.1 or 0.01 added in Load.
            TCurrency.CurrencyPrecision.Value = CDbl(Trim(GUIGUIGlobal_definst.GU.GetItemString(ComboPrecision, ComboPrecision.SelectedIndex)))

            ' Cash amounts may not be more precise than the currency: cash 0.05 with precision
            ' 0.01 passes, cash 0.01 with precision 0.1 is rejected, focus returns to the cash
            ' field and nothing is saved.
            If TCurrency.CashPrecision.Value < TCurrency.CurrencyPrecision.Value Then
                MsgBox(GGlobal.MMessage.FindMessage(56, ELabel.EmsgCashPrecisionNotValid), MsgBoxStyle.Exclamation, GGlobal.MMessage.FindMessage(56, ELabel.ETitleInvalidParameters))
                mskCashPrecision.Focus()
                Exit Sub
            End If

            ' A new record is saved under the company of the current session. An existing one keeps
            ' the company it was loaded with.
            If Create Then TCurrency.CompanyCode.Value = GGlobal.UI.Company.Code.Value
            ' In modify mode mskCode is hidden, but Load filled it with the loaded code, so the
            ' key is written back unchanged.
            TCurrency.Code.Value = mskCode.Text
            TCurrency.Label.Value = mskLabel.Text
            TCurrency.BusinessRound.Value = CDbl(Trim(ComboRound.Text))
            TCurrency.BusinessRoundRule = CShort(GEComboRound.BoundText)
            TCurrency.CashRoundRule = CShort(GECmbCashRoundRule.BoundText)
            TCurrency.CFormat.Value = mskFormat.Text
            TCurrency.CodeAlpha.Value = mskCodeAlpha.Text
            TCurrency.WithBlank.Value = chkWithBlank.Checked
            TCurrency.CodeIso.Value = cmbCodeIsoList.Text.Trim
            ' A checked chkIn stores ECTIn, an unchecked one ECTout.
            TCurrency.CurrencyType = IIf(chkIn.Checked, GData.GDeclaration.ECurrencyType.ECTIn, GData.GDeclaration.ECurrencyType.ECTout)
            TCurrency.SymbolFirst.Value = chkSymbolFisrt.Checked

            ' The wait cursor is set on the main MDI form rather than this child, so it covers the
            ' whole application window during the save.
            mdiMainForm.Cursor = Cursors.WaitCursor
            If Create Then
                Ret = TCurrency.AddNew(True)
            Else
                Ret = TCurrency.Update(True)
            End If
            mdiMainForm.Cursor = Cursors.Default
        End If

        If Ret Then
            Modify = False
            ' The data layer keeps global copies of the main and euro currencies; when the saved
            ' code matches one, that copy is reloaded so it reflects the new values. The form
            ' closes whatever these lookups return.
            If TCurrency.Code.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value Then
                Ret = GDataGDGlobal_definst.GD.FindCurrency(TCurrency.CompanyCode, TCurrency.Code, GDataGDGlobal_definst.GD.MainCurrency)
            End If
            If TCurrency.Code.Value = GDataGDGlobal_definst.GD.EuroCurrency.Code.Value Then
                Ret = GDataGDGlobal_definst.GD.FindCurrency(TCurrency.CompanyCode, TCurrency.Code, GDataGDGlobal_definst.GD.EuroCurrency)
            End If

            Me.Close()
        Else
            ' On a failed add or update the data layer's last error is shown and the form stays
            ' open with its edits.
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If

    End Sub

    ' Delete Price
    Private Sub cmdDelPrice_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelPrice.Click
        Dim PriceList As New GData.GCurrency

        ' The question defaults to No, and its title appends the currency label so the user sees
        ' whose prices are removed.
        If MsgBox(GGlobal.MMessage.FindMessage(56, ELabel.ELblConfirmation), MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, GGlobal.MMessage.FindMessage(56, ELabel.ELblConfirmationTitle) + " " + TCurrency.Label.Value) = MsgBoxResult.Yes Then
            ' Deletes the price rows of this currency; a False result only shows the error text.
            If Not TCurrency.DeleteAllPrices(True) Then
                MsgBox(GGlobal.MMessage.FindMessage(56, ELabel.ELblDeleteError))
            End If
        End If

    End Sub


    Private Sub mdiCurrency_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Errors from setting focus are ignored. A new record starts on the code, an existing one
        ' on the label because its code cannot be edited.
        On Error Resume Next

        If Create Then
            mskCode.Focus()
        Else
            Me.mskLabel.Focus()
        End If


    End Sub

    Private Sub Form_Initialize_Renamed()

        ' Str puts a leading space before positive numbers, so Trim is needed: counter 7 gives key
        ' "7", and the counter moves to 8 for the next window.
        MDIKey = Trim(Str(mdiMainForm.MDIKey))
        mdiMainForm.MDIs.Add(Me, MDIKey)
        mdiMainForm.MDIKey += 1

    End Sub

    Private Sub mdiCurrency_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Count As Int16

        ' Business rounding steps offered to the user; on creation the last one, 0.01, is
        ' preselected.
        For Each Value As Single In New Single() {1, 0.5, 0.25, 0.2, 0.1, 0.05, 0.01}
            ComboRound.Items.Add(Value.ToString)
        Next

        ' Currency precision choices; Load matches stored values against indexes 0 to 2 only, so
        ' adding an item also needs a matching check there.
        For Each Value As Single In New Single() {1, 0.1, 0.01}
            ComboPrecision.Items.Add(Value.ToString)
        Next
        mdiMainForm.Cursor = Cursors.WaitCursor

        mdiMainForm.CenterMDI(Me)

        ' The right is read once on load; a change to it while the form is open is not seen.
        AllowUpd = GGlobal.UI.Cashier.Allow("SGDCurrencyUpd")

        cmbCodeIsoList.Items.Clear()

        ' The blank first entry lets a currency have no ISO code; the other entries are the names
        ' of ECurrencyCodeIso.
        cmbCodeIsoList.Items.Add("")

        For Each Value As String In [Enum].GetNames(GetType(GData.GDeclaration.ECurrencyCodeIso))
            cmbCodeIsoList.Items.Add(Value)
        Next

        ' Initialize GEcombo
        GEComboRound.Language = GBasicGBGlobal_definst.GB.Language
        GEComboRound.DatabaseName = GGlobal.UI.MDataBaseName
        ' Both rule combos use the same domain, so they offer the same list of rounding rules.
        GEComboRound.Domain = CStr(57)

        GECmbCashRoundRule.Language = GBasicGBGlobal_definst.GB.Language
        GECmbCashRoundRule.DatabaseName = GGlobal.UI.MDataBaseName
        GECmbCashRoundRule.Domain = CStr(57)

        ' Ownership starts as a match between the requested currency's company and the session
        ' company; a new currency is made owned further down.
        IsOwner = Trim(CurrencyCodes.CompanyCode) = GGlobal.UI.Company.Code.Value

        ' The company code is shown only when viewing another company's currency.
        lblCompany.Visible = Not (IsOwner Or Create)
        lblCompanyCode.Visible = Not (IsOwner Or Create)

        If Not Create Then
            'Modification
            lblCodeValue.BackColor = SystemColors.Control
            ' La clé de l'indentifiant ne peut pas être modifiée
            lblCodeValue.Visible = True
            mskCode.Visible = False

            ' If the currency is not found, nothing below runs, and the controls keep their
            ' designer state and values.
            If GDataGDGlobal_definst.GD.FindCurrency(New GBasic.GBString(CurrencyCodes.CompanyCode), New GBasic.GBString(CurrencyCodes.Code), TCurrency) Then
                If GGlobal.UI.Cashier.IsAdmin() Then
                    IsOwner = True
                Else
                    ' A non-admin keeps ownership only if ExternalRef is empty, so records with an
                    ' ExternalRef value are read-only for them.
                    IsOwner = IsOwner And String.IsNullOrEmpty(TCurrency.ExternalRef.Value)
                End If

                lblCodeValue.Text = TCurrency.Code.Value
                chkWithBlank.Checked = TCurrency.WithBlank.Value
                chkSymbolFisrt.Checked = TCurrency.SymbolFirst.Value
                lblCompanyCode.Text = TCurrency.CompanyCode.Value
                mskCode.Text = TCurrency.Code.Value
                mskCodeAlpha.Text = TCurrency.CodeAlpha.Value
                mskLabel.Text = TCurrency.Label.Value
                mskFormat.Text = TCurrency.CFormat.Value


                ' The stored precision is compared with each item's text, e.g. a stored 0.1
                ' matches index 1; a value that matches none leaves no selection, which keeps OK
                ' disabled.
                If TCurrency.CurrencyPrecision.Value = GUIGUIGlobal_definst.GU.GetItemString(ComboPrecision, 0) Then ComboPrecision.SelectedIndex = 0
                If TCurrency.CurrencyPrecision.Value = GUIGUIGlobal_definst.GU.GetItemString(ComboPrecision, 1) Then ComboPrecision.SelectedIndex = 1
                If TCurrency.CurrencyPrecision.Value = GUIGUIGlobal_definst.GU.GetItemString(ComboPrecision, 2) Then ComboPrecision.SelectedIndex = 2

                ' The same matching is used for rounding: a stored 0.05 selects index 5, and the
                ' loop stops at the first match.
                For Count = 0 To ComboRound.Items.Count - 1
                    If TCurrency.BusinessRound.Value = GUIGUIGlobal_definst.GU.GetItemString(ComboRound, Count) Then
                        ComboRound.SelectedIndex = Count
                        Exit For
                    End If
                Next Count

                mskCashPrecision.Text = CStr(TCurrency.CashPrecision.Value)

                chkIn.Checked = TCurrency.CurrencyType = GData.GDeclaration.ECurrencyType.ECTIn
                GEComboRound.BoundText = CStr(TCurrency.BusinessRoundRule)
                GECmbCashRoundRule.BoundText = CStr(TCurrency.CashRoundRule)
                cmbCodeIsoList.Text = TCurrency.CodeIso.Value

                ' Owners get every field enabled; non-owners get them disabled and, except for the
                ' check boxes, greyed.
                If IsOwner Then
                    chkWithBlank.Enabled = True
                    mskCode.Enabled = True
                    mskCodeAlpha.Enabled = True
                    mskLabel.Enabled = True
                    mskFormat.Enabled = True
                    ComboPrecision.Enabled = True
                    ComboRound.Enabled = True
                    mskCashPrecision.Enabled = True
                    chkIn.Enabled = True
                    GEComboRound.Enabled = True
                    GECmbCashRoundRule.Enabled = True
                    cmbCodeIsoList.Enabled = True
                    chkSymbolFisrt.Enabled = True
                Else
                    mskCode.Enabled = False
                    mskCodeAlpha.Enabled = False
                    mskLabel.Enabled = False
                    mskFormat.Enabled = False
                    mskCashPrecision.Enabled = False

                    mskCode.BackColor = SystemColors.Control
                    mskCodeAlpha.BackColor = SystemColors.Control
                    mskLabel.BackColor = SystemColors.Control
                    mskFormat.BackColor = SystemColors.Control
                    mskCashPrecision.BackColor = SystemColors.Control

                    ComboPrecision.Enabled = False
                    ComboPrecision.BackColor = SystemColors.Control

                    ComboRound.Enabled = False
                    ComboRound.BackColor = SystemColors.Control

                    chkIn.Enabled = False
                    chkWithBlank.Enabled = False
                    GEComboRound.Enabled = False
                    GECmbCashRoundRule.Enabled = False
                    cmbCodeIsoList.Enabled = False

                    GEComboRound.BackColor = SystemColors.Control
                    GECmbCashRoundRule.BackColor = SystemColors.Control
                    cmbCodeIsoList.BackColor = SystemColors.Control
                    chkSymbolFisrt.Enabled = False
                End If
            End If
        Else
            'Creation
            IsOwner = True
            lblCodeValue.Visible = False
            mskCode.Visible = True

            ' Defaults for a new currency: type In, rule 0 in both rule combos, precision 0.01 and
            ' rounding 0.01.
            chkIn.Checked = True
            GEComboRound.BoundText = CStr(0)
            GECmbCashRoundRule.BoundText = CStr(0)

            ComboPrecision.SelectedIndex = 2
            ComboRound.SelectedIndex = ComboRound.Items.Count - 1

        End If

        ' LoadMessage needs IsOwner and TCurrency settled first, since the title uses both.
        LoadMessage()

        ' Runs once here so OK and the delete button reflect the loaded state even if no change
        ' handler fired.
        UpdateContext()

        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        ' Setting the controls above raised the change handlers, which set Modify; it is reset so
        ' closing without edits does not prompt.
        Modify = False
        mdiMainForm.Cursor = Cursors.Default

    End Sub

    Private Sub mdiCurrency_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim messageBox As New GUI.GMessageBox

        ' Only an edit of an existing record by a user with update rights asks for confirmation;
        ' answering No keeps the form open.
        If Modify And Not Create And AllowUpd Then
            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        'Ferme la connection
        On Error Resume Next
        ' Errors from closing the combo connections are ignored, so the window is still
        ' unregistered.
        GEComboRound.GConnectClose()
        GECmbCashRoundRule.GConnectClose()
        On Error GoTo 0
        If mdiMainForm.MDIs.Contains(MDIKey) Then
            mdiMainForm.MDIs.Remove(MDIKey)
        End If
        If UI.ReturnList Then
            ' The list is shown only when no other window of this type is still open; this one was
            ' removed from MDIs just above.
            If Not mdiMainForm.IsOpen(Me.GetType) Then
                Me.Hide()
                ShowFormList(GetType(frmCurrencyList))
            End If
        End If
    End Sub

    Private Sub LoadMessage()

        If Create Then
            Me.Text = MMessage.FindMessage(56, ELabel.ETitleNew)
        Else
            Me.Text = MMessage.FindMessage(56, ELabel.ETitle) + " " + TCurrency.CodeAlpha.Value + " / " + TCurrency.Code.Value
        End If

        ' The read-only marker follows the same ownership and right that keep OK disabled in
        ' UpdateContext.
        If Not IsOwner Or Not AllowUpd Then
            Me.Text += " " + GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
        End If

        cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)

        Me.fraId.Text = MMessage.FindMessage(56, ELabel.ELFraId)
        Me.lblCode.Text = MMessage.FindMessage(56, ELabel.ELlblCode)
        Me.lblLabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
        Me.lblCodeAlpha.Text = MMessage.FindMessage(56, ELabel.ELlblCodeAlpha)

        chkIn.Text = MMessage.FindMessage(56, ELabel.ELfraType)

        Me.lblRound.Text = MMessage.FindMessage(56, ELabel.ELlblRound)
        Me.lblRoundRule.Text = MMessage.FindMessage(56, ELabel.ELlblRoundRule)
        Me.lblCashPrecision.Text = MMessage.FindMessage(56, ELabel.ELlblCashPrecision)
        Me.lblPrecision.Text = MMessage.FindMessage(56, ELabel.ELlblPrecision)
        Me.lblFormat.Text = MMessage.FindMessage(56, ELabel.ELlblFormat)
        ' The cash rounding rule reuses the business rule caption.
        lblCashRoundRule.Text = MMessage.FindMessage(56, ELabel.ELlblRoundRule)

        Me.fraBusiness.Text = MMessage.FindMessage(56, ELabel.ElblFraBusiness)
        Me.fraPrecision.Text = MMessage.FindMessage(56, ELabel.ElblFraPrecision)

        Me.LblCodeISO.Text = MMessage.FindMessage(56, ELabel.ELblCodeIso)
        Me.lblCompany.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
        Me.chkWithBlank.Text = MMessage.FindMessage(56, ELabel.EchkWithBlank)
        Me.chkSymbolFisrt.Text = MMessage.FindMessage(56, ELabel.EchkAfter)
        Me.lblDisplay.Text = MMessage.FindMessage(56, ELabel.ElblDisplay)

    End Sub

    Private Sub UpdateContext()
        ' OK is enabled only when the user may edit and every required field is valid.
        Dim FlagOK As Boolean = AllowUpd
        Dim TestSolvWithblank As String

        FlagOK = FlagOK And IsOwner
        With GUIGUIGlobal_definst.GU
            ' And, unlike AndAlso, still calls IsFieldValid for each field after FlagOK turns
            ' False, so every field is checked on each pass.
            FlagOK = FlagOK And .IsFieldValid(Trim(mskCode.Text) <> "", Me.lblCode)
            FlagOK = FlagOK And .IsFieldValid(Trim(mskLabel.Text) <> "", Me.lblLabel)
            FlagOK = FlagOK And .IsFieldValid(Trim(mskCodeAlpha.Text) <> "", Me.lblCodeAlpha)
            FlagOK = FlagOK And .IsFieldValid(Trim(mskFormat.Text) <> "", Me.lblFormat)
            FlagOK = FlagOK And .IsFieldValid(IsCashPrecisionValid(), Me.lblCashPrecision)
            FlagOK = FlagOK And .IsFieldValid(ComboPrecision.SelectedIndex <> -1, Me.lblPrecision)
            FlagOK = FlagOK And .IsFieldValid(ComboRound.SelectedIndex <> -1, Me.lblRound)
        End With
        TestSolvWithblank = ""
        If mskFormat.Text <> "" Then
            Try
                ' The format is tried on a fixed sample number; e.g. format "#,##0.00" with
                ' CodeAlpha "CHF", symbol first and blank checked previews "CHF 1,234,567.89"
                ' under a culture with comma groups and dot decimals.
                TestSolvWithblank = 1234567.8912.ToString(mskFormat.Text)
                If chkSymbolFisrt.Checked Then
                    lblPreview.Text = mskCodeAlpha.Text & IIf(chkWithBlank.CheckState = CheckState.Checked, " ", "") & TestSolvWithblank
                Else
                    lblPreview.Text = TestSolvWithblank & IIf(chkWithBlank.Checked, " ", "") & mskCodeAlpha.Text
                End If
            Catch ex As Exception
                ' A format that throws disables OK; because UpdateContext runs on every edit, the
                ' message reappears on each change while the format still throws.
                FlagOK = False
                MsgBox("Your format is uncorrect")
            End Try
        End If

        cmdOK.Enabled = FlagOK

        ' Runs the price count query on every pass, that is after each field change.
        RefreshNbPrice()

    End Sub

    Private Function IsCashPrecisionValid() As Boolean

        ' Valid when the trimmed cash precision text passes IsDoubleFieldValid.
        IsCashPrecisionValid = GUIGUIGlobal_definst.GU.IsDoubleFieldValid(Trim(mskCashPrecision.Text))

    End Function

    Private Sub GECmbCashRoundRule_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GECmbCashRoundRule.Change
        Modify = True
        UpdateContext()
    End Sub


    Private Sub GEComboRound_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEComboRound.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub mskCashPrecision_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles mskCashPrecision.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub mskCodeAlpha_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCodeAlpha.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub ComboPrecision_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboPrecision.SelectedIndexChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub ComboRound_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboRound.SelectedIndexChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub RefreshNbPrice()
        Dim List As String
        Dim NbPrice As Integer
        Dim RSPrice As GBasic.GMDBResultSet = Nothing

        ' The delete button appears only for currencies of the session company that have at least
        ' one price row, and only for a user with update rights.
        If Trim(CurrencyCodes.CompanyCode) <> GGlobal.UI.Company.Code.Value Then

            cmdDelPrice.Visible = False

        Else

            ' Looks up Price rows whose TCurrency_Code matches the code held in TCurrency; the
            ' result set is closed right away because only the row count NbPrice is used.
            List = "SELECT PriceGroup_code from Price where TCurrency_Code " + TCurrency.Code.VBtoSQLEgal
            GDataGDGlobal_definst.GD.ExecuteQueryWithResult(List, RSPrice, NbPrice)
            RSPrice.Close()

            If NbPrice = 0 Or Not AllowUpd Then
                cmdDelPrice.Visible = False
            Else
                cmdDelPrice.Visible = True
                cmdDelPrice.Text = GGlobal.MMessage.FindMessage(56, ELabel.ELblCommandDel)
            End If

        End If

    End Sub

    Private Sub chkWithBlank_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWithBlank.CheckedChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub chkIn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIn.CheckedChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub mskFormat_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskFormat.Change
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Unlike the other handlers this one does not call UpdateContext, so the ISO code affects
    ''' neither validation nor the preview.
    ''' </summary>
    Private Sub cmbCodeIsoList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCodeIsoList.SelectedIndexChanged
        Modify = True
    End Sub

    Private Sub chkSymbolFisrt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSymbolFisrt.CheckedChanged
        Modify = True
        UpdateContext()
    End Sub
End Class
