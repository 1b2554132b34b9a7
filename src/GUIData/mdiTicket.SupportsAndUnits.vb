' Edits the support lists, access-control settings, refund and reload choices and link-ticket grid
' of the ticket form, for either a ticket or a parameterised ticket. The form's
' TicketOrParamTicket flag decides whether Tickets.Item(1) or ParamTickets.Item(1) is read, and
' Simple gates every per-ticket preselection. A bSale argument picks between the sale controls and
' the C-prefixed cancellation controls, so LoadSupports, AddSupport and DeleteSupport share one
' code path for both sets. Most handlers set the shared Modify flag and call UpdateContext, and
' the access-control handlers do so only once TabAccessControlLoaded is true. GetNumberOfUnits and
' SetNumberOfUnits convert between a stored unit count and either a plain number or an HH:MM
' minute field.
#Region "Imports"

Imports System.Collections.Generic

Imports GUI.GDeclaration
Imports GData.GDeclaration

Imports Microsoft.VisualBasic.Compatibility

#End Region

Partial Friend Class mdiTicket
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' The first sixteen members take the values 0 to 15 implicitly, and EColCode through
    ''' EColLinkTicketType are also compared with e.ColIndex in the link-ticket grid handlers, so
    ''' reordering this block changes which grid columns those handlers act on. The values 16, 21 to
    ''' 26, 51 to 53, 76 and 77 are not used by any member.
    ''' </summary>
    Private Enum ELabel
        EColCode = 0
        EColMinUnit
        EColLinkTicketType
        EColFreeLink
        EColOnePrint
        EColQteDeducted
        EColQte
        EColMICode
        EColMIStore
        EColMIObligatory
        EColMIStart
        EColMIEnd
        EColMILabel
        ETitle
        EColPRCode
        EColPRLabel

        ''' <summary>
        ''' The explicit numbering restarts at 17, so adding two or more members to the implicit
        ''' block above would repeat the value 17 or later ones, and VB accepts duplicate enum
        ''' values without error.
        ''' </summary>
        ELTabCar = 17
        ELTabImp = 18
        ELTabLin = 19
        ELTabInf = 20
        ELchkPrintable = 27
        ELfraTariffing = 28
        ELchkDiscount = 29
        ELchkDefaultPrice = 30
        ELfraPriceMode = 31
        ELoptAutoPrice = 32
        ELoptManualPrice = 33
        ELchkProrataPrice = 34
        ELfraValid = 35
        ELchkValid = 36
        ELlblCalendar = 37
        ELblfraCalculMode = 38
        ELoptNoCalculMode = 39
        ELoptCalculUnit = 40
        ELoptCalculDuration = 41
        ELfraDuration = 42
        EoptManualUnit = 43
        ELlblmoreInfoLink = 44
        ELlblMoreInfos = 45
        ELlblTicketLink = 46
        ELlblTickets = 47
        ELlblPrintingFormatTicket = 48
        ELlblPrintingFormat = 49
        ELlblMaxUnit = 50
        ELFraId = 54
        ELlblCodes = 55
        ELlblCode = 56
        ELlblMinUnit = 57
        ELlblTax = 58
        EColMoreInfoLink = 59
        ElblRefundTicket = 60
        EColSupp = 61
        EColPREmet = 62
        EColMIUse = 63
        ElchkDuplicate = 64
        EOptFixedDate = 65
        EColMIOrder = 66
        ErrSameOrder = 67
        ErrSameOrderTitle = 68
        EColPRSupport = 69
        EIndefini = 70
        ELTabCImp = 71
        ELchkRetraining = 72
        ELlblCPrintingFormatTicket = 73
        ELlblCPrintingFormat = 74
        EfraRefundTicket = 75

        ElblCalculMode = 78
        ECmdNamesManager = 79

        ElblSaleValidityRule = 80
        ElblSupportAll = 81
        ElblSupportIn = 82
        EchkWithoutUsage = 83
        EchkEndSeason = 84
        ELTabAccessControl = 85
        EfraReloading = 86
        ElblReloadTicketGroup = 87
        EfraAccessPermissionType = 88
        ElblPermissionType = 89
        ElblNumberOfUnits = 90
        ElblPriceGroup = 91
        ETitleParam = 92
        ElblDuplicatePrintingFormat = 93
        ElblValidityDuration = 94
        ElblchkDeposit = 95
        ElblchkB2CRequired = 96
        ElblPaylaterOver = 97
        ElblPaylaterRefund = 98
        ElblLinkedCancelable = 99
        chkTomorrowSaleAllowed = 100
        EColMIApplyForAll = 101
        ELchkUsedForStock = 102
        EfraDepositRequired = 103
        EchkDepositRequired = 104
        EOptDateInList = 105
    End Enum

    ''' <summary>
    ''' Turns the sale support lists on or off. The add button is always left disabled here, and the
    ''' delete button is enabled only when the lists are enabled and the chosen list holds at least
    ''' one support.
    ''' </summary>
    Private Sub EnableSupport(ByVal enabled As Boolean)

        lblSupportAll.Enabled = enabled
        lblSupportIn.Enabled = enabled
        picSupport.Visible = enabled
        lstSupportIn.Enabled = enabled
        lstSupportAll.Enabled = enabled

        ' The lists are greyed only when the user is not the owner and the lists are being
        ' disabled; enabling them does not reset the back colour here.
        If Not IsOwner And Not enabled Then
            lstSupportIn.BackColor = System.Drawing.SystemColors.Control
            lstSupportAll.BackColor = System.Drawing.SystemColors.Control
        End If

        cmdAddSupport.Enabled = False
        cmdDelSupport.Enabled = enabled And lstSupportIn.Items.Count > 0

    End Sub

    ''' <summary>
    ''' Does the same as EnableSupport for the cancellation support controls, which LoadSupports
    ''' fills from the cancel support type.
    ''' </summary>
    Private Sub EnableCSupport(ByVal enabled As Boolean)

        lblCSupportAll.Enabled = enabled
        lblCSupportIn.Enabled = enabled
        picCSupport.Visible = enabled
        lstCSupportIn.Enabled = enabled
        lstCSupportAll.Enabled = enabled

        If Not IsOwner And Not enabled Then
            lstCSupportIn.BackColor = System.Drawing.SystemColors.Control
            lstCSupportAll.BackColor = System.Drawing.SystemColors.Control
        End If

        cmdAddCSupport.Enabled = False
        cmdDelCSupport.Enabled = enabled And lstCSupportIn.Items.Count > 0

    End Sub


    ''' <summary>
    ''' Fills the chosen list with the supports linked to the ticket and the other list with the
    ''' remaining supports in the company scope, then checks the default support. When Simple is
    ''' false, AllSupplierList stays the empty list created below, so the chosen list stays empty
    ''' and every support in scope goes to the other list.
    ''' </summary>
    Private Sub LoadSupports(ByVal bSale As Boolean)

        Dim sSQL As String = ""

        Dim Ticket As GData.GTicket = Nothing

        Dim ParamTicket As GData.GParamTicket = Nothing
        Dim ilbxAll, ilbxIn As System.Windows.Forms.ListBox
        Dim ichklbxIn As System.Windows.Forms.CheckedListBox
        Dim icmdDef As System.Windows.Forms.Button
        Dim iSupp As Short
        Dim iItemIn As Integer
        Dim AllSupplierList As New GBasic.GItemList(True, True)
        Dim DefSupplier As New GBasic.GItemList(True, True)

        ' True selects the sale controls and False the cancellation controls; the query below uses
        ' the matching ETSTSale or ETSTCancel support type.
        If bSale Then
            ilbxAll = lstSupportAll
            ichklbxIn = lstSupportIn
            icmdDef = cmdDelSupport
        Else
            ilbxAll = lstCSupportAll
            ichklbxIn = lstCSupportIn
            icmdDef = cmdDelCSupport
        End If

        ichklbxIn.Items.Clear()

        If Simple Then

            'Recherche des billets

            If TicketOrParamTicket Then

                ' Only the first entry of the one-based collection is read in Simple mode.
                Ticket = Tickets.Item(1)

                ' The linked supports are queried only when the variable-support flag of the
                ' chosen kind is set; otherwise sSQL keeps its initial value.
                If CBool(IIf(bSale, Ticket.VariableSupport.Value, Ticket.CVariableSupport.Value)) Then

                    sSQL = "SELECT S.Code, S.Label, S.CompanyCode "
                    sSQL = sSQL & " FROM PriceGroupTicketSupport AS TS, Support as S"
                    ' Each VBtoSQLEgal fragment supplies both the comparison and the value, which
                    ' is why no operator follows the column name.
                    sSQL = sSQL & " WHERE TS.Ticket_CompanyCode " & Ticket.CompanyCode.VBtoSQLEgal()
                    ' A plain ticket is matched on the reserved price group code only, while the
                    ' parameterised query below also filters on the price group company code.
                    sSQL = sSQL & " AND TS.PriceGroup_Code " & GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLEgal()
                    sSQL = sSQL & " AND TS.Ticket_Code " & Ticket.Code.VBtoSQLEgal()
                    sSQL = sSQL & " AND TS.Ticket_MinUnit=" & CStr(Ticket.MinUnit)
                    sSQL = sSQL & " AND TS.TicketSupportType=" & IIf(bSale, EticketSupportType.ETSTSale, EticketSupportType.ETSTCancel)
                    sSQL = sSQL & " AND S.CompanyCode=TS.Support_CompanyCode AND S.Code = TS.Support_Code"
                    sSQL = sSQL & " ORDER BY S.Code, S.CompanyCode"

                End If

            Else

                ParamTicket = ParamTickets.Item(1)

                If CBool(IIf(bSale, ParamTicket.VariableSupport.Value, ParamTicket.CVariableSupport.Value)) Then

                    sSQL = "SELECT S.Code, S.Label, S.CompanyCode "
                    sSQL = sSQL & " FROM PriceGroupTicketSupport AS TS, Support as S"
                    sSQL = sSQL & " WHERE TS.Ticket_CompanyCode " & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal()
                    sSQL = sSQL & " AND TS.PriceGroup_CompanyCode " & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal()
                    sSQL = sSQL & " AND TS.PriceGroup_Code " & ParamTicket.PriceGroup_Code.VBtoSQLEgal()
                    sSQL = sSQL & " AND TS.Ticket_Code " & ParamTicket.Ticket_Code.VBtoSQLEgal()
                    sSQL = sSQL & " AND TS.Ticket_MinUnit=" & CStr(ParamTicket.Ticket_MinUnit)

                    sSQL = sSQL & " AND TS.TicketSupportType=" & IIf(bSale, EticketSupportType.ETSTSale, EticketSupportType.ETSTCancel)
                    sSQL = sSQL & " AND S.CompanyCode=TS.Support_CompanyCode AND S.Code = TS.Support_Code"
                    sSQL = sSQL & " ORDER BY S.Code, S.CompanyCode"

                End If

            End If

            'Remplissage de la liste de la société configurées pour un billet donné
            AllSupplierList = GData.GGData.MakeItemList(True, UI.Company.IsOtherConfigSuppliers(), sSQL, "Code", "CompanyCode", "Label")
            ' The checked list is filled in the same order as AllSupplierList, so an index
            ' returned by AllSupplierList.SearchItem is used further down as an index into
            ' ichklbxIn.
            ichklbxIn.Items.AddRange(AllSupplierList.ToArray())

        End If

        'Remplissage de tous les fournisseurs disponibles autres que ceux configurés pour le billet
        ilbxAll.Items.Clear()
        ' Every support in the configured company scope, sorted the same way as the linked
        ' supports.
        sSQL = " SELECT Code, Label, CompanyCode FROM Support WHERE Support.CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
        sSQL = sSQL & " ORDER BY Code, CompanyCode"
        DefSupplier = GData.GGData.MakeItemList(True, UI.Company.IsOtherConfigSuppliers(), sSQL, "Code", "CompanyCode", "Label")

        Dim itmSupplier As GBasic.GItem

        For Each itmSupplier In DefSupplier
            ' A negative result means not found, so supports already in the chosen list are left
            ' out of the other list.
            If AllSupplierList.SearchItem(itmSupplier.Code, itmSupplier.Suffix) < 0 Then
                ilbxAll.Items.Add(itmSupplier)
            End If
        Next

        If Simple Then

            ' A probe item built from the ticket's default support code and company, for the sale
            ' or cancel kind.
            itmSupplier = New GBasic.GItem()

            If TicketOrParamTicket Then
                itmSupplier.Code = IIf(bSale, Ticket.Support_Code.Value, Ticket.CSupport_Code.Value)
                itmSupplier.Suffix = IIf(bSale, Ticket.Support_CompanyCode.Value, Ticket.CSupport_CompanyCode.Value)
            Else
                itmSupplier.Code = IIf(bSale, ParamTicket.Support_Code.Value, ParamTicket.CSupport_Code.Value)
                itmSupplier.Suffix = IIf(bSale, ParamTicket.Support_CompanyCode.Value, ParamTicket.CSupport_CompanyCode.Value)
            End If

            iSupp = DefSupplier.SearchItem(itmSupplier.Code, itmSupplier.Suffix)

            If iSupp >= 0 Then

                itmSupplier = DefSupplier.Item(iSupp)

                ' The other list holds the same item objects as DefSupplier, so this removal finds
                ' it by reference; if the default was already in the chosen list it was never
                ' added here and the removal does nothing.
                ilbxAll.Items.Remove(itmSupplier)

                iItemIn = AllSupplierList.SearchItem(itmSupplier.Code, itmSupplier.Suffix)

                ' A default that is not linked to the ticket is appended, and Add returns its new
                ' index so it can be checked.
                If iItemIn < 0 Then
                    iItemIn = ichklbxIn.Items.Add(itmSupplier)
                End If

                ichklbxIn.SetItemChecked(iItemIn, True)
            Else
                'Liste des fournisseurs par défaut
                iSupp = AllSupplierList.SearchItem(itmSupplier.Code, itmSupplier.Suffix)
                ' The default is outside the company scope but linked to the ticket; the index
                ' works in the checked list because both lists share one order.
                If iSupp >= 0 Then
                    ichklbxIn.SetItemChecked(iSupp, True)
                Else
                    'Pas de fournisseurs par défaut
                    If ichklbxIn.Items.Count > 0 Then
                        ' With no default found anywhere the first linked support is checked, so
                        ' in Simple mode a non-empty chosen list always ends the load with a
                        ' checked entry.
                        ichklbxIn.SetItemChecked(0, True)
                    End If
                End If
            End If

        End If

        ' The delete button is only enabled here, never disabled, so its state from EnableSupport
        ' stays when the list is empty or disabled.
        If ichklbxIn.Enabled And ichklbxIn.Items.Count > 0 Then
            ichklbxIn.SelectedIndex = 0
            icmdDef.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Moves the selected support from the other list to the chosen list. Modify is set before the
    ''' selection is checked, so the form is marked changed even when nothing is selected.
    ''' </summary>
    Public Sub AddSupport(ByVal bSale As Boolean)

        Dim iSupp As Short
        Dim ilbxAll, ilbxIn As System.Windows.Forms.ListBox
        Dim ichklbxIn As System.Windows.Forms.CheckedListBox

        Dim icmdAdd, icmdDef As System.Windows.Forms.Button
        Dim Supp As New GBasic.GItem()

        Modify = True

        If bSale Then
            ilbxAll = lstSupportAll
            ichklbxIn = lstSupportIn

            icmdAdd = cmdAddSupport
            icmdDef = cmdDelSupport
        Else
            ilbxAll = lstCSupportAll
            ichklbxIn = lstCSupportIn

            icmdAdd = cmdAddCSupport
            icmdDef = cmdDelCSupport
        End If

        ' With no selection SelectedIndex is -1 and SelectedItem is Nothing, which the test below
        ' catches before RemoveAt could fail.
        iSupp = ilbxAll.SelectedIndex
        Supp = CType(ilbxAll.SelectedItem, GBasic.GItem)

        If Not (Supp Is Nothing) Then
            ilbxAll.Items.RemoveAt(iSupp)

            ichklbxIn.Items.Add(Supp)

            ' The first support added to an empty chosen list is checked and selected, keeping a
            ' checked default once the list has entries.
            If ichklbxIn.Items.Count = 1 Then
                ichklbxIn.SetItemChecked(0, True)
                ichklbxIn.SelectedIndex = 0
                icmdDef.Enabled = True
            End If

            ilbxAll.SelectedIndex = -1
            icmdAdd.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Moves the selected support back to the other list. If the removed entry was checked and
    ''' others remain, the first one is checked; for example removing checked A from [A, B, C]
    ''' leaves [B, C] with B checked, while removing B leaves A checked as before.
    ''' </summary>
    Public Sub DeleteSupport(ByVal bSale As Boolean)

        Dim iSupp As Short
        Dim blbxIn As Boolean

        Dim ilbxAll, ilbxIn As System.Windows.Forms.ListBox
        Dim ichklbxIn As System.Windows.Forms.CheckedListBox
        Dim icmdDef As System.Windows.Forms.Button
        Dim Supp As New GBasic.GItem()

        Modify = True

        If bSale Then
            ilbxAll = lstSupportAll
            ichklbxIn = lstSupportIn
            icmdDef = cmdDelSupport
        Else
            ilbxAll = lstCSupportAll
            ichklbxIn = lstCSupportIn
            icmdDef = cmdDelCSupport
        End If

        iSupp = ichklbxIn.SelectedIndex
        Supp = CType(ichklbxIn.SelectedItem, GBasic.GItem)

        If Not (Supp Is Nothing) Then
            ' The check state is read before RemoveAt, since the index no longer refers to this
            ' support after the removal.
            blbxIn = ichklbxIn.GetItemChecked(iSupp)
            ichklbxIn.Items.RemoveAt(iSupp)

            ilbxAll.Items.Add(Supp)

            If blbxIn And ichklbxIn.Items.Count > 0 Then
                ichklbxIn.SetItemChecked(0, True)
            End If

            If ichklbxIn.Items.Count > 0 Then
                ichklbxIn.SelectedIndex = 0
                icmdDef.Enabled = True
            Else
                icmdDef.Enabled = False
            End If
        End If

    End Sub


    ''' <summary>
    ''' Loads the permission settings for the first ticket. When bEnablePermissionTypeDTA is set
    ''' only the deposit box is filled and the combo is skipped; otherwise the combo is filled only
    ''' when bEnablePermissionTypeHS2 is set.
    ''' </summary>
    Private Sub LoadGcmbPermissionType()

        Dim Ticket As GData.GTicket = Nothing

        Dim ParamTicket As GData.GParamTicket = Nothing

        If TicketOrParamTicket Then
            Ticket = Tickets.Item(1)
        Else
            ParamTicket = ParamTickets.Item(1)
        End If


        If bEnablePermissionTypeDTA Then
            If TicketOrParamTicket Then
                chkDeposit.Checked = Ticket.DepositAllowed.Value

            Else
                chkDeposit.Checked = ParamTicket.DepositAllowed.Value
            End If

            Exit Sub
        End If

        If bEnablePermissionTypeHS2 Then

            Dim MPermission As GBasic.GCollectionGMessage
            gcmbPermissionType.Items.Clear()
            MPermission = New GBasic.GCollectionGMessage
            MMessage.GetList(EUIDataDomain.EUIDDPermissionType, MPermission)


            Dim Message As GBasic.GMessage
            For Each Message In MPermission
                gcmbPermissionType.Items.Add(Message)
            Next Message

            If MPermission.Count > 0 Then

                If TicketOrParamTicket Then

                    ' The stored permission type is used directly as the combo index, so the
                    ' message list must be in the same order as the enum values and hold more
                    ' entries than the stored value.
                    gcmbPermissionType.SelectedIndex = Ticket.PermissionType

                    ' The unit count is shown as HH:MM only for an hour permission; see
                    ' SetNumberOfUnits.
                    SetNumberOfUnits(Ticket.PermissionType = EticketPermissionType.ETPTHour, Ticket.PermissionNumberOfUnits)
                    chkDeposit.Checked = Ticket.DepositAllowed.Value

                Else
                    gcmbPermissionType.SelectedIndex = ParamTicket.PermissionType

                    SetNumberOfUnits(ParamTicket.PermissionType = EticketPermissionType.ETPTHour, ParamTicket.PermissionNumberOfUnits)
                    chkDeposit.Checked = ParamTicket.DepositAllowed.Value
                End If

            End If


        End If


    End Sub


    ''' <summary>
    ''' Fills the reload group combo with groups of the reloading group type in the company scope,
    ''' only when bEnableReload is set. In Simple mode the ticket's reload group is preselected when
    ''' its code is not empty.
    ''' </summary>
    Private Sub LoadGcmbReloadTicketGroup()

        Dim sSQL As String
        Dim Ticket As GData.GTicket
        Dim ParamTicket As GData.GParamTicket

        If bEnableReload Then

            sSQL = "SELECT Code,Label,CompanyCode"
            sSQL = sSQL & " FROM TGroup"
            ' VBtoSQL returns only the value, so the equals sign is written here, unlike the
            ' VBtoSQLEgal fragments.
            sSQL = sSQL & " WHERE GroupType_Code=" & GDataGDGlobal_definst.GD.GetGroupTypeCode(EGroupTypeCode.EGTCReloading).VBtoSQL()
            sSQL = sSQL & " AND CompanyCode" & UI.Company.ConfigCodeToSQLEgal(True)
            sSQL = sSQL & " ORDER BY Code,CompanyCode"
            gcmbReloadTicketGroup.SetItemList(GData.GGData.MakeItemList(True, UI.Company.IsOtherConfigSuppliers(), sSQL, "Code", "CompanyCode", "Label"))

            If TicketOrParamTicket Then
                Ticket = Tickets.Item(1)
                If Ticket.ReloadGroupTicket_Code.Value <> "" And Simple Then

                    gcmbReloadTicketGroup.SelectItemByCodeAndSuffix(Ticket.ReloadGroupTicket_Code.Value, Ticket.ReloadGroupTicket_CompanyCode.Value)

                End If
            Else
                ParamTicket = ParamTickets.Item(1)
                If ParamTicket.ReloadGroupTicket_Code.Value <> "" And Simple Then

                    gcmbReloadTicketGroup.SelectItemByCodeAndSuffix(ParamTicket.ReloadGroupTicket_Code.Value, ParamTicket.ReloadGroupTicket_CompanyCode.Value)
                End If
            End If

        End If
    End Sub


    ''' <summary>
    ''' Fills the refund ticket combo with every refund-type ticket in the company scope, sorted by
    ''' code followed by the minimum unit turned into text for the database base type.
    ''' </summary>
    Private Sub LoadGcmbRefunfdTicket()

        Dim sSQL As String
        Dim Ticket As GData.GTicket
        Dim ParamTicket As GData.GParamTicket


        sSQL = "SELECT Code,MinUnit,MaxUnit,Label,CompanyCode"
        sSQL = sSQL & " FROM Ticket"
        sSQL = sSQL & " WHERE CompanyCode" & UI.Company.ConfigCodeToSQLEgal(True)
        sSQL = sSQL & " AND Type= " & ETicketType.ETTRefund
        sSQL = sSQL & " ORDER BY Code +" & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GDataGDGlobal_definst.GD.BaseType, "MinUnit") & " , CompanyCode "


        GcmbRefunfdTicket.SetItemList(GData.GTicket.MakeItemList(True, UI.Company.IsOtherConfigSuppliers(), sSQL, "Code", "CompanyCode", "Label", "MinUnit", "MaxUnit"))

        If TicketOrParamTicket Then

            Ticket = Tickets.Item(1)

            If Ticket.RefundTicket_Code.Value <> "" And Simple Then
                Dim RefundableTicket As GData.GTicket = New GData.GTicket

                ' The linked refund ticket is selected only when FindTicket finds it; otherwise
                ' the combo keeps no selection.
                If GDataGDGlobal_definst.GD.FindTicket(Ticket.RefundTicket_CompanyCode, Ticket.RefundTicket_Code, Ticket.RefundTicket_MinUnit.Value, RefundableTicket) Then
                    ' Str puts a leading space before a positive number and Trim removes it, so
                    ' code AB with minimum unit 2 gives the key AB2.
                    GcmbRefunfdTicket.SelectItemByCodeAndSuffix(RefundableTicket.Code.Value & Trim(Str(RefundableTicket.MinUnit)), RefundableTicket.CompanyCode.Value)
                End If

            End If

        Else
            ParamTicket = ParamTickets.Item(1)
            If ParamTicket.RefundTicket_Code.Value <> "" And Simple Then
                Dim RefundableTicket As GData.GTicket = New GData.GTicket

                If GDataGDGlobal_definst.GD.FindTicket(ParamTicket.RefundTicket_CompanyCode, ParamTicket.RefundTicket_Code, ParamTicket.RefundTicket_MinUnit.Value, RefundableTicket) Then
                    GcmbRefunfdTicket.SelectItemByCodeAndSuffix(RefundableTicket.Code.Value & Trim(Str(RefundableTicket.MinUnit)), RefundableTicket.CompanyCode.Value)
                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Clears the contract combo and its text, refreshes its context, then fills it with linear or
    ''' non-linear contracts according to the chosen contract type; any other type leaves it empty.
    ''' </summary>
    Private Sub LoadGcmbPaylaterContractOver()

        gcmbPaylaterContractOver.SetItemList(Nothing)
        gcmbPaylaterContractOver.Text = ""

        UpdateContextPaylaterContractOver()

        Select Case GetPaylaterContractOverType()

            Case ETicketPaylaterContractType.ETPCTLinear

                gcmbPaylaterContractOver.SetItemList(GData.GPaylaterLinearContract.MakeItemList(UI.Company))
            Case ETicketPaylaterContractType.ETPCTNoLinear

                gcmbPaylaterContractOver.SetItemList(GData.GPaylaterNoLinearContract.MakeItemList(UI.Company))

            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Works the same way as LoadGcmbPaylaterContractOver, for the refund contract type and combo.
    ''' </summary>
    Private Sub LoadGcmbPaylaterContractRefund()

        gcmbPaylaterContractRefund.SetItemList(Nothing)
        gcmbPaylaterContractRefund.Text = ""

        UpdateContextPaylaterContractRefund()


        Select Case GetPaylaterContractRefundType()

            Case ETicketPaylaterContractType.ETPCTLinear

                gcmbPaylaterContractRefund.SetItemList(GData.GPaylaterLinearContract.MakeItemList(UI.Company))
            Case ETicketPaylaterContractType.ETPCTNoLinear

                gcmbPaylaterContractRefund.SetItemList(GData.GPaylaterNoLinearContract.MakeItemList(UI.Company))

            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' When there are changes and updates are allowed, a No answer to the confirmation cancels the
    ''' close before any cleanup runs.
    ''' </summary>
    Private Sub mdiTicket_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim indBtn As Integer

        If Modify And AllowUpd Then
            indBtn = GUI.GMessageBox.Display(EtypeMessageBox.ETMBCancel)
            If indBtn = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' Errors are ignored during cleanup so that one control failing to close or dispose does
        ' not stop the others.
        On Error Resume Next

        GEComboDuration.GConnectClose()
        GEcmbPaylaterContractOverType.GConnectClose()
        GEcmbPaylaterContractRefundType.GConnectClose()
        GComboCalendar.Dispose()
        GComboTax.Dispose()
        GEcmbSaleValidityRule.GConnectClose()
        GcmbRefunfdTicket.Dispose()
        gcmbReloadTicketGroup.Dispose()
        On Error GoTo 0

        If mdiMainForm.MDIs.Contains(MDIKey) Then
            mdiMainForm.MDIs.Remove(MDIKey)
        End If

        ' Each pass removes the first element of the collection.
        For Each Ticket As GData.GTicket In Ticks
            Ticks.Remove(1)
        Next


        For Each ParamTicket As GData.GParamTicket In ParamTicks
            ParamTicks.Remove(1)
        Next


        ' The loop variable is local to the loop, so the later TicketOrParamTicket test reads the
        ' form's own flag again.
        For Each TicketOrParamTicket As Object In Tickets
            Tickets.Remove(1)
        Next

        ' When the list should come back, the list form matching the ticket kind is shown unless
        ' mdiMainForm reports that a form of this type is open.
        If UI.ReturnList Then
            If Not mdiMainForm.IsOpen(Me.GetType) Then
                Hide()

                If TicketOrParamTicket Then
                    GGlobal.ShowFormList(GetType(frmTicketList))
                Else
                    GGlobal.ShowFormList(GetType(frmParamTicketList))
                End If

            End If
        End If


    End Sub


    ''' <summary>
    ''' Columns other than the code column are not checked here.
    ''' </summary>
    Private Sub TDBGridLinkTicket_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles TDBGridLinkTicket.BeforeColUpdate


        ' Only a code that converts to a Short of at least 1 is accepted. Zero, negative values
        ' and text that fails to convert (including overflow) jump to the label, which puts the
        ' old value back both in the grid and in ArrayLinkTicket at the current row.
        If e.ColIndex = ELabel.EColCode Then
            On Error GoTo Error_Renamed
            If CShort(TDBGridLinkTicket.Columns.Item(e.ColIndex).Value) >= 1 Then Exit Sub
Error_Renamed:
            Dim iRow As Integer

            ' The grid bookmark is used as the row index of ArrayLinkTicket, so array rows must
            ' follow grid rows.
            iRow = TDBGridLinkTicket.Bookmark

            TDBGridLinkTicket.Columns.Item(e.ColIndex).Value = e.OldValue
            ArrayLinkTicket.Value(iRow, e.ColIndex) = e.OldValue
        End If


    End Sub


    Private Sub TDBGridLinkTicket_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGridLinkTicket.AfterColUpdate

        Dim lRow As Integer

        lRow = TDBGridLinkTicket.Bookmark

        ' Only these six columns are copied into ArrayLinkTicket at the current row. Edits in other
        ' columns mark the ticket as modified but are not copied here.
        If e.ColIndex = ELabel.EColQteDeducted Or e.ColIndex = ELabel.EColCode Or e.ColIndex = ELabel.EColMinUnit Or e.ColIndex = ELabel.EColOnePrint Or e.ColIndex = ELabel.EColFreeLink Or e.ColIndex = ELabel.EColLinkTicketType Then
            ArrayLinkTicket.Value(lRow, e.ColIndex) = TDBGridLinkTicket.Columns.Item(e.ColIndex).Value
        End If

        Modify = True

    End Sub

    ''' <summary>
    ''' Changes made while TabAccessControlLoaded is false leave Modify and the context unchanged.
    ''' </summary>
    Private Sub mskNumberOfUnits_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskNumberOfUnits.Change

        If TabAccessControlLoaded Then
            Modify = True
            UpdateContext()
        End If
    End Sub

    Private Sub mskNumberOfMinuteUnits_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskNumberOfMinuteUnits.Change
        If TabAccessControlLoaded Then
            Modify = True
            UpdateContext()
        End If
    End Sub

    ''' <summary>
    ''' Changing the permission type also resets both contract type combos to 0.
    ''' </summary>
    Private Sub gcmbPermissionType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gcmbPermissionType.SelectedIndexChanged

        If TabAccessControlLoaded Then
            Modify = True
            UpdateContext()
            GEcmbPaylaterContractOverType.BoundText = CStr(0)
            GEcmbPaylaterContractRefundType.BoundText = CStr(0)
        End If
    End Sub

    ''' <summary>
    ''' Only marks the form changed; the context is not refreshed for a reload group change.
    ''' </summary>
    Private Sub gcmbReloadTicketGroup_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gcmbReloadTicketGroup.Change
        If TabAccessControlLoaded Then
            Modify = True
        End If
    End Sub

    Private Sub gcmbPaylaterContractOver_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gcmbPaylaterContractOver.Change

        If TabAccessControlLoaded Then
            Modify = True
            UpdateContext()
        End If

    End Sub


    Private Sub gcmbPaylaterContractRefund_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gcmbPaylaterContractRefund.Change

        If TabAccessControlLoaded Then
            Modify = True
            UpdateContext()
        End If

    End Sub

    ''' <summary>
    ''' Not gated by TabAccessControlLoaded, so a check state set from code also marks the form
    ''' changed.
    ''' </summary>
    Private Sub chkReloadTicketGroup_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkReloadTicketGroup.CheckStateChanged

        gcmbReloadTicketGroup.GEnabled = chkReloadTicketGroup.CheckState = System.Windows.Forms.CheckState.Checked

        Modify = True

    End Sub

    Private Sub chkPermissionType_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPermissionType.CheckStateChanged

        gcmbPermissionType.Enabled = chkPermissionType.CheckState = System.Windows.Forms.CheckState.Checked

        UpdateContextPaylaterContractOver()
        UpdateContextPaylaterContractRefund()

        Modify = True

    End Sub

    ''' <summary>
    ''' Both unit fields follow the one checkbox, whatever the permission type.
    ''' </summary>
    Private Sub chkNumberOfUnits_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNumberOfUnits.CheckStateChanged

        mskNumberOfUnits.GEnabled = chkNumberOfUnits.CheckState = System.Windows.Forms.CheckState.Checked
        mskNumberOfMinuteUnits.GEnabled = chkNumberOfUnits.CheckState = System.Windows.Forms.CheckState.Checked

        Modify = True

    End Sub

    Private Sub chkPaylaterContractOver_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaylaterContractOver.CheckStateChanged

        gcmbPaylaterContractOver.Enabled = chkPaylaterContractOver.CheckState = System.Windows.Forms.CheckState.Checked

        UpdateContextPaylaterContractOver()

        Modify = True

    End Sub

    Private Sub chkPaylaterContractRefund_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaylaterContractRefund.CheckStateChanged

        gcmbPaylaterContractRefund.Enabled = chkPaylaterContractRefund.CheckState = System.Windows.Forms.CheckState.Checked

        UpdateContextPaylaterContractRefund()

        Modify = True

    End Sub


    Private Sub mskMaxUnit_Change(ByVal Sender As Object, ByVal e As EventArgs) Handles mskMaxUnit.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub cmbCalculMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbCalculMode.SelectedIndexChanged
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Only enables the deposit box and does not mark the form changed.
    ''' </summary>
    Private Sub chkDepositAllowed_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDepositAllowed.CheckStateChanged

        chkDeposit.Enabled = chkDepositAllowed.CheckState = System.Windows.Forms.CheckState.Checked

    End Sub

    Private Sub chkDeposit_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDeposit.CheckStateChanged
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' The multi-ticket checkbox decides whether the B2C box can be edited.
    ''' </summary>
    Private Sub ChkMultB2CRequired_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMultB2CRequired.CheckedChanged
        Modify = True
        chkB2CRequired.Enabled = chkMultB2CRequired.CheckState = System.Windows.Forms.CheckState.Checked
    End Sub

    Private Sub ChkB2CRequired_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkB2CRequired.CheckedChanged
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Returns the unit count, or -1 when the text cannot be read. In Simple mode with an hour
    ''' permission the HH:MM field becomes minutes, so 01:30 gives 90; in every other case the plain
    ''' number field is parsed, and empty text gives -1.
    ''' </summary>
    Private Function GetNumberOfUnits(ByVal hourPermission As Boolean) As Integer

        If Not Simple OrElse Not hourPermission Then
            Dim units As Integer = 0
            If Not Integer.TryParse(mskNumberOfUnits.Text, units) Then
                Return -1
            End If
            Return units
        End If

        'Simple and hour Permission

        Dim parsedDate As Date
        ' The text must be a valid time of day, so hours above 23 give -1.
        If IsDate(mskNumberOfMinuteUnits.Text) Then
            parsedDate = CDate(mskNumberOfMinuteUnits.Text)
            Return parsedDate.Hour * 60 + parsedDate.Minute
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Shows a stored unit count in the field that GetNumberOfUnits reads back, clearing the other
    ''' field. For an hour permission in Simple mode 90 is shown as 01:30; only values under 1440
    ''' read back the same, since the read side parses a time of day.
    ''' </summary>
    Private Sub SetNumberOfUnits(ByVal hourPermission As Boolean, ByVal units As GBasic.GBLong)

        If Not hourPermission OrElse Not Simple Then
            ' The minute field is reset to its blank mask text rather than an empty string.
            mskNumberOfMinuteUnits.Text = "  :  "

            If units.LongIsNull Then
                mskNumberOfUnits.Text = ""
            Else
                mskNumberOfUnits.Text = units.Value.ToString
            End If
        Else
            mskNumberOfUnits.Text = ""
            If units.LongIsNull Then
                mskNumberOfMinuteUnits.Text = "  :  "
            Else
                ' Integer division gives the hours and Mod the minutes, each padded to two digits.
                mskNumberOfMinuteUnits.Text = (units.Value \ 60).ToString("00") + ":" + (units.Value Mod 60).ToString("00")
            End If
        End If

    End Sub

    Private Sub chkUsedForStock_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUsedForStock.CheckedChanged
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Enables the deposit-required box only while the multi-ticket box is checked.
    ''' </summary>
    Private Sub chkDepositReqForAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMultDepositRequired.CheckedChanged
        Modify = True
        chkDepositRequired.Enabled = chkMultDepositRequired.Checked
    End Sub

    Private Sub chkDepositRequired_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDepositRequired.CheckedChanged
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Marks the form changed and refreshes the context on any change to the reference date.
    ''' </summary>
    Private Sub GcmbRefDate_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles GcmbRefDate.Change
        Modify = True
        UpdateContext()
    End Sub

End Class
