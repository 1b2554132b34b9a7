' This form shows and edits the configuration: main currency, term and cash payment types,
' blocking reason, font and cancel-number options, sale-profile sharing, the fiscal flag, the
' background picture, the return list and the selected languages. Load fills the combos from
' company item lists, selects the current values from GDConfig and the UI globals, and translates
' the labels. Change handlers set Modify, and some also call UpdateContext to enable or disable
' OK. OK writes the values to the ini config, the UI state and GDConfig, calls Update(True), and
' may copy sale-profile ini files; it closes on success and shows the error otherwise. Closing
' asks for confirmation when edits are pending and the cashier has update rights.
Imports GUI.GGUI
Imports GUI.GDeclaration
Imports GUI.GErrorCode
Imports System.IO
Imports GData.GDeclaration
Imports GBasic.GBasicException
Imports GData



Friend Class frmConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Helper bound to this form in Load (MyForm.Frm = Me) so it can center the window on screen.
    ''' </summary>
    Dim MyForm As GUI.GForm = New GUI.GForm
    ''' <summary>
    ''' Pending-edit flag. Every change handler sets it. It is cleared at the end of Load and after
    ''' a successful save. It decides whether OK writes anything and whether Closing asks for
    ''' confirmation.
    ''' </summary>
    Dim Modify As Boolean
    ''' <summary>
    ''' Cashier right read once in Load. It gates the OK button, the add/remove language buttons,
    ''' the read-only title suffix and the close confirmation.
    ''' </summary>
    Dim AllowUpd As Boolean
    ''' <summary>
    ''' Each value is passed as the index to FindMessage(108, ...) in LoadMessage, so a value must
    ''' match an existing message entry and must not be renumbered.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0 'GLBLCONTEXTSVAL_LNGLBLTITLECONFIG
        Etabge = 3 'GTABGENERALVAL_LNTABGENERALPARAMETER
        Etabihm = 4 'GTABIHMVAL_LNTABIHMPARAMETER
        EFraCurrency = 8 'GFRACURRENCYVAL_LNCURRENCY
        ElblMain = 9
        Echkreturnlist = 11 'GCHKRETURNLISTVAL_LNACCESRESERVECAISSE
        Elbllogo = 12 'GLBLLOGOVAL_LNPICTUREFILE
        EFraPayType = 18 'GCMDPAYVAL_LNFORMOFPAYMENT
        ElblTerm = 19 'GLBLPAYTYPEVAL_LNTerme
        Elblcash = 20 'GLBLCASHVAL_CASH
        ElblCancelNumber = 30
        EOptCancelNumControl = 31
        EOptCancelNumTicket = 32
        EFraNewFonts = 36
        EOptNewFontsOn = 37
        EOptNewFontsOff = 38
        EfraCancel = 39
        ElblFontSize = 41 'GLBLFONTSIZEVAL_LNFONTSIZE
        lblLanguageAll = 42 'GLBLLANGUAGEALLVAL_LNLANGUAGEAVAILABLE
        lblLanguageIn = 43 'GLBLLANGUAGEINVAL_LNLANGUAGESELECTED
        EtabInternationalization = 44 ' GTABINTERNATIONALIZATION_LNTABINTERNATIONALIZATION
        EFrBlockingReason = 45 ' FRBLOCKINGREASONVAL_LNFRBLOCKINGREASON
        ELblBlockingReason = 46 ' LBLBLOCKINGREASONVAL_LNLBLBLOCKINGREASON
        chkSaleProfileWithInventory = 47 'CHKSALEPROFILEWITHINVENTORYVAL_LNCHKSALEPROFILEWITHINVENTORY
        fraMisc = 48 'FRAMISCVAL_LNFRAMISC
        chkFrenchFiscalRule = 49 'CHKFRENCHFISCALRULEVAL_LNFRENCHFISCALRULE
    End Enum


    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim res As Boolean = True
        Dim ArgTr As GBasic.GBString = New GBasic.GBString

        ' When nothing changed, res keeps its initial True, so OK simply closes without writing.
        If Modify Then
            GGlobal.MdiMainForm.Cursor = Cursors.WaitCursor
            res = GGlobal.Config.WriteString("Parameters", "Picture", mskLogo.Text)
            res = GGlobal.Config.WriteBoolean("Parameters", "ReturnList", chkReturnList.Checked)
            ' Mirrors the saved ini values into the in-memory UI state so they apply without a
            ' restart.
            GGlobal.UI.ReturnList = (chkReturnList.CheckState = CheckState.Checked)

            GGlobal.UI.PictureName = Trim(mskLogo.Text)
            ' Languages are applied here, before GDConfig.Update, so they stay changed even if the
            ' later Update fails.
            SaveLanguages()


            ' The previous image is kept so it can be disposed after replacement. A picture is
            ' shown only for a non-admin cashier with a non-empty path. A load failure, such as a
            ' missing or unreadable file, clears the image instead of aborting the save.
            Dim prevImage As System.Drawing.Image = GGlobal.MdiMainForm.BackgroundImage
            If Not GGlobal.UI.Cashier.IsAdmin() And GGlobal.UI.PictureName <> "" Then
                Try
                    GGlobal.MdiMainForm.BackgroundImage = System.Drawing.Image.FromFile(GGlobal.UI.PictureName)
                Catch
                    GGlobal.MdiMainForm.BackgroundImage = Nothing
                End Try
            Else
                GGlobal.MdiMainForm.BackgroundImage = Nothing
            End If
            ' The old image is disposed only after the new one is assigned, so the main form never
            ' holds a disposed image; disposal releases the file and its graphics resources.
            If Not prevImage Is Nothing Then prevImage.Dispose()

            With UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig
                ' The combo suffix is the currency company code and the combo code is the alpha
                ' code, matching how Load selects it. FindCurrencyByCodeAlpha fills
                ' GD.MainCurrency, whose company code and numeric code are then stored in
                ' GDConfig.
                UpgradeSupport.GDataGDGlobal_definst.GD.FindCurrencyByCodeAlpha(New GBasic.GBString(cmbMainCurrency.GetSelectedSuffix()), New GBasic.GBString(cmbMainCurrency.GetSelectedCode()), UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency)
                .MainCurrency_CompanyCode.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value
                .MainCurrency_Code.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.Value

                ' Each payment type and blocking reason is stored as a pair of company code
                ' (suffix) and code, the same pair Load uses to reselect the item.
                .TermPayment_CompanyCode.Value = cmbTermPayment.GetSelectedSuffix()
                .TermPayment_Code.Value = cmbTermPayment.GetSelectedCode()

                .CashPayment_CompanyCode.Value = cmbCashPayment.GetSelectedSuffix()
                .CashPayment_Code.Value = cmbCashPayment.GetSelectedCode()

                ' Only the first option of each radio pair is stored; Load derives the second
                ' option as its complement.
                .NewFontsCodingUnit.Value = _optNewFonts_0.Checked
                .UseControlTicketNumber.Value = _optCancelNumber_0.Checked

                .BlockingReason_CompanyCode.Value = cmbBlockingReason.GetSelectedSuffix()
                .BlockingReason_Code.Value = cmbBlockingReason.GetSelectedCode()

                .SaleProfileWithInventory.Value = chkSaleProfileWithInventory.Checked

                .FrenchFiscalRule = chkFrenchFiscalRule.Checked

                ' The result of Update decides below whether the form closes or shows the error.
                res = .Update(True)
                ' The copy runs whenever the saved flag is on, after Update, whatever Update
                ' returned.
                If UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.SaleProfileWithInventory.Value Then
                    CopySaleProfilesToGPath()
                End If
                ' The cursor is reset inside this branch because the wait cursor is set only in
                ' this branch.
                GGlobal.MdiMainForm.Cursor = Cursors.Default
            End With
        End If

        If res Then

            ' Modify is cleared before Close so the Closing handler does not ask for confirmation
            ' about changes that were just saved.
            Modify = False
            Close()
        Else
            ' On failure the form stays open with the user's edits, and GD.Error is shown.
            GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Copies cash-desk preference files into the shared GPath tree. The source is
    ''' GLocalPath\LocalIni\&lt;ActiveSeasonCode&gt;\GUISale\&lt;company code&gt; and the
    ''' destination is GPath\Ini\GUISale. Existing destination files are never overwritten. Any
    ''' exception is shown in a critical message box and is not rethrown, so the configuration
    ''' already saved is kept.
    ''' </summary>
    Private Sub CopySaleProfilesToGPath()
        Try
            Dim src As String = System.IO.Path.Combine({UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni", UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode, "GUISale", GGlobal.UI.Company.Code.Value})
            Dim dest As String = System.IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath, "Ini", "GUISale")
            If System.IO.Directory.Exists(src) Then
                System.IO.Directory.CreateDirectory(dest)
                CopyIfNotExist(src, dest, "GUISale.ini")
                CopyIniInSubDir(src, dest, "CashDeskModel")
                CopyIniInSubDir(src, dest, "User")
            End If
        Catch ex As Exception
            MsgBox("Erreur lors de la copie de préférences de caisse" & vbCrLf & ex.Message, MsgBoxStyle.Critical, Text)
        End Try
    End Sub

    ''' <summary>
    ''' Copies only the top-level *.ini files of one subfolder and skips autologon.ini in any letter
    ''' case; for example, User\AutoLogon.INI is skipped. Nested folders are not copied. A missing
    ''' source subfolder is silently ignored.
    ''' </summary>
    Private Sub CopyIniInSubDir(srcDir As String, dstDir As String, subdir As String)
        Dim src As String = System.IO.Path.Combine(srcDir, subdir)
        Dim dst As String = System.IO.Path.Combine(dstDir, subdir)
        If System.IO.Directory.Exists(src) Then
            System.IO.Directory.CreateDirectory(dst)
            Dim files() As String = System.IO.Directory.GetFiles(src, "*.ini", System.IO.SearchOption.TopDirectoryOnly)
            For Each file As String In files
                Dim fn As String = System.IO.Path.GetFileName(file)
                If Not fn.Equals("autologon.ini", StringComparison.OrdinalIgnoreCase) Then
                    CopyIfNotExist(src, dst, fn)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies only when the source exists and the destination does not. Because the overwrite
    ''' argument is False, a destination file created between the check and the copy makes File.Copy
    ''' throw, and the caller's Catch reports it.
    ''' </summary>
    Private Sub CopyIfNotExist(srcDir As String, dstDir As String, filename As String)
        Dim src As String = System.IO.Path.Combine(srcDir, filename)
        Dim dest As String = System.IO.Path.Combine(dstDir, filename)

        If System.IO.File.Exists(src) AndAlso Not System.IO.File.Exists(dest) Then
            System.IO.File.Copy(src, dest, False)
        End If
    End Sub

    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
        GUI.GGUI.PicBrowser(mskLogo.Text)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' The help topic is opened with this window's handle as the owner.
        GGlobal.MHelp.DisplayTopic(Handle.ToInt32(), "GUIData_Configuration.htm")

    End Sub

    Private Sub frmConfig_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        AllowUpd = GGlobal.UI.Cashier.Allow("SGDConfigurationUpd")
        Me.Cursor = Cursors.WaitCursor
        MyForm.Frm = Me
        MyForm.CenterScreen()
        ' Only an admin can change the fiscal-rule checkbox; other cashiers see its value
        ' read-only.
        chkFrenchFiscalRule.Enabled = GGlobal.UI.Cashier.IsAdmin()

        ' The combos are filled before the selection calls below, because
        ' SelectItemByCodeAndSuffix can only pick entries that are already in the list.
        cmbMainCurrency.SetItemList(GData.GCurrency.MakeItemList(GGlobal.UI.Company, False))
        cmbTermPayment.SetItemList(GData.GPaymentType.MakeItemList(GGlobal.UI.Company, False, True))
        cmbCashPayment.SetItemList(GData.GPaymentType.MakeItemList(GGlobal.UI.Company, False))

        ' The blocking-reason list merges mandatory-info and ticket-info items into one list and
        ' sorts it before binding.
        Dim blockingItems As New GBasic.GItemList(True, True)
        blockingItems.AddRange(GData.GMoreInfo.MakeItemList(GGlobal.UI.Company, True, GData.GDeclaration.EMoreInfoType.EMandatoryInfo))
        blockingItems.AddRange(GData.GMoreInfo.MakeItemList(GGlobal.UI.Company, True, GData.GDeclaration.EMoreInfoType.ETicketInfo))
        blockingItems.Sort()
        cmbBlockingReason.SetItemList(blockingItems)

        ' The blocking-reason frame is hidden only when the company has neither right; either
        ' right alone keeps it visible.
        If Not GGlobal.UI.Company.Allow("SHS2Control") And Not GGlobal.UI.Company.Allow("SControlData") Then
            frBlockingReason.Visible = False
        End If

        With UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig

            cmbMainCurrency.SelectItemByCodeAndSuffix(UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CodeAlpha.Value, UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value)

            cmbTermPayment.SelectItemByCodeAndSuffix(.TermPayment_Code.Value, .TermPayment_CompanyCode.Value)
            cmbCashPayment.SelectItemByCodeAndSuffix(.CashPayment_Code.Value, .CashPayment_CompanyCode.Value)

            cmbBlockingReason.SelectItemByCodeAndSuffix(.BlockingReason_Code.Value, .BlockingReason_CompanyCode.Value)

            _optNewFonts_0.Checked = .NewFontsCodingUnit.Value
            ' On a new cash desk, control ticket numbering is forced on and both options are
            ' locked further down. Otherwise the stored value is used, and the sale-profile
            ' checkbox is disabled instead.
            If GBasic.GGBasic.IsNewCashDesk Then
                _optCancelNumber_0.Checked = True
            Else
                _optCancelNumber_0.Checked = .UseControlTicketNumber.Value
            End If

            chkSaleProfileWithInventory.Checked = .SaleProfileWithInventory.Value
            chkFrenchFiscalRule.Checked = .FrenchFiscalRule

        End With
        ' Each radio pair's second option is set to the complement of the first, so exactly one
        ' option of the pair is checked.
        _optCancelNumber_1.Checked = Not _optCancelNumber_0.Checked
        If GBasic.GGBasic.IsNewCashDesk Then
            _optCancelNumber_0.Enabled = False
            _optCancelNumber_1.Enabled = False
        Else
            chkSaleProfileWithInventory.Enabled = False
        End If
        _optNewFonts_1.Checked = Not _optNewFonts_0.Checked
        mskLogo.Text = GGlobal.UI.PictureName
        chkReturnList.Checked = GGlobal.UI.ReturnList

        ' Order matters: the languages must be loaded before UpdateContext, because validity
        ' requires at least one selected language.
        LoadMessage()
        LoadLanguages()
        UpdateContext()
        ' Setting the controls above fires their change handlers, which set Modify. Resetting it
        ' here means opening and then closing the form without edits does not ask for
        ' confirmation.
        Modify = False
        ' The opening size becomes the minimum, so the window cannot be shrunk below its designed
        ' layout.
        MinimumSize = Size
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Message list 67 supplies every language entry. The selected list follows the order of
    ''' UI.Languages, taking the first message whose code matches; a selected language with no
    ''' message is skipped. Every message whose code is not in UI.Languages goes to the available
    ''' list. For example, with Languages = {B, A}, the selected list shows B then A, and the
    ''' available list shows the rest.
    ''' </summary>
    Private Sub LoadLanguages()
        Dim AllLanguages As New GBasic.GCollectionGMessage
        UpgradeSupport.GDataGDGlobal_definst.GD.MMessage.GetList(67, AllLanguages)
        For Each lang As GData.GDeclaration.EListLanguage In GGlobal.UI.Languages
            For Each mess As GBasic.GMessage In AllLanguages
                If mess.Code = lang Then
                    lstLanguageIn.Items.Add(mess)
                    Exit For
                End If
            Next
        Next

        For Each mess As GBasic.GMessage In AllLanguages
            If Array.IndexOf(GGlobal.UI.Languages, CType(mess.Code, EListLanguage)) < 0 Then
                lstLanguageAll.Items.Add(mess)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds UI.Languages in the display order of the selected list and applies it at once
    ''' through UpdateLanguages.
    ''' </summary>
    Private Sub SaveLanguages()
        Dim res As List(Of EListLanguage) = New List(Of EListLanguage)
        For Each lang As GBasic.GMessage In lstLanguageIn.Items
            res.Add(CType(lang.Code, EListLanguage))
        Next
        GGlobal.UI.Languages = res.ToArray()
        GGlobal.UI.UpdateLanguages()
    End Sub


    ''' <summary>
    ''' This runs for Cancel, the window close box and OK's Close. It asks only when there are
    ''' pending edits and the cashier may update; answering No cancels the close.
    ''' </summary>
    Private Sub frmConfig_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If (Modify And AllowUpd) Then
            If GUI.GMessageBox.Display(ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub


    Private Sub LoadMessage()
        ' Adds "(Lecture seule)" if the user does not have the updating rights.
        Me.Text = GGlobal.MMessage.FindMessage(108, ELabel.ETitle)
        ' Without update rights, the title gains the translated read-only suffix.
        If Not AllowUpd Then
            Me.Text = Me.Text & " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUReadOnly)
        End If
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK)
        cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUHelp)

        ' SSTAB
        TabPageGeneral.Text = GGlobal.MMessage.FindMessage(108, ELabel.Etabge)
        TabPageInternationalization.Text = GGlobal.MMessage.FindMessage(108, ELabel.EtabInternationalization)
        TabPageUI.Text = GGlobal.MMessage.FindMessage(108, ELabel.Etabihm)

        ' TAB GENERAL
        fraCurrency.Text = GGlobal.MMessage.FindMessage(108, ELabel.EFraCurrency)
        lblCurrency.Text = GGlobal.MMessage.FindMessage(108, ELabel.ElblMain)

        ' TAB IHM
        lblLogo.Text = GGlobal.MMessage.FindMessage(108, ELabel.Elbllogo)
        chkReturnList.Text = GGlobal.MMessage.FindMessage(108, ELabel.Echkreturnlist)

        frapaymentType.Text = GGlobal.MMessage.FindMessage(108, ELabel.EFraPayType)
        lblterm.Text = GGlobal.MMessage.FindMessage(108, ELabel.ElblTerm)
        lblCash.Text = GGlobal.MMessage.FindMessage(108, ELabel.Elblcash)

        lblFontSize.Text = GGlobal.MMessage.FindMessage(108, ELabel.ElblFontSize)

        fraCancel.Text = GGlobal.MMessage.FindMessage(108, ELabel.EfraCancel)
        lblCancelNumber.Text = GGlobal.MMessage.FindMessage(108, ELabel.ElblCancelNumber)
        _optCancelNumber_0.Text = GGlobal.MMessage.FindMessage(108, ELabel.EOptCancelNumControl)
        _optCancelNumber_1.Text = GGlobal.MMessage.FindMessage(108, ELabel.EOptCancelNumTicket)

        fraNewFonts.Text = GGlobal.MMessage.FindMessage(108, ELabel.EFraNewFonts)
        _optNewFonts_0.Text = GGlobal.MMessage.FindMessage(108, ELabel.EOptNewFontsOn)
        _optNewFonts_1.Text = GGlobal.MMessage.FindMessage(108, ELabel.EOptNewFontsOff)

        lblLanguageAll.Text = GGlobal.MMessage.FindMessage(108, ELabel.lblLanguageAll)
        lblLanguageIn.Text = GGlobal.MMessage.FindMessage(108, ELabel.lblLanguageIn)
        frBlockingReason.Text = GGlobal.MMessage.FindMessage(108, ELabel.EFrBlockingReason)
        lblBlockingReason.Text = GGlobal.MMessage.FindMessage(108, ELabel.ELblBlockingReason)
        chkSaleProfileWithInventory.Text = GGlobal.MMessage.FindMessage(108, ELabel.chkSaleProfileWithInventory)

        fraMisc.Text = GGlobal.MMessage.FindMessage(108, ELabel.fraMisc)
        chkFrenchFiscalRule.Text = GGlobal.MMessage.FindMessage(108, ELabel.chkFrenchFiscalRule)

    End Sub


    ''' <summary>
    ''' OK is enabled only with update rights, a selected main currency and at least one selected
    ''' language. Because the VB And operator does not short-circuit, every IsFieldValid call runs
    ''' even when an earlier check already failed.
    ''' </summary>
    Private Sub UpdateContext()
        Dim valid As Boolean
        valid = AllowUpd
        valid = valid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(cmbMainCurrency.SelectedIndex > -1, lblCurrency)
        valid = valid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(lstLanguageIn.Items.Count > 0, lblLanguageIn)
        cmdOK.Enabled = valid
    End Sub

    ''' <summary>
    ''' The combos both mark the form as changed and recheck OK, because clearing the currency
    ''' selection makes the form invalid.
    ''' </summary>
    Private Sub cmb_Changed(sender As Object, e As System.EventArgs) Handles cmbCashPayment.SelectedItemChanged, _
    cmbTermPayment.SelectedItemChanged, cmbMainCurrency.SelectedItemChanged, cmbBlockingReason.SelectedItemChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub mskLogo_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles mskLogo.TextChanged
        Modify = True
    End Sub

    Private Sub chkReturnList_CheckedChanged(sender As Object, e As EventArgs) Handles chkReturnList.CheckedChanged
        Modify = True
    End Sub

    ''' <summary>
    ''' CheckStateChanged is also handled, in addition to CheckedChanged; both only set Modify.
    ''' </summary>
    Private Sub chkReturnList_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles chkReturnList.CheckStateChanged
        Modify = True
    End Sub

    Private Sub _optCancelNumber_CheckedChanged(sender As Object, e As EventArgs) Handles _optCancelNumber_0.CheckedChanged, _optCancelNumber_1.CheckedChanged
        Modify = True
    End Sub

    Private Sub _optNewFonts_0_CheckedChanged(sender As Object, e As EventArgs) Handles _optNewFonts_1.CheckedChanged _
    , _optNewFonts_0.CheckedChanged
        Modify = True
    End Sub

    ''' <summary>
    ''' Moves the selected language from the available list to the selected list. UpdateContext is
    ''' then rerun because the count of selected languages affects validity.
    ''' </summary>
    Private Sub cmdAddLanguage_Click(sender As Object, e As EventArgs) Handles cmdAddLanguage.Click
        If (lstLanguageAll.SelectedIndex >= 0) Then
            lstLanguageIn.Items.Add(lstLanguageAll.SelectedItem)
            lstLanguageAll.Items.Remove(lstLanguageAll.SelectedItem)
            Modify = True
            UpdateContext()
        End If
    End Sub

    ''' <summary>
    ''' Removing the last selected language leaves the list empty, so UpdateContext disables OK.
    ''' </summary>
    Private Sub cmdDeleteLanguage_Click(sender As Object, e As EventArgs) Handles cmdDeleteLanguage.Click
        If (lstLanguageIn.SelectedIndex >= 0) Then
            lstLanguageAll.Items.Add(lstLanguageIn.SelectedItem)
            lstLanguageIn.Items.Remove(lstLanguageIn.SelectedItem)
            Modify = True
            UpdateContext()
        End If
    End Sub

    ''' <summary>
    ''' The add button is enabled only with update rights and a current selection; the remove button
    ''' below follows the same rule.
    ''' </summary>
    Private Sub lstLanguageAll_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstLanguageAll.SelectedIndexChanged
        cmdAddLanguage.Enabled = AllowUpd And (lstLanguageAll.SelectedIndex >= 0)
    End Sub

    Private Sub lstLanguageIn_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstLanguageIn.SelectedIndexChanged
        cmdDeleteLanguage.Enabled = AllowUpd And (lstLanguageIn.SelectedIndex >= 0)
    End Sub

    Private Sub chkSaleProfileWithInventory_CheckedChanged(sender As Object, e As EventArgs) Handles chkSaleProfileWithInventory.CheckedChanged
        Modify = True
    End Sub

    Private Sub chkFrenchFiscalRule_CheckedChanged(sender As Object, e As EventArgs) Handles chkFrenchFiscalRule.CheckedChanged
        Modify = True
    End Sub

End Class
