' Edits one or more B2B contract customers in a tabbed MDI child form. On load, a single contract
' fills every field. Several contracts only fill a list of their codes, and the per-field "multi"
' checkboxes are shown instead. The load order matters: the combos are configured and filled
' first, then the field values are copied in, then loadMultiSimple sets visibility and enablement
' from those values, and then the captions are applied. AllowUpd, Simple and Modify are form state
' shared across load, captions and closing. Closing asks for confirmation when there are unsaved
' changes, releases the combos and can return the user to the customer contract list.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData
Imports GUI
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.Compatibility
Imports System.Resources
Imports System.ComponentModel
Imports TorvoZo.Resources

Partial Friend Class mdiContractCustomer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once when the form is shown, while the wait cursor is displayed. The Simple branch
    ''' copies contract data into the controls. The shared steps that follow depend on those values,
    ''' so they must stay after the branch.
    ''' </summary>
    Private Sub mdiContractCustomer_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim CustomerContractIndiv As GData.GContractCustomer
        Dim CustomerContract As GData.GContractCustomer

        ' AllowUpd is read here, before LoadMessage and the Closing handler use it to adjust the
        ' caption and decide whether to prompt.
        AllowUpd = UI.Cashier.Allow("SGDContractCustomerUpd")
        mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Simple is True only when exactly one contract was passed in. For example, with three
        ' contracts Simple is False, so only their codes are listed and loadMultiSimple disables
        ' the single-value fields.
        Simple = (Contracts.Count = 1)

        'Domains of the combos


        GEComboDiscountType.Language = GB.Language
        ' The discount type combo gets its language, source and domain before LoadCombo runs and
        ' before its BoundText is set in the single-contract branch.
        GEComboDiscountType.DatabaseName = GD.MMessage.Source
        GEComboDiscountType.Domain = CStr(60)

        LoadCombo()

        'If the boundtext of GEComboFormat is void, we select the first item
        If GEComboFormat.BoundText.Length = 0 Then
            ' A value of "0" makes sure a format is bound even when nothing was selected. In the
            ' multi-contract case this default stays, because the branch below that overrides it
            ' never runs.
            GEComboFormat.BoundText = CStr(0)
        End If

        'If the boundtext of cmbDeliveryNoteMode is void, we select the first item
        If cmbDeliveryNoteMode.BoundText.Length = 0 Then
            ' Same defaulting for the delivery note mode combo. The single-contract branch
            ' replaces it with a value computed from the contract's flags.
            cmbDeliveryNoteMode.BoundText = CStr(0)
        End If

        ' If CashDesk is old version delete "DeliveryNote" tabPage

        If Not GGBasic.IsNewCashDesk Then
            ' The tab page is removed outright, so LoadMessage must check that it still exists
            ' before setting its caption.
            SSTab1.TabPages.Remove(Me.tabPageDeliveryNote)
        End If

        'One only customer
        If Simple Then
            ' Contracts is read with index 1 as its first element, and the same indexing is used
            ' in loadMultiSimple and LoadMessage.
            CustomerContract = Contracts.Item(1)
            lblCodeValue.Text = CustomerContract.Code.Value
            lblCompanyCodeValue.Text = CustomerContract.CompanyCode.Value
            mskLabel.Text = CustomerContract.Name.Value

            'Coordinates invoicing
            mskAd1.Text = CustomerContract.Address1.Value
            mskAd2.Text = CustomerContract.Address2.Value
            mskAd3.Text = CustomerContract.Address3.Value
            mskPost.Text = CustomerContract.PostCode.Value
            mskTown.Text = CustomerContract.Town.Value
            mskCountry.Text = CustomerContract.Country.Value
            mskTel.Text = CustomerContract.TelephonNumber.Value
            mskFax.Text = CustomerContract.FaxNumber.Value
            mskMail.Text = CustomerContract.Mail.Value

            'Other Informations
            mskContactName.Text = CustomerContract.ContactName.Value
            mskContactSurname.Text = CustomerContract.ContactSurName.Value
            mskContactJob.Text = CustomerContract.ContactJob.Value
            mskRefExt.Text = CustomerContract.ExternRef.Value
            mskAct.Text = CustomerContract.ActivityCode.Value
            mskStatut.Text = CustomerContract.LegalStatus.Value
            mskTaxID.Text = CustomerContract.TaxID.Value
            mskCom.Text = CustomerContract.Comment.Value
            ' Each coded combo is selected by the stored code plus its company-code suffix, so the
            ' same code under another company selects a different item.
            GComboType.SelectItemByCodeAndSuffix(CustomerContract.CustomerType.Value, CustomerContract.CustomerType_CompanyCode.Value)
            GComboDateOfPayment.SelectItemByCodeAndSuffix(CustomerContract.DateOfPayment.Value, CustomerContract.DateOfPayment_CompanyCode.Value)
            GComboDateOfPaymentType.SelectItemByCodeAndSuffix(CustomerContract.DateOfPaymentType.Value, CustomerContract.DateOfPaymentType_CompanyCode.Value)
            GComboBillingPeriod.SelectItemByCodeAndSuffix(CustomerContract.BillingPeriod.Value, CustomerContract.BillingPeriod_CompanyCode.Value)
            GComboDefaultPayment.SelectItemByCodeAndSuffix(CustomerContract.DefaultPayment.Value, CustomerContract.DefaultPayment_CompanyCode.Value)
            GComboNat.SelectItemByCodeAndSuffix(CustomerContract.Nationality.Value, CustomerContract.Nationality_CompanyCode.Value)
            GComboGroup.SelectItemByCodeAndSuffix(CustomerContract.Group_Code.Value, CustomerContract.Group_CompanyCode.Value)
            ' ContractType is bound as text. loadMultiSimple later compares this text with "0",
            ' "5" and "8" to enable the contract and ride contract controls.
            GEComboDiscountType.BoundText = CStr(CustomerContract.ContractType)
            Me.GComboIban.SelectItemByCodeAndSuffix(CustomerContract.AccountCode.Value, CustomerContract.AccountCompanyCode.Value)
            Me.GcomboDunningDate.SelectItemByCodeAndSuffix(CustomerContract.DunningDate_Code.Value, CustomerContract.DunningDate_CompanyCode.Value)

            'DELIVERY NOTE
            Me.chkDeliveryNoteValid.Checked = CustomerContract.DeliveryNoteValid.Value
            Dim propertiesList As GData.GDeclaration.EDeliveryNoteProperties

            ' A nonzero small-format value wins. Format becomes 1 and its flags are used.
            ' Otherwise format 0 and the big-format flags are used, so only one set of flags ever
            ' drives the checkboxes below.
            If CustomerContract.SmallDeliveryNote <> 0 Then
                Me.GEComboFormat.BoundText = CStr(1)
                propertiesList = CustomerContract.SmallDeliveryNote
            Else
                Me.GEComboFormat.BoundText = CStr(0)
                propertiesList = CustomerContract.BigDeliveryNote
            End If

            Dim deliveryNoteMode As EDeliveryNoteMode = EDeliveryNoteMode.None

            ' Bits 4096 and 8192 of the chosen flags are combined with Or into the mode. For
            ' example, flags with both bits give Paper Or EMail, and flags with only 8192 give
            ' EMail.
            If propertiesList.HasFlag(CType(4096, GData.GDeclaration.EDeliveryNoteProperties)) Then
                deliveryNoteMode = deliveryNoteMode Or EDeliveryNoteMode.Paper
            End If

            If propertiesList.HasFlag(CType(8192, GData.GDeclaration.EDeliveryNoteProperties)) Then
                deliveryNoteMode = deliveryNoteMode Or EDeliveryNoteMode.EMail
            End If

            ' When neither mode bit is set, the mode falls back to Paper rather than staying None.
            ' For example, flags equal to 0 give Paper.
            If CInt(deliveryNoteMode) = 0 Then
                deliveryNoteMode = EDeliveryNoteMode.Paper
            End If

            Me.cmbDeliveryNoteMode.BoundText = CStr(deliveryNoteMode)

            'ShowDeliveryNoteConfirmation

            Me.chkDeliveryNoteConfirmation.Checked = propertiesList.HasFlag(CType(16384, GData.GDeclaration.EDeliveryNoteProperties))

            'CheckBox of DeliveryNote
            chkCorporateName.Checked = ((propertiesList And 2) = 2)
            ' Each low bit maps to one checkbox. For example, flags of 35 (1 + 2 + 32) check logo,
            ' corporate name and addressee and leave address, Siret and tax ID unchecked.
            chkLogo.Checked = ((propertiesList And 1) = 1)
            chkAddress.Checked = ((propertiesList And 4) = 4)
            chkSiret.Checked = ((propertiesList And 8) = 8)
            chkTaxId.Checked = ((propertiesList And 16) = 16)
            chkAddressee.Checked = ((propertiesList And 32) = 32)

            'Checkbox to overwrite
            chkOverwrite.Checked = ((propertiesList And 2048) = 2048)
            ' Overwrite can only be edited when the addressee option is on.
            chkOverwrite.Enabled = chkAddressee.Checked

            chkKeycardNumber.Checked = ((propertiesList And 64) = 64)
            chkOnCredit.Checked = ((propertiesList And 128) = 128)
            chkAutomatic.Checked = ((propertiesList And 256) = 256)

            ' The stored copy count is applied only when it lies within the control's Minimum to
            ' Maximum range. A value outside that range leaves the control's current value in
            ' place instead of being assigned.
            If CustomerContract.DeliveryNoteCopyQuantity >= updDeliveryCopies.Minimum And CustomerContract.DeliveryNoteCopyQuantity <= updDeliveryCopies.Maximum Then
                updDeliveryCopies.Value = CustomerContract.DeliveryNoteCopyQuantity
            End If

            'Sales

            If CustomerContract.ContractType <> 0 Then
                ' The sales contract combo is only selected when ContractType is nonzero, which
                ' matches loadMultiSimple disabling that combo when the discount type text is "0".
                GComboContract.SelectItemByCodeAndSuffix(CustomerContract.Contract_Code.Value, CustomerContract.Contract_CompanyCode.Value)
            End If

            ' ride contract
            If Not String.IsNullOrEmpty(CustomerContract.RideContract_Code.Value) Then
                ' The ride contract is treated as active exactly when a ride contract code is
                ' stored. An empty or Nothing code unchecks the box and disables its combo.
                chkActiveRideContract.Checked = True
                GcmbRideContract.SelectItemByCodeAndSuffix(CustomerContract.RideContract_Code.Value, CustomerContract.RideContract_CompanyCode.Value)
            Else
                chkActiveRideContract.Checked = False
                GcmbRideContract.Enabled = False
            End If

            ' la facturation Internet est t'elle globale a la facturation hotel?
            Me.chkTermForInternet.Checked = CustomerContract.TermPaymentForInternet.Value

            'Cash Desk Payment
            If CustomerContract.CashDeskPayment.Value Then
                chkCashDeskPayment.CheckState = System.Windows.Forms.CheckState.Unchecked
                GComboPay.GEnabled = False
            Else
                chkCashDeskPayment.CheckState = System.Windows.Forms.CheckState.Checked
                GComboPay.SelectItemByCodeAndSuffix(CustomerContract.PaymentGroup_Code.Value, CustomerContract.PaymentGroup_CompanyCode.Value)
            End If

            ' Invoicing With Group
            If CustomerContract.InvoicingWithGroup.Value Then
                chkInvoicingWithGroup.CheckState = System.Windows.Forms.CheckState.Checked
                GComboGroup.GEnabled = True
                lstInG.Enabled = True
                lstOutG.Enabled = True
                cmdAddG.Enabled = False
                cmdDelG.Enabled = False
            Else
                chkInvoicingWithGroup.CheckState = System.Windows.Forms.CheckState.Unchecked
                GComboGroup.GEnabled = False
                lstInG.Enabled = False
                lstOutG.Enabled = False
                cmdAddG.Enabled = False
                cmdDelG.Enabled = False
            End If

            ' Accept Order
            chkOrder.CheckState = IIf(CustomerContract.OrderEntry.Value, CheckState.Checked, CheckState.Unchecked)

            ' Is valid
            chkValid.CheckState = IIf(CustomerContract.Valid.Value, CheckState.Checked, CheckState.Unchecked)

            ' voucher
            chkVoucher.CheckState = IIf(CustomerContract.NumberOfVoucher.Value, CheckState.Checked, CheckState.Unchecked)
            ' loadMultiSimple, called after this branch, assigns chkVoucher.Enabled again, so that
            ' later value is the one that holds once loading ends.
            chkVoucher.Enabled = chkOrder.Checked

            'Activities
            If CustomerContract.ActCalendar_Code.Value <> "" Then GComboAct.SelectItemByCodeAndSuffix(CustomerContract.ActCalendar_Code.Value, CustomerContract.ActCalendar_CompanyCode.Value)

            'B coordinates
            mskBAd1.Text = CustomerContract.BAddress1.Value
            mskBAd2.Text = CustomerContract.BAddress2.Value
            mskBAd3.Text = CustomerContract.BAddress3.Value
            mskBPost.Text = CustomerContract.BPostCode.Value
            mskBTown.Text = CustomerContract.BTown.Value
            mskBCountry.Text = CustomerContract.BCountry.Value
            mskBTel.Text = CustomerContract.BTelephonNumber.Value
            mskBFax.Text = CustomerContract.BFaxNumber.Value
            mskBMail.Text = CustomerContract.BMail.Value
            mskBContact.Text = CustomerContract.BContactName.Value

        Else 'Multi Customer Contract

            'Multi contract customer
            For Each CustomerContractIndiv In Contracts
                lstCodes.Items.Add(CustomerContractIndiv.Code.Value)
            Next
        End If

        'To activate the right controls with multi-contract
        loadMultiSimple()

        LoadListG()

        'Load the icon and the message
        LoadIcon()
        ' The caption depends on Simple, AllowUpd and whether the delivery note tab survived, so
        ' it is built after all three are settled.
        LoadMessage()

        UpdateContextInvoicingWithGroup()
        UpdateContext()

        ' Modify and _criticalModif are cleared after every control was filled, so the
        ' programmatic changes above do not count as user edits when the Closing handler checks
        ' Modify.
        FormLoaded = True
        Modify = False
        _criticalModif = False

        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

        mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    'Procedure que permit de charger l'état actif des controls uniquement dans le cas d'un multi-contract customer
    Private Sub loadMultiSimple()
        Dim sameCompany As Boolean

        ' sameCompany stays False in multi mode, which makes every "Simple And sameCompany"
        ' expression below False.
        If Not Simple Then
            sameCompany = False
        Else
            ' For a single contract, its company code is compared with UI.Company.Code.
            sameCompany = (UI.Company.Code.Value = Contracts.Item(1).CompanyCode.Value)
        End If


        ' The company code label appears only for a single contract that belongs to another
        ' company. Multi mode and same-company contracts hide it.
        lblCompanyCode.Visible = Simple And Not sameCompany
        lblCompanyCodeValue.Visible = Simple And Not sameCompany

        lstCodes.Visible = Not Simple
        lblCodeValue.Visible = Simple

        ' Each "multi" checkbox is visible only when several contracts are edited together.
        chkMultiLabel.Visible = Not Simple
        chkMultiDiscountType.Visible = Not Simple
        chkMultRideContract.Visible = Not Simple
        chkMultiRefExt.Visible = Not Simple
        chkMultiAct.Visible = Not Simple
        chkMultiType.Visible = Not Simple
        chkMultiNat.Visible = Not Simple
        chkMultiCom.Visible = Not Simple
        chkMultiStatut.Visible = Not Simple
        chkMultiTaxID.Visible = Not Simple
        chkMultiDeliveryNoteValid.Visible = Not Simple
        chkMultiOrder.Visible = Not Simple
        chkMultiVoucher.Visible = Not Simple
        chkMultiCashDeskPayment.Visible = Not Simple
        chkMultiValid.Visible = Not Simple
        chkMultiCalAct.Visible = Not Simple
        chkMultiTermForInternet.Visible = Not Simple

        chkMultiDateOfPayment.Visible = Not Simple
        chkMultiDateOfPaymentType.Visible = Not Simple
        chkMultiBillingPeriod.Visible = Not Simple
        chkMultiDefaultPayment.Visible = Not Simple
        chkDunningDate.Visible = Not Simple

        chkMultiInvoicingWithGroup.Visible = Not Simple

        'Select Iban
        CheckIban.Visible = Not Simple

        mskLabel.GEnabled = Simple And sameCompany
        GEComboDiscountType.GEnabled = Simple And sameCompany
        ' Besides Simple and sameCompany, the sales contract combo also needs a discount type
        ' whose bound text is not "0".
        GComboContract.GEnabled = Simple And sameCompany And GEComboDiscountType.BoundText <> CStr(0)

        ' The ride contract checkbox is also disabled when the discount type text is "5" or "8".
        ' Its combo below additionally needs the checkbox to be checked.
        Me.chkActiveRideContract.Enabled = Simple And sameCompany And (GEComboDiscountType.BoundText <> "5" And GEComboDiscountType.BoundText <> "8")

        GcmbRideContract.Enabled = Simple And sameCompany And chkActiveRideContract.Checked

        Me.chkTermForInternet.Enabled = Simple And sameCompany

        mskRefExt.GEnabled = Simple And sameCompany
        GComboIban.GEnabled = Simple And sameCompany
        mskAct.GEnabled = Simple And sameCompany
        mskStatut.GEnabled = Simple And sameCompany

        ' When the company uses tax, the tax ID field follows the usual Simple And sameCompany
        ' rule and its "multi" checkbox is enabled. Without tax both are disabled, whatever the
        ' mode.
        If (UI.Company.UseTax.Value = True) Then
            mskTaxID.GEnabled = Simple And sameCompany
            Me.chkMultiTaxID.Enabled = True
        Else
            mskTaxID.GEnabled = False
            Me.chkMultiTaxID.Enabled = False
        End If

        GComboType.GEnabled = Simple And sameCompany
        GComboNat.GEnabled = Simple And sameCompany
        mskCom.Enabled = Simple And sameCompany
        ' The comment box's back color follows its Enabled state: white when editable, the system
        ' Control color otherwise.
        mskCom.BackColor = IIf(mskCom.Enabled, Color.White, System.Drawing.SystemColors.Control)
        mskContactName.GEnabled = Simple And sameCompany
        mskContactSurname.GEnabled = Simple And sameCompany
        mskContactJob.GEnabled = Simple And sameCompany
        mskTel.GEnabled = Simple And sameCompany
        mskFax.GEnabled = Simple And sameCompany
        mskMail.GEnabled = Simple And sameCompany
        mskAd1.GEnabled = Simple And sameCompany
        mskAd2.GEnabled = Simple And sameCompany
        mskAd3.GEnabled = Simple And sameCompany
        mskPost.GEnabled = Simple And sameCompany
        mskTown.GEnabled = Simple And sameCompany
        mskCountry.GEnabled = Simple And sameCompany
        chkOrder.Enabled = Simple And sameCompany
        ' Voucher can be edited only while the order checkbox is unchecked. This overrides the
        ' value assigned during load.
        chkVoucher.Enabled = Simple And sameCompany And Not chkOrder.Checked
        chkCashDeskPayment.Enabled = Simple And sameCompany
        ' The payment group combo additionally needs chkCashDeskPayment to be checked, as loaded
        ' from the contract.
        GComboPay.GEnabled = Simple And sameCompany And chkCashDeskPayment.Checked
        chkValid.Enabled = Simple And sameCompany
        GComboAct.GEnabled = Simple And sameCompany

        chkDeliveryNoteValid.Enabled = Simple And sameCompany

        ' The format combo and the header, detail and production groups also require the delivery
        ' note to be marked valid.
        GEComboFormat.GEnabled = Simple And sameCompany And chkDeliveryNoteValid.Checked
        grpHeader.Enabled = Simple And sameCompany And chkDeliveryNoteValid.Checked
        grpDetail.Enabled = Simple And sameCompany And chkDeliveryNoteValid.Checked
        grpProduction.Enabled = Simple And sameCompany And chkDeliveryNoteValid.Checked


        GComboDateOfPayment.GEnabled = Simple And sameCompany
        GComboDateOfPaymentType.GEnabled = Simple And sameCompany
        GComboBillingPeriod.GEnabled = Simple And sameCompany
        GComboDefaultPayment.GEnabled = Simple And sameCompany
        Me.GcomboDunningDate.GEnabled = Simple And sameCompany

        chkInvoicingWithGroup.Enabled = Simple And sameCompany
        GComboGroup.GEnabled = Simple And sameCompany
        lstOutG.Enabled = Simple And sameCompany
        ' Both group lists take their back color from mskCom.Enabled, which was set above to the
        ' same Simple And sameCompany value.
        lstOutG.BackColor = IIf(mskCom.Enabled, Color.White, System.Drawing.SystemColors.Control)
        lstInG.Enabled = Simple And sameCompany
        lstInG.BackColor = IIf(mskCom.Enabled, Color.White, System.Drawing.SystemColors.Control)
        mskBContact.GEnabled = Simple And sameCompany
        mskBTel.GEnabled = Simple And sameCompany
        mskBFax.GEnabled = Simple And sameCompany
        mskBMail.GEnabled = Simple And sameCompany

        mskBAd1.GEnabled = Simple And sameCompany
        mskBAd2.GEnabled = Simple And sameCompany
        mskBAd3.GEnabled = Simple And sameCompany
        mskBPost.GEnabled = Simple And sameCompany
        mskBTown.GEnabled = Simple And sameCompany
        mskBCountry.GEnabled = Simple And sameCompany

    End Sub

    ''' <summary>
    ''' Asks for confirmation only when there are edits and updates are allowed. A "No" answer
    ''' cancels the close and exits before any combo is disposed, so the form stays fully usable.
    ''' </summary>
    Private Sub mdiContractCustomer_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing


        Dim MB As New GMessageBox

        'Test if the Modify is because of click on . In that way, Modify=FALSE and we are not asked any question
        If Modify And AllowUpd Then
            If MB.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If

        End If

        ' Errors raised while releasing the combos are ignored so closing always continues. On
        ' Error GoTo 0 afterwards restores normal error handling for the rest of the handler.
        On Error Resume Next

        GComboType.Dispose()
        GComboDateOfPayment.Dispose()
        GComboDateOfPaymentType.Dispose()
        GComboBillingPeriod.Dispose()
        GComboNat.Dispose()
        ' The discount type combo has its connection closed instead of being disposed like the
        ' others.
        GEComboDiscountType.GConnectClose()
        GComboAct.Dispose()
        GComboGroup.Dispose()

        GcomboDunningDate.Dispose()

        On Error GoTo 0

        ' The entry under MDIKey is removed only if present, so a missing key does not raise an
        ' error.
        If (mdiMainForm.MDIs.Contains(MDIKey)) Then
            mdiMainForm.MDIs.Remove(MDIKey)
        End If

        ' When UI.ReturnList is set and mdiMainForm.IsOpen reports no open form of this type, the
        ' form is hidden and the contract customer list is shown in its place.
        If (UI.ReturnList) Then
            If (Not (mdiMainForm.IsOpen(Me.GetType))) Then
                Me.Hide()
                Call ShowFormList(GetType(GUIData.frmContractCustomerList))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads the window icon and a 32x32 bitmap from the same resource key.
    ''' </summary>
    Private Sub LoadIcon()

        Me.Icon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.B2BCustomer")
        Me.picContract.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.B2BCustomer", 32, 32)

    End Sub

    ''' <summary>
    ''' Builds the caption and all control texts. The title is message 0 followed by the contract
    ''' code, or by "..." when several contracts are edited.
    ''' </summary>
    Private Sub LoadMessage()

        Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 0) & " " & If(Simple, Contracts.Item(1).Code.Value, "...")

        ' A further global message is appended when the form is not owned by the user or updates
        ' are not allowed.
        If Not IsOwner Or Not AllowUpd Then
            Text = Text & " " & GU.Translator.GetGlobalMessage(CType(60, GUI.GDeclaration.EGGUIDglobalMessages))
        End If

        cmdHelp.Text = GU.Translator.GetGlobalMessage(CType(15, GUI.GDeclaration.EGGUIDglobalMessages))
        cmdOk.Text = GU.Translator.GetGlobalMessage(CType(5, GUI.GDeclaration.EGGUIDglobalMessages))
        cmdCancel.Text = GU.Translator.GetGlobalMessage(CType(4, GUI.GDeclaration.EGGUIDglobalMessages))

        fraCodes.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 4)
        lblCode.Text = GU.Translator.GetGlobalMessage(CType(9, GUI.GDeclaration.EGGUIDglobalMessages))
        lblCompanyCode.Text = GU.Translator.GetGlobalMessage(CType(52, GUI.GDeclaration.EGGUIDglobalMessages))
        lblLabel.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 6)
        lblNat.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 50)
        fraAd.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 7)
        lblPost.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 8)
        lblTown.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 9)
        lblCountry.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 10)
        lblTel.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 11)
        lblFax.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 12)
        lblMail.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 13)
        lblContactName.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 14)
        lblRefExt.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 15)
        lblAct.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 16)
        lblStatut.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 17)
        lblTaxID.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 60)
        lblContactSurname.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 18)
        lblContactJob.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 19)
        lblCom.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 20)
        lblIban.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 59)
        ' Tab pages are looked up by their Name key in the collection, not by position.
        SSTab1.TabPages(tabPageFeatures.Name).Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 22)
        SSTab1.TabPages(tabPageCoordinates.Name).Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 21)
        SSTab1.TabPages(tabPageSale.Name).Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 25)
        ' The delivery note tab may have been removed in Load. Looking up a missing key returns
        ' Nothing, so setting Text without this check would fail.
        If (SSTab1.TabPages.ContainsKey(Me.tabPageDeliveryNote.Name)) Then
            SSTab1.TabPages(tabPageDeliveryNote.Name).Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 61)
        End If
        SSTab1.TabPages(tabPageInvoicing.Name).Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 23)
        SSTab1.TabPages(tabPageInvoiceCoord.Name).Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 24)
        lblCalact.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 26)
        Frabad.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 27)
        lblBPost.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 28)
        lblBTown.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 29)
        lblBCountry.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 30)
        lblBTel.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 31)
        lblBFax.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 32)
        lblBMail.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 33)
        lblBContact.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 34)
        FraContact.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 35)
        lblCustomerType.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 36)
        chkValid.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 37)
        chkOrder.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 51)
        fraValid.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 38)
        FraSalePar.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 39)
        chkCashDeskPayment.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 40)
        chkVoucher.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 41)
        lblDateOfPayment.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 42)
        lblDateOfPaymentType.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 43)
        lblBillingPeriod.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 44)
        lblDefaultPayment.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 45)
        lblDiscountType.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 47)
        chkInvoicingWithGroup.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 46)
        lblGroupPay.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 52)
        lblOutG.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 53)
        lblInG.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 54)
        ' Tooltip texts go through GetCleanMessage before being assigned to the add and remove
        ' buttons.
        ToolTip1.SetToolTip(cmdAddG, GU.Translator.GetCleanMessage(GU.Translator.GetGlobalMessage(CType(16, GUI.GDeclaration.EGGUIDglobalMessages))))
        ToolTip1.SetToolTip(cmdDelG, GU.Translator.GetCleanMessage(GU.Translator.GetGlobalMessage(CType(11, GUI.GDeclaration.EGGUIDglobalMessages))))
        FraGroup.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 57)
        lblContract.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 58)

        chkDeliveryNoteValid.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 62)
        lblFormat.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 63)
        grpHeader.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 64)
        lblCompany.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 65)
        chkCorporateName.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 66)
        chkLogo.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 67)
        chkAddress.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 68)
        chkSiret.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 69)
        chkTaxId.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 71)
        lblAddressee.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 72)

        ' The addressee checkbox uses message 68, the same one as chkAddress.
        chkAddressee.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 68)
        chkOverwrite.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 85)
        grpDetail.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 73)
        lblKeycardNumber.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 74)
        chkKeycardNumber.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 75)
        lblOnCredit.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 76)
        chkOnCredit.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 77)
        grpProduction.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 78)
        lblPrint.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 79)
        chkAutomatic.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 80)
        lblCopyQty.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 83)


        lblDunningDate.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 84)
        lblRideContract.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 87)
        grpRideContract.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 86)
        ' The ride contract checkbox uses message 37, the same caption as chkValid.
        chkActiveRideContract.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 37)

        grpInternet.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 88)
        chkTermForInternet.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 89)
        chkDeliveryNoteConfirmation.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 91)

    End Sub


End Class
