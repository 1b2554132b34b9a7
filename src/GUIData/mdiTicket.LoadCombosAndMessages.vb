' Fills the ticket form's lookup controls, icons, captions and link-ticket grid from the database
' and the message tables. LoadCombo builds SQL text for each lookup, limits rows to the configured
' company through a helper that supplies the comparison, and hands the text to item-list builders.
' LoadcmbCalculMode and the reference-date combo depend on the same end-validity list setting, so
' they stay consistent. LoadMessage and LoadList address the link-ticket grid by the same column
' positions, so captions, widths, editors and array slots must stay aligned. The form-level flags
' TicketOrParamTicket and Simple decide whether the first entry of Tickets or ParamTickets drives
' the title and the link query, and LoadList leaves NbrLinkTicket and ArrayLinkTicket filled for
' the rest of the form.
Option Strict Off
Option Explicit On

Imports GUI
Imports GUI.GDeclaration
Imports GUI.GTranslator
Imports GData
Imports GBasic
Imports TorvoZo.Resources

Partial Friend Class mdiTicket
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Populates the calendar, tax, sale-validity-rule, reference-date and
    ''' duplicate-printing-format lookups. Each query selects key, company and display columns whose
    ''' names are passed again to MakeItemList, so a renamed alias must be changed in both places.
    ''' </summary>
    Private Sub LoadCombo()
        Dim SQL As String

        'Calendar
        SQL = "SELECT Code,Label,CompanyCode"
        SQL = SQL & " FROM Calendar "
        ' ConfigCodeToSQLEgal(True) returns the comparison part of the company filter, which is
        ' why the text ends in "CompanyCode " with no operator; the same pattern repeats for every
        ' lookup below.
        SQL = SQL & " WHERE CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
        ' The enum is concatenated as its numeric value, so only calendars of the default type are
        ' listed.
        SQL = SQL & " AND Type=" & GData.GDeclaration.ECalendarType.CalendarDefault
        ' Ordering by Code and then CompanyCode puts rows that share a code across companies next
        ' to each other.
        SQL = SQL & " ORDER BY Code,CompanyCode"
        ' The column names passed must match the SELECT aliases exactly; the first flag is True
        ' here and False for the printing formats.
        GComboCalendar.SetItemList(GGData.MakeItemList(True, UI.Company.IsOtherConfigSuppliers, SQL, "Code", "CompanyCode", "Label"))

        'Tax
        SQL = "SELECT Code,Label,CompanyCode"
        SQL = SQL & " FROM Tax "
        SQL = SQL & " WHERE CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
        SQL = SQL & " ORDER BY Code,CompanyCode"
        ' Same shape as the calendar lookup, without the type filter.
        GComboTax.SetItemList(GGData.MakeItemList(True, UI.Company.IsOtherConfigSuppliers, SQL, "Code", "CompanyCode", "Label"))

        ' This combo gets language, message database source and domain rather than a query built
        ' here, so all three must be set before it is used.
        GEcmbSaleValidityRule.Language = GBasicGBGlobal_definst.GB.Language
        GEcmbSaleValidityRule.DatabaseName = GDataGDGlobal_definst.GD.MMessage.Source
        GEcmbSaleValidityRule.Domain = CInt(GData.GDeclaration.EGDDomain.EGDDSaleValidityRule)
        ' Only when an end-validity list code is configured does the reference-date combo get a
        ' query; otherwise its DSN and SQL are left untouched. LoadcmbCalculMode uses the same
        ' test for its by-date-range entry.
        If Not String.IsNullOrEmpty(GDataGDGlobal_definst.GD.GDConfig.EndValidityList_Code.Value) Then
            ' The bound value is the trimmed code, while the shown text joins code and label with
            ' a space, e.g. code "A1" and label "Winter" show as "A1 Winter" and bind "A1".
            SQL = "SELECT LTRIM(rtrim(Code)) AS RCode,Code+' '+Label AS CodeLabel"
            SQL = SQL + " FROM InfoListItem "
            SQL = SQL + " WHERE CompanyCode " & GDataGDGlobal_definst.GD.GDConfig.EndValidityList_CompanyCode.VBtoSQLEgal()
            ' No space comes before the fragment here, so the VBtoSQLEgal result itself must begin
            ' the comparison.
            SQL = SQL + " AND InfoList_Code" & GDataGDGlobal_definst.GD.GDConfig.EndValidityList_Code.VBtoSQLEgal()
            SQL = SQL & " ORDER BY Code,Label"
            ' This combo receives a connection, a query and column names instead of a prebuilt
            ' item list; RCode is the bound value and CodeLabel the displayed text.
            GcmbRefDate.DSN = GDataGDGlobal_definst.GD.DSN
            GcmbRefDate.SQL = SQL
            GcmbRefDate.BoundColumn = "RCode"
            GcmbRefDate.ListField = "CodeLabel"
        End If

        'Print format
        SQL = " SELECT PrintingFormat.Code as PFCode, PrintingFormat.CompanyCode as PFCompanyCode, PrinterType.Label as PTLabel,"
        ' Joins each printing format to its printer type to show the printer label; formats whose
        ' PrinterType_Code has no match are dropped by this inner join.
        SQL = SQL & " PrintingFormat.Support_Code as PFSupportCode, PrintingFormat.Label AS PFLabel"
        SQL = SQL & " FROM PrintingFormat,PrinterType"
        SQL = SQL & " WHERE PrintingFormat.CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
        SQL = SQL & " AND PrintingFormat.PrinterType_Code=PrinterType.Code"
        ' Sorting by printer type label first groups the formats by printer type in the list.
        SQL = SQL & " ORDER BY PrinterType.Label,PrintingFormat.Code,"
        SQL = SQL & "PrintingFormat.Label"
        ' The list is kept in the form-level PrintingFormatItemList, not a local, so it stays
        ' available after this method; this builder takes five column names, adding the support
        ' code to the key, company and label columns.
        PrintingFormatItemList = GPrintingFormat.MakeItemList(False, UI.Company.IsOtherConfigSuppliers, SQL, "PFCode", "PFCompanyCode", "PTLabel", "PFSupportCode", "PFLabel")
        GComboDuplicatePrintingFormat.SetItemList(PrintingFormatItemList)
    End Sub
    ''' <summary>
    ''' Assigns bitmaps from the resource accessor by resource name and pixel size: 32 by 32 for the
    ''' main ticket picture, 16 by 16 for the rest.
    ''' </summary>
    Private Sub LoadIcon()

        'Tab
        picTicket.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Product", 32, 32)
        picSupport.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Medium", 16, 16)
        picCSupport.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Medium", 16, 16)

        'Opengrid
        picSupport.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Medium", 16, 16)
        ' The filter checkbox shows only an image; its meaning reaches the user through the
        ' tooltip set in LoadMessage.
        chkFilterOUT.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Filter", 16, 16)

        'LinkTicket tab
        picLinkTicket.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Product", 16, 16)
        picInfo.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Attribute", 16, 16)
    End Sub

    ''' <summary>
    ''' Sets every caption, label, tab title, tooltip and the window title. Ticket-specific texts
    ''' come from MMessage.FindMessage, keyed by form and message enum; shared words such as Code,
    ''' New, Delete and OK come from the global translator.
    ''' </summary>
    Private Sub LoadMessage()

        'Caption for MoreInfo Lists
        TDBGridLinkTicket.Columns(1).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.TicketLabel)
        ' These indexes are the slots of the array filled in LoadList: 0 quantity, 1 ticket key, 2
        ' label, 3 company, 4 deducted, 5 link type, 6 no-print, 7 free, 8 more-info, 9 minimum
        ' unit.
        TDBGridLinkTicket.Columns(3).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUColCode)
        ' GetCleanMessage post-processes the global label text before it becomes a header, whereas
        ' the Code header in column 3 is used as returned.
        TDBGridLinkTicket.Columns(2).Caption = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUColLabel))
        TDBGridLinkTicket.Columns(5).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.LinkTypeLabel)
        TDBGridLinkTicket.Columns(6).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.NoPrintLabel)
        TDBGridLinkTicket.Columns(7).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.FreeLabel)
        TDBGridLinkTicket.Columns(4).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.QuantityDeductedLabel)
        TDBGridLinkTicket.Columns(0).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.QuantityLabel)
        TDBGridLinkTicket.Columns(8).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.MoreInfoLabel)
        TDBGridLinkTicket.Columns(9).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.MinUnitLabel)

        ' The more-info list has its own column order, unrelated to the link-ticket grid.
        ListMoreInfo.Columns(0).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.InfoCodeLabel)
        ListMoreInfo.Columns(1).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUColCode)
        ListMoreInfo.Columns(2).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.InfoLinkTypeLabel)
        ListMoreInfo.Columns(4).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.TicketOneLabel)
        ListMoreInfo.Columns(5).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.OptionalLabel)
        ListMoreInfo.Columns(3).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.BlockingLabel)
        ListMoreInfo.Columns(6).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ExtendedCodeLabel)
        ListMoreInfo.Columns(7).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.FreeDeductedLabel)
        ListMoreInfo.Columns(8).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.InfoNoPrintLabel)
        ListMoreInfo.Columns(9).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.TicketPrintLabel)


        ' ListPrint and ListCPrint get identical headers, so a change to one column order should
        ' be made in both blocks.
        ListPrint.Columns(3).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PrintSupportLabel)
        ListPrint.Columns(2).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PrintCodeLabel)
        ListPrint.Columns(0).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PrintLabel)
        ListPrint.Columns(1).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUColCode)
        ListPrint.Columns(4).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PrinterLabel)

        ListCPrint.Columns(3).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PrintSupportLabel)
        ListCPrint.Columns(2).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PrintCodeLabel)
        ListCPrint.Columns(0).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PrintLabel)
        ListCPrint.Columns(1).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUColCode)
        ListCPrint.Columns(4).Caption = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PrinterLabel)

        ' TicketOrParamTicket picks which collection drives the title; only the first item, at
        ' index 1, is read.
        If TicketOrParamTicket Then
            Dim aTicket As New GTicket()
            aTicket = CType(Tickets.Item(1), GTicket)
            ' With Simple the title names the record, e.g. code "SKI" with units 1 and 5 gives the
            ' title text followed by " SKI 1..5"; otherwise it ends in " ...".
            If Simple Then
                Me.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ActionFormTitle1) & " " & aTicket.Code.Value & " " & aTicket.MinUnit & ".." & aTicket.MaxUnit
            Else
                Me.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ActionFormTitle1) & " ..."
            End If
            lblMinUnit.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.TicketMinUnitLabel)
        Else
            Dim aParamTicket As New GParamTicket()
            aParamTicket = CType(ParamTickets.Item(1), GParamTicket)
            If Simple Then
                ' Str puts a leading space before a non-negative number and Trim removes it, so
                ' ticket code "T" with minimum unit 2 appears as "T2" after the price group and "
                ' / ".
                Me.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ActionFormTitle2) & " " & aParamTicket.PriceGroup_Code.Value & " / " & aParamTicket.Ticket_Code.Value & Trim(Str(aParamTicket.Ticket_MinUnit))
            Else
                Me.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ActionFormTitle2) & " ..."
            End If
            ' The minimum-unit label text differs between ticket and parameter-ticket modes.
            lblMinUnit.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ParamTicketMinUnitLabel)
        End If

        cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUHelp)

        ' Tab pages are addressed by position, so reordering tabs in the designer changes which
        ' caption each one gets.
        SSTab1.TabPages(0).Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.FrameTariff1Label)
        SSTab1.TabPages(1).Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.FrameTariff2Label)
        SSTab1.TabPages(2).Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.CustomerTabInfoLabel)
        SSTab1.TabPages(3).Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.FrameTariff3Label)
        SSTab1.TabPages(4).Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.FrameTariff4Label)
        SSTab1.TabPages(5).Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.FrameTariff7Label)

        'cmdMoreInfo
        cmdAddMoreInfo.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUNew)
        cmdDeleteMoreInfo.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)
        cmdDeleteLink.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)
        cmdAddLink.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUNew)

        'TAB TARIFFING

        chkPrintable.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PrintableLabel)
        fraTariffing.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.TariffingGroupLabel)
        chkDiscount.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.DiscountLabel)
        chkDefaultPrice.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.DefaultPriceLabel)
        chkUsedForStock.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.UsedForStockLabel)
        lblPriceMode.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PriceModeLabel)
        optAutoPrice.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.AutoPriceLabel)
        optManualUnit.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ManualUnitLabel)
        optManualPrice.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ManualPriceLabel)
        chkProrataPrice.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ProrataPriceLabel)
        fraValid.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ValidGroupLabel)
        chkValid.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ValidLabel)
        chkTomorrowSaleAllowed.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.TomorrowSaleAllowedLabel)
        chkDuplicate.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.DuplicateLabel)
        chkRetraining.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.RetrainingNeededLabel)
        ' chkCDuplicate reuses the same message as chkDuplicate.
        chkCDuplicate.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.DuplicateLabel)

        'TAB2

        lblCalendar.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.CalendarLabel)
        fraCalculMode.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.CalculModeGroupLabel)
        chkWithoutUsage.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.WithoutUsageLabel)
        chkEndSeason.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.EndSeasonLabel)

        'TAB LinkTicket
        lblMorenfolink.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.LinkTicketLabel)
        lblMoreInfos.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.TicketCustomerTabInfoLabel)
        lblTicketLink.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.TicketsLabel)
        lblTickets.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PTicketsLabel)
        lblPrintingFormatTicket.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.TicketPrintinFormatLabel)
        lblPrintingFormat.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PrintingFormatLabel)

        lblCPrintingFormatTicket.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.CTicketPrintinFormatLabel)
        lblCPrintingFormat.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.CPrintingFormatLabel)

        'End of Tab without Support
        lblMaxUnit.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.MaxUnitLabel)

        lblLabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGULabel)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
        cmdOk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK)

        fraId.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.IdGroupLabel)
        lblCodes.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.CodesLabel)
        lblCode.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.CodeLabel)

        lblTax.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.TaxLabel)
        lblSaleValidityRule.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.SaleValidityRuleLabel)

        ' These two texts are stored in form fields rather than shown, so other code in the form
        ' can display them later.
        SameOrder = MMessage.FindMessage(EGFormName._Ticket, EGTicket.SameOrder)
        SameOrderTitle = MMessage.FindMessage(EGFormName._Ticket, EGTicket.SameOrderTitle)

        ' Buttons that show only images get their meaning through ToolTip1.
        ToolTip1.SetToolTip(cmdNamesManager, MMessage.FindMessage(EGFormName._Ticket, EGTicket.NamesManager))
        ToolTip1.SetToolTip(chkFilterOUT, GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUFiltered))
        lblSupportAll.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.SupportAllLabel)
        lblSupportIn.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.SupportInLabel)
        ToolTip1.SetToolTip(cmdAddSupport, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUNew)))
        ToolTip1.SetToolTip(cmdDelSupport, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)))
        ToolTip1.SetToolTip(cmdDeletePrint, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)))
        ToolTip1.SetToolTip(cmdAddPrint, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUNew)))

        ToolTip1.SetToolTip(cmdAddCSupport, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUNew)))
        ToolTip1.SetToolTip(cmdDelCSupport, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)))
        ToolTip1.SetToolTip(cmdAddCPrint, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUNew)))
        ToolTip1.SetToolTip(CmdDeleteCPrint, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)))

        lblRefundTicket.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.RefundTicketLabel)
        fraRefundTicket.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.RefundTicketGroupLabel)
        ' The C-prefixed support labels reuse the same messages as the plain ones.
        lblCSupportAll.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.SupportAllLabel)
        lblCSupportIn.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.SupportInLabel)

        fraReloading.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ReloadingGroupLabel)
        lblReloadTicketGroup.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ReloadTicketGroupTypeLabel)
        fraAccessPermissionType.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PermissionTypeGroupLabel)
        fraDepositRequired.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PermissionDeposit)
        chkDepositRequired.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PermissionDepositAmount)
        lblPermissionType.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PermissionTypeLabel)
        lblNumberOfUnits.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.UnitsOnCard)
        lblPaylaterContractOver.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PaylaterContractOverLabel)
        lblPaylaterContractRefund.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.PaylaterContractRefundLabel)

        lblCompany.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCompanyCode)
        lblDuplicatePrintingFormat.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.DuplicatePrintFormatLabel)
        lblValidityDuration.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.ValidityDurationLabel)
        lblCalculMode.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.CalculModeLabel)
        chkDeposit.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.Deposit)
        chkB2CRequired.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.B2CRequired)

        chkLinkedCancelable.Text = MMessage.FindMessage(EGFormName._Ticket, EGTicket.LinkedCancelable)

        ' Runs after the title is built above so the read-only marker is appended to it; the
        ' marker is added when either IsOwner or AllowUpd is False.
        If Not IsOwner Or Not AllowUpd Then
            Me.Text = Me.Text & " " & GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUReadOnly)
        End If

        ' Both date labels take the same global Date text.
        With GUIGUIGlobal_definst.GU.Translator
            lblValidityFixedDate.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUDate)
            lblRefDate.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUDate)
        End With
    End Sub
    ''' <summary>
    ''' Fills cmbCalculMode in a fixed order, so each item's index is its position here: 0
    ''' Correcting, 1 Hebdo, 2 Event, 3 Infinite.
    ''' </summary>
    Private Sub LoadcmbCalculMode()

        'Calcul Mode
        With GUIGUIGlobal_definst.GU.Translator
            cmbCalculMode.Items.Add(.GetCleanMessage(MMessage.FindMessage(EGFormName._Ticket, EGTicketCalculMode.Correcting)))
            cmbCalculMode.Items.Add(.GetCleanMessage(MMessage.FindMessage(EGFormName._Ticket, EGTicketCalculMode.Hebdo)))
            cmbCalculMode.Items.Add(.GetCleanMessage(MMessage.FindMessage(EGFormName._Ticket, EGTicketCalculMode.Event)))
            cmbCalculMode.Items.Add(.GetCleanMessage(MMessage.FindMessage(EGFormName._Ticket, EGTicketCalculMode.Infinite)))
            ' The optional by-date-range entry is appended last, so the first four indexes stay
            ' the same whether or not the end-validity list is configured.
            If Not String.IsNullOrEmpty(GDataGDGlobal_definst.GD.GDConfig.EndValidityList_Code.Value) Then
                cmbCalculMode.Items.Add(.GetCleanMessage(MMessage.FindMessage(EGFormName._Ticket, EGTicketCalculMode.ByDateRange)))
            End If
        End With
    End Sub
    ''' <summary>
    ''' Configures the link-ticket grid's layout and editors. When Simple is True it then loads the
    ''' links of the first ticket or parameter ticket into ArrayLinkTicket; otherwise it leaves that
    ''' array empty. Either way the array is bound to the grid.
    ''' </summary>
    Private Sub LoadList()

        'Grid LinkTicket
        Dim SQLQuery As String
        ' r is filled by ExecuteQueryWithResult; starting it as Nothing gives the close test after
        ' the loop a defined value.
        Dim r As GMDBResultSet = Nothing
        ' One GBString converts every text column, so its Value must be used before the next
        ' SQLToVB call overwrites it.
        Dim VBstring As New GBString

        ' Widths apply to split 0, the only split configured here; columns 9 and 10 get no width
        ' because they are hidden below.
        TDBGridLinkTicket.Splits(0).DisplayColumns(0).Width = 100
        TDBGridLinkTicket.Splits(0).DisplayColumns(1).Width = 100
        TDBGridLinkTicket.Splits(0).DisplayColumns(2).Width = 180
        TDBGridLinkTicket.Splits(0).DisplayColumns(3).Width = 90
        TDBGridLinkTicket.Splits(0).DisplayColumns(4).Width = 190
        TDBGridLinkTicket.Splits(0).DisplayColumns(5).Width = 150
        TDBGridLinkTicket.Splits(0).DisplayColumns(6).Width = 110
        TDBGridLinkTicket.Splits(0).DisplayColumns(7).Width = 90
        TDBGridLinkTicket.Splits(0).DisplayColumns(8).Width = 90
        ' Columns 1, 2 and 3 are greyed; only 1 and 2 are locked further down.
        TDBGridLinkTicket.Splits(0).DisplayColumns(1).Style.BackColor = GUIGUIGlobal_definst.GU.GGrey
        TDBGridLinkTicket.Splits(0).DisplayColumns(3).Style.BackColor = GUIGUIGlobal_definst.GU.GGrey
        TDBGridLinkTicket.Splits(0).DisplayColumns(2).Style.BackColor = GUIGUIGlobal_definst.GU.GGrey
        ' The company column is shown and resizable only when other configuration suppliers apply.
        TDBGridLinkTicket.Splits(0).DisplayColumns(3).Visible = UI.Company.IsOtherConfigSuppliers
        TDBGridLinkTicket.Splits(0).DisplayColumns(3).AllowSizing = UI.Company.IsOtherConfigSuppliers

        ' Columns 9 and 10 hold the minimum and maximum unit, kept in the array but not shown.
        TDBGridLinkTicket.Splits(0).DisplayColumns(10).Visible = False
        TDBGridLinkTicket.Splits(0).DisplayColumns(9).Visible = False

        ' Key and label cannot be edited in the grid, and column selection is turned off.
        TDBGridLinkTicket.Splits(0).DisplayColumns(1).Locked = True
        TDBGridLinkTicket.Splits(0).DisplayColumns(2).Locked = True
        TDBGridLinkTicket.AllowColSelect = False

        ' Boolean slots 4, 6, 7 and 8 become check boxes; slot 5 becomes a combo of link types.
        TDBGridLinkTicket.Columns(8).ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox
        TDBGridLinkTicket.Columns(4).ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox
        TDBGridLinkTicket.Columns(5).ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.ComboBox
        TDBGridLinkTicket.Columns(7).ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox
        TDBGridLinkTicket.Columns(6).ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox

        ' ExtendRightColumn stretches the last visible column to fill the grid width.
        TDBGridLinkTicket.Splits(0).DisplayColumns(8).AllowSizing = False
        TDBGridLinkTicket.Splits(0).ExtendRightColumn = True
        Dim bOnePrint, bFree, bDeduct As Boolean
        Dim iQty, iTicketMinUnit, iTicketMaxUnit As Short
        Dim i As Integer
        ' Each of the three link-type entries pairs an enum value, converted to text, with a
        ' message looked up using the same first argument and second arguments 0, 1 and 2.
        Dim label2 As String = GDataGDGlobal_definst.GD.MMessage.FindMessage(78, 0)
        Dim Not_ As New C1.Win.C1TrueDBGrid.ValueItem(CStr(GData.GDeclaration.ELinkTicketType.ELTTMandatory), label2)
        label2 = GDataGDGlobal_definst.GD.MMessage.FindMessage(78, 1)
        Dim Normal As New C1.Win.C1TrueDBGrid.ValueItem(CStr(GData.GDeclaration.ELinkTicketType.ELTTRecommended), label2)
        label2 = GDataGDGlobal_definst.GD.MMessage.FindMessage(78, 2)
        Dim Reload As New C1.Win.C1TrueDBGrid.ValueItem(CStr(GData.GDeclaration.ELinkTicketType.ELTTOptional), label2)

        ' Clearing first stops repeated calls from stacking duplicate entries; Translate makes the
        ' grid show the message for a stored link-type code instead of the number.
        TDBGridLinkTicket.Columns(5).ValueItems.Values.Clear()
        TDBGridLinkTicket.Columns(5).ValueItems.Translate = True
        TDBGridLinkTicket.Columns(5).ValueItems.Values.Add(Not_)
        TDBGridLinkTicket.Columns(5).ValueItems.Values.Add(Normal)
        TDBGridLinkTicket.Columns(5).ValueItems.Values.Add(Reload)

        ' Only the Simple case queries the database.
        If Simple Then
            If TicketOrParamTicket Then
                ' Item(1) is the first element of the one-based collection.
                Dim aTicket As GTicket = CType(Tickets.Item(1), GTicket)
                Dim bLinkedCancelable As Boolean = aTicket.LinkedCancelable.Value

                ' Joins each link row to the Ticket table to pick up the linked ticket's Label and
                ' MaxUnit; LTicket_ columns identify the linked ticket and MTicket_ columns the
                ' main one.
                SQLQuery = "SELECT LTicket_CompanyCode AS CompanyCode,LTicket_Code AS Code,LTicket_MinUnit AS MinUnit,"
                SQLQuery = SQLQuery & "LinkTicketType,LT.OnePrinting As OnePrint,FreeLink,"
                SQLQuery = SQLQuery & "QuantityDeducted,Quantity,MoreInfoLink,Label,MaxUnit"
                SQLQuery = SQLQuery & " FROM PriceGroupLinkTicket as LT, Ticket as T "
                ' For a plain ticket, links are read under the reserved price group and filtered
                ' on MTicket_CompanyCode; the parameter-ticket branch uses its own price group and
                ' filters on LT.CompanyCode.
                SQLQuery = SQLQuery & " WHERE MTicket_CompanyCode " & aTicket.CompanyCode.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND PriceGroup_Code " & GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND MTicket_Code " & aTicket.Code.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND MTicket_MinUnit=" & aTicket.MinUnit
                ' These three conditions match the linked ticket by code, minimum unit and
                ' company.
                SQLQuery = SQLQuery & " AND LTicket_Code=Code"
                SQLQuery = SQLQuery & " AND LTicket_MinUnit=MinUnit"
                SQLQuery = SQLQuery & " AND LTicket_CompanyCode=T.CompanyCode"

            Else
                Dim aParamTicket As GParamTicket
                aParamTicket = CType(ParamTickets.Item(1), GParamTicket)

                Dim bLinkedCancelable As Boolean = aParamTicket.LinkedCancelable.Value

                SQLQuery = "SELECT LTicket_CompanyCode AS CompanyCode,LTicket_Code AS Code,LTicket_MinUnit AS MinUnit,"
                SQLQuery = SQLQuery & "LinkTicketType,LT.OnePrinting As OnePrint,FreeLink,"
                SQLQuery = SQLQuery & "QuantityDeducted,Quantity,MoreInfoLink,Label,MaxUnit"
                SQLQuery = SQLQuery & " FROM PriceGroupLinkTicket AS LT,Ticket AS T"
                SQLQuery = SQLQuery & " WHERE LT.CompanyCode " & aParamTicket.CompanyCode.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND PriceGroup_Code " & aParamTicket.PriceGroup_Code.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND MTicket_Code " & aParamTicket.Ticket_Code.VBtoSQLEgal()
                ' The minimum unit is concatenated as a number, without quotes.
                SQLQuery = SQLQuery & " AND MTicket_MinUnit=" & aParamTicket.Ticket_MinUnit
                SQLQuery = SQLQuery & " AND LTicket_Code=Code"
                SQLQuery = SQLQuery & " AND LTicket_MinUnit=MinUnit"
                SQLQuery = SQLQuery & " AND LTicket_CompanyCode=T.CompanyCode"
            End If

            ' The call fills r and supplies NbrLinkTicket, which sizes the array below.
            GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLQuery, r, NbrLinkTicket)
            ' Rows run from 0 to NbrLinkTicket - 1 and columns from 0 to 10; with zero rows the
            ' upper bound is -1, the range is empty and the loop is skipped.
            ArrayLinkTicket.Redim(0, NbrLinkTicket - 1, 0, 10)
            ' One result row is read per array row and the cursor advances with MoveNext, so the
            ' count must match the records returned.
            For i = ArrayLinkTicket.LowerBound(1) To ArrayLinkTicket.UpperBound(1)
                VBstring.SQLToVB(r.rdoColumns("CompanyCode").Value)
                ArrayLinkTicket(i, 3) = VBstring.Value
                ' This code stays in VBstring while the unit columns are read and is then joined
                ' with the trimmed minimum unit into the key in slot 1, e.g. "ADULT" and 3 give
                ' "ADULT3"; the label is converted only afterwards, which is why the order
                ' matters.
                VBstring.SQLToVB(r.rdoColumns("Code").Value)
                iTicketMinUnit = r.rdoColumns("MinUnit").Value
                ArrayLinkTicket(i, 9) = iTicketMinUnit
                iTicketMaxUnit = r.rdoColumns("MaxUnit").Value
                ArrayLinkTicket(i, 10) = iTicketMaxUnit
                ' La création de lien sur une catégorie de personne crée 2 lignes identiques
                ArrayLinkTicket(i, 1) = VBstring.Value & Trim(Str(iTicketMinUnit))

                ' Slot 5 keeps the raw link type, which the value items defined above translate
                ' for display.
                ArrayLinkTicket(i, 5) = r.rdoColumns("LinkTicketType").Value
                bOnePrint = r.rdoColumns("OnePrint").Value
                ' The flag is inverted because slot 6 is captioned as no-print, so the box is
                ' checked when OnePrinting is False.
                ArrayLinkTicket(i, 6) = Not bOnePrint
                bFree = r.rdoColumns("FreeLink").Value
                ArrayLinkTicket(i, 7) = bFree
                bDeduct = r.rdoColumns("QuantityDeducted").Value
                ArrayLinkTicket(i, 4) = bDeduct
                iQty = r.rdoColumns("Quantity").Value
                ArrayLinkTicket(i, 0) = iQty
                VBstring.SQLToVB(r.rdoColumns("Label").Value)
                ArrayLinkTicket(i, 2) = VBstring.Value
                ' bFree is reused here to carry the more-info flag.
                bFree = r.rdoColumns("MoreInfoLink").Value
                ArrayLinkTicket(i, 8) = bFree
                r.MoveNext()
            Next i
            ' Closing is skipped when the query left r as Nothing.
            If Not r Is Nothing Then
                r.Close()
            End If
        Else
            ' Resetting the count gives the empty range 0 to -1, so the grid shows no rows and
            ' later code sees zero links.
            NbrLinkTicket = 0
            ArrayLinkTicket.Redim(0, NbrLinkTicket - 1, 0, 10)
        End If
        ' Binding happens in both branches, so the grid always reflects the current array.
        ArrayLinkTicket.BindToGrid(TDBGridLinkTicket)

        ' Without links there is nothing to delete, and the linked-cancelable option is disabled;
        ' when bEnablePermissionTypeDTA is set, it is forced to checked first.
        If NbrLinkTicket = 0 Then
            cmdDeleteLink.Enabled = False
            If bEnablePermissionTypeDTA Then
                chkLinkedCancelable.Checked = True
            End If
            chkLinkedCancelable.Enabled = False
        End If

    End Sub

End Class
