' Edits one cash desk record of the current company: the load handler fills the controls from the
' stored desk, and the OK handler copies them back and writes the desk in one database
' transaction. Shared form state ties the two together: Create chooses the add or the update path,
' Modify records unsaved edits, and bIsAutomat decides whether the automat fields are written.
' LoadCombo must run before any combo BoundText is set. The language list's order and check marks
' become the desk's ordered automat languages. Closing asks before discarding edits, releases the
' combo connections and unregisters the form from the main window.
Option Strict Off
Option Explicit On

Imports GBasic.GConvert
Imports GBasic.GDeclaration
Imports GUI.GConvert
Imports GUI.GDeclaration
Imports GSale.GConvert
Imports GTransmission.GConvert
Partial Friend Class mdiCashDesk
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the display text for an automat display mode in the automat-display-mode message
    ''' domain, using the enum value as the message key.
    ''' </summary>
    Private Function FindMsgAutomatDisplaymode(ByVal displayMode As GData.GDeclaration.EAutomatDisplayMode) As String
        Return GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDEAutomatDisplayMode, displayMode)
    End Function

	''' <summary>
	''' Any change to the order box marks the form dirty, so Closing will ask before discarding and
	''' OK will save.
	''' </summary>
	Private Sub chkOrder_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOrder.CheckStateChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' Passes the form's window handle with the topic so the help viewer opens for this window.
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_CashDesk.htm")
    End Sub

	''' <summary>
	''' Saves only when Modify is set; otherwise result stays True and the form just closes.
	''' Validation failures return early and leave the form open with Modify still set. Every
	''' database write after BeginTransaction chains on result, so the first failure skips the
	''' remaining writes.
	''' </summary>
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim GErrorMessage As New GUI.GErrorMessage
		Dim result As Boolean
		Dim KeyCode As New GBasic.GBString
		Dim CashDeskKey As New GData.GCashDesk
        Dim CashDeskTab As Generic.List(Of GBasic.GCodeAndCompany)
		
		Dim GMessageBox As New GUI.GMessageBox
        Dim msgTitle As String
        Dim msg As String
		
		' Starting at True lets an unmodified form fall through to Close without touching the
		' database.
		result = True
		
        If Modify = True Then
            GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
			
			CashDesk.CompanyCode.Value = GGlobal.UI.Company.Code.Value
			' The "0#" format pads a numeric code to at least two digits, e.g. "5" becomes "05"
			' and "123" stays "123".
			CashDesk.Code.Value = VB6.Format(mskCode.Text, "0#")
			CashDesk.Label.Value = mskLabel.Text
            CashDesk.Sale.Value = (chkSale.CheckState = System.Windows.Forms.CheckState.Checked)
            CashDesk.lockKey.Value = mskLockKey.Text
            CashDesk.Order.Value = (chkOrder.CheckState = System.Windows.Forms.CheckState.Checked)
			CashDesk.KeepPermissionData.Value = chkKeepPermissionData.Checked
			' Trims blanks and then strips every trailing backslash, e.g. " \\srv\share\\ "
			' becomes "\\srv\share".
			CashDesk.NetworkPath.Value = txtNetworkPath.Text.Trim.TrimEnd(CType("\", Char))
            CashDesk.AutoReceiveInventory = chkAutoReceiveInventory.Checked
            CashDesk.AutoSendShift = chkAutoSendShift.Checked
            CashDesk.UseFtp = chkUseFtp.Checked

            ' The company may have only one central-network desk. If FindCentral finds one with
            ' another code, the save stops with a warning. If it finds none, result is False here,
            ' but that value is replaced by the BeginTransaction result below, so the save
            ' continues.
            If GComboCDType.BoundText = UpgradeSupport.GDataGDGlobal_definst.GD.GetCDTCodeFromEnum(GTemplate.GDeclaration.ECashDeskType.ReseauCentral).Value Then
                result = UpgradeSupport.GDataGDGlobal_definst.GD.FindCentral(GGlobal.UI.Company.Code, CashDeskKey)
                If result = True Then
                    If CashDeskKey.Code.Value <> CashDesk.Code.Value Then
                        msgTitle = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDCashDesk, 35)
                        msg = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDCashDesk, 34)
                        GMessageBox.Exclamation(msgTitle, msg)
                        GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
                        Return
                    End If
                End If
            End If
			
            ' An empty geographic combo clears both the model code and its company code, which
            ' removes the link rather than leaving a stale company code.
            If GComboGeo.BoundText <> "" Then
                CashDesk.CashDeskModel_Code.Value = GComboGeo.BoundText
                CashDesk.CashDeskModel_CompanyCode.Value = GGlobal.UI.Company.Code.Value
            Else
                CashDesk.CashDeskModel_Code.Value = ""
                CashDesk.CashDeskModel_CompanyCode.Value = ""
            End If

            CashDesk.SiteProfileCode.Value = Me.GComboBoxSiteProfile.GetSelectedCode()
			
			' Set automat parameters
			CashDesk.AutomatUserCode.Value = GComboUser.BoundText
			CashDesk.AutomatCaskDeskModelCode.Value = GComboCashDeskModel.BoundText
			CashDesk.AutomatPaymentType.Value = GComboPaymentType.BoundText
			CashDesk.AutomatCashPaymentType.Value = GComboCashPaymentType.BoundText
			
            ' The automat-only fields are written only when the automat box is set. Otherwise the
            ' type is set to the traditional desk and the other automat fields keep the values
            ' they already hold.
            If bIsAutomat Then
                ' CDate on a malformed hour raises InvalidCastException. The message is shown and
                ' the save stops before any transaction begins, though the fields copied above
                ' stay changed in the CashDesk object.
                Try
                    CashDesk.AutomatChangeValidityHour.Value = CDate(mskChangeValidity.Text)
                    CashDesk.AutomatStopCashDeskHour.Value = CDate(mskStopCashDesk.Text)
                    CashDesk.AutomatSendTransactionsHour.Value = CDate(mskSendTransactions.Text)
                    CashDesk.AutomatRestartHour.Value = CDate(mskRestartHour.Text)
                    CashDesk.AutomatStartHour.Value = CDate(mskStartHour.Text)
                Catch ex As InvalidCastException
                    GMessageBox.Exclamation(Me.Text, ex.Message)
                    GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
                    Return
                End Try
                CashDesk.AutomatType.Value = GTemplate.GDeclaration.ECashDeskType.DistributeurEnLigneAllemand
                CashDesk.AutomatForceDeposit.Value = (chkForceDeposit.CheckState = System.Windows.Forms.CheckState.Checked)

                ' Three screens wins over four, and single screen is the fallback when neither
                ' option is checked.
                If optAutomatDisplayMode3Screen.Checked Then
                    CashDesk.AutomatDisplayMode = GData.GDeclaration.EAutomatDisplayMode.ThreeScreen
                ElseIf optAutomatDisplayMode4Screen.Checked Then
                    CashDesk.AutomatDisplayMode = GData.GDeclaration.EAutomatDisplayMode.FourScreen
                Else
                    CashDesk.AutomatDisplayMode = GData.GDeclaration.EAutomatDisplayMode.SingleScreen
                End If

                CashDesk.AutomatDisplayTermAmount.Value = (chkDisplayTermAmount.CheckState = System.Windows.Forms.CheckState.Checked)
                CashDesk.AutomatSendOnDisk.Value = chkAutomatSendOnDisk.CheckState = System.Windows.Forms.CheckState.Checked

                ' The value is stored inverted: a checked box saves False. The load handler
                ' reverses this when it sets the box.
                CashDesk.AutomatReceiptRequired.Value = chkReceiptRequired.CheckState <> System.Windows.Forms.CheckState.Checked
                CashDesk.AReloadEnabled.Value = chkAReloadEnabled.Checked
                CashDesk.AExtensionEnabled.Value = chkAExtensionEnabled.Checked
                CashDesk.APayLaterEnabled.Value = chkAPayLaterEnabled.Checked
                CashDesk.AutomatReloadPriceGroupCode.Value = GComboReloadPriceGroup.GetSelectedCode()
                CashDesk.AReloadPGroup_CompanyCode.Value = GComboReloadPriceGroup.GetSelectedSuffix()
                CashDesk.AutomatExtensionPriceGroupCode.Value = GComboExtensionPriceGroup.GetSelectedCode()
                CashDesk.AExtensionPGroup_CompanyCode.Value = GComboExtensionPriceGroup.GetSelectedSuffix()
                CashDesk.APayLaterFilter_Code.Value = GComboPayLaterFilter.GetSelectedCode()
                CashDesk.APayLaterFilter_CompanyCode.Value = GComboPayLaterFilter.GetSelectedSuffix()
                ' The pay-later group type is filled only when a filter code is chosen, so an
                ' empty filter saves an empty group type instead of a dangling type.
                If String.IsNullOrEmpty(CashDesk.APayLaterFilter_Code.Value) Then
                    CashDesk.APayLaterFilter_GroupType.Value = String.Empty
                Else
                    CashDesk.APayLaterFilter_GroupType.Value = UpgradeSupport.GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCPayLater).Value
                End If
            Else
                CashDesk.AutomatType.Value = GTemplate.GDeclaration.ECashDeskType.CaisseTraditionelle
            End If


            ' All six slots are cleared first, so languages that are unchecked or were removed do
            ' not survive from an earlier save.
            CashDesk.AutomatLanguage1 = -1
            CashDesk.AutomatLanguage2 = -1
            CashDesk.AutomatLanguage3 = -1
            CashDesk.AutomatLanguage4 = -1
            CashDesk.AutomatLanguage5 = -1
            CashDesk.AutomatLanguage6 = -1

            ' Checked items are read in list order, so the list's order is the saved priority.
            ' With two checked items, Language1 and Language2 are filled and the others stay -1.
            ' Only the first five checked items are saved, and Language6 always stays -1 here.
            Dim CheckedItemscount As Integer = CType(Me.lstLanguages.CheckedItems.Count, Integer)
            If (CheckedItemscount >= 1) Then
                CashDesk.AutomatLanguage1 = CInt(CType(Me.lstLanguages.CheckedItems(0), GBasic.GItem).Code)
            End If
            If (CheckedItemscount >= 2) Then
                CashDesk.AutomatLanguage2 = CInt(CType(Me.lstLanguages.CheckedItems(1), GBasic.GItem).Code)
            End If
            If (CheckedItemscount >= 3) Then
                CashDesk.AutomatLanguage3 = CInt(CType(Me.lstLanguages.CheckedItems(2), GBasic.GItem).Code)
            End If
            If (CheckedItemscount >= 4) Then
                CashDesk.AutomatLanguage4 = CInt(CType(Me.lstLanguages.CheckedItems(3), GBasic.GItem).Code)
            End If
            If (CheckedItemscount >= 5) Then
                CashDesk.AutomatLanguage5 = CInt(CType(Me.lstLanguages.CheckedItems(4), GBasic.GItem).Code)
            End If

			CashDesk.CashDeskType_Code.Value = GComboCDType.BoundText
			
            ' The add or update, the master links and the sale profile links all run inside this
            ' one transaction. Each call passes False, and the combined result is handed to
            ' EndTransaction.
            result = UpgradeSupport.GDataGDGlobal_definst.GD.BeginTransaction()

            If Create = True Then
                ' Add
                If result = True Then
                    result = CashDesk.AddNew(False)
                End If
            Else
                ' Modify
                If result = True Then
                    ' On modify, all master links are deleted before the update and then
                    ' re-created from the combos below, so a combo left empty ends up with no
                    ' link.
                    result = CashDesk.DeleteAllMasters(False)
                End If
                If result = True Then
                    result = CashDesk.Update(False)
                End If
            End If

            ' Each non-empty master combo is resolved to a desk of the same company and linked
            ' under its own transmission direction. KeyCode and CashDeskKey are reused for each of
            ' the three lookups.
            If result = True AndAlso GComboDG.BoundText <> "" Then
                KeyCode.Value = GComboDG.BoundText
                result = UpgradeSupport.GDataGDGlobal_definst.GD.FindCashDesk(GGlobal.UI.Company.Code, KeyCode, CashDeskKey)
                If result = True Then
                    result = CashDesk.LinkMaster(CashDeskKey, (GData.GDeclaration.ETransmissionDirection.ETDGeneralData), False)
                End If
            End If

            If result = True AndAlso GComboACC.BoundText <> "" Then
                KeyCode.Value = GComboACC.BoundText
                result = UpgradeSupport.GDataGDGlobal_definst.GD.FindCashDesk(GGlobal.UI.Company.Code, KeyCode, CashDeskKey)
                If result = True Then
                    result = CashDesk.LinkMaster(CashDeskKey, (GData.GDeclaration.ETransmissionDirection.ETDAccountingData), False)
                End If
            End If

            If result = True AndAlso GComboPartAccInv.BoundText <> "" Then
                KeyCode.Value = GComboPartAccInv.BoundText
                result = UpgradeSupport.GDataGDGlobal_definst.GD.FindCashDesk(GGlobal.UI.Company.Code, KeyCode, CashDeskKey)
                If result = True Then
                    result = CashDesk.LinkMaster(CashDeskKey, (GData.GDeclaration.ETransmissionDirection.ETDInternalUpload), False)
                End If
            End If

            ' Unlink the old list
            If result = True Then
                ' The old sale profiles are always unlinked. New links are built from
                ' CashDeskModelsIN only when LstSaleProfDst has items, so an empty list leaves the
                ' desk with no sale profiles.
                result = CashDesk.UnlinkSaleProfiles(False)
                If result = True AndAlso LstSaleProfDst.Items.Count > 0 Then
                    CashDeskTab = New Generic.List(Of GBasic.GCodeAndCompany)
                    For Each sale_prof As GBasic.GItem In Me.CashDeskModelsIN
                        Dim newSaleProf As New GBasic.GCodeAndCompany(sale_prof.Code, sale_prof.Suffix)
                        CashDeskTab.Add(newSaleProf)
                    Next

                    ' Link the new list
                    result = CashDesk.LinkSaleProfiles(CashDeskTab, False)
                End If
            End If
            ' Every path through the save reaches this call, so the transaction opened above is
            ' always ended, with the final result.
            UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(result)

            GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
		End If
		
        ' Modify is cleared before Close so that the Closing handler does not ask to discard. On
        ' failure the form stays open and shows the data layer's last error.
        If result = True Then
            Me.Modify = False
            Me.Close()
        Else
            GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True)
        End If
	End Sub

    ''' <summary>
    ''' Fills the lock key from LockKey and replaces the text only when that call succeeds. The
    ''' button is shown only to administrators (see the load handler).
    ''' </summary>
    Private Sub cmdPasteKey_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPasteKey.Click
        Dim aLockKey As GBasic.GBString

        aLockKey = New GBasic.GBString

        If UpgradeSupport.GBasicGBGlobal_definst.GB.LockKey(aLockKey) Then
            mskLockKey.Text = aLockKey.Value
        End If
    End Sub

    Private Sub mdiCashDesk_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Focus can fail while the form is still activating; errors are ignored so that activation
        ' is never interrupted.
        On Error Resume Next

        If Create Then
            mskCode.Focus()
            Exit Sub
        End If

        mskLabel.Focus()
    End Sub
	
	Private Sub Form_Initialize_Renamed()
		' Str puts a leading space before a positive number, which Trim removes, e.g. 3 gives the
		' key "3". The counter is then advanced so the next form gets a new key, and Closing
		' removes this key from MDIs again.
		MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
		GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
		GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
	End Sub
    ''' <summary>
    ''' Fills the controls in a fixed order: combos are loaded before their BoundText is set, the
    ''' derived automat state is set after the fields, and Modify is cleared last. This keeps change
    ''' events raised during loading from marking the form dirty.
    ''' </summary>
    Private Sub mdiCashDesk_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim CashDeskKey As New GData.GCashDesk
        Dim centralCashDesk As GData.GCashDesk = New GData.GCashDesk
        ' Stores the code of the company's central desk, if there is one, for later use by the
        ' form.
        If UpgradeSupport.GDataGDGlobal_definst.GD.FindCentral(GGlobal.UI.Company.Code, centralCashDesk) Then
            CentralCashDeskCode = centralCashDesk.Code.Value
        End If
        AllowUpd = (GGlobal.UI.Cashier.Allow("SGDCashDeskUpd"))
        GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor

        GGlobal.mdiMainForm.CenterMDI(Me)

        Me.cmdPasteKey.Visible = GGlobal.UI.Cashier.IsAdmin

        ' automate
        bIsAutomat = False

        If Create Then
            IsOwner = True
            chkReceiptRequired.CheckState = System.Windows.Forms.CheckState.Checked
            ' The automat hours show what a loaded desk with no time shows, so an automat can be
            ' saved without typing them.
            mskChangeValidity.Text = VB6.Format(CashDesk.AutomatChangeValidityHour.Value, "hh:nn")
            mskStopCashDesk.Text = VB6.Format(CashDesk.AutomatStopCashDeskHour.Value, "hh:nn")
            mskSendTransactions.Text = VB6.Format(CashDesk.AutomatSendTransactionsHour.Value, "hh:nn")
            mskRestartHour.Text = VB6.Format(CashDesk.AutomatRestartHour.Value, "hh:nn")
            mskStartHour.Text = VB6.Format(CashDesk.AutomatStartHour.Value, "hh:nn")
            Me.LoadCombo()
            lblCodeValue.Visible = False
            mskCode.Visible = True
        Else
            lblCodeValue.BackColor = System.Drawing.SystemColors.Control
            lblCodeValue.Visible = True
            mskCode.Visible = False
            ' If the desk cannot be found, LoadCombo is not called here and the controls stay
            ' empty. A non-admin owns the desk only when it has no external reference.
            If UpgradeSupport.GDataGDGlobal_definst.GD.FindCashDesk(GGlobal.UI.Company.Code, CashDeskCode, CashDesk) Then
                If GGlobal.UI.Cashier.IsAdmin Then
                    IsOwner = True
                Else
                    IsOwner = String.IsNullOrEmpty(CashDesk.ExternalRef.Value)
                End If
                Me.LoadCombo()
                If CashDesk.CashDeskType_Code.Value <> "" Then
                    GComboCDType.BoundText = CashDesk.CashDeskType_Code.Value
                End If
                lblCodeValue.Text = CashDesk.Code.Value
                mskCode.Text = CashDesk.Code.Value
                mskLabel.Text = CashDesk.Label.Value
                chkSale.CheckState = CInt(IIf(CashDesk.Sale.Value, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked))
                chkOrder.CheckState = CInt(IIf(CashDesk.Order.Value, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked))
                mskLockKey.Text = CashDesk.lockKey.Value
                chkKeepPermissionData.Checked = CashDesk.KeepPermissionData.Value
                txtNetworkPath.Text = CashDesk.NetworkPath.Value
                Me.chkAutoReceiveInventory.Checked = CashDesk.AutoReceiveInventory
                Me.chkAutoSendShift.Checked = CashDesk.AutoSendShift
                Me.chkUseFtp.Checked = CashDesk.UseFtp

                ' Each master combo shows the desk linked under its direction, and the combo is
                ' left unset when there is no link.
                If CashDesk.FindMaster(CashDeskKey, (GData.GDeclaration.ETransmissionDirection.ETDGeneralData)) = True Then
                    GComboDG.BoundText = CashDeskKey.Code.Value
                End If
                If CashDesk.FindMaster(CashDeskKey, (GData.GDeclaration.ETransmissionDirection.ETDAccountingData)) = True Then
                    GComboACC.BoundText = CashDeskKey.Code.Value
                End If

                If CashDesk.FindMaster(CashDeskKey, (GData.GDeclaration.ETransmissionDirection.ETDInternalUpload)) = True Then
                    Me.GComboPartAccInv.BoundText = CashDeskKey.Code.Value
                End If

                If CashDesk.CashDeskModel_Code.Value <> "" Then
                    GComboGeo.BoundText = CashDesk.CashDeskModel_Code.Value
                End If

                ' The site profile and the three price group and filter combos are selected by
                ' code, or by code and company suffix, instead of BoundText.
                Me.GComboBoxSiteProfile.SelectItemByCode(CashDesk.SiteProfileCode.Value)

                ' get automat data
                If CashDesk.AutomatUserCode.Value <> "" Then
                    GComboUser.BoundText = CashDesk.AutomatUserCode.Value
                End If
                If CashDesk.AutomatCaskDeskModelCode.Value <> "" Then
                    GComboCashDeskModel.BoundText = CashDesk.AutomatCaskDeskModelCode.Value
                End If
                If CashDesk.AutomatPaymentType.Value <> "" Then
                    GComboPaymentType.BoundText = CashDesk.AutomatPaymentType.Value
                End If
                If CashDesk.AutomatCashPaymentType.Value <> "" Then
                    GComboCashPaymentType.BoundText = CashDesk.AutomatCashPaymentType.Value
                End If

                Me.GComboReloadPriceGroup.SelectItemByCodeAndSuffix(CashDesk.AutomatReloadPriceGroupCode.Value, Me.CashDesk.AReloadPGroup_CompanyCode.Value)
                Me.GComboExtensionPriceGroup.SelectItemByCodeAndSuffix(CashDesk.AutomatExtensionPriceGroupCode.Value, Me.CashDesk.AExtensionPGroup_CompanyCode.Value)
                Me.GComboPayLaterFilter.SelectItemByCodeAndSuffix(Me.CashDesk.APayLaterFilter_Code.Value, Me.CashDesk.APayLaterFilter_CompanyCode.Value)
                chkAReloadEnabled.Checked = CashDesk.AReloadEnabled.Value
                chkAExtensionEnabled.Checked = CashDesk.AExtensionEnabled.Value
                chkAPayLaterEnabled.Checked = CashDesk.APayLaterEnabled.Value

                mskChangeValidity.Text = VB6.Format(CashDesk.AutomatChangeValidityHour.Value, "hh:nn")
                mskStopCashDesk.Text = VB6.Format(CashDesk.AutomatStopCashDeskHour.Value, "hh:nn")
                mskSendTransactions.Text = VB6.Format(CashDesk.AutomatSendTransactionsHour.Value, "hh:nn")
                mskRestartHour.Text = VB6.Format(CashDesk.AutomatRestartHour.Value, "hh:nn")
                mskStartHour.Text = VB6.Format(CashDesk.AutomatStartHour.Value, "hh:nn")
                chkForceDeposit.CheckState = CInt(IIf(CashDesk.AutomatForceDeposit.Value, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked))
                ' Mirrors the inverted save: a desk that does not require a receipt shows the box
                ' checked.
                chkReceiptRequired.CheckState = CInt(IIf(CashDesk.AutomatReceiptRequired.Value = False, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked))

                ' display mode
                optAutomatDisplayMode4Screen.Enabled = Not GGlobal.UI.Company.Allow("SDTAControl")

                ' A stored four-screen mode falls back to three screens when the four-screen
                ' option is disabled, so a disabled option is never shown selected.
                Select Case CashDesk.AutomatDisplayMode
                    Case GData.GDeclaration.EAutomatDisplayMode.ThreeScreen
                        optAutomatDisplayMode3Screen.Checked = True
                    Case GData.GDeclaration.EAutomatDisplayMode.FourScreen
                        If optAutomatDisplayMode4Screen.Enabled Then
                            optAutomatDisplayMode4Screen.Checked = True
                        Else
                            optAutomatDisplayMode3Screen.Checked = True
                        End If
                    Case Else
                        optAutomatDisplayModeSingle.Checked = True
                End Select

                chkDisplayTermAmount.CheckState = CInt(IIf(CashDesk.AutomatDisplayTermAmount.Value, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked))
                chkAutomatSendOnDisk.CheckState = CInt(IIf(CashDesk.AutomatSendOnDisk.Value, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked))

            End If
        End If

        LoadIcon()
        LoadMessage()
        LoadList()

        ' Dongle companies always show sale unchecked, whatever was stored; the next save writes
        ' that.
        If GGlobal.UI.Company.WithDongle.Value Then
            chkSale.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        ' Unchecking the box here raises CheckStateChanged and sets Modify; Modify is reset at the
        ' end of this handler.
        If GGlobal.UI.Company.CDKOrderLimit = 0 Then
            chkOrder.Visible = False
            chkOrder.Checked = False
        End If


        InitLstlanguages()

        ' The automat flag comes from the stored type: any non-zero type counts as an automat.
        bIsAutomat = (CashDesk.AutomatType.Value <> 0)
        chkIsAutomat.CheckState = CInt(IIf(bIsAutomat, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked))

        picCashDesk.BackColor = System.Drawing.SystemColors.Control

        ' formLoaded is set before UpdateContext so that the context refresh treats the form as
        ' fully loaded.
        formLoaded = True
        UpdateContext()

        WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Modify = False
        GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Language names come from message table 67, keyed by the language value.
    ''' </summary>
    Private Function GetLangageLabel(ByVal language As GData.GDeclaration.EListLanguage) As String
        Return UpgradeSupport.GDataGDGlobal_definst.GD.MMessage.FindMessage(67, language)
    End Function

    ''' <summary>
    ''' Rebuilds the list with the desk's stored languages first, checked and in slot order, then
    ''' appends en, fr, de, it and es unchecked if they are not already present. For example, a
    ''' stored fr and en gives fr and en checked, then de, it and es unchecked. Slots holding -1 and
    ''' the tr language are skipped, so tr never appears in the list.
    ''' </summary>
    Private Sub InitLstlanguages()
        Dim langages As System.Collections.Generic.Dictionary(Of String, GData.GDeclaration.EListLanguage) = New System.Collections.Generic.Dictionary(Of String, GData.GDeclaration.EListLanguage)()
        Me.lstLanguages.Items.Clear()
        ' Remplissage de la dictionnary selon les langues de la CD
        For Each lang As Integer In New Integer() {CashDesk.AutomatLanguage1, CashDesk.AutomatLanguage2, CashDesk.AutomatLanguage3, CashDesk.AutomatLanguage4, CashDesk.AutomatLanguage5}
            Dim language As GData.GDeclaration.EListLanguage = CType(lang, GData.GDeclaration.EListLanguage)
            If language > -1 AndAlso language <> GData.GDeclaration.EListLanguage.tr Then
                AddLanguage(language, True)
                langages.Add(language.ToString(), language)
            End If
        Next

        ' Add language not yet inserted
        For Each language As GData.GDeclaration.EListLanguage In New GData.GDeclaration.EListLanguage() {GData.GDeclaration.EListLanguage.en, GData.GDeclaration.EListLanguage.fr, GData.GDeclaration.EListLanguage.de, GData.GDeclaration.EListLanguage.it, GData.GDeclaration.EListLanguage.es}
            If Not langages.ContainsValue(language) Then
                AddLanguage(language, False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The item's code holds the language as an integer, which the OK handler converts back with
    ''' CInt.
    ''' </summary>
    Private Sub AddLanguage(ByVal language As GData.GDeclaration.EListLanguage, ByVal isChecked As Boolean)
        lstLanguages.Items.Add(New GBasic.GItem(CInt(language), "", GetLangageLabel(language)), isChecked)
    End Sub

    ''' <summary>
    ''' Moves the selected language up one place by removing and re-inserting it. The check state is
    ''' read first because an inserted item is unchecked. Since the list order is the saved language
    ''' priority, this changes which slot the language takes on save.
    ''' </summary>
    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click
        ' Swap the item
        Dim index As Integer = lstLanguages.SelectedIndex
        Dim item As GBasic.GItem = CType(lstLanguages.SelectedItem, GBasic.GItem)
        Dim isChecked As Boolean = lstLanguages.GetItemChecked(index)
        lstLanguages.Items.RemoveAt(index)
        lstLanguages.Items.Insert(index - 1, item)
        lstLanguages.SetItemChecked(index - 1, isChecked)
        lstLanguages.SelectedIndex = index - 1
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Moves the selected language down one place in the same way, keeping its check state and
    ''' selection.
    ''' </summary>
    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click
        ' Swap the item
        Dim index As Integer = lstLanguages.SelectedIndex
        Dim item As GBasic.GItem = CType(lstLanguages.SelectedItem, GBasic.GItem)
        Dim isChecked As Boolean = lstLanguages.GetItemChecked(index)
        lstLanguages.Items.RemoveAt(index)
        lstLanguages.Items.Insert(index + 1, item)
        lstLanguages.SetItemChecked(index + 1, isChecked)
        lstLanguages.SelectedIndex = index + 1
        UpdateContext()
    End Sub

	Private Sub mdiCashDesk_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		Dim GMessageBox As New GUI.GMessageBox
		
		' The discard prompt appears only when an existing desk has unsaved changes and the
		' cashier may update desks. Answering No cancels the close before any cleanup runs.
		If Modify = True And Create = False And AllowUpd = True Then
			If GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If
		
		' Closes the data connections held by the combos before the form goes away.
		GComboDG.GConnectClose()
		GComboACC.GConnectClose()
		
		
		GComboPaymentType.GConnectClose()
		GComboCashPaymentType.GConnectClose()
		GComboCashDeskModel.GConnectClose()
		GComboUser.GConnectClose()
		
		If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) = True Then
			GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
		End If
		
		' When the list should reappear, this form is hidden and the cash desk list is shown,
		' unless IsOpen reports a form of this type.
		If GGlobal.UI.ReturnList Then
			If GGlobal.mdiMainForm.IsOpen(Me.GetType) Then
				Exit Sub
			End If
			
			Me.Hide()
			GGlobal.ShowFormList(GetType(frmCashDeskList))
		End If
	End Sub
	
    ''' <summary>
    ''' New desks get the "new" action icon and existing desks the object icon; the picture box gets
    ''' the matching 32 by 32 bitmap.
    ''' </summary>
    Private Sub LoadIcon()
        If Create Then
            Me.Icon = CType(TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance, TorvoZo.Resources.ResourceAccessorNew).GetIcon("TorvoZo.Resources.CashDeskServices.Actions.CashDesk-New")
            picCashDesk.Image = CType(TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance, TorvoZo.Resources.ResourceAccessorNew).GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.CashDesk-New", 32, 32)
        Else
            Me.Icon = CType(TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance, TorvoZo.Resources.ResourceAccessorNew).GetIcon("TorvoZo.Resources.CashDeskServices.Objects.CashDesk")
            picCashDesk.Image = CType(TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance, TorvoZo.Resources.ResourceAccessorNew).GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.CashDesk", 32, 32)
        End If
    End Sub
End Class
