' Maintains one price: a price group, ticket and period type, stored in the main currency.
' Choosing a price group loads that group's tickets and period types. Each ticket or period
' change, and each price group that is found, looks up the matching price and fills the two amount
' fields. UpdateContext runs after these steps and after every amount edit to decide whether OK is
' enabled. OK deletes, updates or adds the price depending on the last lookup, then closes on
' success or shows the data layer's error.
Imports GUI.GVars.Variant
Imports GData
Imports GBasic
Imports GUI.GDeclaration
Imports GUI.GVars

Friend Class frmPrice
    Inherits System.Windows.Forms.Form

	'+--------------------#Const Definitions for Label Messages--------------+	

    Private Enum ELabel

        ''' <summary>
        ''' Each value is the second argument to FindMessage with group 29, so changing a value
        ''' changes which text a caption shows.
        ''' </summary>
        ETitle = 0
        ELfraPrice2 = 1
        ELUpdate = 2
        ELlblMorePrice = 5
        ELlblPrice = 6
        ELlblCurrency = 7
        ELlblTicket = 8
        ELlblPeriodType = 9
        ELlblPriceGroup = 10

    End Enum

	'+--------------------#End of Const Definitions for Label Messages-------+
    Private MyForm As New GUI.GForm

	''' <summary>
	''' Filled by FindPriceGroup when a group is picked; its calendar and group fields drive the
	''' ticket and period queries, the price lookup and the key of a new price.
	''' </summary>
	Private PriceGroup As New GPriceGroup
	''' <summary>
	''' Filled by the lookup in FindPrice and reused by Update or Delete; for a new price,
	''' cmdOk_Click sets its key fields before AddNew.
	''' </summary>
	Private Price As New GPrice

	''' <summary>
	''' Holds the result of the cashier permission check and is read as a truth value in
	''' UpdateContext.
	''' </summary>
	Private AllowUpd As System.Windows.Forms.BorderStyle
	''' <summary>
	''' Set only by FindPrice; it decides whether OK deletes or updates an existing price or adds a
	''' new one.
	''' </summary>
	Private PriceFound As Boolean
	''' <summary>
	''' Starts true; once a group is found, it stays true only if the group has no ExternalRef and
	''' belongs to the current company. When false, the amount fields and OK are disabled.
	''' </summary>
	Private IsOwner As Boolean = True

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Updated As Boolean
        Dim lstTicket As New GBString
        Dim MinUnit As Short

        ' An empty extra-unit field stores null, so clearing it removes the old value instead of
        ' keeping it.
        If mskMorePrice.Text <> "" Then
            Price.MoreUnitPrice.Value = CDbl(mskMorePrice.Text)
        Else
            Price.MoreUnitPrice.SetNull()
        End If

        If mskPrice.Text <> "" Then
            Price.Price.Value = CDbl(mskPrice.Text)
        End If

        ' An existing price whose main amount was cleared is deleted. UpdateContext blocks OK when
        ' an extra-unit amount is given without a main amount, so both fields are empty here.
        If PriceFound Then
            If mskPrice.Text = "" Then
                Updated = Price.Delete(True)
            Else
                Updated = Price.Update(True)
            End If
        Else
            ' A new price takes its key from the chosen group, the two combo selections and the
            ' main currency.
            Price.CompanyCode.Value = UI.Company.Code.Value
            Price.PriceGroup_CompanyCode.Value = PriceGroup.CompanyCode.Value
            Price.PriceGroup_Code.Value = PriceGroup.Code.Value
            Price.PeriodType_cal.Value = PriceGroup.Calendar_Code.Value
            Price.PeriodType_CalType = PriceGroup.Calendar_Type
            Price.PeriodType_CompanyCode.Value = GComboPeriod.GetSelectedSuffix()
            Price.PeriodType_Code.Value = GComboPeriod.GetSelectedCode()
            Price.TCurrency_Code.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code.Value
            Price.TCurrency_CompanyCode.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value

            ' The ticket combo's code is split into a ticket code and MinUnit the same way
            ' FindPrice does, so the added key matches the one that was looked up.
            TextlstTicket(lstTicket, MinUnit)
            Price.Ticket_Code.Value = lstTicket.Value
            Price.Ticket_MinUnit = MinUnit
            Price.Ticket_CompanyCode.Value = GComboTicket.GetSelectedSuffix()

            Updated = Price.AddNew(True)
        End If

        ' On failure the form stays open with the entered values, and the data layer's error is
        ' shown.
        If Updated Then
            Close()
        Else
            Call GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error)
        End If

    End Sub

    Private Sub frmPrice_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        MyForm.Frm = Me
        MyForm.CenterScreen()

        ' The permission key for price group updates decides whether anything can be saved at all.
        AllowUpd = UI.Cashier.Allow("SGDPriceGroupUpd")

        ' Both fields use the main currency format, the currency used by every lookup and insert
        ' here.
        mskPrice.ViewFormat = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.GetFormatCurr(True)
        mskMorePrice.ViewFormat = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.GetFormatCurr(True)

        LoadMessage()
        LoadCombo()

        ' No lookup has run yet, so the title and button state are computed with nothing found.
        PriceFound = False
        UpdateContext()
    End Sub

    Private Sub UpdateContext()
        mskMorePrice.Enabled = IsOwner
        mskPrice.Enabled = IsOwner

        ' VB's And does not short-circuit, so every IsFieldValid call runs and gets its label even
        ' after an earlier check has failed. OK is enabled only with permission, all three combos
        ' chosen, ownership, and no extra-unit amount without a main amount.
        Dim UpdateContext_Renamed As Boolean = CBool(AllowUpd)
        UpdateContext_Renamed = UpdateContext_Renamed And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(GComboPG.SelectedIndex <> -1, lblPriceGroup)
        UpdateContext_Renamed = UpdateContext_Renamed And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(GComboPeriod.SelectedIndex <> -1, lblPeriodType)
        UpdateContext_Renamed = UpdateContext_Renamed And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(GComboTicket.SelectedIndex <> -1, lblTicket)
        UpdateContext_Renamed = UpdateContext_Renamed And IsOwner
        UpdateContext_Renamed = UpdateContext_Renamed And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not (mskMorePrice.Text <> "" And mskPrice.Text = ""), lblPrice)

        Text = GGlobal.MMessage.FindMessage(29, ELabel.ETitle)

        ' The read-only suffix is added when the group is not owned or updates are not allowed.
        If Not IsOwner Or Not AllowUpd Then
            Text = Text & " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
        End If

        cmdOK.Enabled = UpdateContext_Renamed

    End Sub

    Private Sub LoadMessage()
        fraPrice2.Text = GGlobal.MMessage.FindMessage(29, ELabel.ELfraPrice2)
        lblMorePrice.Text = GGlobal.MMessage.FindMessage(29, ELabel.ELlblMorePrice)
        lblPrice.Text = GGlobal.MMessage.FindMessage(29, ELabel.ELlblPrice)
        lblTicket.Text = GGlobal.MMessage.FindMessage(29, ELabel.ELlblTicket)
        lblPeriodType.Text = GGlobal.MMessage.FindMessage(29, ELabel.ELlblPeriodType)
        lblPriceGroup.Text = GGlobal.MMessage.FindMessage(29, ELabel.ELlblPriceGroup)

        cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
        cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
    End Sub

    ''' <summary>
    ''' Lists only price groups of Type 1 within the company's configuration codes, ordered by code
    ''' and then company.
    ''' </summary>
    Private Sub LoadCombo()
        Dim Req As String


        Req = "SELECT Code,Label,CompanyCode"
        Req = Req & " FROM PriceGroup "
        Req = Req & " WHERE CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
        Req = Req & " AND Type= " & 1
        Req = Req & " ORDER BY Code,CompanyCode"

        GComboPG.SetItemList(GGData.MakeItemList(True, UI.Company.IsOtherConfigSuppliers(), Req, "Code", "CompanyCode", "Label"))


    End Sub
    Private Sub LoadTicket()
        Dim Req As String

        ' A group with no Group_Code offers every ticket of the company configuration. Otherwise
        ' only the tickets linked to that group through GroupTicket are offered, matched on
        ' company, code and MinUnit.
        If PriceGroup.Group_Code.Value = "" Then
            Req = " SELECT Code,MinUnit,MaxUnit,Label,CompanyCode"
            Req = Req & " FROM Ticket"
            Req = Req & " WHERE CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
            ' Sorts on Code joined with MinUnit, which SQLConverter turns into a string for the
            ' database's base type.
            Req = Req & " ORDER BY Code +" & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType, "MinUnit") & " , Ticket.CompanyCode, MaxUnit, Label "
        Else
            Req = " SELECT Code,MinUnit,MaxUnit,Label,Ticket.CompanyCode"
            Req = Req & " FROM Ticket,GroupTicket"
            Req = Req & " WHERE GroupTicket.Group_CompanyCode " & PriceGroup.Group_CompanyCode.VBtoSQLEgal
            Req = Req & " AND GroupTicket.Group_Type " & PriceGroup.Group_Type.VBtoSQLEgal
            Req = Req & " AND GroupTicket.Group_Code " & PriceGroup.Group_Code.VBtoSQLEgal
            Req = Req & " AND Ticket.CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
            Req = Req & " AND Ticket.CompanyCode=GroupTicket.Ticket_CompanyCode"
            Req = Req & " AND Ticket.Code=GroupTicket.Ticket_Code"
            Req = Req & " AND Ticket.MinUnit=GroupTicket.Ticket_MinUnit"
            Req = Req & " ORDER BY Code +" & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType, "MinUnit") & " , Ticket.CompanyCode, MaxUnit, Label "
        End If

        ' MinUnit and MaxUnit are passed as extra columns for the ticket combo's items.
        GComboTicket.SetItemList(GTicket.MakeItemList(True, UI.Company.IsOtherConfigSuppliers(), Req, "Code", "CompanyCode", "Label", "MinUnit", "MaxUnit"))


    End Sub
    ''' <summary>
    ''' Offers only period types of the selected group's calendar, matched on company, calendar type
    ''' and calendar code.
    ''' </summary>
    Private Sub LoadPeriod()

        Dim Req As String

        Req = "SELECT Code,Label,CompanyCode"
        Req = Req & " FROM PeriodType"
        Req = Req & " WHERE CompanyCode " & PriceGroup.Calendar_CompanyCode.VBtoSQLEgal
        Req = Req & " AND Calendar_Type=" & CInt(PriceGroup.Calendar_Type)
        Req = Req & " AND Calendar_Code " & PriceGroup.Calendar_Code.VBtoSQLEgal
        Req = Req & " ORDER BY Code,CompanyCode"

        GComboPeriod.SetItemList(GGData.MakeItemList(True, UI.Company.IsOtherConfigSuppliers(), Req, "Code", "CompanyCode", "Label"))

    End Sub

    Private Sub frmPrice_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

        MyForm = Nothing
        PriceGroup = Nothing
        Price = Nothing


        'ERASING FORM TO THE MEMORY
        On Error Resume Next
        GComboPeriod.Dispose()
        GComboPG.Dispose()
        GComboTicket.Dispose()

    End Sub

    Private Sub GComboPeriod_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPeriod.Change
        FindPrice()
        UpdateContext()
    End Sub

    Private Sub GComboPG_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPG.Change
        Dim Code As New GBString
        Dim Suffix As New GBString

        ' The current ticket is remembered before LoadTicket rebuilds the list, then selected
        ' again if it is still offered. If the group is not found, the lists, IsOwner and the
        ' buttons are left as they were.
        If GComboPG.SelectedIndex <> -1 Then
            Dim TicketCode As String
            Dim TicketSuffix As String

            TicketCode = GComboTicket.GetSelectedCode()
            TicketSuffix = GComboTicket.GetSelectedSuffix()

            Code.Value = GComboPG.GetSelectedCode()
            Suffix.Value = GComboPG.GetSelectedSuffix()

            If UpgradeSupport.GDataGDGlobal_definst.GD.FindPriceGroup(Suffix, Code, PriceGroup) Then
                ' Ownership must be known before UpdateContext runs at the end of this block.
                IsOwner = String.IsNullOrEmpty(PriceGroup.ExternalRef.Value) And (PriceGroup.CompanyCode.Value = UI.Company.Code.Value)
                LoadTicket()
                GComboTicket.SelectItemByCodeAndSuffix(TicketCode, TicketSuffix)
                LoadPeriod()
                FindPrice()
                UpdateContext()
            End If
        End If
    End Sub


    Private Sub FindPrice()
        Dim TicketCode As New GBString
        Dim Suffix As New GBString
        Dim MinUnit As Short
        Dim PeriodCode As New GBString
        Dim PeriodSuffix As New GBString

        ' State is cleared first, so an incomplete selection or a failed lookup leaves empty
        ' fields and makes OK add a new price.
        PriceFound = False

        mskPrice.Text = ""
        mskMorePrice.Text = ""


        If GComboPeriod.SelectedIndex <> -1 And GComboTicket.SelectedIndex <> -1 And GComboPG.SelectedIndex <> -1 Then

            PeriodCode.Value = GComboPeriod.GetSelectedCode
            PeriodSuffix.Value = GComboPeriod.GetSelectedSuffix

            TextlstTicket(TicketCode, MinUnit)

            Suffix.Value = GComboTicket.GetSelectedSuffix()
            ' The lookup key is the group's company and code, the ticket suffix, code and MinUnit,
            ' the period suffix, the calendar code and type, the period code, and the main
            ' currency.
            If UpgradeSupport.GDataGDGlobal_definst.GD.FindPrice(PriceGroup.CompanyCode, PriceGroup.Code, Suffix, TicketCode, MinUnit, PeriodSuffix, PriceGroup.Calendar_Code, PriceGroup.Calendar_Type, PeriodCode, UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CompanyCode, UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.Code, Price) Then
                PriceFound = True
                mskPrice.Text = CStr(Price.Price.Value)
                ' A null extra-unit amount leaves its field empty.
                If Not Price.MoreUnitPrice.DoubleIsNull Then
                    mskMorePrice.Text = CStr(Price.MoreUnitPrice.Value)
                End If
            End If
        End If

    End Sub

    Private Sub TextlstTicket(ByRef TicketCode As GBString, ByRef MinUnit As Short)
        Dim TicketCodeUsage As GBasic.GTicketCodeUsage

        ' Built from the company code and the selected combo code; its Code and Usage give the
        ' ticket code and MinUnit used as the key in both the lookup and the insert.
        TicketCodeUsage = New GBasic.GTicketCodeUsage(UI.Company.Code.Value, GComboTicket.GetSelectedCode())
        TicketCode.Value = TicketCodeUsage.Code
        MinUnit = TicketCodeUsage.Usage
        TicketCodeUsage = Nothing

    End Sub


    Private Sub GComboTicket_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboTicket.Change
        FindPrice()
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Amount edits change only which buttons are enabled; they never trigger a new lookup.
    ''' </summary>
    Private Sub mskPrice_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles mskPrice.Change
        UpdateContext()
    End Sub
    Private Sub mskMorePrice_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles mskMorePrice.Change
        UpdateContext()
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click

        ' Opens the help page for this form, with the form's window handle.
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_Price.htm")

    End Sub
End Class
