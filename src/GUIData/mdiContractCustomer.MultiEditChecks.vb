' Reacts to the check boxes, group-list buttons and help/cancel buttons of the contract customer
' form. Each "Multi" check box enables or disables the control it is paired with, and each check
' box handler first checks formLoaded, so changes made while the form is still being filled
' neither set Modify nor toggle controls. Once the form is loaded, any change sets Modify. The two
' group lists, lstOutG and lstInG, exchange items through cmdAddG and cmdDelG. Whether those lists
' can be used is decided by UpdateContextInvoicingWithGroup.
Option Strict Off
Option Explicit On

Imports GBasic.GError
Imports VB = Microsoft.VisualBasic
Imports GBasic
Imports GData
Imports GTemplate
Imports GUI
Imports GPLApplication
Partial Friend Class mdiContractCustomer
	Inherits System.Windows.Forms.Form

#Region "Event Procedures"


    Private Sub CheckIban_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckIban.CheckStateChanged
        If formLoaded Then
            Modify = True
            ' The IBAN combo follows the check box, and focus moves to it only when it becomes
            ' enabled, so the user can type straight away.
            GComboIban.GEnabled = CheckIban.CheckState = System.Windows.Forms.CheckState.Checked
            If GComboIban.GEnabled Then GComboIban.Focus()
        End If
    End Sub


    Private Sub ChkCashDeskPayment_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCashDeskPayment.CheckStateChanged
        If formLoaded Then
            Modify = True
            ' This reads the inner box's own Checked value. The multi handler below sets GComboPay
            ' from the multi box instead, so whichever of the two handlers fired last decides the
            ' combo's state.
            GComboPay.GEnabled = chkCashDeskPayment.Checked
        End If
    End Sub

    Private Sub chkInvoicingWithGroup_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkInvoicingWithGroup.CheckStateChanged

        If formLoaded Then
            Modify = True
            ' The group controls are recomputed on every change of this box, not only when it is
            ' ticked, so unticking also locks the lists.
            UpdateContextInvoicingWithGroup()
        End If

    End Sub

    ''' <summary>
    ''' Enables the group combo and both group lists only when invoicing with group is ticked and
    ''' the current UI company matches the company of Contracts.Item(1). Otherwise everything is
    ''' greyed out.
    ''' </summary>
    Private Sub UpdateContextInvoicingWithGroup()

        ' And (not AndAlso) evaluates both sides, so Contracts.Item(1) is read even when the box
        ' is unticked.
        If chkInvoicingWithGroup.CheckState = CheckState.Checked And GGlobal.UI.Company.Code.Value = Contracts.Item(1).CompanyCode.Value Then
            GComboGroup.GEnabled = True
            lstInG.Enabled = True
            lstOutG.Enabled = True
            lstOutG.BackColor = Color.White
            lstInG.BackColor = Color.White
        Else
            GComboGroup.GEnabled = False
            lstOutG.BackColor = System.Drawing.SystemColors.Control
            lstInG.BackColor = System.Drawing.SystemColors.Control
            lstInG.Enabled = False
            lstOutG.Enabled = False
            ' Only this branch touches the move buttons. The enabling branch leaves cmdAddG and
            ' cmdDelG as they are.
            cmdAddG.Enabled = False
            cmdDelG.Enabled = False
        End If
    End Sub

    Private Sub chkMultiBillingPeriod_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiBillingPeriod.CheckStateChanged
        If formLoaded Then
            Modify = True

            GComboBillingPeriod.GEnabled = (chkMultiBillingPeriod.CheckState = System.Windows.Forms.CheckState.Checked)
        End If
    End Sub



    Private Sub chkMultiCalAct_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiCalAct.CheckStateChanged
        If formLoaded Then
            Modify = True
            GComboAct.GEnabled = (chkMultiCalAct.CheckState = System.Windows.Forms.CheckState.Checked)
        End If
    End Sub

    Private Sub chkMultiCashDeskPayment_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiCashDeskPayment.CheckStateChanged
        If formLoaded Then
            Modify = True

            chkCashDeskPayment.Enabled = (chkMultiCashDeskPayment.CheckState = System.Windows.Forms.CheckState.Checked)
            ' Both the cash-desk box and the payment combo follow the multi box, whatever the
            ' cash-desk box itself is set to.
            GComboPay.GEnabled = (chkMultiCashDeskPayment.CheckState = System.Windows.Forms.CheckState.Checked)
        End If
    End Sub

    Private Sub chkMultiDateOfPayment_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiDateOfPayment.CheckStateChanged
        If formLoaded Then
            Modify = True

            GComboDateOfPayment.GEnabled = (chkMultiDateOfPayment.CheckState = System.Windows.Forms.CheckState.Checked)
        End If
    End Sub

    Private Sub chkMultiDateOfPaymentType_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiDateOfPaymentType.CheckStateChanged
        If formLoaded Then
            Modify = True
            GComboDateOfPaymentType.GEnabled = (chkMultiDateOfPaymentType.CheckState = System.Windows.Forms.CheckState.Checked)
        End If
    End Sub

    Private Sub chkMultiDefaultPayment_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiDefaultPayment.CheckStateChanged
        If formLoaded Then
            Modify = True

            GComboDefaultPayment.GEnabled = (chkMultiDefaultPayment.CheckState = System.Windows.Forms.CheckState.Checked)
        End If
    End Sub

    Private Sub chkMultiInvoicingWithGroup_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiInvoicingWithGroup.CheckStateChanged
        If formLoaded Then
            Modify = True
            chkInvoicingWithGroup.Enabled = (chkMultiInvoicingWithGroup.CheckState = System.Windows.Forms.CheckState.Checked)
            If chkMultiInvoicingWithGroup.CheckState <> CheckState.Checked Then
                ' Forcing the inner box to Unchecked raises its CheckStateChanged event when the
                ' state actually changes. That runs chkInvoicingWithGroup_CheckStateChanged, which
                ' greys out the group lists through UpdateContextInvoicingWithGroup.
                chkInvoicingWithGroup.CheckState = CheckState.Unchecked
            End If
        End If
    End Sub

    Private Sub chkMultiLabel_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiLabel.CheckStateChanged

        If formLoaded Then
            Modify = True
            mskLabel.GEnabled = (chkMultiLabel.CheckState = System.Windows.Forms.CheckState.Checked)

            If mskLabel.GEnabled Then
                mskLabel.Focus()
            End If

            ' Of the handlers shown, only the label handler calls UpdateContext after toggling its
            ' field.
            UpdateContext()

        End If
    End Sub

    Private Sub chkMultiDiscountType_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiDiscountType.CheckStateChanged


        If formLoaded Then
            Modify = True

            GEComboDiscountType.GEnabled = (chkMultiDiscountType.CheckState = System.Windows.Forms.CheckState.Checked)
            ' The discount type box also governs the contract combo, so both are enabled or
            ' disabled together.
            GComboContract.GEnabled = (chkMultiDiscountType.CheckState = System.Windows.Forms.CheckState.Checked)

            If GEComboDiscountType.GEnabled And GEComboDiscountType.BoundText = "" Then
                ' An enabled discount combo with nothing bound is seeded with 0. With Option
                ' Strict Off, the integer is implicitly converted for BoundText. And evaluates
                ' both operands, so BoundText is read even when the combo is disabled.
                GEComboDiscountType.BoundText = 0
            End If
        End If

    End Sub


    Private Sub chkMultiNat_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiNat.CheckStateChanged
        If formLoaded Then
            Modify = True

            GComboNat.GEnabled = (chkMultiNat.CheckState = System.Windows.Forms.CheckState.Checked)

        End If
    End Sub
    
    Private Sub chkMultiOrder_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiOrder.CheckStateChanged
        If formLoaded Then
            Modify = True

            chkOrder.Enabled = (chkMultiOrder.CheckState = System.Windows.Forms.CheckState.Checked)

        End If
    End Sub

    Private Sub chkMultiRefExt_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiRefExt.CheckStateChanged
        If formLoaded Then
            Modify = True

            mskRefExt.GEnabled = (chkMultiRefExt.CheckState = System.Windows.Forms.CheckState.Checked)

            If mskRefExt.GEnabled Then
                mskRefExt.Focus()
            End If
        End If
    End Sub

    Private Sub chkMultiStatut_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiStatut.CheckStateChanged
        If formLoaded Then
            Modify = True

            mskStatut.GEnabled = (chkMultiStatut.CheckState = System.Windows.Forms.CheckState.Checked)

            If mskStatut.GEnabled Then
                mskStatut.Focus()
            End If
        End If

    End Sub

    Private Sub chkMultiTaxID_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiTaxID.CheckStateChanged

        If formLoaded Then
            Modify = True
            mskTaxID.GEnabled = (chkMultiTaxID.CheckState = System.Windows.Forms.CheckState.Checked)
            If mskTaxID.GEnabled Then
                mskTaxID.Focus()
            End If
        End If


    End Sub

    Private Sub chkMultiType_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiType.CheckStateChanged
        If formLoaded Then
            Modify = True

            GComboType.GEnabled = (chkMultiType.CheckState = System.Windows.Forms.CheckState.Checked)

        End If
    End Sub


    Private Sub chkMultiAct_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiAct.CheckStateChanged

        If formLoaded Then
            Modify = True

            mskAct.GEnabled = (chkMultiAct.CheckState = System.Windows.Forms.CheckState.Checked)

            If mskAct.GEnabled Then
                mskAct.Focus()
            End If
        End If

    End Sub


    Private Sub chkMultiCom_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiCom.CheckStateChanged
        If formLoaded Then
            Modify = True

            ' mskCom uses the plain Enabled property rather than GEnabled, so its background
            ' colour is set by hand below to match the other fields.
            mskCom.Enabled = (chkMultiCom.CheckState = System.Windows.Forms.CheckState.Checked)


            If mskCom.Enabled Then
                mskCom.Focus()
                mskCom.BackColor = Color.White
            Else
                mskCom.BackColor = System.Drawing.SystemColors.Control
            End If
        End If

    End Sub


    Private Sub chkMultiValid_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiValid.CheckStateChanged
        If formLoaded Then
            Modify = True

            chkValid.Enabled = (chkMultiValid.CheckState = System.Windows.Forms.CheckState.Checked)

        End If
    End Sub

    Private Sub chkMultiVoucher_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiVoucher.CheckStateChanged
        If formLoaded Then
            Modify = True

            chkVoucher.Enabled = (chkMultiVoucher.CheckState = System.Windows.Forms.CheckState.Checked)

        End If
    End Sub


    Private Sub cmdAddG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddG.Click
        ' Item holds each moved GItem between its removal from one list and its addition to the
        ' other.
        Dim Item As GBasic.GItem
        ' iItems starts at 0 because a Short local defaults to zero.
        Dim iItems As Short

        ' With no selection, SelectedIndex is -1 and nothing is moved or marked as modified.
        If lstOutG.SelectedIndex <> -1 Then
            ' Count is re-read on every pass because items are removed inside the loop.
            Do While iItems < lstOutG.Items.Count
                If lstOutG.GetSelected(iItems) = True Then
                    ' SelectedItem returns the lowest-index selected item. Every item before
                    ' iItems has already been checked and is unselected, so this is the item at
                    ' iItems.
                    Item = CType(lstOutG.SelectedItem, GBasic.GItem)
                    ' After removal the next item shifts into slot iItems, so the index is not
                    ' advanced. Example: with A, B, C and A and C selected, A is moved at index 0
                    ' and B becomes index 0. B is skipped, so iItems becomes 1. C is then moved,
                    ' Count drops to 1 and the loop ends.
                    lstOutG.Items.RemoveAt(iItems)
                    lstInG.Items.Add(Item)
                Else
                    iItems = iItems + 1
                End If
            Loop
            ' Clearing the selection leaves nothing to move, so the Add button is disabled until a
            ' new selection is made.
            lstOutG.SelectedIndex = -1
            lstOutG.Refresh()
            cmdAddG.Enabled = False
            ' Unlike the check box handlers, the move buttons set Modify without checking
            ' formLoaded.
            Modify = True
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()

    End Sub


    Private Sub cmdDelG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelG.Click
        Dim Item As GBasic.GItem
        Dim iItems As Short
        ' This mirrors cmdAddG_Click in the other direction. It moves the selected groups from
        ' lstInG back to lstOutG and keeps the index in place after each removal.
        If lstInG.SelectedIndex <> -1 Then
            Do While iItems < lstInG.Items.Count
                If lstInG.GetSelected(iItems) = True Then
                    ' As in cmdAddG_Click, this is the item at iItems, because every earlier item
                    ' is unselected.
                    Item = CType(lstInG.SelectedItem, GBasic.GItem)
                    lstInG.Items.RemoveAt(iItems)
                    lstOutG.Items.Add(Item)
                Else
                    iItems = iItems + 1
                End If
            Loop
            lstInG.SelectedIndex = -1
            lstInG.Refresh()
            ' The Remove button is disabled once the selection is cleared, the same way Add is
            ' after a move.
            cmdDelG.Enabled = False
            Modify = True
        End If

    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' The form's window handle is passed as a 32-bit integer together with the help topic page
        ' for this form.
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32(), "GUIData_ContractCustomer.htm")

    End Sub

#End Region


End Class
