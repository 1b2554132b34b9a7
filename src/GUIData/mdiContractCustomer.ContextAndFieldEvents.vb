' Tracks edits and keeps the customer contract form's controls consistent. Control events set
' Modify, and edits to the label, discount type, contract, payment group, invoicing-with-group or
' ride-contract options also call UpdateContext, which recomputes whether cmdOk may be pressed.
' Changes to the discount type, contract, payment group and ride contract also set _criticalModif.
' LoadCombo, LoadContract and LoadListG fill the combos and group lists from SQL built on the
' current company configuration, and LoadContract picks its item source from the selected discount
' type. Outside Simple mode the chkMulti* boxes gate fields and isRideContractOk checks every
' entry of Contracts.
#Region "Imports"

Imports GUI.GUIGlobal
Imports GData
Imports GData.GDeclaration
Imports GData.GDataGlobal
Imports GBasic.GBasicGlobal

#End Region

Partial Friend Class mdiContractCustomer
    Inherits System.Windows.Forms.Form

#Region "Fields"

#End Region 'Fields

#Region "Enums"

    ''' <summary>
    ''' Fixed numeric identifiers for the form's captions and controls. The numbering is not
    ''' contiguous: 1 to 3 and 48 are skipped, so a new member must take an unused number rather
    ''' than the next position.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0 '"Ajouter une groupe"
        ELFraId = 4 '"Identité du Client"
        ELlblCode = 5 '"Code"
        ELlblLabel = 6   '"Raison sociale"
        ELlblAd = 7   '"Adresse"
        ELlblPost = 8  '"Code postal"
        ELlblTown = 9   '"Ville"
        ElblCountry = 10 '"Pays"
        ELlblTel = 11  '"Téléphone"
        ELlblFax = 12  '"Fax"
        ELlblMail = 13  '"Email"
        ELlblContactName = 14  '"Nom du contact"
        ELlblRefExt = 15  '"Code Opérateur"
        ELlblAct = 16  '"Secteur d'activité"
        ELlblStatut = 17   '"Statut juridique"
        ELlblContactSurName = 18 '"Prénom du contact"
        ELlblContactJob = 19   '"Fonction du contact"
        ELlblCom = 20  '"Commentaire"
        ELTabCoord = 21  '"Coordonnées"
        ELTabCar = 22   '"Complément"
        ELTabFac = 23 '"Règlement"
        ELTabCoordFac = 24 '"Coordonnées de facturation"
        ELTabVente = 25    'Tab vente
        ELlblCalAct = 26 '"Modèle de calcul"
        ELlblBAd = 27
        ELlblBPost = 28
        ELlblBTown = 29
        ELlblBCountry = 30
        ELlblBTel = 31
        ELlblBFax = 32
        ELlblBMail = 33
        ELlblBContactName = 34
        Elblfracontact = 35
        ElblCustomerType = 36
        EChkValid = 37
        EFraValid = 38
        EFraSalePar = 39
        EChkCashDeskPayment = 40
        ENumberOfVoucher = 41
        ElblDateOfPayment = 42
        ElblDateOfPaymentType = 43
        ElblBillingPeriod = 44
        ElblDefaultPayment = 45 '"Moyen de paiement par défaut"
        ElblInvoicingWithGroup = 46
        ElblDiscountType = 47 '"Type de Contrat"
        EFraFac = 49
        ElblNat = 50
        EChkorder = 51
        ElblGroupPay = 52 '"Groupe de paiement"
        ElblOutG = 53
        ElblinG = 54
        EcmdAddG = 55
        EcmdDelG = 56
        Efragroup = 57
        ElblContract = 58
        ElblIban = 59

        ''' <summary>
        ''' Numbering continues from ElblIban; the members below follow the delivery-note,
        ''' ride-contract and internet sections of the form.
        ''' </summary>
        ELlblTaxID = 60
        'Delivery Note
        ELTabDeliveryNote = 61
        EchkDeliveryNoteValid = 62
        ElblFormat = 63
        EgrpHeader = 64
        ElblCompany = 65
        EchkCorporateName = 66
        EchkLogo = 67
        EchkAddress = 68
        EchkSiret = 69
        EchkAccountNumber = 70
        EchkTaxId = 71
        ElblAddressee = 72
        'Detail
        EgrpDetail = 73
        ElblKeycardNumber = 74
        EchkKeycardNumber = 75
        ElblOnCreditInformation = 76
        EchkOnCreditInformation = 77
        'Production
        EgrpProduction = 78
        ElblPrint = 79
        EchkAutomatic = 80
        ElblDisplay = 81
        EchkWithoutPrevious = 82
        ElblCopyQuantity = 83
        ElblDunningDate = 84
        EchkOverwrite = 85

        EgrpRideContract = 86
        ElblRideContract = 87

        EGrpInternet = 88
        EChkTermForInternet = 89

        ''' <summary>
        ''' Unlike its neighbours this member has no lbl/chk/grp prefix, yet it still takes the next
        ''' number in the sequence.
        ''' </summary>
        ErrB2BInvoiced = 90

        ''' <summary>
        ''' Added after the other delivery-note members, so it sits out of group order but keeps a
        ''' unique number.
        ''' </summary>
        EchkDeliveryNoteConfirmation = 91
    End Enum

    ''' <summary>
    ''' Declared with Flags so modes can combine bitwise, for example Paper Or EMail = 3. The code
    ''' here only ever assigns Paper.
    ''' </summary>
    <System.FlagsAttribute()> Private Enum EDeliveryNoteMode
        None = 0
        Paper = 1
        EMail = 2
    End Enum

