' Shows one price group as an editable matrix: one row per ticket and, for each period of the
' group's calendar, a pair of columns holding the price and the "more unit" price. The Load
' handler reads the group and its calendar, and LoadList builds the grid columns. LoadList then
' fills CURRX, the array bound to the grid, using the prices LoadPriceCollection caches in CPrices
' under text keys that LoadPrice rebuilds for each cell. Grid edits, paste and the delete button
' all change CURRX or the database directly, and most of them set Modify. OK then saves the group,
' its localized labels and every numeric cell inside one database transaction, replacing all
' stored prices of the group.
Option Strict Off
Option Explicit On
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports C1.Win.C1TrueDBGrid
Imports GBasic
Imports GData
Imports GData.GDeclaration
Imports GUI
Imports GUI.GDeclaration
Imports TorvoZo.Windows.Forms
Friend Class mdiPriceGroupDescribed
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Numbers of the messages in group 14 of the message catalogue; LoadMessage uses the same
    ''' numbers as literals, so a renumbered message must change in both places.
    ''' </summary>
    Private Enum ELabel
        EColCTicket = 0
        EColUTicket = 1
        ETitle = 2
        EcmdCalcul = 3
        EcmdSearchTicket = 4
        ELchkexclusive = 5
        ELchkMorePrice = 6
        ELlblCurrency = 9
        ELFraId = 13
        ELlblGroup = 14
        ELlblCalendar = 15
        ELlblCode = 16
        EchkSale = 17
        ELblConfirmation = 18
        ELblConfirmationTitle = 19
        ELblDeleteError = 20
        ELblCmdDelete = 21
        EchkLoyalty = 22
        Etab0 = 23
        Etab1 = 24
        ElblcboReserved = 25
        EcmdCopy = 26
        EcmdPaste = 27
    End Enum

    'Attributes
    Public PriceGroupCode, PriceGroupCompanyCode As New GBString
    ''' <summary>
    ''' Key under which this form is registered in the main form's MDIs collection; Closing removes
    ''' the entry with the same key.
    ''' </summary>
    Private MDIKey As String

    'Instance
    Private PriceGroup As New GPriceGroup
    ''' <summary>
    ''' Column indexes in CURRX and the grid: column 0 holds the ticket description text, column 1
    ''' the ticket's MinUnit, and from column 2 on the price columns come in pairs.
    ''' </summary>
    Private Const CCTICKET As Short = 0
    Private Const CUTICKET As Short = 1
    ''' <summary>
    ''' Separates "code, units and company" from the ticket label in column 0; cmdOk_Click,
    ''' LoadPrice and List_BeforeColUpdate cut the company code out by searching for this exact
    ''' text, so it must not occur inside a company code.
    ''' </summary>
    Private Const LABELSEP As String = "   " 'Ne mettre que de espaces
    ''' <summary>
    ''' Total grid columns, NbrPeriod * 2 + 2; for example 3 periods give 8 columns (two ticket
    ''' columns plus three price pairs).
    ''' </summary>
    Private NbrCol As Short
    ''' <summary>
    ''' Period code for each grid column; both columns of a pair share a code, so Period(2) and
    ''' Period(3) hold the first period, Period(4) and Period(5) the second.
    ''' </summary>
    Private Period() As GBString
    Private NbrPeriod As Integer
    Private NbrTicket As Integer
    Private DefaultPer As String
    ''' <summary>
    ''' Set by any edit; cmdOk_Click writes to the database only when it is True, and Closing asks
    ''' for confirmation only when it is True and updates are allowed.
    ''' </summary>
    Private Modify As Boolean
    Private Calculate As GCalculate = New GCalculate
    ''' <summary>
    ''' Prices of this group read from the Price table, keyed by the dash-joined text built in
    ''' LoadPriceCollection; LoadPrice looks them up with a key built the same way.
    ''' </summary>
    Private CPrices As New Collection
    ''' <summary>
    ''' Backing array bound to the grid, NbrTicket rows by NbrCol columns; cell edits are copied
    ''' here and cmdOk_Click reads the prices to save from it, not from the grid.
    ''' </summary>
    Private CURRX As GXArray
    ''' <summary>
    ''' True when the group belongs to the user's company (or the user is an admin) and, for
    ''' non-admins, has no external reference; most editing controls and the copy/paste keys depend
    ''' on it.
    ''' </summary>
    Private IsOwner As Boolean
    ''' <summary>
    ''' Cashier permission "SGDPriceGroupUpd"; combined with IsOwner to enable OK and Delete and to
    ''' add the read-only suffix to the title.
    ''' </summary>
    Private AllowUpd As Boolean

    ''' <summary>
    ''' Localized labels of the group, loaded in Load, edited through the names manager and written
    ''' back by UpdateLanguageLabels.
    ''' </summary>
    Private LanguageLabels() As GLabelView
    ''' <summary>
    ''' Set when the names manager reports a change, so that OK rewrites the localized labels only
    ''' in that case.
    ''' </summary>
    Private bUpdateLanguageLabels As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The form is attached to the main MDI window before it is registered there by
        ' Form_Initialize_Renamed.
        Me.MdiParent = GGlobal.mdiMainForm
        GGlobal.mdiMainForm.Show()
        Call Form_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' A programmatic CheckState change in Load also fires this, which is why Load clears Modify at
    ''' its end.
    ''' </summary>
    Private Sub chkExclusive_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkExclusive.CheckStateChanged

        Modify = True

    End Sub

    Private Sub chkFilterOUT_Click()
        Dim icol As Short

        For icol = 3 To NbrCol - 1 Step 2
            If chkMorePrice.CheckState = System.Windows.Forms.CheckState.Checked Then
                List.Splits(1).DisplayColumns(icol).Visible = True
            Else
                List.Splits(1).DisplayColumns(icol).Visible = False
            End If
        Next icol
        List.Refresh()

    End Sub

    ''' <summary>
    ''' Odd columns from 3 on are the "more unit" price columns; they are shown in the price split
    ''' only while chkMorePrice is checked.
    ''' </summary>
    Private Sub chkMorePrice_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMorePrice.CheckStateChanged
        Dim icol As Short

        For icol = 3 To NbrCol - 1 Step 2
            List.Splits(1).DisplayColumns(icol).Visible = (chkMorePrice.CheckState = System.Windows.Forms.CheckState.Checked)
        Next icol
        List.Refresh()

    End Sub

    ''' <summary>
    ''' Shows the shared GCalculate form instance; Closing hides it again.
    ''' </summary>
    Private Sub cmdCalcul_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalcul.Click

        GCalculate.Show()

    End Sub

    ''' <summary>
    ''' Closing may still be cancelled by the unsaved-changes prompt in the Closing handler.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Me.Close()

    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click

        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_PriceGroup.htm")

    End Sub

    ''' <summary>
    ''' Saves everything in one transaction: the group fields, then the localized labels if they
    ''' changed, then all prices. The group's prices are deleted first, and one price row is then
    ''' added for each numeric price cell. The first failed step stops the remaining ones, the
    ''' transaction is ended with the failure flag, and the database error is shown. On success
    ''' Modify is cleared before Close so that Closing does not ask to confirm.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim retOk As Boolean
        Dim Price As GPrice
        Dim pch As String
        Dim icol, iRow, indP, indC As Integer
        Dim val As Double
        Dim Null As New GBDouble

        retOk = True
        ' Null holds the null marker used for an empty "more unit" price.
        Null.SetNull()
        If Modify Then
            GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' Commits the cell being edited so that List_AfterColUpdate copies it into CURRX
            ' before CURRX is read below.
            List.Update()
            UpgradeSupport.GDataGDGlobal_definst.GD.BeginTransaction()
            PriceGroup.Label.Value = mskLabel.Text
            ' Exclusive is stored inverted from the checkbox: checked means not exclusive,
            ' matching how Load sets the box.
            PriceGroup.Exclusive.Value = (chkExclusive.CheckState = System.Windows.Forms.CheckState.Unchecked)
            ' The combo's three states map to two flags: loyalty gives Loyalty=True, Sale=True;
            ' contract customer gives Loyalty=False, Sale=False; any other value gives
            ' Loyalty=False, Sale=True.
            PriceGroup.Loyalty.Value = (GEcboReserved.BoundText = CStr(GDeclaration.EPriceGroupReservedCriteria.EPGRCLoyalty))
            PriceGroup.Sale.Value = (GEcboReserved.BoundText <> CStr(GDeclaration.EPriceGroupReservedCriteria.EPGRCContractCustomer))
            If retOk Then
                retOk = PriceGroup.Update(False)
            End If

            If retOk And bUpdateLanguageLabels Then
                retOk = UpdateLanguageLabels()
            End If

            ' Without periods or tickets no grid was built and CURRX is unset, so stored prices
            ' are left as they are.
            If NbrPeriod > 0 And NbrTicket > 0 Then
                If retOk Then
                    ' Stored prices are replaced, not merged: every price of the group is deleted
                    ' and only cells that still hold a number are written back, so clearing a cell
                    ' removes that price.
                    retOk = PriceGroup.DeleteAllPrices(False)
                End If
                If retOk Then
                    For iRow = CURRX.LowerBound(1) To CURRX.UpperBound(1)
                        ' Steps through price columns only (2, 4, 6, …); the "more unit" value of
                        ' each pair is read from icol + 1.
                        For icol = 2 To NbrCol - 1 Step 2
                            ' A row gets a price only where the main price cell is numeric; a
                            ' "more unit" value next to an empty price cell is not saved.
                            If IsNumeric(CURRX.Value(iRow, icol)) Then
                                Price = New GPrice
                                Price.CompanyCode.Value = PriceGroup.CompanyCode.Value
                                If IsNumeric(CURRX.Value(iRow, icol + 1)) Then
                                    val = CDbl(CURRX.Value(iRow, icol + 1))
                                    Price.MoreUnitPrice.Value = val
                                Else
                                    ' A non-numeric "more unit" cell is stored as the null marker
                                    ' rather than zero.
                                    Price.MoreUnitPrice.Value = Null.Value
                                End If
                                Price.PeriodType_cal.Value = PriceGroup.Calendar_Code.Value
                                ' Period(icol) gives the period code of this column pair, filled
                                ' in LoadList.
                                Price.PeriodType_Code.Value = Period(icol).Value
                                Price.PeriodType_CalType = PriceGroup.Calendar_Type
                                Price.PeriodType_CompanyCode.Value = PriceGroup.Calendar_CompanyCode.Value
                                val = CDbl(CURRX.Value(iRow, icol))
                                Price.Price.Value = val
                                Price.PriceGroup_CompanyCode.Value = PriceGroup.CompanyCode.Value
                                Price.PriceGroup_Code.Value = PriceGroup.Code.Value
                                Price.TCurrency_Code.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.Value
                                Price.TCurrency_CompanyCode.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value
                                ' When other suppliers' tickets are configured, column 0 reads
                                ' like "ADU1..5-C1   Adult"; InStr finds the 1-based dash at 8,
                                ' Mid keeps "C1   Adult", and cutting at LABELSEP leaves "C1" as
                                ' the ticket's company code.
                                If UI.Company.IsOtherConfigSuppliers() Then
                                    indP = InStr(CURRX.Value(iRow, CCTICKET), "-")
                                    pch = Mid(CURRX.Value(iRow, CCTICKET), indP + 1)
                                    indC = pch.IndexOf(LABELSEP)
                                    pch = pch.Remove(indC)
                                    Price.Ticket_CompanyCode.Value = pch
                                Else
                                    Price.Ticket_CompanyCode.Value = UI.Company.Code.Value
                                End If
                                ' Code and MinUnit for the price come from the GTicketCodeUsage
                                ' built out of the column-0 text.
                                Dim tcu As GTicketCodeUsage = GetTicketKey(CURRX.Value(iRow, CCTICKET))
                                Price.Ticket_Code.Value = tcu.Code
                                Price.Ticket_MinUnit = tcu.Usage
                                tcu = Nothing
                                retOk = Price.AddNew(False)
                            End If
                            ' Each failed AddNew leaves both loops at once so no further rows are
                            ' written before the transaction is ended.
                            If Not retOk Then Exit For
                        Next icol
                        If Not retOk Then Exit For
                    Next iRow
                End If
            End If
            ' Receives retOk, so the transaction ends according to whether every step above
            ' succeeded.
            UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(retOk)
            GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
        End If
        If retOk Then
            Modify = False
            Me.Close()
        Else
            GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Splits the column-0 text at periods and builds a GTicketCodeUsage from the first piece only,
    ''' passing an empty first argument; for "ADU1..5   Adult" that piece is "ADU1".
    ''' </summary>
    Private Function GetTicketKey(ByVal value As String) As GTicketCodeUsage
        Dim tokens As String() = value.Split(New Char() {"."c})
        Dim result As GTicketCodeUsage = New GTicketCodeUsage("", tokens(0))
        Return result
    End Function

    ''' <summary>
    ''' After a Yes/No confirmation (No is the default button), deletes every stored price of the
    ''' group at once, outside the OK transaction, then reloads the grid. A failed delete shows
    ''' message 20 but the grid is still refreshed.
    ''' </summary>
    Private Sub CommandDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim indCol As Short

        If MsgBox(GGlobal.MMessage.FindMessage(14, 18), MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo, GGlobal.MMessage.FindMessage(14, 19)) = MsgBoxResult.Yes Then
            If Not PriceGroup.DeleteAllPrices(True) Then
                MsgBox(GGlobal.MMessage.FindMessage(14, ELabel.ELblDeleteError))
            End If
            ' RefreshGrid unchecks chkMorePrice, so this pass hides each "more unit" column again.
            For indCol = 3 To NbrCol - 1 Step 2
                Call RefreshGrid() 'On force ICI LE REFRESH DU GRID
                List.Splits(1).DisplayColumns(indCol).Visible = (chkMorePrice.CheckState = System.Windows.Forms.CheckState.Checked)
            Next indCol
            Call List.Refresh()
        End If

    End Sub

    Private Sub mdiPriceGroupDescribed_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

        Call UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(mskLabel)

    End Sub

    ''' <summary>
    ''' Registers the form in the main form's MDIs under the current counter value and increments
    ''' the counter, so forms opened one after another get keys like "7", "8"; Trim removes the
    ''' leading space that Str adds.
    ''' </summary>
    Private Sub Form_Initialize_Renamed()
        Me.MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
        GGlobal.mdiMainForm.MDIs.Add(Me, Me.MDIKey)
        GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
    End Sub

    ''' <summary>
    ''' Enter (key code 13) triggers OK for owners, but only while OK is enabled.
    ''' </summary>
    Private Sub mdiPriceGroupDescribed_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If IsOwner Then
            ' Enter saves only for owners, and only while OK is enabled.
            If KeyAscii = Keys.Return And cmdOk.Enabled Then
                Call cmdOk_Click(cmdOk, New System.EventArgs())
            End If
            ' A key code of 0 is marked handled so the form does not pass it on.
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' The order matters: the group must be found before IsOwner can test its external reference.
    ''' DefaultPer must be set before LoadList so the default period heading is highlighted.
    ''' LoadList must run before LoadMessage names its columns. Setting the controls raises change
    ''' events, so Modify is reset at the end.
    ''' </summary>
    Private Sub mdiPriceGroupDescribed_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim BufCalendar As New GCalendar
        Dim ret As Boolean
        Dim indC As Short

        ' Read first because UpdateContext and LoadMessage both depend on it.
        AllowUpd = UI.Cashier.Allow("SGDPriceGroupUpd")
        GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
        GGlobal.mdiMainForm.CenterMDI(Me)
        ' Company codes are compared after trimming both sides.
        IsOwner = (Trim(PriceGroupCompanyCode.Value) = Trim(UI.Company.Code.Value))
        ret = UpgradeSupport.GDataGDGlobal_definst.GD.FindPriceGroup(Me.PriceGroupCompanyCode, Me.PriceGroupCode, PriceGroup)
        ' Admins are treated as owners regardless of company or external reference; other users
        ' lose ownership when the group carries an external reference.
        If UI.Cashier.IsAdmin() Then
            IsOwner = True
        Else
            IsOwner = IsOwner And String.IsNullOrEmpty(PriceGroup.ExternalRef.Value)
        End If
        ' If the group is not found the calendar is not read, DefaultPer stays unset and the
        ' identification fields are left empty.
        If ret Then
            ret = UpgradeSupport.GDataGDGlobal_definst.GD.FindCalendar(PriceGroup.Calendar_CompanyCode, PriceGroup.Calendar_Code, PriceGroup.Calendar_Type, BufCalendar)
        End If
        If ret Then DefaultPer = BufCalendar.PeriodType_Code.Value ' Load Per Defaults
        ' Gives the reserved-criteria combo its language, database and domain before Load assigns
        ' its BoundText below.
        LoadGEcboReserved()
        Call LoadList() ' Load Liste
        If ret Then
            Me.LanguageLabels = GPriceGroup.FindAllLabels(Me.PriceGroup.CompanyCode, Me.PriceGroup.Code)
            lblCodeValue.Text = PriceGroup.Code.Value
            mskLabel.Text = PriceGroup.Label.Value
            mskLabel.GEnabled = IsOwner
            ' Inverse of the mapping used when saving: Exclusive=True shows an unchecked box.
            chkExclusive.CheckState = IIf(PriceGroup.Exclusive.Value, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
            ' Loyalty wins over Sale; a group that is neither loyalty nor sale shows the
            ' contract-customer entry, and a sale group shows an empty selection.
            GEcboReserved.BoundText = IIf(PriceGroup.Loyalty.Value, GDeclaration.EPriceGroupReservedCriteria.EPGRCLoyalty, IIf(PriceGroup.Sale.Value, "", GDeclaration.EPriceGroupReservedCriteria.EPGRCContractCustomer))
            GEcboReserved.Enabled = IsOwner
            lblCalvalue.Text = PriceGroup.Calendar_Code.Value
            If PriceGroup.Group_Code.Value <> "" Then
                lblGroupValue.Text = PriceGroup.Group_Code.Value
            Else
                lblGroup.Visible = False
                lblGroupValue.Visible = False
            End If
            ' Non-owners see which company owns the group and cannot delete prices or change
            ' exclusivity.
            If IsOwner Then
                lblCompany.Visible = False
                lblCompanyCode.Visible = False
            Else
                lblCompanyCode.Text = PriceGroup.CompanyCode.Value
                cmdDelete.Enabled = False
                chkExclusive.Enabled = False
            End If
        End If
        mskSearchTicket.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
        chkMorePrice.BackColor = System.Drawing.SystemColors.Control
        lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        picMoney.BackColor = System.Drawing.SystemColors.Control
        chkExclusive.BackColor = System.Drawing.SystemColors.Control

        ' Starts with "more unit" columns hidden and tinted light cyan; chkMorePrice reveals them.
        If NbrPeriod > 0 And NbrTicket > 0 Then
            chkMorePrice.CheckState = System.Windows.Forms.CheckState.Unchecked
            For indC = 3 To NbrCol - 1 Step 2
                List.Splits(1).DisplayColumns(indC).Visible = False
                List.Splits(1).DisplayColumns(indC).Style.BackColor = System.Drawing.Color.FromArgb(CType(230, Byte), CType(255, Byte), CType(255, Byte))
            Next indC
            List.Refresh()
        End If
        Call LoadIcon()
        Call LoadMessage() 'Charge Message

        Call UpdateContext()
        ' Cleared after all programmatic control changes above, so only user edits count as
        ' modifications.
        Modify = False

        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

        GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub LoadIcon()
        Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.PriceCategory")
        Me.picMoney.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.PriceCategory", 32, 32)
    End Sub
    ''' <summary>
    ''' Fills captions and tooltips from message group 14 and the global translator. A read-only
    ''' suffix is added to the title when the user is not the owner or lacks update permission.
    ''' </summary>
    Private Sub LoadMessage()
        ' Columns 0 and 1 exist only when LoadList built the grid.
        If NbrPeriod > 0 And NbrTicket > 0 Then
            List.Columns(CCTICKET).Caption = GGlobal.MMessage.FindMessage(14, 0)
            List.Columns(CUTICKET).Caption = GGlobal.MMessage.FindMessage(14, 1)
        End If
        Me.Text = GGlobal.MMessage.FindMessage(14, 2) & " " & PriceGroup.Code.Value
        If (Not IsOwner) Or (Not AllowUpd) Then
            Me.Text = Me.Text & " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
        End If
        cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
        chkMorePrice.Text = GGlobal.MMessage.FindMessage(14, 6)
        chkExclusive.Text = GGlobal.MMessage.FindMessage(14, 5)
        lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
        cmdOk.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        fraId.Text = GGlobal.MMessage.FindMessage(14, 13)
        lblGroup.Text = GGlobal.MMessage.FindMessage(14, 14)
        lblCalendar.Text = GGlobal.MMessage.FindMessage(14, 15)
        lblCode.Text = GGlobal.MMessage.FindMessage(14, 16)
        cmdDelete.Text = GGlobal.MMessage.FindMessage(14, 21)
        Me.ToolTip1.SetToolTip(Me.cmdCalcul, GGlobal.MMessage.FindMessage(14, 3))
        Me.ToolTip1.SetToolTip(Me.cmdSearchTicket, GGlobal.MMessage.FindMessage(14, 4))
        lblcboReserved.Text = GGlobal.MMessage.FindMessage(14, 25)
        lblCompany.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
        cmdCopy.Text = GGlobal.MMessage.FindMessage(14, 26)
        cmdPaste.Text = GGlobal.MMessage.FindMessage(14, 27)
    End Sub
    ''' <summary>
    ''' Queries the tickets (all of the configured companies, or only those linked to the group's
    ''' ticket group) and the calendar's period types. Builds two grid splits: split 0 shows only
    ''' the ticket column and split 1 shows the price pairs. Fills CURRX with one row per ticket and
    ''' fills in the prices through LoadPrice. Nothing is built when either query returns no rows.
    ''' </summary>
    Private Sub LoadList()
        Dim Sel As String
        Dim RSTicket As GMDBResultSet = Nothing
        Dim RSPeriod As GMDBResultSet = Nothing
        Dim index As Object
        Dim icol As Integer
        Dim Col As C1.Win.C1TrueDBGrid.C1DataColumn
        Dim Iname As New GBString
        Dim indCol As Short

        Call GTDBGrid.SetFlatStyle(List) 'Grid Fix Bug Title Flat

        ' A group without a ticket group offers every ticket of the configured companies;
        ' otherwise tickets are joined through GroupTicket on company, code and MinUnit.
        If PriceGroup.Group_Code.Value = "" Then
            Sel = "SELECT Code,MinUnit,MaxUnit,CompanyCode,Label FROM Ticket"
            Sel = Sel & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
            Sel = Sel & " ORDER BY Code,MinUnit"
        Else
            Sel = "SELECT Code,MinUnit,MaxUnit,Ticket.CompanyCode,Ticket.Label FROM Ticket,GroupTicket"
            Sel = Sel & " WHERE GroupTicket.Group_CompanyCode " & PriceGroup.Group_CompanyCode.VBtoSQLEgal
            Sel = Sel & " AND GroupTicket.Group_Code " & PriceGroup.Group_Code.VBtoSQLEgal
            Sel = Sel & " AND GroupTicket.Group_Type " & PriceGroup.Group_Type.VBtoSQLEgal
            Sel = Sel & " AND Ticket.CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
            Sel = Sel & " AND Ticket.CompanyCode=GroupTicket.Ticket_CompanyCode"
            Sel = Sel & " AND Ticket.Code=GroupTicket.Ticket_Code"
            Sel = Sel & " AND Ticket.MinUnit=GroupTicket.Ticket_MinUnit"
            Sel = Sel & " ORDER BY Code,MinUnit"
        End If
        ' NbrTicket receives the row count; it sizes CURRX below and bounds the ticket search.
        Call UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Sel, RSTicket, NbrTicket)

        ' Period codes are trimmed in SQL and ordered by code; that order is the left-to-right
        ' order of the price column pairs.
        Sel = "SELECT ltrim(rtrim(Code)) as PTCode FROM PeriodType"
        Sel = Sel & " WHERE CompanyCode" & PriceGroup.Calendar_CompanyCode.VBtoSQLEgal
        Sel = Sel & " AND Calendar_Code" & PriceGroup.Calendar_Code.VBtoSQLEgal
        Sel = Sel & " AND Calendar_Type=" & PriceGroup.Calendar_Type
        Sel = Sel & " ORDER BY Code"
        Call UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Sel, RSPeriod, NbrPeriod)

        ' LoadPriceCollection runs first because LoadPrice, called at the end, looks up CPrices.
        If NbrPeriod > 0 And NbrTicket > 0 Then
            Call LoadPriceCollection()
            ' For example 2 periods give NbrCol = 6: columns 0–1 for the ticket, 2–3 for the first
            ' period, 4–5 for the second.
            NbrCol = (NbrPeriod * 2 + 2)
            List.Columns.Clear() 'Remove Old Col
            List.AllowSort = False 'Désactive le tri suel la grille ne serrait pas remplie donc L'ORDRE NEST PAS BON
            ' All columns are unbound placeholders; their data comes from CURRX through BindToGrid
            ' at the end.
            For indCol = 0 To NbrCol - 1
                Col = New C1.Win.C1TrueDBGrid.C1DataColumn
                List.Columns.Insert(indCol, Col)
            Next indCol
            List.RowHeight = 16 '16 Pixels
            ' Split 0 acts as a fixed grey ticket column at a tenth of the grid width; the price
            ' columns are hidden in it.
            With List.Splits(0) 'Can't Read Col le Period sauf Our
                .DisplayColumns(CCTICKET).Visible = True
                .DisplayColumns(CCTICKET).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
                .DisplayColumns(CUTICKET).Visible = False
                .DisplayColumns(CUTICKET).AllowSizing = False
                .DisplayColumns(CCTICKET).Width = List.Width * 0.1
                .AllowVerticalSizing = False
                For indCol = 2 To NbrCol - 1
                    .DisplayColumns(indCol).Visible = False 'Can't Read Col le Period sauf Our
                    .DisplayColumns(indCol).AllowSizing = False
                Next indCol
                .ExtendRightColumn = True
            End With
            ' Split 1 shows only the price columns, right-aligned, each a tenth of the grid width.
            With List.Splits(1)
                .DisplayColumns(CCTICKET).Visible = False
                .DisplayColumns(CUTICKET).Visible = False
                .DisplayColumns(CCTICKET).AllowSizing = False
                .DisplayColumns(CUTICKET).AllowSizing = False
                .RecordSelectors = False
                For indCol = 2 To NbrCol - 1
                    .DisplayColumns(indCol).Visible = True
                    .DisplayColumns(indCol).Width = List.Width * 0.1
                    .DisplayColumns(indCol).Style.HorizontalAlignment = AlignHorzEnum.Far
                    ' This NumberFormat value makes the grid raise FormatText for these columns,
                    ' where List_FormatText applies the main currency format.
                    List.Columns(indCol).NumberFormat = "FormatText Event"
                Next indCol
            End With
            ' Sized to the highest column index, NbrPeriod * 2 + 1, so Period(icol) can be indexed
            ' directly by grid column.
            ReDim Period(NbrPeriod * 2 + 1)
            ' Both columns of a pair take the same period code: the record set advances only after
            ' odd columns, so with periods P1, P2 columns 2 and 3 get P1 and columns 4 and 5 get
            ' P2.
            For icol = 2 To NbrCol - 1
                Iname.SQLToVB(RSPeriod.rdoColumns("PTCode").Value)
                List.Columns(icol).Caption = Iname.Value
                ' The calendar's default period heading is shown in bold blue.
                If Iname.Value = DefaultPer Then
                    List.Splits(1).DisplayColumns(icol).HeadingStyle.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(255, Byte))
                    List.Splits(1).DisplayColumns(icol).HeadingStyle.Font = New System.Drawing.Font(List.Splits(1).DisplayColumns(icol).HeadingStyle.Font, System.Drawing.FontStyle.Bold)
                End If
                Period(icol) = New GBString
                Period(icol).Value = Iname.Value
                If icol Mod 2 Then RSPeriod.MoveNext()
            Next icol
            Call RSPeriod.Close()

            ' Tableau d'accueil
            CURRX = New GXArray
            ' Rows 0 to NbrTicket-1 follow the ticket query order by code and MinUnit.
            Call CURRX.Redim(0, NbrTicket - 1, 0, NbrPeriod * 2 + 1)
            For index = CURRX.LowerBound(1) To CURRX.UpperBound(1)
                Iname.SQLToVB(RSTicket.rdoColumns("Code").Value)
                Dim tmpMin As Short = RSTicket.rdoColumns("MinUnit").Value
                Dim tmpMax As Short = RSTicket.rdoColumns("MaxUnit").Value
                Dim tmpLabel As String = RSTicket.rdoColumns("Label").Value
                ' The company code is inserted after a dash only in this configuration, which is
                ' what the dash-based parsing elsewhere expects.
                If UI.Company.IsOtherConfigSuppliers() Then
                    Dim tmpCompanyCode As String = RSTicket.rdoColumns("CompanyCode").Value
                    CURRX.Value(index, CCTICKET) = Iname.Value & Trim(Str(tmpMin)) & ".." & Trim(Str(tmpMax)) & "-" & Trim(tmpCompanyCode) & LABELSEP & Trim(tmpLabel)
                Else
                    CURRX.Value(index, CCTICKET) = Iname.Value & Trim(Str(tmpMin)) & ".." & Trim(Str(tmpMax)) & LABELSEP & Trim(tmpLabel)
                End If

                ' Column 1 keeps MinUnit as a number; LoadPrice reads it to build the lookup key.
                CURRX.Value(index, CUTICKET) = tmpMin
                Call RSTicket.MoveNext()
            Next index
            Call RSTicket.Close()
            Call LoadPrice()

            ' Binding happens after CURRX is fully loaded, so the grid shows the loaded prices
            ' from the start.
            Call CURRX.BindToGrid(List)
            Call List.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' OK is enabled only for owners with update permission and a non-blank label; Delete needs
    ''' owner and permission only. Called again on every label change.
    ''' </summary>
    Private Sub UpdateContext()
        Dim retOk As Boolean

        retOk = AllowUpd And IsOwner And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid((Trim(mskLabel.Text) <> ""), lblLabel)
        cmdDelete.Enabled = IsOwner And AllowUpd
        cmdOk.Enabled = retOk

    End Sub

    Private Sub GEcboReserved_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcboReserved.Change
        Modify = True
    End Sub

    ''' <summary>
    ''' Each keystroke in the label marks the form modified and re-evaluates whether OK may be
    ''' enabled.
    ''' </summary>
    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        Call UpdateContext()
    End Sub

    ''' <summary>
    ''' Fills the price cells of CURRX from CPrices. For each ticket row and each period pair it
    ''' builds the same key format as LoadPriceCollection: a found price fills both cells of the
    ''' pair, and a missing one leaves both empty.
    ''' </summary>
    Private Sub LoadPrice()
        Dim icol, indLine As Integer
        Dim item, pch As String
        Dim val As Double
        Dim PriceValue As New GBDouble
        Dim TCMU As String
        Dim indP, indC As Short
        Dim Price As GPrice = Nothing

        For indLine = CURRX.LowerBound(1) To CURRX.UpperBound(1)
            ' The ticket code part of the key comes from GetTicketKey's result.
            TCMU = GetTicketKey(CURRX.Value(indLine, CCTICKET)).Code
            ' pch, the company code cut from column 0, is set only in the other-suppliers
            ' configuration; otherwise it stays empty and the key omits the company part, matching
            ' the shorter key of LoadPriceCollection.
            If UI.Company.IsOtherConfigSuppliers() Then
                indP = InStr(CURRX.Value(indLine, CCTICKET), "-")
                pch = Mid(CURRX.Value(indLine, CCTICKET), indP + 1)
                indC = pch.IndexOf(LABELSEP)
                pch = pch.Remove(indC)
            End If
            ' indP is reused to hold the row's MinUnit from column 1.
            indP = CURRX.Value(indLine, CUTICKET)
            ' Steps over the first column of each pair; icol + 1 is the "more unit" column.
            For icol = 2 To CURRX.UpperBound(2) Step 2
                ' With an empty CPrices no lookup happens and Price keeps its earlier value, so
                ' the price cells of every row are blanked.
                If CPrices.Count Then
                    item = Trim(PriceGroup.Code.Value)
                    If Not String.IsNullOrEmpty(pch) Then
                        item = item & "-" & pch.Trim()
                    End If
                    ' With group "PG1", no company part, MinUnit 1, calendar "CAL", period "P1"
                    ' and main currency "EUR" the key is "PG1-<code>-1-CAL-P1-EUR"; Trim(Str(...))
                    ' drops the leading space Str gives positive numbers.
                    item = item & "-" & Trim(TCMU) & "-" & Trim(Str(indP)) & "-" & Trim(PriceGroup.Calendar_Code.Value) & "-" & Trim(Period(icol).Value) & "-" & Trim(UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.Value)
                    Price = FindPriceCollection(item)
                End If
                If Price Is Nothing Then
                    CURRX.Value(indLine, icol) = ""
                    CURRX.Value(indLine, icol + 1) = ""
                Else
                    val = Price.Price.Value
                    CURRX.Value(indLine, icol) = val
                    PriceValue.Value = Price.MoreUnitPrice.Value
                    ' A null "more unit" price shows as an empty cell rather than zero.
                    If PriceValue.DoubleIsNull() Then
                        CURRX.Value(indLine, icol + 1) = ""
                    Else
                        CURRX.Value(indLine, icol + 1) = PriceValue.Value
                    End If
                End If
            Next icol
        Next indLine
    End Sub

    ''' <summary>
    ''' Reads every price of this group for the configured ticket companies into CPrices. The key
    ''' joins group, optional ticket company, ticket code, MinUnit, calendar, period and currency
    ''' with dashes, the same layout LoadPrice rebuilds. If the query fails, CPrices stays empty.
    ''' </summary>
    Private Sub LoadPriceCollection()
        Dim Sel As String
        Dim RS As GMDBResultSet = Nothing
        Dim maxlen, indP As Integer
        Dim pr As GPrice
        Dim key As String

        Sel = "SELECT PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,TCurrency_Code,PeriodType_Cal,PeriodType_CalType"
        Sel = Sel & ",PeriodType_Code,Price,MoreUnitPrice"
        Sel = Sel & " FROM Price"
        Sel = Sel & " WHERE CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        Sel = Sel & " AND PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal
        Sel = Sel & " AND Ticket_CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        If UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Sel, RS, maxlen) Then
            For indP = 0 To maxlen - 1
                pr = New GPrice
                ' CompanyCode is taken from the current company, not from the row.
                pr.CompanyCode.Value = GGlobal.UI.Company.Code.Value
                pr.PriceGroup_Code.SQLToVB(RS.rdoColumns("PriceGroup_Code").Value)
                pr.Ticket_CompanyCode.SQLToVB(RS.rdoColumns("Ticket_CompanyCode").Value)
                pr.Ticket_Code.SQLToVB(RS.rdoColumns("Ticket_Code").Value)
                pr.Ticket_MinUnit = RS.rdoColumns("Ticket_MinUnit").Value
                pr.TCurrency_Code.SQLToVB(RS.rdoColumns("TCurrency_Code").Value)
                pr.PeriodType_cal.SQLToVB(RS.rdoColumns("PeriodType_Cal").Value)
                pr.PeriodType_CalType = RS.rdoColumns("PeriodType_CalType").Value
                pr.PeriodType_Code.SQLToVB(RS.rdoColumns("PeriodType_Code").Value)
                pr.Price.Value = RS.rdoColumns("Price").Value
                pr.MoreUnitPrice.Value = RS.rdoColumns("MoreUnitPrice").Value
                ' The company part is included only in the other-suppliers configuration,
                ' mirroring the condition in LoadPrice.
                If UI.Company.IsOtherConfigSuppliers() Then
                    key = Trim(pr.PriceGroup_Code.Value) & "-" & Trim(pr.Ticket_CompanyCode.Value) & "-" & Trim(pr.Ticket_Code.Value)
                    key = key & "-" & Trim(Str(pr.Ticket_MinUnit)) & "-" & Trim(pr.PeriodType_cal.Value) & "-" & Trim(pr.PeriodType_Code.Value)
                    key = key & "-" & Trim(pr.TCurrency_Code.Value)
                Else
                    key = Trim(pr.PriceGroup_Code.Value) & "-" & Trim(pr.Ticket_Code.Value) & "-" & Trim(Str(pr.Ticket_MinUnit))
                    key = key & "-" & Trim(pr.PeriodType_cal.Value) & "-" & Trim(pr.PeriodType_Code.Value) & "-" & Trim(pr.TCurrency_Code.Value)
                End If
                ' A VB Collection raises an error when a key is added twice, so two rows producing
                ' the same key would stop this load.
                CPrices.Add(pr, key)
                Call RS.MoveNext()
            Next indP
            Call RS.Close()
        End If

    End Sub

    ''' <summary>
    ''' Looks up a price by key; Collection.Item raises an error for an unknown key, which is turned
    ''' into Nothing here.
    ''' </summary>
    Private Function FindPriceCollection(ByRef k As String) As GPrice
        Dim pr As GPrice

        On Error GoTo NotAccess
        pr = CPrices.Item(k)
        FindPriceCollection = pr
        Exit Function
