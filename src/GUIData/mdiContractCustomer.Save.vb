' Writes the form's values back into one or more contract customer records and persists them, then
' closes the form on success or shows the data layer's error. In bulk mode (Simple is False) each
' record in Contracts receives only the fields whose "multi" checkbox is ticked; each record gets
' its own transaction and the failures are combined so that every record is tried. In single mode,
' Contracts(1) receives every field inside one transaction. Both paths update the record, delete
' all of its invoice-group links and, when group invoicing is on, rebuild those links from lstInG.
' Both paths use GetDeliveryNoteFlags to build the delivery-note flag set, and
' Form_Initialize_Renamed registers the form with the main window under a key taken from a running
' counter.
Option Strict Off
Option Explicit On
Imports GUI.GErrorMessage
Imports GUI.GMessageBox
Imports GUI.AfterRowColChangeEventArgs
Imports GUI.BeforeRowColChangeEventArgs
Imports C1.Win.C1TrueDBGrid
Imports GUI
Imports TorvoZo.Resources
Imports TorvoZo.Resources.CashDeskServices
Imports TorvoZo.Windows.Forms
Partial Friend Class mdiContractCustomer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles OK. Saving happens only while Modify is True; otherwise Bok stays True and the form
    ''' simply closes.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim Bok As Boolean
        Dim MsgE As New GErrorMessage
        Dim Str As New GBasic.GBString
        Dim i As Short

        Const NewLine As String = vbCrLf

        Dim ErrorList As String
        Dim GrpCode As New GBasic.GBString
        Dim GrpSuffix As New GBasic.GBString
        Dim DefaultGroup As New GData.GGroup
        Dim DefaultAccount As New GData.GAccount
        Dim StrMessage As String
        Dim StrText As GBasic.GBString
        ' Running result of the bulk loop. It starts True and is ANDed with each record's outcome,
        ' so a single failed record makes the whole batch report failure.
        Dim BatchOk As Boolean = True

        Bok = True

        If Modify = True Then

            Dim GContract As GData.GContractCustomer
            Dim mCustomer As GData.GContractCustomer
            Dim message As String
            Dim criticalBased As Boolean

            ' A wait cursor is shown during saving. Every path that leaves this block resets it to
            ' Default, including the early Exit Sub in single mode.
            GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
            If Simple = False Then

                ' Bulk edit. Each selected contract is handled on its own, so a record rejected by
                ' the critical check or by the data layer does not stop the next one from being
                ' tried.
                For Each mCustomer In Contracts
                    ' Stop the modification if critical. 
                    If _criticalModif AndAlso GInvoicingGIGlobal_definst.GI.ExistInvoicesForInventory(mCustomer) Then
                        ' Message 90 of the contract-customer domain is shown with the customer's
                        ' name. The record is then skipped without a transaction, and BatchOk is
                        ' left unchanged.
                        Dim warningBased = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 90)
                        StrText = mCustomer.Name
                        ' The name is copied into a local string for the message call and then
                        ' written back into the record's name object.
                        Dim str_Renamed = StrText.Value
                        GMessageBox.Exclamation(warningBased, str_Renamed)
                        StrText.Value = str_Renamed
                        Continue For
                    End If

                    ' Each record opens its own transaction. Bok is reset so that a failure on the
                    ' previous record does not block this record's Update.
                    GDataGDGlobal_definst.GD.BeginTransaction()
                    Bok = True


                    ' Every block below is guarded by its "multi" checkbox. A field whose checkbox
                    ' is unticked keeps the value already stored on the record, which is how a
                    ' bulk edit changes only the chosen fields.
                    If chkMultiCom.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.Comment.Value = CStr(mskCom.Text)
                    End If
                    If chkMultiNat.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.Nationality.Value = GComboNat.GetSelectedCode
                        mCustomer.Nationality_CompanyCode.Value = GComboNat.GetSelectedSuffix
                    End If
                    If chkMultiType.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.CustomerType.Value = GComboType.GetSelectedCode
                        mCustomer.CustomerType_CompanyCode.Value = GComboType.GetSelectedSuffix
                    End If
                    If chkMultiRefExt.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.ExternRef.Value = CStr(mskRefExt.Text)
                    End If
                    If chkMultiAct.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.ActivityCode.Value = CStr(mskAct.Text)
                    End If
                    If chkMultiStatut.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.LegalStatus.Value = CStr(mskStatut.Text)
                    End If
                    If chkMultiLabel.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.Name.Value = CStr(mskLabel.Text)
                    End If
                    If CheckIban.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.AccountCode.Value = GComboIban.GetSelectedCode
                        mCustomer.AccountCompanyCode.Value = GComboIban.GetSelectedSuffix
                    End If
                    If chkMultiTaxID.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.TaxID.Value = CStr(mskTaxID.Text)
                    End If
                    If chkMultiDiscountType.CheckState = System.Windows.Forms.CheckState.Checked Then
                        ' Discount type 0 means no contract, so both the code and the company code
                        ' are cleared. Example: a BoundText of "0" gives ContractType 0 and empty
                        ' codes; any other value stores the contract selected in GComboContract.
                        mCustomer.ContractType = CShort(GEComboDiscountType.BoundText)
                        If mCustomer.ContractType = 0 Then
                            mCustomer.Contract_Code.Value = ""
                            mCustomer.Contract_CompanyCode.Value = ""
                        Else
                            mCustomer.Contract_Code.Value = GComboContract.GetSelectedCode
                            mCustomer.Contract_CompanyCode.Value = GComboContract.GetSelectedSuffix
                        End If
                    End If

                    ' The multi checkbox decides whether the ride contract is touched at all. The
                    ' active checkbox then decides whether it is set from the combo or cleared to
                    ' empty strings.
                    If chkMultRideContract.Checked Then
                        If chkActiveRideContract.Checked Then
                            mCustomer.RideContract_Code.Value = GcmbRideContract.GetSelectedCode
                            mCustomer.RideContract_CompanyCode.Value = GcmbRideContract.GetSelectedSuffix
                        Else
                            mCustomer.RideContract_Code.Value = String.Empty
                            mCustomer.RideContract_CompanyCode.Value = String.Empty
                        End If
                    End If

                    If chkMultiTermForInternet.Checked Then
                        mCustomer.TermPaymentForInternet.Value = chkTermForInternet.Checked
                    End If


                    If chkMultiVoucher.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.NumberOfVoucher.Value = CBool(chkVoucher.CheckState = System.Windows.Forms.CheckState.Checked)
                    End If
                    If chkMultiOrder.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.OrderEntry.Value = CBool(chkOrder.CheckState = System.Windows.Forms.CheckState.Checked)
                    End If
                    If chkMultiValid.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.Valid.Value = CBool(chkValid.CheckState = System.Windows.Forms.CheckState.Checked)
                    End If
                    If chkMultiCashDeskPayment.CheckState = System.Windows.Forms.CheckState.Checked Then
                        ' CashDeskPayment is stored as the inverse of the checkbox, so a ticked
                        ' box means not paid at the desk. Code and suffix are first copied from
                        ' GComboPay, then adjusted. If the box is ticked with no selection (index
                        ' -1), the company code and type are cleared, but PaymentGroup_Code keeps
                        ' whatever GetSelectedCode returned. If a group is selected, the type
                        ' becomes the pay-later group type. If the box is unticked, all three
                        ' fields are cleared.
                        mCustomer.CashDeskPayment.Value = CBool(chkCashDeskPayment.CheckState = System.Windows.Forms.CheckState.Unchecked)
                        mCustomer.PaymentGroup_Code.Value = GComboPay.GetSelectedCode
                        mCustomer.PaymentGroup_CompanyCode.Value = GComboPay.GetSelectedSuffix
                        If chkCashDeskPayment.CheckState = System.Windows.Forms.CheckState.Checked Then
                            If GComboPay.SelectedIndex = -1 Then
                                mCustomer.PaymentGroup_CompanyCode.Value = ""
                                mCustomer.PaymentGroup_Type.Value = ""
                            Else
                                mCustomer.PaymentGroup_CompanyCode.Value = GComboPay.GetSelectedSuffix
                                mCustomer.PaymentGroup_Type.Value = GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCPayLater).Value
                            End If
                        Else
                            mCustomer.PaymentGroup_CompanyCode.Value = ""
                            mCustomer.PaymentGroup_Code.Value = ""
                            mCustomer.PaymentGroup_Type.Value = ""
                        End If
                    End If
                    ' With an activity calendar selected, its code, suffix and the Activity type
                    ' are stored. With nothing selected (index -1), the codes are emptied and the
                    ' type is set to None so no calendar link remains.
                    If chkMultiCalAct.CheckState = System.Windows.Forms.CheckState.Checked Then
                        If GComboAct.SelectedIndex <> -1 Then
                            mCustomer.ActCalendar_CompanyCode.Value = GComboAct.GetSelectedSuffix
                            mCustomer.ActCalendar_Code.Value = GComboAct.GetSelectedCode
                            mCustomer.ActCalendar_Type.Value = GData.GDeclaration.ECalendarType.ECATActivity
                        Else
                            mCustomer.ActCalendar_CompanyCode.Value = ""
                            mCustomer.ActCalendar_Code.Value = ""
                            mCustomer.ActCalendar_Type.Value = GData.GDeclaration.ECalendarType.ECATNone
                        End If
                    End If

                    ' Only one of the two delivery-note formats carries flags. A format of "0"
                    ' puts the flags on BigDeliveryNote and zeroes SmallDeliveryNote; any other
                    ' value does the reverse. The copy count is always taken from
                    ' updDeliveryCopies.
                    If Me.chkMultiDeliveryNoteValid.Checked Then
                        mCustomer.DeliveryNoteValid.Value = Me.chkDeliveryNoteValid.Checked
                        If Me.GEComboFormat.BoundText = CStr(0) Then
                            mCustomer.BigDeliveryNote = Me.GetDeliveryNoteFlags()
                            mCustomer.SmallDeliveryNote = CType(0, GData.GDeclaration.EDeliveryNoteProperties)
                        Else
                            mCustomer.SmallDeliveryNote = Me.GetDeliveryNoteFlags()
                            mCustomer.BigDeliveryNote = CType(0, GData.GDeclaration.EDeliveryNoteProperties)
                        End If
                        mCustomer.DeliveryNoteCopyQuantity = Convert.ToInt32(updDeliveryCopies.Value)
                    End If

                    If chkMultiDateOfPayment.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.DateOfPayment.Value = GComboDateOfPayment.GetSelectedCode
                        mCustomer.DateOfPayment_CompanyCode.Value = GComboDateOfPayment.GetSelectedSuffix
                    End If
                    If chkMultiDateOfPaymentType.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.DateOfPaymentType.Value = GComboDateOfPaymentType.GetSelectedCode
                        mCustomer.DateOfPaymentType_CompanyCode.Value = GComboDateOfPaymentType.GetSelectedSuffix
                    End If
                    If chkMultiBillingPeriod.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.BillingPeriod.Value = GComboBillingPeriod.GetSelectedCode
                        mCustomer.BillingPeriod_CompanyCode.Value = GComboBillingPeriod.GetSelectedSuffix
                    End If
                    If chkMultiDefaultPayment.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.DefaultPayment.Value = GComboDefaultPayment.GetSelectedCode
                        mCustomer.DefaultPayment_CompanyCode.Value = GComboDefaultPayment.GetSelectedSuffix
                    End If
                    ' The dunning date is guarded by chkDunningDate directly, unlike the other
                    ' fields that use a chkMulti checkbox.
                    If chkDunningDate.Checked Then
                        mCustomer.DunningDate_CompanyCode.Value = GcomboDunningDate.GetSelectedSuffix()
                        mCustomer.DunningDate_Code.Value = GcomboDunningDate.GetSelectedCode()
                    End If
                    If chkMultiInvoicingWithGroup.CheckState = System.Windows.Forms.CheckState.Checked Then
                        mCustomer.InvoicingWithGroup.Value = CBool(chkInvoicingWithGroup.CheckState = System.Windows.Forms.CheckState.Checked)
                        ' The default group is stored only when group invoicing is on and a group
                        ' is selected in GComboGroup. In every other case, including group
                        ' invoicing on with nothing selected, the group code, company code and
                        ' type are cleared.
                        If mCustomer.InvoicingWithGroup.Value = True And Not (GComboGroup.SelectedIndex = -1) Then
                            mCustomer.Group_CompanyCode.Value = GComboGroup.GetSelectedSuffix
                            mCustomer.Group_Code.Value = GComboGroup.GetSelectedCode
                            mCustomer.Group_Type.Value = GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCPayLater).Value
                        Else
                            mCustomer.Group_CompanyCode.Value = ""
                            mCustomer.Group_Code.Value = ""
                            mCustomer.Group_Type.Value = ""
                        End If
                    End If

                    ' Update runs first, then every invoice-group link is deleted, then the links
                    ' are re-added from lstInG. Because of this order, the stored links end up
                    ' matching the list exactly, and anything removed from the list disappears.
                    ' Each step runs only if the previous one succeeded.
                    If Bok Then
                        Bok = mCustomer.Update(False)
                    End If
                    If Bok Then
                        Bok = mCustomer.DeleteAllInvoiceGroups(False)
                    End If

                    If Bok AndAlso mCustomer.InvoicingWithGroup.Value = True Then
                        Dim mGroup As GBasic.GItem
                        mGroup = New GBasic.GItem
                        ' Each list item's code and suffix are looked up as a pay-later group.
                        ' FindGroup fills DefaultGroup, which is then linked to the customer. The
                        ' same DefaultGroup object is reused on every pass, and the first lookup
                        ' or link failure stops the loop with Bok False.
                        For i = 0 To lstInG.Items.Count - 1
                            mGroup = lstInG.Items.Item(i)
                            GrpCode.Value = mGroup.Code
                            GrpSuffix.Value = mGroup.Suffix
                            Bok = GDataGDGlobal_definst.GD.FindGroup(GrpSuffix, GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCPayLater), GrpCode, DefaultGroup)
                            If Bok Then
                                Bok = mCustomer.AddLinkInvoiceGroup(DefaultGroup, False)
                            End If
                            If Bok = False Then Exit For
                        Next i
                    End If

                    ' Bok decides how this contract's transaction ends; a failed one is still
                    ' reported once all contracts have been tried.
                    GDataGDGlobal_definst.GD.EndTransaction(Bok)
                    ' Example: with three records where only the second fails, BatchOk goes True,
                    ' False, False. The error is then shown and the form stays open, even though
                    ' the first and third transactions were ended with True.
                    BatchOk = BatchOk And Bok
                Next mCustomer
                ' The batch result replaces Bok so that the shared close-or-error step below
                ' reflects every record, not just the last one.
                Bok = BatchOk
            Else
                ' Stop the modification if critical. 
                If _criticalModif AndAlso GInvoicingGIGlobal_definst.GI.ExistInvoicesForInventory(Contracts(1)) Then
                    ' In single mode the critical check shows the same warning but leaves the
                    ' whole handler. The form stays open, nothing is saved, and no transaction has
                    ' been started yet.
                    Dim warningBased = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDContractCustomer, 90)
                    StrText = Contracts(1).Name
                    Dim str_Renamed = StrText.Value
                    GMessageBox.Exclamation(warningBased, str_Renamed)
                    StrText.Value = str_Renamed
                    GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End If
                ' Single edit: one transaction covers the update and every invoice-group link
                ' change for this record.
                GDataGDGlobal_definst.GD.BeginTransaction()

                mCustomer = Contracts(1)
                ' The record is stamped with the company currently active in the UI and with the
                ' code shown on the form's label. Every field is then overwritten from the
                ' controls, regardless of the multi checkboxes.
                mCustomer.CompanyCode.Value = GGlobal.UI.Company.Code.Value()
                mCustomer.Code.Value = lblCodeValue.Text
                mCustomer.Comment.Value = CStr(mskCom.Text)
                mCustomer.Address1.Value = CStr(mskAd1.Text)
                mCustomer.Address2.Value = CStr(mskAd2.Text)
                mCustomer.Address3.Value = CStr(mskAd3.Text)
                mCustomer.PostCode.Value = CStr(mskPost.Text)
                mCustomer.Town.Value = CStr(mskTown.Text)
                mCustomer.Country.Value = CStr(mskCountry.Text)
                mCustomer.TelephonNumber.Value = CStr(mskTel.Text)
                mCustomer.FaxNumber.Value = CStr(mskFax.Text)
                mCustomer.Mail.Value = CStr(mskMail.Text)
                mCustomer.ContactName.Value = CStr(mskContactName.Text)
                mCustomer.ContactSurName.Value = CStr(mskContactSurname.Text)
                mCustomer.ContactJob.Value = CStr(mskContactJob.Text)
                mCustomer.Nationality.Value = GComboNat.GetSelectedCode
                mCustomer.Nationality_CompanyCode.Value = GComboNat.GetSelectedSuffix
                mCustomer.DateOfPayment.Value = GComboDateOfPayment.GetSelectedCode
                mCustomer.DateOfPayment_CompanyCode.Value = GComboDateOfPayment.GetSelectedSuffix
                mCustomer.DateOfPaymentType.Value = GComboDateOfPaymentType.GetSelectedCode
                mCustomer.DateOfPaymentType_CompanyCode.Value = GComboDateOfPaymentType.GetSelectedSuffix
                mCustomer.BillingPeriod.Value = GComboBillingPeriod.GetSelectedCode
                mCustomer.BillingPeriod_CompanyCode.Value = GComboBillingPeriod.GetSelectedSuffix
                mCustomer.DefaultPayment.Value = GComboDefaultPayment.GetSelectedCode
                mCustomer.DefaultPayment_CompanyCode.Value = GComboDefaultPayment.GetSelectedSuffix
                mCustomer.CustomerType.Value = GComboType.GetSelectedCode
                mCustomer.CustomerType_CompanyCode.Value = GComboType.GetSelectedSuffix
                ' InvoicingWithGroup must be set here, before the group block and the link rebuild
                ' below read it.
                mCustomer.InvoicingWithGroup.Value = CBool(chkInvoicingWithGroup.CheckState = System.Windows.Forms.CheckState.Checked)
                mCustomer.ExternRef.Value = CStr(mskRefExt.Text)
                mCustomer.ActivityCode.Value = CStr(mskAct.Text)
                mCustomer.LegalStatus.Value = CStr(mskStatut.Text)
                mCustomer.TaxID.Value = CStr(mskTaxID.Text)
                mCustomer.Name.Value = CStr(mskLabel.Text)
                mCustomer.DunningDate_CompanyCode.Value = GcomboDunningDate.GetSelectedSuffix()
                mCustomer.DunningDate_Code.Value = GcomboDunningDate.GetSelectedCode()

                ' Same contract rule as in bulk mode: type 0 clears both contract fields; any
                ' other type stores the selected contract.
                mCustomer.ContractType = CShort(GEComboDiscountType.BoundText)
                If mCustomer.ContractType = 0 Then
                    mCustomer.Contract_Code.Value = ""
                    mCustomer.Contract_CompanyCode.Value = ""
                Else
                    mCustomer.Contract_Code.Value = GComboContract.GetSelectedCode
                    mCustomer.Contract_CompanyCode.Value = GComboContract.GetSelectedSuffix
                End If

                ' Without the multi checkbox, the active checkbox alone decides whether the ride
                ' contract is set or cleared.
                If chkActiveRideContract.Checked = True Then
                    mCustomer.RideContract_Code.Value = GcmbRideContract.GetSelectedCode
                    mCustomer.RideContract_CompanyCode.Value = GcmbRideContract.GetSelectedSuffix
                Else
                    mCustomer.RideContract_Code.Value = String.Empty
                    mCustomer.RideContract_CompanyCode.Value = String.Empty
                End If

                mCustomer.TermPaymentForInternet.Value = chkTermForInternet.Checked

                ' The default group is stored only when group invoicing is on and a group is
                ' selected; otherwise all three group fields are cleared.
                If mCustomer.InvoicingWithGroup.Value = True And Not (GComboGroup.SelectedIndex = -1) Then
                    mCustomer.Group_CompanyCode.Value = GComboGroup.GetSelectedSuffix
                    mCustomer.Group_Code.Value = GComboGroup.GetSelectedCode
                    mCustomer.Group_Type.Value = GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCPayLater).Value
                Else
                    mCustomer.Group_CompanyCode.Value = ""
                    mCustomer.Group_Code.Value = ""
                    mCustomer.Group_Type.Value = ""
                End If
                ' The stored flag is again the inverse of the checkbox. Here, when the box is
                ' ticked but no payment group is selected, all three payment-group fields are
                ' cleared, including the code.
                If chkCashDeskPayment.CheckState = System.Windows.Forms.CheckState.Checked Then
                    mCustomer.CashDeskPayment.Value = False
                    If (GComboPay.SelectedIndex <> -1) Then
                        mCustomer.PaymentGroup_CompanyCode.Value = GComboPay.GetSelectedSuffix
                        mCustomer.PaymentGroup_Code.Value = GComboPay.GetSelectedCode
                        mCustomer.PaymentGroup_Type.Value = GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCPayLater).Value
                    Else
                        mCustomer.PaymentGroup_CompanyCode.Value = ""
                        mCustomer.PaymentGroup_Code.Value = ""
                        mCustomer.PaymentGroup_Type.Value = ""
                    End If
                Else
                    mCustomer.CashDeskPayment.Value = True
                    mCustomer.PaymentGroup_CompanyCode.Value = ""
                    mCustomer.PaymentGroup_Code.Value = ""
                    mCustomer.PaymentGroup_Type.Value = ""
                End If
                mCustomer.NumberOfVoucher.Value = CBool(chkVoucher.CheckState = System.Windows.Forms.CheckState.Checked)
                mCustomer.OrderEntry.Value = CBool(chkOrder.CheckState = System.Windows.Forms.CheckState.Checked)
                mCustomer.Valid.Value = CBool(chkValid.CheckState = System.Windows.Forms.CheckState.Checked)
                ' An unselected activity calendar (index -1) clears the link and sets the type to
                ' None.
                If GComboAct.SelectedIndex <> -1 Then
                    mCustomer.ActCalendar_CompanyCode.Value = GComboAct.GetSelectedSuffix
                    mCustomer.ActCalendar_Code.Value = GComboAct.GetSelectedCode
                    mCustomer.ActCalendar_Type.Value = GData.GDeclaration.ECalendarType.ECATActivity
                Else
                    mCustomer.ActCalendar_CompanyCode.Value = ""
                    mCustomer.ActCalendar_Code.Value = ""
                    mCustomer.ActCalendar_Type.Value = GData.GDeclaration.ECalendarType.ECATNone
                End If
                ' The B-prefixed fields are a second address and contact block, filled from the
                ' mskB controls.
                mCustomer.BAddress1.Value = CStr(mskBAd1.Text)
                mCustomer.BAddress2.Value = CStr(mskBAd2.Text)
                mCustomer.BAddress3.Value = CStr(mskBAd3.Text)
                mCustomer.BPostCode.Value = CStr(mskBPost.Text)
                mCustomer.BTown.Value = CStr(mskBTown.Text)
                mCustomer.BCountry.Value = CStr(mskBCountry.Text)
                mCustomer.BTelephonNumber.Value = CStr(mskBTel.Text)
                mCustomer.BFaxNumber.Value = CStr(mskBFax.Text)
                mCustomer.BMail.Value = mskBMail.Text
                mCustomer.BContactName.Value = CStr(mskBContact.Text)
                mCustomer.AccountCode.Value = GComboIban.GetSelectedCode
                mCustomer.AccountCompanyCode.Value = GComboIban.GetSelectedSuffix

                ' The delivery-note rule is the same as in bulk mode: format "0" fills the big
                ' note and zeroes the small one, otherwise the reverse.
                mCustomer.DeliveryNoteValid.Value = chkDeliveryNoteValid.Checked
                If Me.GEComboFormat.BoundText = CStr(0) Then
                    mCustomer.BigDeliveryNote = Me.GetDeliveryNoteFlags()
                    mCustomer.SmallDeliveryNote = CType(0, GData.GDeclaration.EDeliveryNoteProperties)
                Else
                    mCustomer.SmallDeliveryNote = Me.GetDeliveryNoteFlags()
                    mCustomer.BigDeliveryNote = CType(0, GData.GDeclaration.EDeliveryNoteProperties)
                End If
                mCustomer.DeliveryNoteCopyQuantity = Convert.ToInt32(updDeliveryCopies.Value)

                ' Bok is still True at this point, so Update always runs. The link deletion and
                ' rebuild run only while each earlier step succeeds.
                If Bok Then
                    Bok = mCustomer.Update(False)
                End If
                If Bok Then
                    Bok = mCustomer.DeleteAllInvoiceGroups(False)
                End If
                If Bok AndAlso mCustomer.InvoicingWithGroup.Value = True Then
                    Dim mGroup As GBasic.GItem
                    ' Same rebuild as in bulk mode: each listed group is looked up as a pay-later
                    ' group and linked. The first failure exits the loop and leaves Bok False, so
                    ' the transaction ends with False.
                    For i = 0 To lstInG.Items.Count - 1
                        mGroup = lstInG.Items.Item(i)
                        GrpCode.Value = mGroup.Code
                        GrpSuffix.Value = mGroup.Suffix
                        Bok = GDataGDGlobal_definst.GD.FindGroup(GrpSuffix, GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCPayLater), GrpCode, DefaultGroup)
                        If Bok Then
                            Bok = mCustomer.AddLinkInvoiceGroup(DefaultGroup, False)
                        End If
                        If Bok = False Then Exit For
                    Next i
                End If
            End If

            ' Ends the transaction with Bok as the outcome, then restores the normal cursor.
            GDataGDGlobal_definst.GD.EndTransaction(Bok)
            GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
        End If

        ' On success Modify is cleared before Close, so the form is no longer marked as modified
        ' when it closes.
        If Bok Then
            Modify = False
            Me.Close()
        Else
            ' On failure the data layer's current error is displayed and the form stays open, so
            ' the user can correct the input and press OK again.
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Builds the delivery-note property set from the checkboxes and the delivery mode. The result
    ''' always includes Enabled, and each other flag is added at most once per call. Example: with
    ''' only Logo ticked and a mode of Paper, the result is Enabled + Logo + Paper.
    ''' </summary>
    Private Function GetDeliveryNoteFlags() As GData.GDeclaration.EDeliveryNoteProperties
        Dim mode As EDeliveryNoteMode
        Dim flags As GData.GDeclaration.EDeliveryNoteProperties
        ' With Option Strict Off, the combo's BoundText is converted implicitly to the mode enum.
        mode = Me.cmbDeliveryNoteMode.BoundText
        flags = GData.GDeclaration.EDeliveryNoteProperties.EDNPEnabled

        If Me.chkCorporateName.Checked Then
            flags = flags + GData.GDeclaration.EDeliveryNoteProperties.EDNPCompanyCorporateName
        End If

        If Me.chkLogo.Checked Then
            flags = flags + GData.GDeclaration.EDeliveryNoteProperties.EDNPCompanyLogo
        End If

        If Me.chkAddress.Checked Then
            flags = flags + GData.GDeclaration.EDeliveryNoteProperties.EDNPCompanyAddress
        End If

        If Me.chkSiret.Checked Then
            flags = flags + GData.GDeclaration.EDeliveryNoteProperties.EDNPCompanySiret
        End If

        If Me.chkTaxId.Checked Then
            flags = flags + GData.GDeclaration.EDeliveryNoteProperties.EDNPCompanyTaxId
        End If

        If Me.chkAddressee.Checked Then
            flags = flags + GData.GDeclaration.EDeliveryNoteProperties.EDNPAddresseeAddress
        End If

        If Me.chkOverwrite.Checked Then
            flags = flags + GData.GDeclaration.EDeliveryNoteProperties.EDNPOverwriteAddress
        End If

        If Me.chkKeycardNumber.Checked Then
            flags = flags + GData.GDeclaration.EDeliveryNoteProperties.EDNPInvoiceKeycardOnEachLine
        End If

        If Me.chkOnCredit.Checked Then
            flags = flags + GData.GDeclaration.EDeliveryNoteProperties.EDNPInvoiceShowOnCreditInformation
        End If

        If Me.chkAutomatic.Checked Then
            flags = flags + GData.GDeclaration.EDeliveryNoteProperties.EDNPProductionAutomatic
        End If

        If Me.chkDeliveryNoteConfirmation.Checked Then
            flags = flags + GData.GDeclaration.EDeliveryNoteProperties.EDNPConfirmation
        End If

        ' The mode is tested with HasFlag, so a mode containing both Paper and EMail adds both
        ' flags. A mode containing neither adds no delivery channel.
        If mode.HasFlag(EDeliveryNoteMode.Paper) Then
            flags = flags + GData.GDeclaration.EDeliveryNoteProperties.EDNPPaper
        End If

        If mode.HasFlag(EDeliveryNoteMode.EMail) Then
            flags = flags + GData.GDeclaration.EDeliveryNoteProperties.EDNPEmail
        End If

        Return flags
    End Function

    ''' <summary>
    ''' Each time the form is activated, focus moves to the name field. On Error Resume Next makes a
    ''' failed Focus call harmless.
    ''' </summary>
    Private Sub mdiContractCustomer_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        Dim Cancel As Boolean = False

        On Error Resume Next

        mskLabel.Focus()

    End Sub

    Private Sub Form_Initialize_Renamed()
        ' Str gives a non-negative number a leading space, which Trim removes. Example: a counter
        ' of 7 gives " 7", then "7" as this form's key. The counter is then raised to 8, so the
        ' next registered form gets a different key.
        MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
        GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey, Nothing, Nothing)
        GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1

    End Sub
End Class