#End Region 'Enums

#Region "Utils"

    ''' <summary>
    ''' Recomputes whether the form may be confirmed and whether the ride-contract group is usable.
    ''' Call it after any edit that affects the label, the discount type, the contract, the
    ''' invoicing-with-group box or the ride-contract options.
    ''' </summary>
    Private Sub UpdateContext()
        Dim cOk As Boolean
        cOk = AllowUpd
        ' VB gives And priority over Or, so this reads: label non-empty, OR (not Simple AND the
        ' multi-label box unchecked). In multi mode with that box unchecked, an empty label is
        ' accepted. Neither Or nor And short-circuits, so every operand is evaluated.
        cOk = cOk And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "" Or Not Simple And chkMultiLabel.CheckState = CheckState.Unchecked, lblLabel)

        Dim ContractOk As Boolean = True
        ' A contract code is required only when the discount type applies: in Simple mode always,
        ' in multi mode only if chkMultiDiscountType is ticked. An empty BoundText skips the check
        ' and leaves ContractOk True.
        If Simple Or chkMultiDiscountType.Checked Then
            If GEComboDiscountType.BoundText <> "" Then
                If CInt(GEComboDiscountType.BoundText) <> EContractCUType.ECCUTNone Then
                    ContractOk = Trim(GComboContract.GetSelectedCode) <> ""
                End If
            End If
        End If
        ' This assignment overwrites the result above. Example: type GroupInvoice with a contract
        ' chosen but chkInvoicingWithGroup ticked gives ContractOk = False, so lblContract is
        ' flagged and cmdOk stays disabled.
        If ContractOk And GEComboDiscountType.BoundText <> "" Then
            If CInt(GEComboDiscountType.BoundText) = EContractCUType.GroupInvoice Then
                ContractOk = Not chkInvoicingWithGroup.Checked
            End If
        End If
        cOk = cOk And GUIGUIGlobal_definst.GU.IsFieldValid(ContractOk, lblContract)

        ' In Simple mode the first contract's company must match the current UI company. Otherwise
        ' confirmation is refused no matter what the fields contain.
        If Simple And GGlobal.UI.Company.Code.Value <> Contracts.Item(1).CompanyCode.Value Then
            cOk = False
        End If

        ' Both conditions are required: fields valid and IsOwner. Either one False disables the OK
        ' button.
        cmdOk.Enabled = cOk And IsOwner

        ' The checkbox follows the group's state, so disabling the group also blocks toggling the
        ' active-ride-contract option.
        grpRideContract.Enabled = isRideContractOk()
        chkActiveRideContract.Enabled = grpRideContract.Enabled
    End Sub

    ''' <summary>
    ''' Returns False when a Campaign, GroupInvoice or ride-contract type is involved, and True
    ''' otherwise. Simple mode reads the type currently selected in the combo. Multi mode reads the
    ''' stored ContractType of every contract, and one matching contract is enough to return False.
    ''' </summary>
    Private Function isRideContractOk() As Boolean
        If Simple Then
            ' OrElse short-circuits, so CInt is never applied to an empty BoundText.
            If String.IsNullOrEmpty(GEComboDiscountType.BoundText) OrElse CInt(GEComboDiscountType.BoundText) = EContractCUType.ECCUTNone Then
                Return True
            End If
            Select Case CType(GEComboDiscountType.BoundText, EContractCUType)
                Case EContractCUType.Campaign, EContractCUType.GroupInvoice, EContractCUType.ECCUTRideContract
                    Return False
            End Select
        Else
            ' The loop exits on the first disqualifying contract. An empty Contracts collection
            ' falls through to True.
            For Each contract As GContractCustomer In Contracts
                Select Case contract.ContractType
                    Case EContractCUType.Campaign, EContractCUType.GroupInvoice, EContractCUType.ECCUTRideContract
                        Return False
                End Select
            Next
        End If
        Return True
    End Function