NotAccess:
        FindPriceCollection = Nothing
    End Function

    ''' <summary>
    ''' Empties CPrices, re-queries the tickets into a separate array iTmp and reruns LoadPrice on
    ''' CURRX. With the cache empty, LoadPrice blanks the price cells, matching the just-deleted
    ''' prices. It then hides the "more unit" columns, unchecks chkMorePrice and re-evaluates the
    ''' buttons.
    ''' </summary>
    Private Sub RefreshGrid()
        Dim Sel As String
        Dim RS As GMDBResultSet = Nothing
        Dim iRow As Object
        Dim Iname As New GBString

        GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Collection indexes start at 1, so removing item 1 Count times empties it.
        For index As Short = 0 To CPrices.Count - 1
            Call CPrices.Remove(1)
        Next index
        If PriceGroup.Group_Code.Value = "" Then
            Sel = "SELECT Code,MinUnit,MaxUnit,CompanyCode,Label"
            Sel = Sel & " FROM Ticket"
            Sel = Sel & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
            Sel = Sel & " ORDER BY Code,MinUnit"
        Else
            Sel = "SELECT Code,MinUnit,MaxUnit,Ticket.CompanyCode,Ticket.Label"
            Sel = Sel & " FROM Ticket,GroupTicket"
            Sel = Sel & " WHERE GroupTicket.Group_CompanyCode " & PriceGroup.Group_CompanyCode.VBtoSQLEgal
            Sel = Sel & " AND GroupTicket.Group_Code " & PriceGroup.Group_Code.VBtoSQLEgal
            Sel = Sel & " AND GroupTicket.Group_Type " & PriceGroup.Group_Type.VBtoSQLEgal
            Sel = Sel & " AND Ticket_CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
            Sel = Sel & " AND Ticket.CompanyCode=GroupTicket.Ticket_CompanyCode"
            Sel = Sel & " AND Ticket.Code=GroupTicket.Ticket_Code"
            Sel = Sel & " AND Ticket.MinUnit=GroupTicket.Ticket_MinUnit"
            Sel = Sel & " ORDER BY Code,MinUnit"
        End If
        Call UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Sel, RS, NbrTicket)
        Dim iTmp As New GXArray
        Iname.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.Value
        ' Same shape as CURRX: NbrTicket rows by NbrPeriod * 2 + 2 columns.
        Call iTmp.Redim(0, NbrTicket - 1, 0, NbrPeriod * 2 + 1)
        For iRow = iTmp.LowerBound(1) To iTmp.UpperBound(1)
            Dim tmpCode As String = RS.rdoColumns("Code").Value
            'Charge Colonne PArameter
            Dim tmpMin As Short = RS.rdoColumns("MinUnit").Value
            Dim tmpMax As Short = RS.rdoColumns("MaxUnit").Value
            Dim tmpLabel As String = RS.rdoColumns("Label").Value
            'Premiere Col
            If UI.Company.IsOtherConfigSuppliers() Then
                Dim tmpCompanyCode As String = RS.rdoColumns("CompanyCode").Value
                iTmp.Value(iRow, CCTICKET) = tmpCode & Trim(Str(tmpMin)) & ".." & Trim(Str(tmpMax)) & "-" & Trim(tmpCompanyCode) & LABELSEP & Trim(tmpLabel)
            Else
                iTmp.Value(iRow, CCTICKET) = tmpCode & Trim(Str(tmpMin)) & ".." & Trim(Str(tmpMax)) & LABELSEP & Trim(tmpLabel)
            End If

            'Deuxieme Col
            iTmp.Value(iRow, CUTICKET) = tmpMin
            Call RS.MoveNext()
        Next iRow
        Call RS.MoveFirst()
        Call LoadPrice() 'Charge Matrix Prix
        If NbrPeriod > 0 And NbrTicket > 0 Then
            chkMorePrice.CheckState = System.Windows.Forms.CheckState.Unchecked
            For icol As Short = 3 To NbrCol - 1 Step 2
                ' PAs de prix à l'ecran
                List.Splits(1).DisplayColumns(icol).Visible = False
            Next icol
            List.Refresh()
        End If
        Call UpdateContext() 'Update Color OK CMD
        GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Once the user types a search text, Enter runs the ticket search instead of another default
    ''' button.
    ''' </summary>
    Private Sub mskSearchTicket_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskSearchTicket.Change

        AcceptButton = cmdSearchTicket

    End Sub

    ''' <summary>
    ''' Finds the next ticket whose column-0 text starts with the search text, starting after the
    ''' current row. If nothing is found before the end, it searches once more from the top. For
    ''' example with 10 tickets and the cursor on row 9, the search starts again at row 0; i limits
    ''' it to two passes.
    ''' </summary>
    Private Sub cmdSearchTicket_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearchTicket.Click
        Dim iRow As Integer
        Dim sKey As String
        Dim i As Byte

        If mskSearchTicket.Text <> "" And NbrTicket > 0 Then
            ' The trailing "*" turns Like into a prefix match; with the default binary comparison
            ' it is case-sensitive.
            sKey = mskSearchTicket.Text & "*"
            iRow = List.Bookmark
            If iRow = NbrTicket - 1 Then
                iRow = -1
            End If
            Dim bfound As Boolean = False
            Do
                For iRow = iRow + 1 To NbrTicket - 1
                    If (CURRX.Value(iRow, 0) Like sKey) Then
                        bfound = True
                        Call List.MoveFirst()
                        ' Moves the grid to the found row by going to the first row and moving
                        ' iRow rows down.
                        Call List.MoveRelative(iRow)
                        Exit For
                    End If
                Next iRow
                i = i + 1
                If bfound = False Then
                    iRow = -1
                End If
            Loop Until bfound = True Or i = 2
        End If

    End Sub

    ''' <summary>
    ''' Points the reserved-criteria combo at the user's language, the application database and its
    ''' value domain.
    ''' </summary>
    Private Sub LoadGEcboReserved()
        GEcboReserved.Language = UpgradeSupport.GBasicGBGlobal_definst.GB.Language
        GEcboReserved.DatabaseName = UI.MDataBaseName
        GEcboReserved.Domain = CStr(228)
    End Sub

    ''' <summary>
    ''' Asks before discarding changes only when something was modified and the user may update;
    ''' answering No cancels the close. Otherwise it unregisters the form, hides the calculator and
    ''' may reopen the price group list.
    ''' </summary>
    Private Sub mdiPriceGroupDescribed_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim message As GMessageBox = New GMessageBox()

        If Modify And AllowUpd Then

            If GMessageBox.Display(ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
                e.Cancel = True
                Return
            End If
        End If

        If GGlobal.mdiMainForm.MDIs.Contains(Me.MDIKey) Then
            GGlobal.mdiMainForm.MDIs.Remove(Me.MDIKey)
        End If
        GCalculate.Hide()

        ' The list is shown again only when the setting asks for it and no other form of this type
        ' is open.
        If GGlobal.UI.ReturnList AndAlso Not GGlobal.mdiMainForm.IsOpen(Me.GetType()) Then
            Me.Hide()
            GGlobal.ShowFormList(GetType(frmPriceGroupList))
        End If
    End Sub

    ''' <summary>
    ''' Keeps CURRX in step with the grid for price columns, since saving reads CURRX; ticket
    ''' columns are never written back.
    ''' </summary>
    Private Sub List_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles List.AfterColUpdate
        Dim iRow As Integer

        iRow = List.Bookmark
        If e.ColIndex <> CCTICKET And e.ColIndex <> CUTICKET Then CURRX.Value(iRow, e.ColIndex) = List.Columns(e.ColIndex).Value
        Modify = True

    End Sub

    ''' <summary>
    ''' Non-owners may change only rows whose ticket belongs to their own company (the code after
    ''' the dash in column 0); other edits are reverted in both grid and CURRX. Any non-empty value
    ''' that does not convert to Double is reverted as well.
    ''' </summary>
    Private Sub List_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles List.BeforeColUpdate
        Dim dontSaveThis As Boolean
        Dim iRow, indP As Integer
        Dim pch As String
        Dim indC As Short

        If Not IsOwner Then
            iRow = List.Bookmark
            indP = InStr(CURRX.Value(iRow, CCTICKET), "-")
            pch = Mid(CURRX.Value(iRow, CCTICKET), indP + 1)
            indC = pch.IndexOf(LABELSEP)
            dontSaveThis = Trim(pch.Remove(indC)) <> Trim(UI.Company.Code.Value)
            If dontSaveThis Then
                List.Columns(e.ColIndex).Value = e.OldValue
                CURRX.Value(iRow, e.ColIndex) = e.OldValue
                Return
            End If
        End If

        ' Empty text is accepted, which lets the user clear a price; the conversion below only
        ' tests the value.
        If List.Columns(e.ColIndex).Value <> "" Then
            On Error GoTo InvalidValue
            Dim tmp As Double = List.Columns(e.ColIndex).Value
            Exit Sub
