' Saves a form's edits to one or more price-group ticket parameter records and prepares the form
' when it opens. On load, company rights decide which permission sections are shown, each selected
' ticket or parameter record is reloaded from the database into a keyed collection, and two flags
' are derived: Simple (exactly one record selected) and IsOwner (every record belongs to the
' current company with no external reference, or the cashier is an admin). Those flags then enable
' or disable most editing controls. On OK, every record in ParamTickets is updated inside one
' database transaction, and the loop stops at the first step that fails. A field is written only
' when its "multi" check box is ticked or a single record is edited, and link, info, support and
' format lists are stored only for tabs whose data was loaded.
Imports GBasic.GXString
Imports GData
Imports GBasic
Imports GReport
Imports TorvoZo.Internationalization
Imports TorvoZo.Resources
Imports TorvoZo.Resources.CashDeskServices
Imports GUI.GErrorMessage

Imports GTemplate
Imports GDevice
Imports System.Globalization
Imports GUI
Imports GStock
Imports DevExpress.XtraPrinting
Imports TorvoZo.Windows.Forms.GridControls

Partial Friend Class mdiTicket
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Registers the form in the main window's MDIs collection, using the current counter as the
    ''' key, then advances the counter so the next form gets a different key. For example, a counter
    ''' of 7 gives the key "7" and leaves 8. Str puts a leading space before positive numbers, and
    ''' Trim removes it.
    ''' </summary>
    Private Sub Form_Initialize_Renamed()
        MDIKey = Trim(Str(mdiMainForm.MDIKey))
        mdiMainForm.MDIs.Add(Me, MDIKey)
        mdiMainForm.MDIKey = mdiMainForm.MDIKey + 1
    End Sub


    '===============================================================================
    '= Method : OKForParamTicket
    '= Purpose : save the new data for a ParamTicket
    '===============================================================================
    Private Sub OKForParamTicket()
        Dim code As New GBString
        Dim suffix As New GBString
        Dim Name As New GBString
        Dim ticket As New GItem
        ' NoError holds the outcome so far: once it is False, the later store steps and Update are
        ' skipped and the loop exits. RetryFlag marks that an exception message was already shown,
        ' so the stored database error is not displayed as well.
        Dim NoError As Boolean
        Dim RetryFlag As Boolean

        'To avoid problem with cursor
        NoError = True
        mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor


        ' Called before anything is read, so pending edits in these grids are committed before the
        ' Store methods below use their data.
        TDBGridLinkTicket.UpdateData()
        ListMoreInfo.UpdateData()
        ListPrint.UpdateData()

        ' All record updates in the loop share this transaction. The final NoError flag is passed
        ' to EndTransaction, so the whole set is ended as one unit.
        GD.BeginTransaction()

        Dim o As GParamTicket
        Try
        ' Every record receives the same values from the controls. With one record (Simple), every
        ' field is written. With several, only fields whose chkMult box is ticked are written, so
        ' the other fields keep each record's own value.
        For Each o In ParamTickets
            'If the new value (or the old value if the check box isn't checked any more use) exists in the parameter

            'DefaultPrice
            If (chkMultDefaultPrice.Checked) Or (Simple) Then
                o.DefaultPrice.Value = chkDefaultPrice.Checked
            End If

            'Discount
            If (chkMultDiscount.Checked) Or (Simple) Then
                o.Discount.Value = chkDiscount.Checked
            End If

            'Calendar
            If (chkMultCalendar.Checked = True) Or (Simple) Then
                o.Calendar_Code.Value = GComboCalendar.GetSelectedCode()
                ' An empty calendar code clears the sale validity rule, the calendar company code
                ' and the type to 0 or "". Any selected calendar sets the type to 4 and takes the
                ' rule from its combo.
                If o.Calendar_Code.Value <> "" Then
                    o.SaleValidityRule = CShort(GEcmbSaleValidityRule.BoundText)
                    o.Calendar_CompanyCode.Value = GComboCalendar.GetSelectedSuffix()
                    o.Calendar_Type.Value = 4
                Else
                    o.SaleValidityRule = 0
                    o.Calendar_CompanyCode.Value = ""
                    o.Calendar_Type.Value = 0
                End If
            End If

            'Price
            If chkMultPrice.Checked = True Or Simple Then
                If optAutoPrice.Checked Then o.PriceMode = ETicketPriceMode.ETPMAutomaticPrice
                If optManualPrice.Checked Then o.PriceMode = ETicketPriceMode.ETPMManualPrice
                If optManualUnit.Checked Then o.PriceMode = ETicketPriceMode.ETPMManualUnit
                ' Manual unit pricing always clears the permission unit count. The same rule is
                ' applied again when the unit count is saved in the access control block.
                If o.PriceMode = ETicketPriceMode.ETPMManualUnit Then
                    o.PermissionNumberOfUnits.SetNull()
                End If
            End If

            'Prorata
            If (chkMultProrataPrice.Checked = True) Or (Simple) Then
                o.ProrataPrice.Value = chkProrataPrice.Checked
            End If

            'Duplicate
            If (chkMultDuplicate.Checked = True) Or (Simple) Then
                o.Duplicate.Value = chkDuplicate.Checked
            End If

            'Printable
            If (chkMultPrintable.Checked = True) Or (Simple) Then
                o.Printable.Value = chkPrintable.Checked
            End If

            'Duplicate Printing Format
            If (chkMultDuplicatePrintingFormat.Checked = True) Or (Simple) Then
                With o
                    .DuplicatePrintingFormat_Code.Value = GComboDuplicatePrintingFormat.GetSelectedCode()
                    .DuplicatePrintingFormat_CompanyCode.Value = GComboDuplicatePrintingFormat.GetSelectedSuffix()
                End With
            End If

            'Cduplicate
            If (chkMultCDuplicate.Checked = True) Or (Simple) Then
                o.CDuplicate.Value = chkCDuplicate.Checked
            End If

            'Retraining
            If (chkMultRetraining.Checked = True) Or (Simple) Then
                o.CRetraining.Value = chkRetraining.Checked
                ' Whenever the retraining flag is written, the retraining type is reset to 0.
                o.CRetrainingType = 0
            End If

            'Tax Code
            If (chkMultTaxCode.Checked = True) Or (Simple) Then
                o.TaxCode.Value = GComboTax.GetSelectedCode()
                o.Tax_CompanyCode.Value = GComboTax.GetSelectedSuffix()
            End If

            'Valid
            If (chkMultValid.Checked = True) Or (Simple) Then
                o.Valid.Value = chkValid.Checked
            End If

            'TomorrowSaleAllowed
            If (chkMultTomorrowSaleAllowed.Checked = True) Or (Simple) Then
                o.TomorrowSaleAllowed.Value = chkTomorrowSaleAllowed.Checked
            End If

            'DepositRequired
            If (chkMultDepositRequired.Checked = True) Or (Simple) Then
                o.DepositRequired.Value = chkDepositRequired.Checked
            End If

            'Validity date
            If (chkMultValidDate.Checked = True) Or (Simple) Then
                ' The mode is the combo's index, so the order of items loaded by LoadcmbCalculMode
                ' must match the EValidityDateMode values. Each mode writes only its own fields,
                ' and fields belonging to other modes are left as they were.
                o.ValidityDateType = cmbCalculMode.SelectedIndex
                Select Case (CInt(o.ValidityDateType))
                    Case EValidityDateMode.EVDMNone, EValidityDateMode.EVDMUnit
                        'Do nothing
                    Case EValidityDateMode.EVDMTicket
                        ' An empty duration keeps the stored Duration. Text that is not a number
                        ' makes CDbl throw, which the Catch below reports.
                        If mskDuration.Text <> "" Then
                            o.Duration.Value = CDbl(mskDuration.Text)
                        End If
                        o.DurationUnit = CInt(GEComboDuration.BoundText)
                        o.WithoutUsage.Value = IIf(chkWithoutUsage.CheckState = 0, False, True)
                    Case EValidityDateMode.EVDMFixedDate
                        ' The date is written only when the mask holds more than its empty pattern
                        ' and end of season is unticked. Otherwise the stored ValidityDate stays.
                        ' A partly typed date makes CDate throw, which lands in the Catch.
                        If ((Not ((Trim(mskDate.Text) = "/  /") Or (Trim(mskDate.Text) = ""))) And (chkEndSeason.CheckState = System.Windows.Forms.CheckState.Unchecked)) Then
                            o.ValidityDate.Value = CDate(mskDate.Text)
                        End If
                        o.EndSeason.Value = IIf(chkEndSeason.CheckState = 0, False, True)
                    Case EValidityDateMode.EVDMReferenceList
                        ' The company code comes from the global configuration, not from the
                        ' combo. Only the code comes from GcmbRefDate.
                        o.EndValidityReference_CompanyCode.Value = GD.GDConfig.EndValidityList_CompanyCode.Value
                        o.EndValidityReference_Code.Value = GcmbRefDate.BoundText
                End Select
            End If
            If (chkMultB2CRequired.Checked = True) Or (Simple) Then
                o.B2CRequired.Value = chkB2CRequired.Checked
            End If

            ' With the DTA right, LinkedCancelable has no multi box and is written only when a
            ' single record is edited. Without that right, it is forced to False on every record.
            If bEnablePermissionTypeDTA Then
                If Simple Then o.LinkedCancelable.Value = chkLinkedCancelable.Checked
            Else
                o.LinkedCancelable.Value = False
            End If
            'Store the LinkTickets
            If (NoError = True) And (TabLinkTicketLoaded = True) And ((chkMultLinkTicket.Checked = True) Or (Simple)) Then
                NoError = StoreLTicketLinks(o)
            End If

            'Store the MoreInfo
            If (NoError = True) And (TabMoreInfoLoaded = True) And ((chkMultMI.Checked = True) Or (Simple)) Then
                NoError = StoreMoreInfoLinks(o)
            End If

            'Store the Supports
            If ((chkMultSupport.Checked = True) Or (Simple)) And (NoError = True) And (TabPrintLoaded = True) Then
                ' Sale supports and formats both depend on TabPrintLoaded, and the cancel versions
                ' on TabCancelLoaded, each with its own multi box.
                NoError = StoreSupports(o, ETicketSupportType.ETSTSale)
            End If

            'Store the Formats
            If (chkMultPrint.Checked = True Or Simple) And (NoError = True) And (TabPrintLoaded = True) Then
                NoError = StoreFormats(o, EPFType.EPFTSale)
            End If

            'Store the CSupports
            If ((chkMultCSupport.Checked = True) Or (Simple)) And (NoError = True) And (TabCancelLoaded = True) Then
                NoError = StoreSupports(o, ETicketSupportType.ETSTCancel)
            End If

            'Store the CFormats
            If (chkMultCPrint.Checked = True Or Simple) And (NoError = True) And (TabCancelLoaded = True) Then
                NoError = StoreFormats(o, EPFType.EPFTCancel)
            End If

            ' When the access control tab was not loaded, none of the refund, reload, permission
            ' or deposit values below are touched.
            If (NoError = True) And (TabAccessControlLoaded = True) Then
                'refund ticket
                If (chkMultiRefundTicket.Checked = True) Or (Simple) Then
                    ' No selection (-1) clears the refund ticket. Otherwise the selected suffix
                    ' and code are wrapped in a GTicketCodeUsage, which supplies the company code,
                    ' code and minimum unit that are stored.
                    If GcmbRefunfdTicket.SelectedIndex = -1 Then
                        o.RefundTicket_CompanyCode.Value = ""
                        o.RefundTicket_Code.Value = ""
                        o.RefundTicket_MinUnit.Value = 0
                    Else
                        With New GBasic.GTicketCodeUsage(GcmbRefunfdTicket.GetSelectedSuffix(), CType(GcmbRefunfdTicket.GetSelectedCode(), String))
                            o.RefundTicket_CompanyCode.Value = .CompanyCode
                            o.RefundTicket_Code.Value = .Code
                            o.RefundTicket_MinUnit.Value = .Usage
                        End With
                    End If
                End If

                'Reloading
                If bEnableReload Then
                    ' chkReloadTicketGroup acts as this field's multi box. Without the reload
                    ' right, the group code is blanked on every record.
                    If CType(chkReloadTicketGroup.CheckState, System.Windows.Forms.CheckState) = System.Windows.Forms.CheckState.Checked Or Simple Then
                        If gcmbReloadTicketGroup.SelectedIndex = -1 Then
                            o.ReloadGroupTicket_Code.Value = ""
                            o.ReloadGroupTicket_CompanyCode.Value = ""
                        Else
                            o.ReloadGroupTicket_Code.Value = CStr(gcmbReloadTicketGroup.GetSelectedCode)
                            o.ReloadGroupTicket_CompanyCode.Value = gcmbReloadTicketGroup.GetSelectedSuffix
                        End If
                    End If
                Else
                    o.ReloadGroupTicket_Code.Value = ""
                End If

                'Permission
                If bEnablePermissionTypeHS2 Then
                    If CType(chkPermissionType.CheckState, System.Windows.Forms.CheckState) = System.Windows.Forms.CheckState.Checked Or Simple Then
                        ' Index 0 means None. Any other index is cast straight to
                        ' ETicketPermissionType, so the item order loaded by
                        ' LoadGcmbPermissionType must match the enum: index 2, for example, is
                        ' stored as enum value 2.
                        If gcmbPermissionType.SelectedIndex = 0 Then
                            o.PermissionType = ETicketPermissionType.ETPTNone
                        Else
                            o.PermissionType = CType(gcmbPermissionType.SelectedIndex, GData.GDeclaration.ETicketPermissionType)
                        End If
                    End If

                    ' Tested against the record's current type, which may have just been set
                    ' above, or, in multi mode with the box unticked, is the record's own type.
                    ' Only hour permissions keep pay-later contracts; any other type resets both
                    ' contracts to None with empty codes.
                    If o.PermissionType = ETicketPermissionType.ETPTHour Then
                        If CType(chkPaylaterContractOver.CheckState, System.Windows.Forms.CheckState) = System.Windows.Forms.CheckState.Checked Or Simple Then
                            o.PaylaterContractOver_Type = GetPaylaterContractOverType()
                            o.PaylaterContractOver_Code.Value = CStr(gcmbPaylaterContractOver.GetSelectedCode)
                            o.PaylaterContractOver_CompanyCode.Value = gcmbPaylaterContractOver.GetSelectedSuffix
                        End If

                        If CType(chkPaylaterContractRefund.CheckState, System.Windows.Forms.CheckState) = System.Windows.Forms.CheckState.Checked Or Simple Then
                            o.PaylaterContractRefund_Type = GetPaylaterContractRefundType()
                            o.PaylaterContractRefund_Code.Value = CStr(gcmbPaylaterContractRefund.GetSelectedCode)
                            o.PaylaterContractRefund_CompanyCode.Value = gcmbPaylaterContractRefund.GetSelectedSuffix
                        End If
                    Else
                        o.PaylaterContractOver_Type = GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone
                        o.PaylaterContractOver_Code.Value = ""
                        o.PaylaterContractOver_CompanyCode.Value = ""

                        o.PaylaterContractRefund_Type = GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone
                        o.PaylaterContractRefund_Code.Value = ""
                        o.PaylaterContractRefund_CompanyCode.Value = ""
                    End If

                    If chkNumberOfUnits.Checked Or Simple Then
                        ' GetNumberOfUnits is told whether the type is hour-based. A negative
                        ' result or manual unit pricing stores null. For example, -1 gives null,
                        ' and 5 with automatic pricing stores 5.
                        Dim v As Integer = GetNumberOfUnits(o.PermissionType = ETicketPermissionType.ETPTHour)
                        If o.PriceMode = ETicketPriceMode.ETPMManualUnit OrElse v < 0 Then
                            o.PermissionNumberOfUnits.SetNull()
                        Else
                            o.PermissionNumberOfUnits.Value = v
                        End If
                    End If

                    If CType(chkDepositAllowed.CheckState, System.Windows.Forms.CheckState) = System.Windows.Forms.CheckState.Checked Or Simple Then
                        o.DepositAllowed.Value = chkDeposit.Checked
                    End If
                Else
                    ' Without the HS2 right, every record gets type None and a null unit count.
                    o.PermissionType = ETicketPermissionType.ETPTNone

                    o.PermissionNumberOfUnits.SetNull()
                End If

                ' Lets the deposit flag be edited when only the DTA right is present. The
                ' condition is the same as in the HS2 block.
                If bEnablePermissionTypeDTA Then
                    If CType(chkDepositAllowed.CheckState, System.Windows.Forms.CheckState) = System.Windows.Forms.CheckState.Checked Or Simple Then
                        o.DepositAllowed.Value = chkDeposit.Checked
                    End If
                End If
            End If

            ' Update(False) saves the record. A False result ends the loop, and the database error
            ' is shown after the transaction ends.
            If NoError = True Then NoError = o.Update(False)

            If Not NoError Then Exit For
        Next o
        Catch ex As Exception
            ' Any exception in the loop, such as a bad number or date conversion, is shown once in
            ' a message box. The transaction is then ended with False and the form stays open.
            NoError = False
            RetryFlag = True
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        ' Reached on every path, because exceptions are caught above.
        GD.EndTransaction(NoError)

        'Back to old value for cursor
        mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default

        'Close manager if no error
        If NoError = True Then
            Modify = False
            'I have to reset the Modify false because the activate of the form need the modify and act with
            'The event change of the combox and reset the check box
            Me.Close()
        Else
            ' On failure the form stays open so the user can correct the values and press OK
            ' again.
            If Not RetryFlag Then
                Call GErrorMessage.Display(GD.Error, True, "", "", Nothing)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Order matters here: company rights are read first because they decide which controls exist
    ''' for the user. IsOwner and Simple are then derived from the selected records, controls are
    ''' enabled from them, the UpdateContext methods refresh dependent controls, and Modify is
    ''' cleared last so the control changes made during loading do not count as user edits.
    ''' </summary>
    Private Sub mdiTicket_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim d As GTicket
        Dim Found As Boolean
        d = Nothing

        ' The cashier's update right is read into AllowUpd.
        AllowUpd = GGlobal.UI.Cashier.Allow("SGDTicketUpd")

        If GGlobal.UI.Cashier.IsAdmin() Then
            chkLinkedCancelable.Visible = True
        End If

        LoadcmbCalculMode()

        'loading icon for annulation

        LoadIcon()

        ' Reloading is allowed with either of two company rights. Permission types need
        ' SHS2Control, and the DTA-only options need SDTAControl. The permission frame is visible
        ' when either of those two rights is held.
        bEnableReload = UI.Company.Allow("SHS2Control") Or UI.Company.Allow("SControlData")
        bEnablePermissionTypeHS2 = UI.Company.Allow("SHS2Control")
        bEnablePermissionTypeDTA = UI.Company.Allow("SDTAControl")

        ' The validity panels take the calculation mode frame's colour so they blend into it.
        pnlValidityFixedDate.BackColor = fraCalculMode.BackColor
        pnlValidityTicket.BackColor = fraCalculMode.BackColor
        pnlReferenceList.BackColor = fraCalculMode.BackColor

        fraReloading.Enabled = bEnableReload
        gcmbReloadTicketGroup.GEnabled = bEnableReload

        fraAccessPermissionType.Visible = bEnablePermissionTypeHS2 Or bEnablePermissionTypeDTA
        gcmbPermissionType.Enabled = bEnablePermissionTypeHS2
        mskNumberOfUnits.GEnabled = bEnablePermissionTypeHS2
        mskNumberOfMinuteUnits.GEnabled = bEnablePermissionTypeHS2

        chkDeposit.Visible = bEnablePermissionTypeHS2 Or bEnablePermissionTypeDTA

        GEcmbPaylaterContractOverType.GEnabled = bEnablePermissionTypeHS2
        gcmbPaylaterContractOver.GEnabled = bEnablePermissionTypeHS2

        GEcmbPaylaterContractRefundType.GEnabled = bEnablePermissionTypeHS2
        gcmbPaylaterContractRefund.GEnabled = bEnablePermissionTypeHS2

        chkTomorrowSaleAllowed.Visible = bEnablePermissionTypeDTA

        bUpdateLanguageLabels = False
        mdiMainForm.CenterMDI(Me)
        mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' These flags are reset so that OK skips storing these tabs until their data has been
        ' loaded.
        TabPrintLoaded = False
        TabCancelLoaded = False
        TabAccessControlLoaded = False

        'get default message
        MSupportLabel = MMessage.FindMessage(EGFormName._Ticket, 70)

        'loading Combo
        GEComboDuration.Language = GB.Language
        ' The three enum combos read their items from the message source in the user's language,
        ' filtered by a domain number. Both pay-later type combos use the same domain.
        GEComboDuration.DatabaseName = GD.MMessage.Source
        GEComboDuration.Domain = CStr(66)

        GEcmbPaylaterContractOverType.Language = GB.Language
        GEcmbPaylaterContractOverType.DatabaseName = GD.MMessage.Source
        GEcmbPaylaterContractOverType.Domain = CStr(76)

        GEcmbPaylaterContractRefundType.Language = GB.Language
        GEcmbPaylaterContractRefundType.DatabaseName = GD.MMessage.Source
        GEcmbPaylaterContractRefundType.Domain = CStr(76)

        LoadCombo()

        ' TicketOrParamTicket chooses between editing tickets (Ticks) and price-group parameter
        ' tickets (ParamTicks).
        If TicketOrParamTicket Then
            'initiate Ticket
            'Get the Tickets
            For Each d In Ticks

                ' Reloads d from the database by company, code and minimum unit. IsOwner stays
                ' True only while every record belongs to the current company and has no external
                ' reference, and it is checked even when the record is not found.
                Found = GD.FindTicket(d.CompanyCode, d.Code, d.MinUnit, d)
                IsOwner = IsOwner And (d.CompanyCode.Value = UI.Company.Code.Value) And (d.ExternalRef.Value = "")
                If Found Then
                    ' The key is company, code and MinUnit with separators. For example, "A1" with
                    ' MinUnit 3 of company 1 gives "1|A1|3". Collection.Add raises an error on a
                    ' duplicate key.
                    Tickets.Add(d, d.CompanyCode.Value & "|" & d.Code.Value & "|" & Trim(Str(d.MinUnit)))
                End If
            Next d

            ' Admins are treated as owners of any selection.
            If GGlobal.UI.Cashier.IsAdmin() Then IsOwner = True

            'Controls if only one tick is selected
            Simple = (Ticks.Count = 1)
            lblCodeValue.BackColor = System.Drawing.SystemColors.Control
            lblvalMinUnit.BackColor = System.Drawing.SystemColors.Control

            ' For a single ticket, supports are editable by the owner. A non-owner may edit them
            ' only when the ticket has an external reference and is printable. Collection indexes
            ' start at 1, so Ticks(1) is the only item.
            If Simple Then
                cmdNamesManager.Visible = True
                bEnableSupport = IsOwner
                If Not IsOwner Then
                    bEnableSupport = ((Ticks(1).ExternalRef.Value <> "") And (Ticks(1).Printable.Value))
                End If
            Else
                cmdNamesManager.Visible = False
            End If

            'Initialize the ParamTicket
            InitTicketItem()
        Else

            'Get the ParamTicket List
            Dim o As GParamTicket
            For Each o In ParamTicks

                ' Reloads the record using the price group and ticket key parts. Records that are
                ' not found are left out of ParamTickets, which means OK will not update them.
                Found = GD.FindParamTicket(o.PriceGroup_CompanyCode, o.PriceGroup_Code, o.Ticket_CompanyCode, o.Ticket_Code, o.Ticket_MinUnit, o)
                'Check if the user can modify this paramTicket
                IsOwner = IsOwner And (o.CompanyCode.Value = UI.Company.Code.Value) And (o.ExternalRef.Value = "")
                If Found Then
                    ' The key joins price group, ticket company, code and MinUnit with separators,
                    ' so the same ticket can appear once per price group.
                    ParamTickets.Add(o, o.PriceGroup_CompanyCode.Value & "|" & o.PriceGroup_Code.Value & "|" &
                        o.Ticket_CompanyCode.Value & "|" & o.Ticket_Code.Value & "|" & Trim(Str(o.Ticket_MinUnit)))
                End If
            Next o

            If GGlobal.UI.Cashier.IsAdmin() Then IsOwner = True

            ' Simple counts the selected records, not only the ones found, so a record that was
            ' not found still counts toward the total.
            Simple = (ParamTicks.Count = 1)

            If Simple Then
                'Check if the user can update the support and print format
                bEnableSupport = IsOwner
                If Not IsOwner Then
                    With CType(ParamTicks(1), GParamTicket)
                        bEnableSupport = ((.ExternalRef.Value <> "") And (.Printable.Value))
                    End With
                End If
            End If

            ' Parameter tickets have no maximum unit or label to edit, so these fields are hidden.
            With mskMaxUnit
                .Visible = False
            End With
            With mskLabel
                .Visible = False
            End With
            lblLabel.Visible = False
            lblMaxUnit.Visible = False

            'Initialize the ParamTicket
            InitParamTicketItem()
        End If

        ' The owning company's labels are shown only when the user is not the owner.
        lblCompany.Visible = Not IsOwner
        lblCompanyCode.Visible = Not IsOwner

        'Initiate the Errors Messages
        LoadMessage()

        picInfo.BackColor = System.Drawing.SystemColors.Control

        'Permision to link Ticket and update values of CDuplicate, CRetraining, supports and formats
        Call EnabledLinkTicket(IsOwner And Simple)
        ' Add buttons also need an item selected in their source list.
        cmdAddLink.Enabled = IsOwner And Simple And Not lstTicket.SelectedIndex = -1
        cmdDeleteLink.Enabled = IsOwner And Simple

        TDBGridLinkTicket.Enabled = IsOwner And Simple

        chkLinkedCancelable.Enabled = IsOwner And Simple

        GUIGUIGlobal_definst.GU.SetEnabled(lstMoreInfo, IsOwner And Simple)
        picInfo.Visible = IsOwner And Simple
        cmdAddMoreInfo.Enabled = IsOwner And Simple And Not lstMoreInfo.SelectedIndex = -1
        cmdDeleteMoreInfo.Enabled = IsOwner And Simple
        ListMoreInfo.Enabled = IsOwner And Simple

        mskNumberOfUnits.GEnabled = IsOwner And Simple
        mskNumberOfMinuteUnits.GEnabled = IsOwner And Simple
        chkDeposit.Enabled = IsOwner And Simple
        GcmbRefunfdTicket.GEnabled = IsOwner And Simple
        gcmbReloadTicketGroup.GEnabled = IsOwner And Simple

        gcmbPermissionType.Enabled = IsOwner And Simple
        GEcmbPaylaterContractOverType.GEnabled = IsOwner And Simple And bEnablePermissionTypeHS2
        ' A pay-later contract combo is enabled only when its type combo's bound value is not "0".
        gcmbPaylaterContractOver.GEnabled = IsOwner And Simple And bEnablePermissionTypeHS2 And (GEcmbPaylaterContractOverType.BoundText <> CStr(0))

        GEcmbPaylaterContractRefundType.GEnabled = IsOwner And Simple And bEnablePermissionTypeHS2 And bEnablePermissionTypeHS2
        gcmbPaylaterContractRefund.GEnabled = IsOwner And Simple And bEnablePermissionTypeHS2 And (GEcmbPaylaterContractRefundType.BoundText <> CStr(0))

        'update access to buttons
        chkCDuplicate.Enabled = IsOwner And Simple
        chkRetraining.Enabled = IsOwner And Simple

        'update access to LSupports and LTickets
        lstSupportAll.Enabled = IsOwner And Simple
        lstSupportIn.Enabled = IsOwner And Simple
        ListPrint.Enabled = IsOwner And Simple
        lstPrint.Enabled = IsOwner And Simple
        lstCSupportAll.Enabled = IsOwner And Simple
        lstCSupportIn.Enabled = IsOwner And Simple
        ListCPrint.Enabled = IsOwner And Simple
        lstCPrint.Enabled = IsOwner And Simple

        cmdAddCSupport.Enabled = IsOwner And Simple
        cmdDelCSupport.Enabled = IsOwner And Simple
        cmdAddCPrint.Enabled = IsOwner And Simple
        CmdDeleteCPrint.Enabled = IsOwner And Simple

        ListPrint.Enabled = IsOwner And Simple
        lstPrint.Enabled = IsOwner And Simple
        cmdAddSupport.Enabled = IsOwner And Simple
        cmdDelSupport.Enabled = IsOwner And Simple
        cmdAddPrint.Enabled = IsOwner And Simple
        cmdDeletePrint.Enabled = IsOwner And Simple

        ' For non-owners, the lists are greyed to match their disabled state.
        If Not IsOwner Then
            With lstTicket
                .BackColor = System.Drawing.SystemColors.Control
            End With

            With lstMoreInfo
                .BackColor = System.Drawing.SystemColors.Control
            End With

            With lstSupportAll
                .BackColor = System.Drawing.SystemColors.Control
            End With

            With lstSupportIn
                .BackColor = System.Drawing.SystemColors.Control
            End With

            With lstPrint
                .BackColor = System.Drawing.SystemColors.Control
            End With

            With lstCSupportAll
                .BackColor = System.Drawing.SystemColors.Control
            End With

            With lstCSupportIn
                .BackColor = System.Drawing.SystemColors.Control
            End With

            With lstCPrint
                .BackColor = System.Drawing.SystemColors.Control
            End With
        End If

        ' Fills the permission type combo, whose item order the save casts directly to
        ' ETicketPermissionType.
        LoadGcmbPermissionType()

        ' These methods refresh the dependent controls from the values that were just loaded.
        UpdateContext()
        UpdateContextEdit()

        UpdateContextRetraining()

        UpdateContextPaylaterContractOver()
        UpdateContextPaylaterContractRefund()

        ' Cleared after all setup so that OK and closing see no pending user edits yet.
        Modify = False

        ' Hidden here, yet in single-record mode the save still writes chkDiscount's state to
        ' Discount.
        chkMultDiscount.Visible = False
        chkDiscount.Visible = False

        Me.WindowState = FormWindowState.Maximized

        ' The form always opens on the first tab.
        SSTab1.SelectedIndex = 0

        mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
    End Sub


End Class