#End Region 'Utils

#Region "Controls"


    ''' <summary>
    ''' Placing an order forces vouchers on and locks that box. Unchecking only unlocks it and
    ''' leaves chkVoucher checked.
    ''' </summary>
    Private Sub chkOrder_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOrder.CheckStateChanged
        If formLoaded Then
            Modify = True
            With chkOrder
                If .Checked Then
                    chkVoucher.Checked = True
                    chkVoucher.Enabled = False
                Else
                    chkVoucher.Enabled = True
                End If
            End With
        End If
    End Sub

    Private Sub chkValid_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkValid.CheckStateChanged
        ' The formLoaded guard keeps the initial state, set while the form is being filled, from
        ' marking the record as modified.
        If formLoaded Then Modify = True
    End Sub

    Private Sub chkVoucher_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkVoucher.CheckStateChanged
        If formLoaded Then Modify = True
    End Sub

    ''' <summary>
    ''' Unlike the checkbox handlers, most Change handlers set Modify without checking formLoaded.
    ''' </summary>
    Private Sub GComboAct_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboAct.Change
        Modify = True
    End Sub


    Private Sub GComboBillingPeriod_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboBillingPeriod.Change
        Modify = True
    End Sub

    ''' <summary>
    ''' The chosen contract feeds the ContractOk rule in UpdateContext, so validity is recomputed on
    ''' every change. The change is also flagged as critical.
    ''' </summary>
    Private Sub GComboContract_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboContract.Change
        UpdateContext()
        Modify = True
        _criticalModif = True
    End Sub

    Private Sub GComboDateOfPayment_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboDateOfPayment.Change
        Modify = True
    End Sub

    Private Sub GComboDateOfPaymentType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboDateOfPaymentType.Change
        Modify = True
    End Sub

    Private Sub GComboDefaultPayment_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboDefaultPayment.Change
        Modify = True
    End Sub

    Private Sub GComboGroup_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboGroup.Change
        Modify = True
    End Sub

    Private Sub GComboIban_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboIban.Change
        Modify = True
    End Sub

    Private Sub GComboNat_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboNat.Change
        Modify = True
    End Sub

    ''' <summary>
    ''' The payment group change re-runs validation and is flagged as critical, like the contract
    ''' and discount type changes.
    ''' </summary>
    Private Sub GComboPay_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPay.Change
        Modify = True
        UpdateContext()
        _criticalModif = True
    End Sub

    ''' <summary>
    ''' Changing the discount type makes the current contract meaningless. The contract text is
    ''' cleared and LoadContract repopulates or disables the contract combo for the new type.
    ''' </summary>
    Private Sub GEComboDiscountType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEComboDiscountType.Change
        Modify = True
        UpdateContext()
        GComboContract.Text = ""
        LoadContract()
        _criticalModif = True
    End Sub

    Private Sub mskAct_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAct.Change
        Modify = True
    End Sub

    Private Sub mskAd1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAd1.Change
        Modify = True
    End Sub

    Private Sub mskAd2_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAd2.Change
        Modify = True
    End Sub

    Private Sub mskAd3_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAd3.Change
        Modify = True
    End Sub

    Private Sub mskBAd1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBAd1.Change
        Modify = True
    End Sub

    Private Sub mskBAd2_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBAd2.Change
        Modify = True
    End Sub

    Private Sub mskBAd3_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBAd3.Change
        Modify = True
    End Sub

    Private Sub mskBContact_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBContact.Change
        Modify = True
    End Sub

    Private Sub mskBCountry_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBCountry.Change
        Modify = True
    End Sub

    Private Sub mskBFax_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBFax.Change
        Modify = True
    End Sub

    Private Sub mskBMail_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBMail.Change
        Modify = True
    End Sub

    Private Sub mskBPost_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBPost.Change
        Modify = True
    End Sub

    Private Sub mskBTel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBTel.Change
        Modify = True
    End Sub

    Private Sub mskBTown_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskBTown.Change
        Modify = True
    End Sub

    ''' <summary>
    ''' Only this text box and the checkbox handlers check formLoaded; the mask-edit handlers around
    ''' it do not.
    ''' </summary>
    Private Sub mskCom_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCom.TextChanged
        If formLoaded Then
            Modify = True
        End If
    End Sub

    Private Sub mskContactJob_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskContactJob.Change
        Modify = True
    End Sub

    Private Sub mskContactName_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskContactName.Change
        Modify = True
    End Sub

    Private Sub mskContactSurname_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskContactSurname.Change
        Modify = True
    End Sub

    Private Sub mskCountry_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCountry.Change
        Modify = True
    End Sub

    Private Sub mskFax_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskFax.Change
        Modify = True
    End Sub

    ''' <summary>
    ''' The label takes part in the cmdOk rule, so every keystroke revalidates the form.
    ''' </summary>
    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub GComboType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboType.Change
        Modify = True
    End Sub

    Private Sub mskMail_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskMail.Change
        Modify = True
    End Sub

    Private Sub mskPost_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskPost.Change
        Modify = True
    End Sub

    Private Sub mskRefExt_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskRefExt.Change
        Modify = True
    End Sub

    Private Sub mskStatut_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskStatut.Change
        Modify = True
    End Sub
    ''' <summary>
    ''' Uses the short parameter form, but it behaves the same as the other mask-edit handlers.
    ''' </summary>
    Private Sub mskTaxID_Change(sender As Object, e As EventArgs) Handles mskTaxID.Change
        Modify = True
    End Sub

    Private Sub mskTel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskTel.Change
        Modify = True
    End Sub

    Private Sub mskTown_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskTown.Change
        Modify = True
    End Sub

#End Region 'Controls

#Region "Datas"

    ''' <summary>
    ''' Fills every lookup combo from the current company configuration. GComboAct, GComboGroup,
    ''' GComboPay and GComboIban come from SQL. GComboNat, GComboType and the date and billing
    ''' combos come from system info lists. The two UI-data combos receive language, database and
    ''' domain settings instead of an item list.
    ''' </summary>
    Private Sub LoadCombo()
        Dim sSQL As String
        Dim Filter As Short

        ' Type value used in the Calendar WHERE clause below, so GComboAct lists only Calendar
        ' rows of that type.
        Filter = 2

        '**
        'GComboAct
        sSQL = "SELECT Code, CompanyCode, Label"
        sSQL = sSQL & " FROM Calendar "
        ' ConfigCodeToSQLEgal returns the comparison fragment appended after "CompanyCode ", so
        ' the SQL reads "WHERE CompanyCode <fragment>". The same pattern limits every query in
        ' this file to the company configuration.
        sSQL = sSQL & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        sSQL = sSQL & " AND Type=" & Filter
        sSQL = sSQL & " ORDER BY Code,CompanyCode"

        ' MakeItemList maps the Code, CompanyCode and Label columns of the result into combo
        ' items. IsOtherConfigSuppliers is passed through to it.
        GComboAct.SetItemList(GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, sSQL, "Code", "CompanyCode", "Label"))

        GComboNat.SetItemList(GInfoList.MakeSystemItemList(GGlobal.UI.Company, EInfoListType.ESysNationality))
        GComboType.SetItemList(GInfoList.MakeSystemItemList(GGlobal.UI.Company, EInfoListType.ESysContractCustomerType))
        GComboDateOfPayment.SetItemList(GInfoList.MakeSystemItemList(GGlobal.UI.Company, EInfoListType.ESysDateOfPayment))
        ' The dunning-date combo reuses the date-of-payment list, so both combos offer the same
        ' choices.
        GcomboDunningDate.SetItemList(GInfoList.MakeSystemItemList(GGlobal.UI.Company, EInfoListType.ESysDateOfPayment))
        GComboDateOfPaymentType.SetItemList(GInfoList.MakeSystemItemList(GGlobal.UI.Company, EInfoListType.ESysDateOfPaymentType))
        GComboBillingPeriod.SetItemList(GInfoList.MakeSystemItemList(GGlobal.UI.Company, EInfoListType.ESysBillingPeriod))
        GComboDefaultPayment.SetItemList(GData.GPaymentType.MakeItemList(GGlobal.UI.Company, GGlobal.UI.Company.IsOtherConfigSuppliers))
        sSQL = "SELECT Code, CompanyCode, Label"
        sSQL = sSQL & " FROM TGroup "
        sSQL = sSQL & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        ' Restricts groups to the pay-later group type code. GComboGroup and GComboPay end up with
        ' identical lists from identical queries.
        sSQL = sSQL & " AND GroupType_Code " & GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.EGroupTypeCode.EGTCPayLater).VBtoSQLEgal
        sSQL = sSQL & " ORDER BY Code,CompanyCode"
        GComboGroup.SetItemList(GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, sSQL, "Code", "CompanyCode", "Label"))

        '**
        'GComboPay
        sSQL = "SELECT Code, CompanyCode, Label"
        sSQL = sSQL & " FROM TGroup "
        sSQL = sSQL & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        sSQL = sSQL & " AND GroupType_Code " & GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.EGroupTypeCode.EGTCPayLater).VBtoSQLEgal
        sSQL = sSQL & " ORDER BY Code,CompanyCode"
        GComboPay.SetItemList(GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, sSQL, "Code", "CompanyCode", "Label"))

        '**
        'GComboIban
        sSQL = "SELECT Code, CompanyCode, Label"
        sSQL = sSQL & " FROM Account WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        sSQL = sSQL & " ORDER BY Code,CompanyCode"
        GComboIban.SetItemList(GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, sSQL, "Code", "CompanyCode", "Label"))

        ' These combos load their own entries from the UI data domain set here, so all three
        ' properties must be set before they are used.
        GEComboFormat.Language = GBasicGBGlobal_definst.GB.Language
        GEComboFormat.DatabaseName = GGlobal.MMessage.Source
        GEComboFormat.Domain = CInt(EUIDataDomain.EUIDDDeliveryNoteFormat)

        ' Delivery note NEW
        cmbDeliveryNoteMode.Language = GBasicGBGlobal_definst.GB.Language
        cmbDeliveryNoteMode.DatabaseName = GGlobal.MMessage.Source
        cmbDeliveryNoteMode.Domain = CInt(EUIDataDomain.EUIDDDeliveryNoteMode)
    End Sub


    ''' <summary>
    ''' Moves focus to the first field of the active tab. Indexes 0 to 5 each have a target, and any
    ''' other index leaves focus unchanged. On Error Resume Next makes a failed Focus call, for
    ''' example on a disabled control, silently ignored.
    ''' </summary>
    Private Sub SSTab1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab1.Enter
        On Error Resume Next
        If SSTab1.SelectedIndex = 0 Then
            mskLabel.Focus()
        End If
        If SSTab1.SelectedIndex = 1 Then
            mskContactName.Focus()
        End If
        If SSTab1.SelectedIndex = 2 Then
            GEComboDiscountType.Focus()
        End If
        If SSTab1.SelectedIndex = 3 Then
            chkDeliveryNoteValid.Focus()
        End If
        If SSTab1.SelectedIndex = 4 Then
            GComboDateOfPayment.Focus()
        End If
        If SSTab1.SelectedIndex = 5 Then
            mskBContact.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Populates the contract combo according to the selected discount type, and always reloads the
    ''' ride-contract combo. The same Contract-table SQL is handed to whichever item-list builder is
    ''' chosen.
    ''' </summary>
    Private Sub LoadContract()
        Dim sSQL As String

        'GComboContract
        sSQL = "SELECT Code, CompanyCode, Label"
        sSQL = sSQL & " FROM Contract "
        sSQL = sSQL & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        sSQL = sSQL & " ORDER BY Code,CompanyCode"

        ' BoundText is compared as a string with CStr of the enum, which gives its numeric value
        ' as text. An empty BoundText matches neither branch and so enables the combo.
        If GEComboDiscountType.BoundText = CStr(EContractCUType.ECCUTNone) Then
            GComboContract.Text = ""
            GComboContract.GEnabled = False
        Else
            GComboContract.GEnabled = True
            If GEComboDiscountType.BoundText = CStr(EContractCUType.ECCUTContract) Then
                GComboContract.SetItemList(GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, sSQL, "Code", "CompanyCode", "Label"))
            Else
                ' Other types get their list from the component registered for that type. If no
                ' component exists, the combo stays enabled but its list is not replaced.
                Dim comp As GAbstractGDCComponent
                comp = GDataGDGlobal_definst.GD.GetGDCComponentFromEnum(GEComboDiscountType.BoundText)
                If comp IsNot Nothing Then
                    GComboContract.SetItemList(comp.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, sSQL, "Code", "CompanyCode", "Label"))
                End If
            End If
        End If

        'GcmbRideContract
        Dim cRideCont As GAbstractGDCComponent = GDataGDGlobal_definst.GD.GetGDCComponentFromEnum(EContractCUType.ECCUTRideContract)
        If cRideCont IsNot Nothing Then
            GcmbRideContract.SetItemList(cRideCont.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, sSQL, "Code", "CompanyCode", "Label"))
        End If

    End Sub


    ''' <summary>
    ''' Splits the pay-later groups between the two list boxes: lstOutG gets groups not linked to
    ''' the first contract, and lstInG gets the linked ones. Both queries key on Contracts(1) only.
    ''' Items are appended, so the lists are expected to be empty on entry.
    ''' </summary>
    Private Sub LoadListG()
        Dim sSQL As String
        Dim tabItemList As New GBasic.GItemList(True, True)

        ' Charge tous les groupes pas association avec le client
        sSQL = "SELECT Code, CompanyCode, Label "
        sSQL = sSQL & " FROM TGroup "
        sSQL = sSQL & " WHERE TGroup.CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        sSQL = sSQL & " AND TGroup.GroupType_Code " & GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.EGroupTypeCode.EGTCPayLater).VBtoSQLEgal
        ' The correlated NOT EXISTS matches a link row on company, group type and code. A group
        ' linked under any one of those combinations is excluded from the "out" list.
        sSQL = sSQL & " AND " & " NOT EXISTS (SELECT ContractCustomerGroup.Group_Code,ContractCustomerGroup.Group_Type FROM ContractCustomerGroup"
        sSQL = sSQL & " WHERE ContractCustomerGroup.CompanyCode " & Contracts(1).CompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND ContractCustomerGroup.ContractCustomer_Code " & Contracts(1).Code.VBtoSQLEgal
        sSQL = sSQL & " AND ContractCustomerGroup.Group_CompanyCode=TGroup.CompanyCode "
        sSQL = sSQL & " AND ContractCustomerGroup.Group_Type=TGroup.GroupType_Code "
        sSQL = sSQL & " AND ContractCustomerGroup.Group_Code=TGroup.Code "
        sSQL = sSQL & " ) "
        sSQL = sSQL & " ORDER BY Code,CompanyCode "

        ' The item list created at declaration is replaced here, so only the query results are
        ' added.
        tabItemList = GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, sSQL, "Code", "CompanyCode", "Label")
        lstOutG.Items.AddRange(tabItemList.ToArray)

        ' Charge tous les groupes associés
        sSQL = "SELECT TGroup.Code, TGroup.CompanyCode, TGroup.Label "
        ' An implicit join through the WHERE clause with the same three-column match as the NOT
        ' EXISTS above. The two lists therefore partition the pay-later groups, except that this
        ' query does not restrict the group type.
        sSQL = sSQL & " FROM TGroup,ContractCustomerGroup "
        sSQL = sSQL & " WHERE ContractCustomerGroup.CompanyCode " & Contracts(1).CompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND ContractCustomerGroup.ContractCustomer_Code " & Contracts(1).Code.VBtoSQLEgal
        sSQL = sSQL & " AND ContractCustomerGroup.Group_CompanyCode=TGroup.CompanyCode "
        sSQL = sSQL & " AND ContractCustomerGroup.Group_Type=TGroup.GroupType_Code "
        sSQL = sSQL & " AND ContractCustomerGroup.Group_Code=TGroup.Code "
        sSQL = sSQL & " ORDER BY TGroup.Code,TGroup.CompanyCode "

        tabItemList = GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, sSQL, "Code", "CompanyCode", "Label")
        lstInG.Items.AddRange(tabItemList.ToArray)
    End Sub

    ''' <summary>
    ''' The add button is usable only while something is selected in the unlinked list. Before load,
    ''' the button keeps its initial state.
    ''' </summary>
    Private Sub lstOutg_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOutG.SelectedIndexChanged
        If formLoaded Then
            cmdAddG.Enabled = Not (lstOutG.SelectedIndex = -1)
        End If
    End Sub

    Private Sub lstIng_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstInG.SelectedIndexChanged
        If formLoaded Then
            cmdDelG.Enabled = Not (lstInG.SelectedIndex = -1)
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking reuses the add button's Click logic. Modify is set even when nothing was
    ''' selected.
    ''' </summary>
    Private Sub lstOutg_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOutG.DoubleClick
        If lstOutG.SelectedIndex <> -1 Then
            cmdAddG.PerformClick()
        End If
        Modify = True
    End Sub

    Private Sub lstIng_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstInG.DoubleClick
        If lstInG.SelectedIndex <> -1 Then
            cmdDelG.PerformClick()
        End If
        Modify = True
    End Sub
    ''' <summary>
    ''' The multi discount-type box decides whether the contract requirement applies outside Simple
    ''' mode, so validity is recomputed.
    ''' </summary>
    Private Sub chkMultiDiscountType_CheckedChanged(sender As Object, e As EventArgs) Handles chkMultiDiscountType.CheckedChanged
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Enables or disables every delivery-note setting together. The mode is reset to Paper on each
    ''' toggle, whether the box is being checked or unchecked.
    ''' </summary>
    Private Sub chkDeliveryNoteValid_CheckedChanged(sender As Object, e As EventArgs) Handles chkDeliveryNoteValid.CheckedChanged
        If formLoaded Then
            Dim chkEnabled As Boolean = chkDeliveryNoteValid.Checked
            lblFormat.Enabled = chkEnabled
            GEComboFormat.GEnabled = chkEnabled
            grpHeader.Enabled = chkEnabled
            grpDetail.Enabled = chkEnabled
            grpProduction.Enabled = chkEnabled

            cmbDeliveryNoteMode.BoundText = CStr(EDeliveryNoteMode.Paper)
            Modify = True
        End If
    End Sub

    ''' <summary>
    ''' One handler covers all the delivery-note option boxes. It has no formLoaded guard, so
    ''' setting them during load also sets Modify.
    ''' </summary>
    Private Sub CheckedBox_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutomatic.CheckedChanged, _
        chkKeycardNumber.CheckedChanged, chkLogo.CheckedChanged, chkAddress.CheckedChanged, chkSiret.CheckedChanged, chkCorporateName.CheckedChanged, chkOnCredit.CheckedChanged, chkTaxId.CheckedChanged, chkDeliveryNoteConfirmation.CheckedChanged
        Modify = True
    End Sub

    Private Sub GEComboFormat_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles GEComboFormat.Change, cmbDeliveryNoteMode.Change
        Modify = True
    End Sub

    Private Sub updDeliveryCopies_ValueChanged(sender As Object, e As EventArgs) Handles updDeliveryCopies.ValueChanged
        Modify = True
    End Sub

    ''' <summary>
    ''' In multi mode, unticking the gate forces the delivery note off and locks it. Setting Checked
    ''' to False runs chkDeliveryNoteValid_CheckedChanged, which disables the dependent groups and
    ''' resets the mode when the state actually changes.
    ''' </summary>
    Private Sub chkMultiDeliveryNoteValid_CheckedChanged(sender As Object, e As EventArgs) Handles chkMultiDeliveryNoteValid.CheckedChanged
        If formLoaded Then
            Modify = True
            If chkMultiDeliveryNoteValid.Checked Then
                chkDeliveryNoteValid.Enabled = True
            Else
                chkDeliveryNoteValid.Checked = False
                chkDeliveryNoteValid.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The invoicing-with-group box decides the GroupInvoice rule in UpdateContext, so validity is
    ''' recomputed.
    ''' </summary>
    Private Sub chkInvoicingWithGroup_CheckedChanged(sender As Object, e As EventArgs) Handles chkInvoicingWithGroup.CheckedChanged
        If formLoaded Then
            Modify = True
            UpdateContext()
        End If
    End Sub

    ''' <summary>
    ''' The dunning-date combo is editable only while its checkbox is checked.
    ''' </summary>
    Private Sub chkDunningDate_CheckedChanged(sender As Object, e As EventArgs) Handles chkDunningDate.CheckedChanged
        If formLoaded Then
            Modify = True
            GcomboDunningDate.GEnabled = chkDunningDate.CheckState = CheckState.Checked
        End If
    End Sub

    Private Sub GcomboDunningDate_Change(ByVal Sender As Object, ByVal e As System.EventArgs) Handles GcomboDunningDate.Change
        Modify = True
    End Sub

    ''' <summary>
    ''' Overwrite depends on the addressee option. Unticking the addressee clears and locks
    ''' overwrite, and the cleared state is set before the lock so no stale tick remains.
    ''' </summary>
    Private Sub chkAddressee_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddressee.CheckedChanged
        If Not chkAddressee.Checked Then
            chkOverwrite.Checked = False
            chkOverwrite.Enabled = False
        Else
            chkOverwrite.Enabled = True
        End If
        Modify = True
    End Sub

    ''' <summary>
    ''' Re-entered when chkAddressee clears this box. Because the addressee is then unticked, the
    ''' box is forced off and Modify is left to the addressee handler.
    ''' </summary>
    Private Sub chkOverwrite_CheckedChanged(sender As Object, e As EventArgs) Handles chkOverwrite.CheckedChanged
        If Not chkAddressee.Checked Then
            chkOverwrite.Checked = False
        Else
            Modify = True
        End If
    End Sub

    Private Sub chkMultRideContract_CheckedChanged(sender As Object, e As EventArgs) Handles chkMultRideContract.CheckedChanged
        Modify = True
    End Sub

    ''' <summary>
    ''' Deactivating clears the ride-contract selection with SelectedIndex = -1 and locks the combo.
    ''' UpdateContext then recomputes the group's enabled state from the discount type.
    ''' </summary>
    Private Sub chkActiveRideContract_CheckedChanged(sender As Object, e As EventArgs) Handles chkActiveRideContract.CheckedChanged
        Modify = True
        If Not chkActiveRideContract.Checked Then
            GcmbRideContract.Enabled = False
            GcmbRideContract.SelectedIndex = -1
        Else
            GcmbRideContract.Enabled = True
        End If

        UpdateContext()
    End Sub

    Private Sub chkTermForInternet_CheckedChanged(sender As Object, e As EventArgs) Handles chkTermForInternet.CheckedChanged
        If formLoaded Then
            Modify = True
        End If
    End Sub

    ''' <summary>
    ''' In multi mode the term-for-internet box is editable only while its multi gate is ticked. Its
    ''' own checked value is left unchanged.
    ''' </summary>
    Private Sub chkMultiTermForInternet_CheckedChanged(sender As Object, e As EventArgs) Handles chkMultiTermForInternet.CheckedChanged
        If formLoaded Then
            chkTermForInternet.Enabled = chkMultiTermForInternet.Checked

            Modify = True
        End If
    End Sub

    ''' <summary>
    ''' The selected ride contract counts as a critical change, like the main contract.
    ''' </summary>
    Private Sub GcmbRideContract_Change(Sender As Object, e As EventArgs) Handles GcmbRideContract.Change
        Modify = True
        _criticalModif = True
    End Sub

#End Region 'Datas

End Class