InvalidValue:
            iRow = List.Bookmark
            List.Columns(e.ColIndex).Value = e.OldValue
            CURRX.Value(iRow, e.ColIndex) = e.OldValue
        End If

    End Sub

    ''' <summary>
    ''' Formats every price cell in the main currency's format.
    ''' </summary>
    Private Sub List_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles List.FormatText
        e.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(e.Value)
    End Sub
    ''' <summary>
    ''' After clicking in the grid, owners get Enter mapped to OK.
    ''' </summary>
    Private Sub List_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles List.Click
        If IsOwner Then
            AcceptButton = cmdOk
        End If
    End Sub
    ''' <summary>
    ''' Opens the names manager with the current label, editable only for owners with permission. A
    ''' True result marks the form modified and requests that OK rewrite the localized labels.
    ''' </summary>
    Private Sub cmdNamesManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNamesManager.Click
        If GUIData.frmNamesManager.Display(Me.PriceGroup.Code.Value, Me.mskLabel.Text, Me.IsOwner And Me.AllowUpd, Me.LanguageLabels) Then
            Me.Modify = True
            Me.bUpdateLanguageLabels = True
        End If
    End Sub

    ''' <summary>
    ''' Replaces all localized labels: deletes the stored ones, then adds each entry with a
    ''' non-empty label. Returns False at the first failure so cmdOk_Click ends its transaction with
    ''' the failure flag.
    ''' </summary>
    Private Function UpdateLanguageLabels() As Boolean
        If Not Me.PriceGroup.DeleteLocalizedLabels(False) Then
            Return False
        End If

        For Each language As GData.GLabelView In Me.LanguageLabels
            If Not String.IsNullOrEmpty(language.Label) Then
                If Not Me.PriceGroup.AddNewLocalizedLabel(language, False) Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Copies the selected block, or the current cell when no columns are selected, into the shared
    ''' UI.CopyBuffer tagged as a described-group buffer, so only a matching form accepts the paste.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        If Me.IsOwner Then
            If Me.List.SelectedCols IsNot Nothing AndAlso Me.List.SelectedCols.Count > 0 Then
                If Me.List.SelectedRows IsNot Nothing AndAlso Me.List.SelectedRows.Count > 0 Then
                    UI.CopyBuffer = New GXArray
                    ' The column bound is the selected column count, one more than the last index
                    ' used; cmdPaste_Click stops one short of UpperBound(2), so for 2 rows by 3
                    ' columns the buffer is 0..1 by 0..3 and exactly 3 columns are pasted.
                    UI.CopyBuffer.Redim(0, Me.List.SelectedRows.Count - 1, 0, Me.List.SelectedCols.Count)
                    UI.CopyBufferType = EPriceGroupType.EPGDescribed
                    For i As Integer = 0 To Me.List.SelectedRows.Count - 1
                        For j As Integer = 0 To Me.List.SelectedCols.Count - 1
                            UI.CopyBuffer.Value(i, j) = Me.List.SelectedCols.Item(j).CellValue(Me.List.SelectedRows.Item(i))
                        Next
                    Next
                End If
            ElseIf Me.List.SelectedCols IsNot Nothing Then
                ' A single cell is stored with column bound 1, so the paste loop writes just that
                ' one column.
                UI.CopyBuffer = New GXArray
                UI.CopyBuffer.Redim(0, 0, 0, 1)
                UI.CopyBufferType = EPriceGroupType.EPGDescribed
                UI.CopyBuffer.Value(0, 0) = Me.List(Me.List.Bookmark, Me.List.Col)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the buffer into CURRX starting at the current cell. Cells falling past the last row
    ''' or column are skipped. Each row is refetched so the grid shows the new values, and Modify
    ''' makes OK save them.
    ''' </summary>
    Private Sub cmdPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPaste.Click
        If Me.IsOwner Then
            If Not UI.CopyBuffer Is Nothing AndAlso UI.CopyBuffer.NumberOfRows <> 0 AndAlso UI.CopyBufferType = EPriceGroupType.EPGDescribed Then
                Dim row As Integer = Me.List.Row
                Dim col As Integer = Me.List.Col

                Me.Modify = True

                For i As Integer = 0 To UI.CopyBuffer.NumberOfRows - 1
                    For j As Integer = 0 To UI.CopyBuffer.UpperBound(2) - 1
                        If i + row < Me.List.RowCount And j + col < Me.List.Columns.Count Then
                            Me.CURRX.Value(row + i, col + j) = UI.CopyBuffer.Value(i, j)
                            Me.List.RefetchRow()
                        End If
                    Next
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+C or Ctrl+Insert copies and Ctrl+V or Shift+Insert pastes; And binds tighter than Or,
    ''' so each pair is tested as a unit. Only owners get these shortcuts.
    ''' </summary>
    Private Sub List_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles List.KeyDown
        If Me.IsOwner Then
            If e.Control And e.KeyCode = Keys.C Or e.Control And e.KeyCode = Keys.Insert Then
                Call cmdCopy_Click(cmdCopy, New System.EventArgs())
            End If
            If e.Control And e.KeyCode = Keys.V Or e.Shift And e.KeyCode = Keys.Insert Then
                Call cmdPaste_Click(cmdPaste, New System.EventArgs())
            End If
        End If
    End Sub
End Class
