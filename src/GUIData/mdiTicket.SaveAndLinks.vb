' Saves the ticket editor's changes and maintains the grids of linked tickets, more-info items and
' print formats. Each delete handler asks for confirmation, lowers its row counter, removes the
' bookmarked row from the backing array, moves the selection up one row and disables its button
' once the grid is empty. cmdOk_Click writes the form's values onto each ticket in Tickets inside
' one data transaction, then rewrites each ticket's link tables through the Store helpers and
' stops at the first failure. The helper functions accept a GTicket or a GParamTicket and return
' False for any other object, so the same link-saving code can serve both.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports GUI.GErrorHandler
Imports GUI.GTranslation
Imports VB = Microsoft.VisualBasic
Imports GUI.Fc_Tools
Imports GUI.GUICustomHandler
Imports GUI.GTicketFunctions

Partial Friend Class mdiTicket
    Inherits System.Windows.Forms.Form
#Region "Windows Event Procedures"

    ''' <summary>
    ''' Deletes the selected row of the cancel print-format grid after the user confirms. Any
    ''' runtime error jumps to ErrHandler at the end of the handler, so no message is shown and the
    ''' counter and array stay as they were when the error occurred.
    ''' </summary>
    Private Sub cmdDeleteCPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDeleteCPrint.Click
        On Error GoTo ErrHandler
        Dim ss As Integer
        Dim ArrayValue, Value2 As String
        Dim ArrayValue4 As String
        Dim ArrayValue3 As String
        ss = ListCPrint.Bookmark
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            Modify = True
            ' The bookmark is read again after the confirmation dialog, and this second value is
            ' the row index used for the delete and the reselection.
            ss = ListCPrint.Bookmark
            ArrayValue = ListCPrint.Columns(3).Text
            Value2 = ListCPrint.Columns(2).Text
            ArrayValue3 = ListCPrint.Columns(0).Text
            ArrayValue4 = ListCPrint.Columns(4).Text
            ' The counter drops before the array delete, so from here on NbrCPrint is the number
            ' of rows that will remain.
            NbrCPrint = NbrCPrint - 1
            ' Pending grid edits are committed only when at least one row will remain; removing
            ' the last row skips the commit.
            If NbrCPrint <> 0 Then
                ListCPrint.UpdateData()
            End If
            ' Removes the row at the bookmark position from the array that backs the grid.
            ArrayCPrint.Delete(1, ss)
            If NbrCPrint > 0 Then
                ' Selection moves to the row above the deleted one, or to row 0 when the first row
                ' was removed. For example, deleting row 3 of 5 leaves 4 rows with row 2 selected.
                If ss > 0 Then
                    ListCPrint.Bookmark = ss - 1
                Else
                    ListCPrint.Bookmark = 0
                End If
            End If
            ListCPrint.Refresh()
            ' Rebuilds lstCPrint from the remaining count and array after the row is gone.
            LoadLstPF(lstCPrint, NbrCPrint, ArrayCPrint)
            If NbrCPrint = 0 Then
                CmdDeleteCPrint.Enabled = False
            End If
        End If
ErrHandler:
    End Sub

    ''' <summary>
    ''' Deletes the selected linked ticket, following the same confirm, decrement, delete and
    ''' reselect steps as the print-format handlers.
    ''' </summary>
    Private Sub cmdDeleteLink_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteLink.Click
        On Error GoTo ErrHandler
        Dim ss As Integer

        ss = TDBGridLinkTicket.Bookmark
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            Modify = True
            ss = TDBGridLinkTicket.Bookmark
            ' Decremented before the delete, so a value of zero below means the last link was
            ' removed.
            NbrLinkTicket = NbrLinkTicket - 1
            If NbrLinkTicket <> 0 Then
                TDBGridLinkTicket.UpdateData()
            End If
            ArrayLinkTicket.Delete(1, ss)

            If NbrLinkTicket > 0 Then
                If ss > 0 Then
                    TDBGridLinkTicket.Bookmark = ss - 1
                Else
                    TDBGridLinkTicket.Bookmark = 0
                End If
            End If
            TDBGridLinkTicket.Refresh()
            ' Rebuilds the ticket list from the remaining links.
            LoadListTicket()
            ' Once no links remain, chkLinkedCancelable is disabled. Under DTA permissions it is
            ' first set to checked, and that is the value cmdOk_Click saves to LinkedCancelable
            ' when a single ticket is edited.
            If NbrLinkTicket = 0 Then
                cmdDeleteLink.Enabled = False
                If bEnablePermissionTypeDTA Then
                    chkLinkedCancelable.Checked = True
                End If
                chkLinkedCancelable.Enabled = False
            End If
        End If
ErrHandler:


    End Sub

    ''' <summary>
    ''' Deletes the selected more-info row and puts that item back into lstMoreInfo, then renumbers
    ''' the display order of the rows that remain.
    ''' </summary>
    Private Sub cmdDeleteMoreInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteMoreInfo.Click
        Dim pp As Integer
        Dim NewItem As New GBasic.GItem

        On Error GoTo ErrHandler
        pp = ListMoreInfo.Bookmark
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            pp = ListMoreInfo.Bookmark
            ' The deleted row's code (column 0), suffix (column 1) and label (column 9) are copied
            ' before the delete, because the row no longer exists afterwards.
            NewItem.Code = ListMoreInfo.Columns(0).Text
            NewItem.Label = ListMoreInfo.Columns(9).Text
            NewItem.Suffix = ListMoreInfo.Columns(1).Text
            NbrMoreInfo = NbrMoreInfo - 1
            If NbrMoreInfo <> 0 Then
                ListMoreInfo.UpdateData()
            End If
            ArrayMoreInfo.Delete(1, pp)
            If NbrMoreInfo > 0 Then
                If pp > 0 Then
                    ListMoreInfo.Bookmark = pp - 1
                Else
                    ListMoreInfo.Bookmark = 0
                End If
            End If
            ListMoreInfo.Refresh()
            ' Returns the removed item to lstMoreInfo so it can be chosen again.
            lstMoreInfo.Items.Add(NewItem)
            If NbrMoreInfo = 0 Then
                cmdDeleteMoreInfo.Enabled = False
            End If
        End If
        ' Column 6 is rewritten to 1..NbrMoreInfo, the same column that StoreMoreInfoLinks saves
        ' as the order. For example, rows ordered 1,2,3 with the first one deleted become 1,2.
        ' This block also runs when the user answers No.
        If NbrMoreInfo > 0 Then
            For index As Integer = 0 To NbrMoreInfo - 1
                ArrayMoreInfo.Value(index, 6) = index + 1
            Next
            ListMoreInfo.UpdateData()
            ListMoreInfo.Refresh()
        End If
ErrHandler:

    End Sub

    ''' <summary>
    ''' Deletes the selected sale print-format row, using the same steps as cmdDeleteCPrint_Click
    ''' but on ListPrint, NbrPrint and ArrayPrint.
    ''' </summary>
    Private Sub cmdDeletePrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeletePrint.Click
        On Error GoTo ErrHandler
        Dim ss As Integer
        Dim ArrayValue, Value2 As String
        Dim ArrayValue4 As String
        Dim ArrayValue3 As String
        ss = ListPrint.Bookmark
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            Modify = True
            ss = ListPrint.Bookmark
            ArrayValue = ListPrint.Columns(3).Text
            Value2 = ListPrint.Columns(2).Text
            ArrayValue3 = ListPrint.Columns(0).Text
            ArrayValue4 = ListPrint.Columns(4).Text
            NbrPrint = NbrPrint - 1
            If NbrPrint <> 0 Then
                ListPrint.UpdateData()
            End If
            ArrayPrint.Delete(1, ss)
            If NbrPrint > 0 Then
                If ss > 0 Then
                    ListPrint.Bookmark = ss - 1
                Else
                    ListPrint.Bookmark = 0
                End If
            End If
            ListPrint.Refresh()
            ' Rebuilds lstPrint from the remaining sale print rows.
            LoadLstPF(lstPrint, NbrPrint, ArrayPrint)

            If NbrPrint = 0 Then
                cmdDeletePrint.Enabled = False
            End If
        End If
ErrHandler:
    End Sub

    ''' <summary>
    ''' Opens the ticket help page and passes the form's window handle along with it.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_Ticket.htm")
    End Sub

    ''' <summary>
    ''' Saves the form. Each ticket receives a field only when Simple is set or when that field's
    ''' matching check box is ticked. The link stores and the final Update run only while NoError
    ''' stays True. An exception is caught, its message is shown and the save is marked failed. The
    ''' form closes with OK only when everything succeeded.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim ErrorDetected As Boolean
        Dim UserCode As New GBasic.GBString
        Dim RangeCode As New GBasic.GBString
        Dim BasicGroupCode As New GBasic.GBString
        Dim DefaultValue, NoError As Boolean
        Dim tmpCodeAndCompany As GBasic.GTicketCodeUsage
        Dim NewItem As New GBasic.GItem
        NoError = True

        ' When TicketOrParamTicket is False the save is handed to OKForParamTicket and nothing
        ' below runs.
        If TicketOrParamTicket = False Then
            OKForParamTicket()
        Else
            mdiMainForm.Cursor = Cursors.WaitCursor
            ' Pending edits in these grids are committed to their arrays before the Store helpers
            ' read those arrays.
            TDBGridLinkTicket.UpdateData()
            ListMoreInfo.UpdateData()
            ListPrint.UpdateData()
            ' One transaction covers every ticket. EndTransaction is called after the Try block
            ' with NoError, whether the loop finished, stopped early or threw.
            UpgradeSupport.GDataGDGlobal_definst.GD.BeginTransaction()
            Try
            Dim t As GData.GTicket
            ' With Simple set, every field is written. Otherwise only fields whose box is ticked
            ' are written, so unticked fields keep each ticket's own stored value.
            For Each t In Tickets
                If Simple Then
                    t.Label.Value = mskLabel.Text
                End If


                If Simple Then
                    ' CShort throws on an empty or non-numeric entry, which sends control to the
                    ' Catch block below.
                    t.MaxUnit = CShort(mskMaxUnit.Text)
                End If
                If (chkMultDefaultPrice.Checked = True) Or Simple Then
                    t.DefaultPrice.Value = chkDefaultPrice.Checked
                End If
                If Simple Then
                    t.UsedForStock.Value = chkUsedForStock.Checked
                End If
                If (chkMultDiscount.Checked = True) Or Simple Then
                    t.Discount.Value = chkDiscount.Checked
                End If
                If (chkMultCalendar.Checked = True) Or Simple Then
                    t.Calendar_Code.Value = GComboCalendar.GetSelectedCode
                    ' A selected calendar also takes the sale validity rule and company from the
                    ' form. An empty code resets company, calendar type and rule to none, so
                    ' values from a previous calendar don't remain.
                    If t.Calendar_Code.Value <> "" Then
                        t.SaleValidityRule = CShort(GEcmbSaleValidityRule.BoundText)
                        t.Calendar_CompanyCode.Value = GComboCalendar.GetSelectedSuffix
                        t.Calendar_Type.Value = GData.GDeclaration.ECalendarType.CalendarDefault
                    Else
                        t.Calendar_CompanyCode.Value = ""
                        t.Calendar_Type.Value = GData.GDeclaration.ECalendarType.ECATNone
                        t.SaleValidityRule = GData.GDeclaration.ESaleValidityRule.ESVRNone
                    End If
                End If
                If (chkMultPrice.Checked = True) Or Simple Then
                    ' The option buttons map to price modes, and manual unit means no price mode.
                    ' With no price mode the permission unit count is set to null.
                    If optManualUnit.Checked = True Then
                        t.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMNone
                    End If
                    If optAutoPrice.Checked = True Then
                        t.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMAutomaticPrice
                    End If
                    If optManualPrice.Checked = True Then
                        t.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMManualPrice
                    End If
                    If t.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMNone Then
                        t.PermissionNumberOfUnits.SetNull()
                    End If

                End If

                If (chkMultProrataPrice.Checked = True) Or Simple Then
                    t.ProrataPrice.Value = chkProrataPrice.Checked
                End If
                If (chkMultPrintable.Checked = True) Or Simple Then
                    t.Printable.Value = chkPrintable.Checked
                End If
                If (chkMultDuplicate.Checked = True) Or Simple Then
                    t.Duplicate.Value = chkDuplicate.Checked
                End If
                If (chkMultDuplicatePrintingFormat.Checked = True) Or Simple Then
                    t.DuplicatePrintingFormat_Code.Value = GComboDuplicatePrintingFormat.GetSelectedCode
                    t.DuplicatePrintingFormat_CompanyCode.Value = GComboDuplicatePrintingFormat.GetSelectedSuffix
                End If
                If (chkMultRetraining.Checked = True) Or Simple Then
                    ' The retraining type is reset to Undefined every time the retraining flag is
                    ' written.
                    t.CRetraining.Value = chkRetraining.CheckState = CheckState.Checked
                    t.CRetrainingType = GData.GDeclaration.ERetrainingType.Undefined
                End If
                If (chkMultCDuplicate.Checked = True) Or Simple Then
                    t.CDuplicate.Value = chkCDuplicate.Checked
                End If
                If (chkMultTaxCode.Checked = True) Or Simple Then
                    t.TaxCode.Value = GComboTax.GetSelectedCode
                    t.Tax_CompanyCode.Value = GComboTax.GetSelectedSuffix
                End If
                If (chkMultValid.Checked = True) Or Simple Then
                    t.Valid.Value = chkValid.Checked
                End If
                If (chkMultTomorrowSaleAllowed.Checked = True) Or Simple Then
                    t.TomorrowSaleAllowed.Value = chkTomorrowSaleAllowed.Checked
                End If
                If (chkMultDepositRequired.Checked = True) Or Simple Then
                    t.DepositRequired.Value = chkDepositRequired.Checked
                End If


                If (chkMultValidDate.Checked = True) Or Simple Then
                    ' The combo index is stored as the validity-date mode, so the combo's item
                    ' order must match EValidityDateMode.
                    t.ValidityDateType = cmbCalculMode.SelectedIndex
                    ' Only the fields of the chosen mode are written, and fields belonging to
                    ' other modes keep their stored values. The None and Unit modes write nothing
                    ' more.
                    Select Case t.ValidityDateType
                        Case GData.GDeclaration.EValidityDateMode.EVDMNone, GData.GDeclaration.EValidityDateMode.EVDMUnit
                        Case GData.GDeclaration.EValidityDateMode.EVDMTicket

                            ' An empty duration leaves the stored duration unchanged, while the
                            ' unit and the without-usage flag are always written.
                            If Trim(mskDuration.Text) <> "" Then
                                t.Duration.Value = CDbl(mskDuration.Text)
                            End If
                            t.DurationUnit = CInt(GEComboDuration.BoundText)
                            t.WithoutUsage.Value = IIf(chkWithoutUsage.CheckState = CheckState.Unchecked, False, True)
                        Case GData.GDeclaration.EValidityDateMode.EVDMFixedDate
                            ' A date is stored only when the mask holds more than its empty
                            ' pattern and end of season is unticked. For example, "  /  /    "
                            ' trims to "/  /" and is skipped. A partly filled date makes CDate
                            ' throw into the Catch block.
                            If (Trim(mskDate.Text) <> "/  /" And Trim(mskDate.Text) <> "") And (chkEndSeason.CheckState = CheckState.Unchecked) Then
                                t.ValidityDate.Value = CDate(mskDate.Text)
                            End If
                            t.EndSeason.Value = IIf(chkEndSeason.CheckState = CheckState.Unchecked, False, True)
                        Case GData.GDeclaration.EValidityDateMode.EVDMReferenceList
                            ' The reference list's company comes from the global configuration,
                            ' and only its code comes from the combo.
                            t.EndValidityReference_CompanyCode.Value = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.EndValidityList_CompanyCode.Value
                            t.EndValidityReference_Code.Value = GcmbRefDate.BoundText
                    End Select
                End If



                If (chkMultB2CRequired.Checked = True) Or Simple Then
                    t.B2CRequired.Value = chkB2CRequired.Checked
                End If

                ' Written only for a single ticket, whose box alone is enabled. It is forced to
                ' False on every ticket when DTA permissions are disabled.
                If bEnablePermissionTypeDTA Then
                    If Simple Then t.LinkedCancelable.Value = chkLinkedCancelable.Checked
                Else
                    t.LinkedCancelable.Value = False
                End If

                ' Each link table is rewritten only when its tab's Loaded flag is set. Because
                ' NoError is part of every condition, the first failed store skips all the stores
                ' after it.
                If (((chkMultLinkTicket.Checked = True) Or Simple) And NoError And TabLinkTicketLoaded) Then
                    NoError = StoreLTicketLinks(t)
                End If

                If (((chkMultMI.Checked = True) Or Simple) And NoError And TabMoreInfoLoaded) Then
                    NoError = StoreMoreInfoLinks(t)
                End If

                ' TabPrintLoaded gates both the sale supports and the sale formats.
                ' TabCancelLoaded below gates both cancel ones.
                If (((chkMultSupport.Checked = True) Or Simple) And NoError And TabPrintLoaded) Then
                    NoError = StoreSupports(t, GData.GDeclaration.ETicketSupportType.TST_Sale)
                End If

                If (((chkMultPrint.Checked = True) Or Simple) And NoError And TabPrintLoaded) Then
                    NoError = StoreFormats(t, GData.GDeclaration.EPFType.EPFTSale)
                End If

                If (((chkMultCSupport.Checked = True) Or Simple) And NoError And TabCancelLoaded) Then
                    NoError = StoreSupports(t, GData.GDeclaration.ETicketSupportType.TST_Cancel)
                End If

                If (((chkMultCPrint.Checked = True) Or Simple) And NoError And TabCancelLoaded) Then
                    NoError = StoreFormats(t, GData.GDeclaration.EPFType.EPFTCancel)
                End If

                ' Access-control fields are written only when every store succeeded and that tab
                ' was loaded.
                If (NoError = True) And TabAccessControlLoaded Then
                    If (chkMultiRefundTicket.Checked = True) Or Simple Then
                        ' With no refund ticket selected, the code, company and minimum unit are
                        ' cleared. Otherwise a GTicketCodeUsage built from the selected suffix and
                        ' code supplies all three values.
                        If GcmbRefunfdTicket.SelectedIndex = -1 Then
                            t.RefundTicket_CompanyCode.Value = ""
                            t.RefundTicket_Code.Value = ""
                            t.RefundTicket_MinUnit.Value = 0
                        Else
                            DefaultValue = True
                            tmpCodeAndCompany = New GBasic.GTicketCodeUsage(GcmbRefunfdTicket.GetSelectedSuffix, GcmbRefunfdTicket.GetSelectedCode)
                            t.RefundTicket_CompanyCode.Value = tmpCodeAndCompany.CompanyCode
                            t.RefundTicket_Code.Value = tmpCodeAndCompany.Code
                            t.RefundTicket_MinUnit.Value = tmpCodeAndCompany.Usage
                            tmpCodeAndCompany = Nothing
                        End If
                    End If

                    ' The reload group is taken from the combo only when reload is enabled, and an
                    ' empty selection clears it.
                    If bEnableReload Then
                        If (chkReloadTicketGroup.Checked = True) Or Simple Then
                            If gcmbReloadTicketGroup.SelectedIndex = -1 Then
                                t.ReloadGroupTicket_Code.Value = ""
                                t.ReloadGroupTicket_CompanyCode.Value = ""
                            Else
                                t.ReloadGroupTicket_Code.Value = gcmbReloadTicketGroup.GetSelectedCode
                                t.ReloadGroupTicket_CompanyCode.Value = gcmbReloadTicketGroup.GetSelectedSuffix
                            End If
                        End If
                    Else
                        t.ReloadGroupTicket_Code.Value = ""
                    End If
                    If bEnablePermissionTypeHS2 Then
                        If (chkPermissionType.Checked = True) Or Simple Then
                            ' Index 0 and no selection (-1) both mean no permission type. Any
                            ' other index is stored directly, so the combo order must match
                            ' ETicketPermissionType.
                            If gcmbPermissionType.SelectedIndex <= 0 Then
                                t.PermissionType = GData.GDeclaration.ETicketPermissionType.ETPTNone
                            Else
                                t.PermissionType = gcmbPermissionType.SelectedIndex
                            End If
                        End If

                        ' Pay-later contracts apply only to hour permissions. Any other type
                        ' clears both contracts, whatever their check boxes say.
                        If t.PermissionType = GData.GDeclaration.ETicketPermissionType.ETPTHour Then
                            If (chkPaylaterContractOver.Checked = True) Or Simple Then
                                t.PaylaterContractOver_Type = GetPaylaterContractOverType()
                                t.PaylaterContractOver_Code.Value = gcmbPaylaterContractOver.GetSelectedCode
                                t.PaylaterContractOver_CompanyCode.Value = gcmbPaylaterContractOver.GetSelectedSuffix
                            End If
                            If (chkPaylaterContractRefund.Checked = True) Or Simple Then
                                t.PaylaterContractRefund_Type = GetPaylaterContractRefundType()
                                t.PaylaterContractRefund_Code.Value = gcmbPaylaterContractRefund.GetSelectedCode
                                t.PaylaterContractRefund_CompanyCode.Value = gcmbPaylaterContractRefund.GetSelectedSuffix
                            End If
                        Else
                            t.PaylaterContractOver_Type = GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone
                            t.PaylaterContractOver_Code.Value = ""
                            t.PaylaterContractOver_CompanyCode.Value = ""
                            t.PaylaterContractRefund_Type = GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone
                            t.PaylaterContractRefund_Code.Value = ""
                            t.PaylaterContractRefund_CompanyCode.Value = ""
                        End If

                        If (chkNumberOfUnits.Checked = True) Or Simple Then
                            ' GetNumberOfUnits is told whether the type is hour-based. A negative
                            ' result, or no price mode, stores null instead of a count.
                            Dim numberOfUnits As Integer = GetNumberOfUnits(t.PermissionType = GData.GDeclaration.ETicketPermissionType.ETPTHour)
                            If t.PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMNone OrElse numberOfUnits < 0 Then
                                t.PermissionNumberOfUnits.SetNull()
                            Else
                                t.PermissionNumberOfUnits.Value = numberOfUnits
                            End If
                        End If
                        If (chkDepositAllowed.Checked = True) Or Simple Then
                            t.DepositAllowed.Value = chkDeposit.Checked
                        End If


                    Else
                        ' With HS2 permissions disabled, every ticket gets no permission type and
                        ' a null unit count.
                        t.PermissionType = GData.GDeclaration.ETicketPermissionType.ETPTNone
                        t.PermissionNumberOfUnits.SetNull()

                    End If

                    ' Under DTA the deposit-allowed flag is written the same way as under HS2, so
                    ' with both enabled the same value is written twice.
                    If bEnablePermissionTypeDTA Then
                        If (chkDepositAllowed.Checked = True) Or Simple Then
                            t.DepositAllowed.Value = chkDeposit.Checked
                        End If
                    End If

                End If

                If NoError Then
                    ' The ticket is updated only if all of its link stores succeeded. A False
                    ' result ends the loop, and the tickets after it are not written.
                    NoError = t.Update(False)
                End If

                If Not NoError Then
                    Exit For
                End If
            Next t
            ' Language labels are saved only when Simple is set and every ticket succeeded.
            If Simple And NoError = True And bUpdateLanguageLabels Then
                NoError = UpdateLanguageLabels()
            End If
            Catch ex As Exception
                ' ErrorDetected stops the generic data-error dialog below from appearing on top of
                ' the exception's own message.
                NoError = False
                ErrorDetected = True
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
            UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(NoError)
            mdiMainForm.Cursor = Cursors.Default

            ' On success Modify is cleared and the form closes with OK. On failure the form stays
            ' open with the user's entries.
            If NoError = True Then
                Modify = False
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                ' A failure reported by a False return rather than an exception is shown from
                ' GD.Error.
                If Not ErrorDetected Then
                    GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)

                End If
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Writes ArrayMoreInfo's rows as more-info links of the given object, following
    ''' MoreInfoLinkEditionMode. ClearOldAndAddNew removes every link and then adds every row.
    ''' AddNewAndUpdateOld removes each row's existing link and adds it again. AddNewAndPreserveOld
    ''' adds only rows that are not already linked. Every call passes False for GCommit, and the
    ''' first failure returns False.
    ''' </summary>
    Private Function StoreMoreInfoLinks(ByVal t) As Boolean

        Dim CodeAndCompany As GBasic.GCodeAndCompany
        Dim linkMoreInfo As New GData.GMoreInfo
        Dim NoError, ValidDate As Boolean
        Dim _short, iCount As Integer
        Dim MIUse As Short
        Dim MIOrder As Short
        Dim MIStore As New GBasic.GBBoolean
        Dim MIObligatory As New GBasic.GBBoolean
        Dim ApplyAllToAllColumns As New GBasic.GBBoolean
        Dim MIStart As New GBasic.GBDate
        Dim MIEnd As New GBasic.GBDate
        Dim ApplyToAllColumns As Boolean = True
        NoError = True
        If MoreInfoLinkEditionMode = GUI.GDeclaration.ELinkEditionMode.ClearOldAndAddNew Then
            If DeleteAllMoreInfoLinks(t, False) = False Then
                Return False
            End If
        End If

        For _short = 0 To NbrMoreInfo - 1
            ' The link key comes from column 0 (code) and column 1 (company).
            CodeAndCompany = New GBasic.GCodeAndCompany(CStr(ArrayMoreInfo.Value(_short, 0)), CStr(ArrayMoreInfo.Value(_short, 1)))
            Select Case MoreInfoLinkEditionMode
                Case GUI.GDeclaration.ELinkEditionMode.ClearOldAndAddNew
                    'No Need to Read
                    ApplyToAllColumns = True
                Case GUI.GDeclaration.ELinkEditionMode.AddNewAndUpdateOld
                    NoError = DeleteMoreInfoLink(t, CodeAndCompany, False)
                    If NoError = False Then
                        Return False
                    End If
                    ApplyToAllColumns = True
                Case GUI.GDeclaration.ELinkEditionMode.AddNewAndPreserveOld
                    ' In preserve mode a row that is already linked is skipped, and NoError keeps
                    ' its value, which is always True at this point because any False has already
                    ' returned.
                    ApplyToAllColumns = Not IsExistMoreInfo(t, CodeAndCompany)
            End Select

            If ApplyToAllColumns Then
                ' Column mapping: 4 store, 5 obligatory, 2 use, 6 order (renumbered by
                ' cmdDeleteMoreInfo_Click), 3 apply-to-all.
                MIStore.Value = ArrayMoreInfo.Value(_short, 4)
                MIObligatory.Value = ArrayMoreInfo.Value(_short, 5)
                MIUse = ArrayMoreInfo.Value(_short, 2)
                MIOrder = ArrayMoreInfo.Value(_short, 6)
                ApplyAllToAllColumns.Value = ArrayMoreInfo.Value(_short, 3)
                ' Start and end dates (columns 7 and 8) become null whenever the cell doesn't hold
                ' a valid date, for example an empty cell.
                If IsDate(ArrayMoreInfo.Value(_short, 7)) Then
                    MIStart.Value = CDate(ArrayMoreInfo.Value(_short, 7))
                Else
                    MIStart.SetDateNull()
                End If
                If IsDate(ArrayMoreInfo.Value(_short, 8)) Then
                    MIEnd.Value = CDate(ArrayMoreInfo.Value(_short, 8))
                Else
                    MIEnd.SetDateNull()
                End If
                NoError = AddNewLinkMoreInfo(t, CodeAndCompany, MIStore, MIObligatory, MIStart, MIEnd, MIUse, MIOrder, ApplyAllToAllColumns, False)
            End If

            If Not NoError Then
                Return False
            End If

        Next
        Return True

    End Function

    ''' <summary>
    ''' Calls DeleteAllMoreInfos on a GTicket or GParamTicket, passing GCommit through. Any other
    ''' object returns False, which makes StoreMoreInfoLinks stop.
    ''' </summary>
    Private Function DeleteAllMoreInfoLinks(ByVal t As Object, ByVal GCommit As Boolean) As Boolean
        Dim NoError As Boolean

        If TypeOf t Is GData.GTicket Then
            NoError = CType(t, GData.GTicket).DeleteAllMoreInfos(GCommit)
        ElseIf TypeOf t Is GData.GParamTicket Then
            NoError = CType(t, GData.GParamTicket).DeleteAllMoreInfos(GCommit)
        Else
            NoError = False
        End If
        Return NoError
    End Function

    ''' <summary>
    ''' Removes a single more-info link identified by code and company, dispatching on the object's
    ''' type as DeleteAllMoreInfoLinks does.
    ''' </summary>
    Private Function DeleteMoreInfoLink(ByVal t As Object, ByVal linkMoreInfo As GBasic.GCodeAndCompany, ByVal GCommit As Boolean) As Boolean
        Dim NoError As Boolean
        If TypeOf t Is GData.GTicket Then
            NoError = CType(t, GData.GTicket).UnLinkMoreInfo(linkMoreInfo, GCommit)
        ElseIf TypeOf t Is GData.GParamTicket Then
            NoError = CType(t, GData.GParamTicket).UnLinkMoreInfo(linkMoreInfo, GCommit)
        Else
            NoError = False
        End If
        Return NoError
    End Function

    ''' <summary>
    ''' Reports whether the object already has a link for this code and company by returning
    ''' FindLinkMoreInfo's result. The values it finds are read into locals and then discarded.
    ''' </summary>
    Private Function IsExistMoreInfo(ByVal t As Object, ByVal linkMoreInfo As GBasic.GCodeAndCompany) As Boolean
        Dim NoError As Boolean
        Dim linkMIOrder, linkMIUse As Short
        Dim linkTicket As New GData.GMoreInfo
        Dim linkMinUnit, linkMaxUnit As New GBasic.GBString
        Dim linkMIStore As New GBasic.GBBoolean
        Dim linkMIObligatory As New GBasic.GBBoolean
        Dim linkMIStart As New GBasic.GBDate
        Dim linkMIEnd As New GBasic.GBDate
        Dim linkMIApplyApAll As New GBasic.GBBoolean

        If TypeOf t Is GData.GTicket Then
            NoError = CType(t, GData.GTicket).FindLinkMoreInfo(linkMoreInfo, linkTicket, linkMIStore, linkMIObligatory, linkMIStart, linkMIEnd, linkMIUse, linkMIOrder, linkMIApplyApAll)
        ElseIf TypeOf t Is GData.GParamTicket Then
            NoError = CType(t, GData.GParamTicket).FindLinkMoreInfo(linkMoreInfo, linkTicket, linkMIStore, linkMIObligatory, linkMIStart, linkMIEnd, linkMIUse, linkMIOrder, linkMIApplyApAll)
        Else
            NoError = False
        End If

        Return NoError

    End Function

    ''' <summary>
    ''' Adds one more-info link with the given attributes through the type-specific LinkMoreInfo,
    ''' and returns False for an unsupported object.
    ''' </summary>
    Private Function AddNewLinkMoreInfo(ByVal t As Object, ByVal linkMoreInfo As GBasic.GCodeAndCompany, ByVal MIStore As GBasic.GBBoolean, ByVal MIObligatory As GBasic.GBBoolean, ByVal MIStart As GBasic.GBDate, ByVal MIEnd As GBasic.GBDate, ByVal MIUse As Short, ByVal MIOrder As Short, ByVal ApplyForAll As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean
        Dim NoError As Boolean
        If TypeOf t Is GData.GTicket Then
            NoError = CType(t, GData.GTicket).LinkMoreInfo(linkMoreInfo, MIStore, MIObligatory, MIStart, MIEnd, MIUse, MIOrder, ApplyForAll, GCommit)
        ElseIf TypeOf t Is GData.GParamTicket Then
            NoError = CType(t, GData.GParamTicket).LinkMoreInfo(linkMoreInfo, MIStore, MIObligatory, MIStart, MIEnd, MIUse, MIOrder, ApplyForAll, GCommit)
        Else
            NoError = False
        End If
        Return NoError
    End Function

    ''' <summary>
    ''' Writes ArrayLinkTicket's rows as ticket links of the given object, using the same three
    ''' edition modes as StoreMoreInfoLinks but driven by LinkTicketLinkEditionMode. It returns
    ''' False at the first failed delete or add.
    ''' </summary>
    Private Function StoreLTicketLinks(ByVal t As Object) As Boolean
        Dim linkTicketEnable As Boolean = True
        Dim linkTicketModify As Boolean = True
        Dim iCount As Integer
        Dim linkMinUnit As Short
        Dim linkType As GData.GDeclaration.ELinkTicketType = GData.GDeclaration.ELinkTicketType.ELTTMandatory
        Dim linkAutoAdd As New GBasic.GBBoolean
        Dim linkAutoSelect As New GBasic.GBBoolean
        Dim linkIsPrimary As New GBasic.GBBoolean
        Dim linkLimitMax As New GBasic.GBBoolean
        Dim linkUsePermissionTypeCancel As New GBasic.GBBoolean

        If LinkTicketLinkEditionMode = GUI.GDeclaration.ELinkEditionMode.ClearOldAndAddNew Then
            If DeleteAllLinkTickets(t, False) = False Then
                Return False
            End If
        End If

        For iCount = 0 To NbrLinkTicket - 1
            ' The key is built from column 3 (company) and column 1 (code), in the same
            ' company-then-code order used for the refund ticket in cmdOk_Click.
            Dim linkTicketKey As New GBasic.GTicketCodeUsage(CStr(ArrayLinkTicket.Value(iCount, 3)), CStr(ArrayLinkTicket.Value(iCount, 1)))
            Select Case LinkTicketLinkEditionMode
                Case GUI.GDeclaration.ELinkEditionMode.ClearOldAndAddNew
                    linkTicketModify = True
                Case GUI.GDeclaration.ELinkEditionMode.AddNewAndUpdateOld
                    linkTicketEnable = DeleteLinkTicket(t, linkTicketKey, False)
                    If linkTicketEnable = False Then
                        Return False
                    End If
                    linkTicketModify = True
                Case GUI.GDeclaration.ELinkEditionMode.AddNewAndPreserveOld
                    ' In preserve mode an existing link is left untouched. linkTicketEnable stays
                    ' True here, because any False before this point has already returned.
                    linkTicketModify = Not IsExistLinkTicket(t, linkTicketKey)
            End Select
            If linkTicketModify Then
                linkType = ArrayLinkTicket.Value(iCount, 5)
                ' Column 6 holds the opposite of auto-add, so it is negated: a True cell stores
                ' AutoAdd as False.
                linkAutoAdd.Value = Not CType(ArrayLinkTicket.Value(iCount, 6), Boolean)
                linkAutoSelect.Value = ArrayLinkTicket.Value(iCount, 7)
                linkIsPrimary.Value = ArrayLinkTicket.Value(iCount, 4)
                ' Remaining columns: 5 link type, 7 auto-select, 4 primary, 0 minimum unit, 8
                ' limit max.
                linkMinUnit = ArrayLinkTicket.Value(iCount, 0)
                linkLimitMax.Value = ArrayLinkTicket.Value(iCount, 8)
                linkTicketEnable = AddNewLinkTicket(t, linkTicketKey, linkType, linkAutoAdd, linkAutoSelect, linkIsPrimary, linkMinUnit, linkLimitMax, linkUsePermissionTypeCancel, False)
            End If
            If Not linkTicketEnable Then
                Return False
            End If
        Next iCount
        Return True
    End Function

    ''' <summary>
    ''' Calls DeleteAllLinkTickets on a GTicket or GParamTicket. Any other object returns False.
    ''' </summary>
    Private Function DeleteAllLinkTickets(ByVal t As Object, ByVal GCommit As Boolean) As Boolean
        Dim NoError As Boolean

        If TypeOf t Is GData.GTicket Then
            NoError = CType(t, GData.GTicket).DeleteAllLinkTickets(GCommit)
        ElseIf TypeOf t Is GData.GParamTicket Then
            NoError = CType(t, GData.GParamTicket).DeleteAllLinkTickets(GCommit)
        Else
            NoError = False
        End If
        Return NoError
    End Function

    ''' <summary>
    ''' Removes the single link matching the company, code and usage key, and returns False for an
    ''' unsupported object.
    ''' </summary>
    Private Function DeleteLinkTicket(ByVal t As Object, ByVal linkTicketKey As GBasic.GTicketCodeUsage, ByVal GCommit As Boolean) As Boolean
        Dim NoError As Boolean
        If TypeOf t Is GData.GTicket Then
            NoError = CType(t, GData.GTicket).UnLinkTicket(linkTicketKey, GCommit)
        ElseIf TypeOf t Is GData.GParamTicket Then
            NoError = CType(t, GData.GParamTicket).UnLinkTicket(linkTicketKey, GCommit)
        Else
            NoError = False
        End If
        Return NoError
    End Function

    ''' <summary>
    ''' Reports whether a link with this key already exists by returning FindLinkTicket's result.
    ''' The link attributes it reads are discarded.
    ''' </summary>
    Private Function IsExistLinkTicket(ByVal t As Object, ByVal linkTicketKey As GBasic.GTicketCodeUsage) As Boolean
        Dim NoError As Boolean
        Dim MinUnit, MaxUnit As Short
        Dim linkType As GData.GDeclaration.ELinkTicketType = GData.GDeclaration.ELinkTicketType.ELTTMandatory
        Dim linkAutoAdd As New GBasic.GBBoolean
        Dim linkAutoSelect As New GBasic.GBBoolean
        Dim linkIsPrimary As New GBasic.GBBoolean
        Dim linkLimitMax As New GBasic.GBBoolean
        Dim linkUsePermissionTypeCancel As New GBasic.GBBoolean
        If TypeOf t Is GData.GTicket Then
            NoError = CType(t, GData.GTicket).FindLinkTicket(linkTicketKey, linkType, linkAutoAdd, linkAutoSelect, linkIsPrimary, MinUnit, linkLimitMax, linkUsePermissionTypeCancel)
        ElseIf TypeOf t Is GData.GParamTicket Then
            NoError = CType(t, GData.GParamTicket).FindLinkTicket(linkTicketKey, linkType, linkAutoAdd, linkAutoSelect, linkIsPrimary, MinUnit, linkLimitMax, linkUsePermissionTypeCancel)
        Else
            NoError = False
        End If
        Return NoError
    End Function

End Class
