' Fills the ticket editing form from either a price-group ticket parameter or a plain ticket, in
' either single-item or multi-item mode. Each of the two initialisers picks its own icon picture
' and hides the other one. When Simple is true, it reads the first entry of ParamTickets or
' Tickets and copies each field into its control, enabling edits only when IsOwner is set.
' Otherwise it lists every selected code and switches to a bulk layout: each field's chkMult
' companion box is shown and the field itself starts disabled. Both methods read Simple, IsOwner,
' the bEnablePermissionType flags and the company UseTax setting, so these must be set before
' either runs. Option Strict Off is what lets the Object returned by IIf, and enum values, be
' assigned directly to CheckState and BoundText.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class mdiTicket
    Inherits System.Windows.Forms.Form

#Region "Init elements"

    ''' <summary>
    ''' Initialises the form for ticket parameters held in ParamTickets; in the Simple branch that
    ''' collection must hold at least one item, because index 1 is read.
    ''' </summary>
    Private Sub InitParamTicketItem()
        ' Only one of the two header pictures stays visible; this path shows picPT, and
        ' InitTicketItem does the reverse.
        picTicket.Visible = False

        picPT.BackColor = System.Drawing.SystemColors.Control
        ' The form icon is built from the visible picture's image, so the icon matches the kind of
        ' item being edited.
        Me.Icon = GUI.GGUI.ConvertImageToIcon(picPT.Image)

        cmdNamesManager.Visible = False

        ' The used-for-stock flag is not edited for ticket parameters, so it is both disabled and
        ' hidden; InitTicketItem binds it instead.
        chkUsedForStock.Enabled = False
        chkUsedForStock.Visible = False

        ' Inside this branch Simple is true, so every "IsOwner And Simple" below reduces to
        ' IsOwner: only owners may edit.
        If Simple Then
            ' Get the item defined by the selection
            Dim ParamTicket As GData.GParamTicket = ParamTickets.Item(1)

            ' Str puts a leading space before a non-negative number and Trim removes it, so code X
            ' with MinUnit 5 shows as "X5".
            lblCodeValue.Text = ParamTicket.Ticket_Code.Value & VB.Trim(Str(ParamTicket.Ticket_MinUnit))
            lblvalMinUnit.Text = ParamTicket.PriceGroup_Code.Value

            lblCompanyCode.Text = ParamTicket.Ticket_CompanyCode.Value

            ' These flags are only ever switched on here, never off, so an unchecked display
            ' depends on the box starting unchecked.
            If ParamTicket.DefaultPrice.Value = True Then chkDefaultPrice.CheckState = System.Windows.Forms.CheckState.Checked
            If ParamTicket.ProrataPrice.Value = True Then chkProrataPrice.CheckState = System.Windows.Forms.CheckState.Checked
            If ParamTicket.Discount.Value = True Then chkDiscount.CheckState = System.Windows.Forms.CheckState.Checked
            chkDefaultPrice.Enabled = IsOwner And Simple
            chkProrataPrice.Enabled = IsOwner And Simple
            chkDiscount.Enabled = IsOwner And Simple

            ' Tax is chosen by code plus company suffix, so entries with the same code from
            ' different companies stay distinct.
            GComboTax.SelectItemByCodeAndSuffix(ParamTicket.TaxCode.Value, ParamTicket.Tax_CompanyCode.Value)
            ' Tax editing needs ownership and also needs the company to use tax; with UseTax false
            ' the combo stays locked even for an owner.
            GComboTax.GEnabled = (IsOwner And Simple) And GGlobal.UI.Company.UseTax.Value

            'Init Price Mode
            If ParamTicket.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMAutomaticPrice Then
                ' If PriceMode matches none of the three modes, no price option is checked.
                optAutoPrice.Checked = True
            ElseIf ParamTicket.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMManualPrice Then
                optManualPrice.Checked = True
            ElseIf ParamTicket.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMManualUnit Then
                optManualUnit.Checked = True
            End If

            optAutoPrice.Enabled = IsOwner And Simple
            optManualPrice.Enabled = IsOwner And Simple
            optManualUnit.Enabled = IsOwner And Simple

            'Set Calendar
            If ParamTicket.Calendar_Code.Value <> "" Then
                ' Here the calendar is chosen by writing its code into the combo text, with no
                ' company suffix; InitTicketItem uses SelectItemByCodeAndSuffix instead.
                GComboCalendar.Text = ParamTicket.Calendar_Code.Value
                ' The sale validity rule is only loaded when a calendar code exists, so an empty
                ' code leaves the rule combo as it was.
                GEcmbSaleValidityRule.BoundText = CStr(ParamTicket.SaleValidityRule) 'Sale Validity Rule
            End If

            GComboCalendar.GEnabled = (IsOwner And Simple)
            GEcmbSaleValidityRule.Enabled = (IsOwner And Simple)

            'Set Valid attribute
            If ParamTicket.Valid.Value = True Then chkValid.CheckState = System.Windows.Forms.CheckState.Checked
            ' Each attribute below follows one pattern: load the stored flag, then gate editing on
            ' ownership.
            chkValid.Enabled = IsOwner And Simple

            'Set Tomorrow Sale Allowed attribute
            If ParamTicket.TomorrowSaleAllowed.Value = True Then chkTomorrowSaleAllowed.Checked = True
            chkTomorrowSaleAllowed.Enabled = IsOwner And Simple

            'Set Deposit Required attribute
            If ParamTicket.DepositRequired.Value = True Then chkDepositRequired.Checked = True
            chkDepositRequired.Enabled = IsOwner And Simple

            If ParamTicket.Printable.Value = True Then chkPrintable.CheckState = System.Windows.Forms.CheckState.Checked
            If ParamTicket.Duplicate.Value = True Then chkDuplicate.CheckState = System.Windows.Forms.CheckState.Checked

            chkPrintable.Enabled = IsOwner And Simple
            chkDuplicate.Enabled = IsOwner And Simple

            ' An empty duplicate printing format code skips selection, leaving the combo without a
            ' choice.
            If ParamTicket.DuplicatePrintingFormat_Code.Value <> "" Then
                GComboDuplicatePrintingFormat.SelectItemByCodeAndSuffix(ParamTicket.DuplicatePrintingFormat_Code.Value, ParamTicket.DuplicatePrintingFormat_CompanyCode.Value)
            End If
            GComboDuplicatePrintingFormat.GEnabled = IsOwner And Simple

            ' The C-prefixed flags (CRetraining, CDuplicate) fill their own checkboxes, separate
            ' from the plain Printable and Duplicate pair above.
            If ParamTicket.CRetraining.Value = True Then chkRetraining.CheckState = System.Windows.Forms.CheckState.Checked
            If ParamTicket.CDuplicate.Value = True Then chkCDuplicate.CheckState = System.Windows.Forms.CheckState.Checked

            chkRetraining.Enabled = IsOwner And Simple
            chkCDuplicate.Enabled = IsOwner And Simple

            'B2C Required
            chkB2CRequired.CheckState = IIf(ParamTicket.B2CRequired.Value = True, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)

            ' Unlike the flags above, B2C Required is assigned in both directions through IIf, so
            ' a false value clears the box explicitly.
            chkB2CRequired.Enabled = IsOwner And Simple

            ' The enum value is used directly as a list index, so the order of cmbCalculMode's
            ' items must match the numeric values of EValidityDateMode.
            cmbCalculMode.SelectedIndex = ParamTicket.ValidityDateType

            ' Both paylater type combos are bound before their contract combos, because the
            ' enabling lines further down read these BoundText values back.
            GEcmbPaylaterContractOverType.BoundText = ParamTicket.PaylaterContractOver_Type 'Paylater contract over type
            GEcmbPaylaterContractRefundType.BoundText = ParamTicket.PaylaterContractRefund_Type 'Paylater contract refund type

            ' A contract is selected only when a paylater type is set; with type None the contract
            ' combo keeps no selection.
            If ParamTicket.PaylaterContractOver_Type <> GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone Then
                gcmbPaylaterContractOver.SelectItemByCodeAndSuffix(ParamTicket.PaylaterContractOver_Code.Value, ParamTicket.PaylaterContractOver_CompanyCode.Value)
            End If

            If ParamTicket.PaylaterContractRefund_Type <> GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone Then
                gcmbPaylaterContractRefund.SelectItemByCodeAndSuffix(ParamTicket.PaylaterContractRefund_Code.Value, ParamTicket.PaylaterContractRefund_CompanyCode.Value)
            End If

            ' Only the inputs that belong to the stored validity mode get filled; the None and
            ' Unit modes load nothing.
            Select Case ParamTicket.ValidityDateType
                Case GData.GDeclaration.EValidityDateMode.EVDMTicket
                    ' In ticket mode, validity is a duration number plus a unit taken from
                    ' DurationUnit.
                    mskDuration.Text = CStr(ParamTicket.Duration.Value)
                    GEComboDuration.BoundText = ParamTicket.DurationUnit

                    If ParamTicket.WithoutUsage.Value = True Then chkWithoutUsage.CheckState = System.Windows.Forms.CheckState.Checked
                Case GData.GDeclaration.EValidityDateMode.EVDMFixedDate
                    ' An end-of-season ticket shows the global configuration end date and locks
                    ' the date box, because its date follows the season rather than the ticket.
                    If ParamTicket.EndSeason.Value = True Then
                        mskDate.Text = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.EndDate.DateFormatString
                        mskDate.GEnabled = False
                    Else
                        ' Otherwise the ticket's own fixed validity date is shown in the
                        ' configured date format.
                        mskDate.Text = ParamTicket.ValidityDate.DateFormatString
                    End If

                    If ParamTicket.EndSeason.Value = True Then chkEndSeason.CheckState = System.Windows.Forms.CheckState.Checked

                Case GData.GDeclaration.EValidityDateMode.EVDMReferenceList
                    ' In reference-list mode the end of validity comes from a named reference,
                    ' bound by its code.
                    GcmbRefDate.BoundText = ParamTicket.EndValidityReference_Code.Value
                Case GData.GDeclaration.EValidityDateMode.EVDMNone
                    'nop
                Case GData.GDeclaration.EValidityDateMode.EVDMUnit
                    'nop
            End Select

            ' Enabling is applied after all values are loaded, so each value is written before its
            ' control's enabled state is set.
            cmbCalculMode.Enabled = IsOwner And Simple
            GEcmbPaylaterContractOverType.GEnabled = IsOwner And Simple And bEnablePermissionTypeHS2
            ' The contract combo unlocks only for owners with the HS2 permission type and only
            ' when the type combo, bound above, does not read "0".
            gcmbPaylaterContractOver.GEnabled = IsOwner And Simple And bEnablePermissionTypeHS2 And GEcmbPaylaterContractOverType.BoundText <> CStr(0)
            GEcmbPaylaterContractRefundType.GEnabled = IsOwner And Simple And bEnablePermissionTypeHS2
            gcmbPaylaterContractRefund.GEnabled = IsOwner And Simple And bEnablePermissionTypeHS2 And GEcmbPaylaterContractRefundType.BoundText <> CStr(0)
            mskDuration.Enabled = IsOwner And Simple
            GEComboDuration.Enabled = IsOwner And Simple
            mskDate.Enabled = IsOwner And Simple
        Else 'Multiple math
            ' Multi-selection branch: no single item's values are loaded, and the form becomes a
            ' bulk editor.
            Dim oParamTicket As GData.GParamTicket

            For Each oParamTicket In ParamTickets
                ' Each entry reads price group, then ticket code with min unit, e.g. group G, code
                ' X, unit 5 gives "G / X5".
                lstCodes.Items.Add(oParamTicket.PriceGroup_Code.Value & " / " & oParamTicket.Ticket_Code.Value & VB.Trim(Str(oParamTicket.Ticket_MinUnit)))
            Next

            ' Single-item labels are hidden, and the code list replaces the single code label.
            lblMinUnit.Visible = False
            lblvalMinUnit.Visible = False
            lblCode.Visible = False
            lblCodes.Visible = True
            lblCodeValue.Visible = False
            lstCodes.Visible = True

            ' For each field the chkMult companion box is shown and the field is disabled, so
            ' nothing is editable when the form first opens.
            chkMultDefaultPrice.Visible = True
            chkDefaultPrice.Enabled = False
            chkMultProrataPrice.Visible = True
            chkProrataPrice.Enabled = False
            chkMultDiscount.Visible = True
            chkDiscount.Enabled = False
            chkMultPrice.Visible = True
            optAutoPrice.Enabled = False
            optManualPrice.Enabled = False
            optManualUnit.Enabled = False
            chkMultTaxCode.Visible = True
            GComboTax.GEnabled = False
            ' The bulk tax box can only be used when the company uses tax, which matches the
            ' single-item rule.
            chkMultTaxCode.Enabled = GGlobal.UI.Company.UseTax.Value
            chkMultPrintable.Visible = True
            chkPrintable.Enabled = False
            chkMultRetraining.Visible = True
            chkRetraining.Enabled = False
            chkMultSupport.Visible = True
            EnableSupport(False)
            chkMultCSupport.Visible = True
            EnableCSupport(False)
            chkMultValid.Visible = True
            chkValid.Enabled = False
            ' The bulk tomorrow-sale box follows the visibility of the single box, so it appears
            ' only where that option is shown at all.
            chkMultTomorrowSaleAllowed.Visible = chkTomorrowSaleAllowed.Visible
            chkTomorrowSaleAllowed.Enabled = False
            chkMultDepositRequired.Visible = True
            chkDepositRequired.Enabled = False
            chkMultLinkTicket.Visible = True
            EnabledLinkTicket(False)
            cmdAddLink.Enabled = False
            cmdDeleteLink.Enabled = False
            TDBGridLinkTicket.Enabled = (False)
            chkLinkedCancelable.Enabled = False
            chkMultMI.Visible = True
            UpgradeSupport.GUIGUIGlobal_definst.GU.SetEnabled(lstMoreInfo, False)
            ' Simple is false in this branch, so this expression is false and picInfo is hidden.
            picInfo.Visible = IsOwner And Simple
            cmdAddMoreInfo.Enabled = False
            cmdDeleteMoreInfo.Enabled = False
            ListMoreInfo.Enabled = False
            mskDate.GEnabled = False
            chkMultB2CRequired.Visible = True
            chkB2CRequired.Enabled = False
            chkMultPrint.Visible = True
            EnabledFormat(False)
            chkMultCPrint.Visible = True
            EnabledCFormat(False)
            chkMultCalendar.Visible = True
            GComboCalendar.GEnabled = False
            chkMultDuplicate.Visible = True
            chkDuplicate.Enabled = False
            chkMultDuplicatePrintingFormat.Visible = True
            GComboDuplicatePrintingFormat.GEnabled = False
            chkMultCDuplicate.Visible = True
            chkCDuplicate.Enabled = False
            cmbCalculMode.Enabled = False
            chkMultValidDate.Visible = True
            lstTicket.BackColor = System.Drawing.SystemColors.Control
            chkMultiRefundTicket.Visible = True
            GcmbRefunfdTicket.GEnabled = False
            chkReloadTicketGroup.Visible = True
            gcmbReloadTicketGroup.GEnabled = False
            chkPermissionType.Visible = True
            gcmbPermissionType.Enabled = False
            chkNumberOfUnits.Visible = True
            mskNumberOfUnits.GEnabled = False
            mskNumberOfMinuteUnits.GEnabled = False
            chkPaylaterContractOver.Visible = True
            GEcmbPaylaterContractOverType.GEnabled = False
            gcmbPaylaterContractOver.GEnabled = False
            ' Unlike the paylater-over box, the bulk paylater-refund box is hidden here.
            chkPaylaterContractRefund.Visible = False
            GEcmbPaylaterContractRefundType.GEnabled = False
            gcmbPaylaterContractRefund.GEnabled = False

            ' Deposit controls exist only when either the HS2 or the DTA permission type is
            ' active; with neither, both are hidden.
            If bEnablePermissionTypeHS2 Or bEnablePermissionTypeDTA Then
                chkDepositAllowed.Visible = True
                chkDeposit.Enabled = False
            Else
                chkDepositAllowed.Visible = False
                chkDeposit.Visible = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Initialises the form for tickets held in Tickets; the same Simple and multi split applies,
    ''' plus ticket-only fields such as label, max unit, stock flag and language labels.
    ''' </summary>
    Private Sub InitTicketItem()
        ' Mirror of InitParamTicketItem: picTicket supplies the icon and picPT is hidden.
        picPT.Visible = False

        picTicket.BackColor = System.Drawing.SystemColors.Control
        Me.Icon = GUI.GGUI.ConvertImageToIcon(picTicket.Image)

        ' Tickets.Item(1) is cast to GTicket, so the Simple path needs the first entry to be a
        ' GTicket.
        If Simple Then
            ' Get the item defined by the selection
            With CType(Tickets.Item(1), GData.GTicket)

                ' Here the code label shows the code alone; min unit has its own label, unlike the
                ' parameter form, which joins them.
                lblCodeValue.Text = .Code.Value
                lblvalMinUnit.Text = CStr(.MinUnit)
                mskMaxUnit.Text = CStr(.MaxUnit)
                lblCompanyCode.Text = .CompanyCode.Value
                mskLabel.Text = .Label.Value
                mskLabel.GEnabled = IsOwner And Simple

                'Init Default Price
                If .DefaultPrice.Value = True Then chkDefaultPrice.CheckState = System.Windows.Forms.CheckState.Checked

                'Init Prorata Price
                If .ProrataPrice.Value = True Then chkProrataPrice.CheckState = System.Windows.Forms.CheckState.Checked

                'Init Discount
                If .Discount.Value = True Then chkDiscount.CheckState = System.Windows.Forms.CheckState.Checked

                ' The stock flag is assigned directly, so it is cleared as well as set, unlike the
                ' check-only-if-true flags.
                chkUsedForStock.Checked = .UsedForStock.Value

                chkDefaultPrice.Enabled = IsOwner And Simple
                chkUsedForStock.Enabled = IsOwner And Simple
                chkProrataPrice.Enabled = IsOwner And Simple
                chkDiscount.Enabled = IsOwner And Simple

                ' Max unit and label are only editable for owners, the same gate used for every
                ' other field.
                mskMaxUnit.GEnabled = (IsOwner And Simple)

                GComboTax.GEnabled = (IsOwner And Simple) And GGlobal.UI.Company.UseTax.Value
                GComboTax.SelectItemByCodeAndSuffix(.TaxCode.Value, .Tax_CompanyCode.Value) 'Tax Code

                'Init Price Mode
                If .PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMAutomaticPrice Then
                    optAutoPrice.Checked = True
                ElseIf .PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMManualPrice Then
                    optManualPrice.Checked = True
                ElseIf .PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMManualUnit Then
                    optManualUnit.Checked = True
                End If

                optAutoPrice.Enabled = (IsOwner And Simple)
                optManualPrice.Enabled = (IsOwner And Simple)
                optManualUnit.Enabled = (IsOwner And Simple)

                'Set Calendar
                If .Calendar_Code.Value <> "" Then
                    ' The calendar is selected by code and company suffix, so the company of the
                    ' stored calendar is respected.
                    GComboCalendar.SelectItemByCodeAndSuffix(.Calendar_Code.Value, .Calendar_CompanyCode.Value)
                    GEcmbSaleValidityRule.BoundText = CStr(.SaleValidityRule)  'Sale Validity Rule
                End If

                GComboCalendar.GEnabled = (IsOwner And Simple)
                GEcmbSaleValidityRule.Enabled = (IsOwner And Simple)

                'Set Valid attribute
                If .Valid.Value = True Then chkValid.CheckState = System.Windows.Forms.CheckState.Checked
                chkValid.Enabled = IsOwner And Simple

                'Set Tomorrow Sale Allowed attribute
                If .TomorrowSaleAllowed.Value = True Then chkTomorrowSaleAllowed.Checked = True
                chkTomorrowSaleAllowed.Enabled = IsOwner And Simple

                'Set Deposit Required attribute
                If .DepositRequired.Value = True Then chkDepositRequired.Checked = True
                chkDepositRequired.Enabled = IsOwner And Simple

                'B2C Required
                chkB2CRequired.CheckState = IIf(.B2CRequired.Value = True, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
                chkB2CRequired.Enabled = IsOwner And Simple

                'Linked cancelable
                chkLinkedCancelable.CheckState = IIf(.LinkedCancelable.Value = True, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
                chkLinkedCancelable.Enabled = IsOwner And Simple

                'Set printable attribute
                If .Printable.Value = True Then chkPrintable.CheckState = System.Windows.Forms.CheckState.Checked
                If .Duplicate.Value = True Then chkDuplicate.CheckState = System.Windows.Forms.CheckState.Checked
                chkPrintable.Enabled = IsOwner And Simple
                chkDuplicate.Enabled = IsOwner And Simple
                If .DuplicatePrintingFormat_Code.Value <> "" Then
                    GComboDuplicatePrintingFormat.SelectItemByCodeAndSuffix(.DuplicatePrintingFormat_Code.Value, .DuplicatePrintingFormat_CompanyCode.Value)
                End If
                GComboDuplicatePrintingFormat.GEnabled = IsOwner And Simple

                'Set status of retraining in front of deduction
                If .CRetraining.Value = True Then chkRetraining.CheckState = System.Windows.Forms.CheckState.Checked
                chkRetraining.Enabled = IsOwner And Simple

                If .CDuplicate.Value = True Then chkCDuplicate.CheckState = System.Windows.Forms.CheckState.Checked

                chkCDuplicate.Enabled = IsOwner And Simple

                ' As in the parameter form, ValidityDateType doubles as the combo index, so the
                ' item order must follow the enum values.
                cmbCalculMode.SelectedIndex = .ValidityDateType

                GEcmbPaylaterContractOverType.BoundText = .PaylaterContractOver_Type 'Paylater contract over type
                GEcmbPaylaterContractRefundType.BoundText = .PaylaterContractRefund_Type 'Paylater contract refund type

                If .PaylaterContractOver_Type <> GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone Then
                    gcmbPaylaterContractOver.SelectItemByCodeAndSuffix(.PaylaterContractOver_Code.Value, .PaylaterContractOver_CompanyCode.Value)
                End If

                If .PaylaterContractRefund_Type <> GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone Then
                    gcmbPaylaterContractRefund.SelectItemByCodeAndSuffix(.PaylaterContractRefund_Code.Value, .PaylaterContractRefund_CompanyCode.Value)
                End If

                ' Same per-mode loading as the parameter form: ticket duration, fixed or
                ' season-end date, reference list, or nothing.
                Select Case .ValidityDateType
                    Case GData.GDeclaration.EValidityDateMode.EVDMTicket
                        mskDuration.Text = CStr(.Duration.Value)
                        GEComboDuration.BoundText = .DurationUnit

                        If .WithoutUsage.Value = True Then chkWithoutUsage.CheckState = System.Windows.Forms.CheckState.Checked
                    Case GData.GDeclaration.EValidityDateMode.EVDMFixedDate
                        If .EndSeason.Value = True Then
                            mskDate.Text = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.EndDate.DateFormatString
                            mskDate.GEnabled = False
                        Else
                            mskDate.Text = .ValidityDate.DateFormatString
                        End If

                        If .EndSeason.Value = True Then chkEndSeason.CheckState = System.Windows.Forms.CheckState.Checked

                    Case GData.GDeclaration.EValidityDateMode.EVDMReferenceList
                        GcmbRefDate.BoundText = .EndValidityReference_Code.Value
                    Case GData.GDeclaration.EValidityDateMode.EVDMNone
                        'nop
                    Case GData.GDeclaration.EValidityDateMode.EVDMUnit
                        'nop
                End Select

                cmbCalculMode.Enabled = IsOwner And Simple
                GEcmbPaylaterContractOverType.GEnabled = IsOwner And Simple And bEnablePermissionTypeHS2
                ' The contract combo's enabled state depends on the type BoundText set above, so
                ' moving these lines ahead of the binding would change the result.
                gcmbPaylaterContractOver.GEnabled = IsOwner And Simple And bEnablePermissionTypeHS2 And GEcmbPaylaterContractOverType.BoundText <> CStr(0)
                GEcmbPaylaterContractRefundType.GEnabled = IsOwner And Simple And bEnablePermissionTypeHS2
                gcmbPaylaterContractRefund.GEnabled = IsOwner And Simple And bEnablePermissionTypeHS2 And GEcmbPaylaterContractRefundType.BoundText <> CStr(0)

                mskDuration.Enabled = IsOwner And Simple
                GEComboDuration.Enabled = IsOwner And Simple
                mskDate.Enabled = IsOwner And Simple

                ' Loads every language label for this ticket, keyed by company code, code and min
                ' unit, into LanguageLabels for use elsewhere in the form.
                LanguageLabels = GData.GTicket.FindAllLabels(Tickets.Item(1).CompanyCode, Tickets.Item(1).Code, Tickets.Item(1).MinUnit)

            End With
        Else 'Multiple

            Dim oTicket As GData.GTicket

            ' Each selected ticket is listed as code, a space, then min unit, e.g. "X 5".
            For Each oTicket In Tickets
                lstCodes.Items.Add(oTicket.Code.Value & " " & CStr(oTicket.MinUnit))
            Next

            ' Max unit and label are per-ticket values, so they are hidden entirely in bulk mode
            ' rather than given a chkMult box.
            lblMaxUnit.Visible = False
            mskMaxUnit.Visible = False
            lblLabel.Visible = False
            mskLabel.Visible = False
            lblMinUnit.Visible = False
            lblvalMinUnit.Visible = False
            lblCode.Visible = False
            lblCodes.Visible = True
            lblCodeValue.Visible = False
            lstCodes.Visible = True

            chkMultDefaultPrice.Visible = True
            chkDefaultPrice.Enabled = False
            ' The stock flag has no bulk companion box; it is only disabled.
            chkUsedForStock.Enabled = False
            chkMultDuplicate.Visible = True
            chkDuplicate.Enabled = False
            chkMultDuplicatePrintingFormat.Visible = True
            GComboDuplicatePrintingFormat.GEnabled = False
            chkMultCDuplicate.Visible = True
            chkCDuplicate.Enabled = False
            chkMultProrataPrice.Visible = True
            chkProrataPrice.Enabled = False
            chkMultDiscount.Visible = True
            chkDiscount.Enabled = False
            chkMultPrice.Visible = True
            optAutoPrice.Enabled = False
            optManualPrice.Enabled = False
            optManualUnit.Enabled = False
            chkMultTaxCode.Visible = True
            GComboTax.GEnabled = False
            ' Bulk tax editing stays tied to the company's UseTax setting.
            chkMultTaxCode.Enabled = GGlobal.UI.Company.UseTax.Value
            chkMultPrintable.Visible = True
            chkPrintable.Enabled = False
            chkMultRetraining.Visible = True
            chkRetraining.Enabled = False
            chkMultSupport.Visible = True
            EnableSupport(False)
            EnabledFormat(False)
            chkMultCSupport.Visible = True
            EnableCSupport(False)
            EnabledCFormat(False)
            chkMultValid.Visible = True
            chkValid.Enabled = False
            ' The bulk tomorrow-sale box mirrors the single box's visibility, as in the parameter
            ' form.
            chkMultTomorrowSaleAllowed.Visible = chkTomorrowSaleAllowed.Visible
            chkTomorrowSaleAllowed.Enabled = False
            chkMultDepositRequired.Visible = True
            chkDepositRequired.Enabled = False
            chkMultCalendar.Visible = True
            GComboCalendar.GEnabled = False
            cmbCalculMode.Enabled = False
            chkMultValidDate.Visible = True
            chkMultLinkTicket.Visible = True
            EnabledLinkTicket((False))
            cmdAddLink.Enabled = False
            cmdDeleteLink.Enabled = False
            TDBGridLinkTicket.Enabled = (False)
            chkLinkedCancelable.Enabled = False
            chkMultMI.Visible = True
            UpgradeSupport.GUIGUIGlobal_definst.GU.SetEnabled(lstMoreInfo, False)
            ' Simple is false here too, so picInfo is hidden.
            picInfo.Visible = IsOwner And Simple
            cmdAddMoreInfo.Enabled = False
            cmdDeleteMoreInfo.Enabled = False
            ListMoreInfo.Enabled = False
            chkMultB2CRequired.Visible = True
            chkB2CRequired.Enabled = False
            ' Besides the EnabledFormat calls above, the print and C-print lists and their add and
            ' delete buttons are disabled one by one.
            chkMultPrint.Visible = True
            lstPrint.Enabled = False
            ListPrint.Enabled = False
            cmdAddPrint.Enabled = False
            cmdDeletePrint.Enabled = False
            chkMultCPrint.Visible = True
            lstCPrint.Enabled = False
            ListCPrint.Enabled = False
            cmdAddCPrint.Enabled = False
            CmdDeleteCPrint.Enabled = False
            chkMultiRefundTicket.Visible = True
            GcmbRefunfdTicket.GEnabled = False
            chkReloadTicketGroup.Visible = True
            gcmbReloadTicketGroup.GEnabled = False
            chkPermissionType.Visible = True
            gcmbPermissionType.Enabled = False
            chkNumberOfUnits.Visible = True
            mskNumberOfUnits.GEnabled = False
            mskNumberOfMinuteUnits.GEnabled = False
            chkPaylaterContractOver.Visible = True
            GEcmbPaylaterContractOverType.GEnabled = False
            gcmbPaylaterContractOver.GEnabled = False
            chkPaylaterContractRefund.Visible = False
            GEcmbPaylaterContractRefundType.GEnabled = False
            gcmbPaylaterContractRefund.GEnabled = False

            ' Deposit controls follow the same rule as the parameter form: shown only with the HS2
            ' or DTA permission type active.
            If bEnablePermissionTypeHS2 Or bEnablePermissionTypeDTA Then
                chkDepositAllowed.Visible = True
                chkDeposit.Enabled = False
            Else
                chkDepositAllowed.Visible = False
                chkDeposit.Visible = False
            End If

        End If

    End Sub
#End Region

End Class
