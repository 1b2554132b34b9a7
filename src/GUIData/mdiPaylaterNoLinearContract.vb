' Lets a user create, copy or edit a contract by moving tickets between two DevExpress grids, then
' saves the contract and its ticket links. The constructor registers the form as an MDI child.
' Init must run before the form loads, because the Load handler reads the contract and the
' create-from flag to choose create or edit mode. Load then sets captions, builds both grid tables
' and splits the queried tickets into the available and selected dictionaries, which every add,
' delete and redraw works from. UpdateGridViews rebuilds both grids from those dictionaries and
' gives each selected row a From value taken from the next lower Until value. cmdOk_Click writes
' the contract, rewriting its links only when UpdLink is set, and Closing asks before it discards
' edits.
Imports System.ComponentModel
Imports GData

Friend Class mdiPaylaterNoLinearContract
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Indexes passed with message group 238 to FindMessage. ESaveErrorSameUntilValues has the same
    ''' value as the literal 5 that cmdOk_Click uses for its duplicate error.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ETickets = 1
        ESelectedTickets = 2
        EColFrom = 3
        EColUntil = 4
        ESaveErrorSameUntilValues = 5
        EMaximunTime = 6
    End Enum

    ''' <summary>
    ''' Column names shared by both DataTables and both grid views. The Double From/Until columns
    ''' hold unit counts for computing and stay hidden, while the _Displayed columns hold "hh:mm"
    ''' text. Code and Label also name result columns read from the query in InitSelectionInLists.
    ''' </summary>
    Private Const CFROM As String = "From"
    Private Const CFROM_DISPLAYED As String = "From_Displayed"
    Private Const CUNTIL As String = "Until"
    Private Const CUNTIL_DISPLAYED As String = "Until_Displayed"
    Private Const CCOMPANY As String = "Company"
    Private Const CCODE As String = "Code"
    Private Const CLABEL As String = "Label"

    ''' <summary>
    ''' Starts as an empty contract, so the properties and Load still have an object when Init was
    ''' never called. Init replaces it.
    ''' </summary>
    Private Contract As New GPaylaterNoLinearContract


    ''' <summary>
    ''' Key under which this form sits in the main form's MDIs collection. Closing removes the entry
    ''' with it.
    ''' </summary>
    Private MDIKey As String
    ''' <summary>
    ''' Set by any edit. It decides whether cmdOk_Click writes anything and whether Closing asks for
    ''' confirmation.
    ''' </summary>
    Private Modify As Boolean
    ''' <summary>
    ''' Set when the selected ticket set changes, so cmdOk_Click must delete and re-create every
    ''' ticket link.
    ''' </summary>
    Private UpdLink As Boolean
    ''' <summary>
    ''' True for a new contract or a copy. Only in that case are the code and company taken from the
    ''' form when saving.
    ''' </summary>
    Private GCreate As Boolean
    Private GCreateFrom As Boolean
    Private Title As String
    Private AllowUpd As Boolean
    ''' <summary>
    ''' Filled by LoadMessage, which must run before SetGridDataSource uses them as column captions.
    ''' </summary>
    Private colFromMessage As String = Nothing
    Private colUntilMessage As String = Nothing

    Private dataTableToSelect As DataTable = Nothing
    Private dataTableSelected As DataTable = Nothing

    ''' <summary>
    ''' The two dictionaries split the queried tickets between them. Every add or delete removes a
    ''' key from one and stores it in the other, so a ticket sits in at most one of them.
    ''' </summary>
    Private selectedTickets As New Dictionary(Of GBasic.GTicketCodeUsage, GTicket)
    Private ticketsToSelect As New Dictionary(Of GBasic.GTicketCodeUsage, GTicket)

    Private maximumTimeMessage As String
    ''' <summary>
    ''' -1 means no ticket is selected. Otherwise it holds the largest Until value, and that row's
    ''' Until text is drawn as maximumTimeMessage.
    ''' </summary>
    Private maximumTimeValue As Double = -1


    Public Sub New()

        MyBase.New()

        InitializeComponent()
        ' Shows the main form before the child is registered, then records this form in the MDI
        ' bookkeeping.
        MdiParent = GGlobal.mdiMainForm
        GGlobal.mdiMainForm.Show()

        Form_Initialize_Renamed()

    End Sub

    ''' <summary>
    ''' Returns Nothing only when Init was given Nothing, since the field starts out holding a new
    ''' contract.
    ''' </summary>
    Public ReadOnly Property PaylaterNoLinearContractCode() As String
        Get
            If Contract IsNot Nothing Then
                Return Contract.Code.Value
            End If
            Return Nothing
        End Get

    End Property

    Public ReadOnly Property PaylaterNoLinearContractCompanyCode() As String
        Get
            If Contract IsNot Nothing Then
                Return Contract.CompanyCode.Value
            End If
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Only stores the arguments. The Load handler reads both, so this must be called before the
    ''' form is shown.
    ''' </summary>
    Public Sub Init(ByRef PaylaterNoLinearContract As GPaylaterNoLinearContract, _
                    ByRef CreateFrom As Boolean)


        Contract = PaylaterNoLinearContract

        GCreateFrom = CreateFrom

    End Sub

    Private Sub Form_Initialize_Renamed()

        ' Str puts a leading space in front of a non-negative number, which Trim removes: a
        ' counter of 7 gives " 7", which becomes "7". The counter is then advanced so the next
        ' form gets a different key.
        MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
        GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
        GGlobal.mdiMainForm.MDIKey += 1

    End Sub

    Private Sub LoadMessage()

        ' Title is padded with spaces in Load, so the caption reads message, mode word, then
        ' contract code.
        Me.Text = GGlobal.MMessage.FindMessage(238, ELabel.ETitle) + Title + " " + Contract.Code.Value

        If Not AllowUpd Then
            Me.Text = Me.Text + " " + UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
        End If

        cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
        cmdOk.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        fraId.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIdentification)
        lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)

        lblCompanyCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
        lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)

        LabelTicketsToSelect.Text = GGlobal.MMessage.FindMessage(238, ELabel.ETickets)
        LabelSelectedTickets.Text = GGlobal.MMessage.FindMessage(238, ELabel.ESelectedTickets)

        ' Stored rather than shown, because they become grid column captions and the display text
        ' of the maximum row.
        colFromMessage = GGlobal.MMessage.FindMessage(238, ELabel.EColFrom)
        colUntilMessage = GGlobal.MMessage.FindMessage(238, ELabel.EColUntil)
        maximumTimeMessage = GGlobal.MMessage.FindMessage(238, ELabel.EMaximunTime)

    End Sub

    Private Sub UpdateContext()

        ' Starting from AllowUpd means a user without update rights never gets an enabled OK
        ' button. VB's And does not short-circuit, so each IsFieldValid call runs even after an
        ' earlier check has failed.
        Dim valid As Boolean = AllowUpd


        valid = valid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)

        valid = valid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)

        valid = valid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(selectedTickets.Count > 0, Me.LabelSelectedTickets)

        ' An existing contract that belongs to another company can never be saved here. This
        ' matches Load, which disables editing in that case.
        If Not GCreate And GGlobal.UI.Company.Code.Value <> Contract.CompanyCode.Value Then
            valid = False
        End If


        cmdOk.Enabled = valid

    End Sub

    Private Sub SetGridDataSource()

        ' Both tables get the same seven columns in this order, and the object arrays passed to
        ' Rows.Add in UpdateGridViews depend on that order.
        dataTableToSelect = New DataTable

        dataTableToSelect.Columns.Add(CFROM, GetType(Double))
        dataTableToSelect.Columns.Add(CFROM_DISPLAYED, GetType(String))

        dataTableToSelect.Columns.Add(CUNTIL, GetType(Double))
        dataTableToSelect.Columns.Add(CUNTIL_DISPLAYED, GetType(String))

        dataTableToSelect.Columns.Add(CCOMPANY, GetType(String))
        dataTableToSelect.Columns.Add(CCODE, GetType(String))

        dataTableToSelect.Columns.Add(CLABEL, GetType(String))

        GridToSelect.DataSource = dataTableToSelect

        GridViewToSelect.Columns(CFROM).Visible = False
        GridViewToSelect.Columns(CFROM_DISPLAYED).Visible = False

        GridViewToSelect.Columns(CUNTIL).Visible = False
        GridViewToSelect.Columns(CUNTIL_DISPLAYED).Visible = False

        With GridViewToSelect.Columns(CCOMPANY)
            .Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
            .Width = 25
            .AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Default
            .AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            .OptionsColumn.AllowMove = False
            ' The company column is visible only when IsOtherConfigSuppliers is true.
            .Visible = GGlobal.UI.Company.IsOtherConfigSuppliers()
        End With

        With GridViewToSelect.Columns(CCODE)
            .Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
            .Width = 25
            .AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Default
            .AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            ' The available list is sorted by the code text, which holds code and minimum unit
            ' joined together.
            .SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
            .OptionsColumn.AllowMove = False
        End With

        With GridViewToSelect.Columns(CLABEL)
            .Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColLabel)
            .AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Default
            .AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            .SortOrder = DevExpress.Data.ColumnSortOrder.None
            .OptionsColumn.AllowMove = False
        End With


        dataTableSelected = New DataTable

        dataTableSelected.Columns.Add(CFROM, GetType(Double))
        dataTableSelected.Columns.Add(CFROM_DISPLAYED, GetType(String))

        dataTableSelected.Columns.Add(CUNTIL, GetType(Double))
        dataTableSelected.Columns.Add(CUNTIL_DISPLAYED, GetType(String))

        dataTableSelected.Columns.Add(CCOMPANY, GetType(String))
        dataTableSelected.Columns.Add(CCODE, GetType(String))

        dataTableSelected.Columns.Add(CLABEL, GetType(String))

        GridSelected.DataSource = dataTableSelected

        GridViewSelected.Columns(CFROM).Visible = False

        ' In the selected grid, the From and Until ranges are shown as "hh:mm" text,
        ' right-aligned.
        With GridViewSelected.Columns(CFROM_DISPLAYED)
            .Caption = colFromMessage
            .Width = 25
            .AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
            .AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            .OptionsColumn.AllowMove = False
        End With

        GridViewSelected.Columns(CUNTIL).Visible = False

        With GridViewSelected.Columns(CUNTIL_DISPLAYED)
            .Caption = colUntilMessage
            .Width = 25
            .AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
            .AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            ' Sorting is by the Until text. Zero-padding keeps text order equal to numeric order
            ' while hours have two digits: "00:45" sorts before "01:30".
            .SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
            .OptionsColumn.AllowMove = False
        End With


        With GridViewSelected.Columns(CCOMPANY)
            .Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
            .Width = 25
            .AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Default
            .AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            .SortOrder = DevExpress.Data.ColumnSortOrder.None
            .OptionsColumn.AllowMove = False
            .Visible = GGlobal.UI.Company.IsOtherConfigSuppliers()
        End With

        With GridViewSelected.Columns(CCODE)
            .Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
            .Width = 25
            .AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Default
            .AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            .SortOrder = DevExpress.Data.ColumnSortOrder.None
            .OptionsColumn.AllowMove = False
        End With

        With GridViewSelected.Columns(CLABEL)
            .Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColLabel)
            .AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Default
            .AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            .SortOrder = DevExpress.Data.ColumnSortOrder.None
            .OptionsColumn.AllowMove = False
        End With

    End Sub

    Private Sub InitSelectionInLists()

        ' Keyed by company, code and minimum unit, so the same code with two minimum units gives
        ' two entries.
        Dim allTickets As New Dictionary(Of GBasic.GTicketCodeUsage, GTicket)

        Dim rdoQuery As GBasic.GMDBResultSet = Nothing
        ' DISTINCT rows from Ticket joined with ParamTicket on company, code and minimum unit.
        ' Both tables are limited to the current company configuration, and ParamTicket to the
        ' reserved price group.
        Dim sSQL As String = "SELECT DISTINCT ParamTicket.PermissionNumberOfUnits,Ticket.CompanyCode,Ticket.Code,Ticket.MinUnit,Ticket.Label"
        sSQL = sSQL & " FROM Ticket,ParamTicket"
        sSQL = sSQL & " WHERE ParamTicket.PermissionType=" & 4
        sSQL = sSQL & " AND ParamTicket.CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        sSQL = sSQL & " AND ParamTicket.PriceGroup_Code" & UpgradeSupport.GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLEgal
        sSQL = sSQL & " AND ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        sSQL = sSQL & " AND ParamTicket.Ticket_Code=Ticket.Code"
        sSQL = sSQL & " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"
        sSQL = sSQL & " AND Ticket.CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        sSQL = sSQL & " AND Ticket.Type= " & 1
        sSQL = sSQL & " ORDER BY Ticket.Code,Ticket.MinUnit,Ticket.CompanyCode"

        ' When the query does not succeed, allTickets stays empty and both lists stay empty.
        If UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(sSQL, rdoQuery) Then
            Dim ticket As GTicket = Nothing
            While rdoQuery.EOF = False

                ticket = New GTicket

                ticket.PermissionNumberOfUnits.SQLToVB(rdoQuery.rdoColumns("PermissionNumberOfUnits").Value)

                ticket.CompanyCode.SQLToVB(rdoQuery.rdoColumns("CompanyCode").Value)
                ticket.Code.SQLToVB(rdoQuery.rdoColumns(CCODE).Value)
                ticket.MinUnit = rdoQuery.rdoColumns("MinUnit").Value
                ticket.Label.SQLToVB(rdoQuery.rdoColumns(CLABEL).Value)

                ' A second row with the same key overwrites the first, so the last row read wins.
                allTickets.Item(New GBasic.GTicketCodeUsage(ticket.CompanyCode.Value, ticket.Code.Value, ticket.MinUnit)) = ticket

                rdoQuery.MoveNext()

            End While
        End If

        If allTickets IsNot Nothing AndAlso allTickets.Count > 0 Then

            Dim includedTicketsKeys As Dictionary(Of GBasic.GTicketCodeUsage, GTicket) = New Dictionary(Of GBasic.GTicketCodeUsage, GTicket)

            ' With no contract, a failed lookup or no included tickets, every queried ticket is
            ' offered as available.
            If Contract Is Nothing OrElse Not (Contract.GetIncludedTickets(includedTicketsKeys)) OrElse includedTicketsKeys.Count = 0 Then
                'aucun tickets
                For Each key As GBasic.GTicketCodeUsage In allTickets.Keys
                    ticketsToSelect(key) = allTickets(key)
                Next
            Else

                ' Each included key is moved from allTickets to selectedTickets. An included key
                ' that the query did not return raises KeyNotFoundException here.
                For Each key As GBasic.GTicketCodeUsage In includedTicketsKeys.Keys
                    selectedTickets(key) = allTickets(key)
                    allTickets.Remove(key)
                Next

                ' Whatever is left over after the included tickets are removed is offered as
                ' available.
                For Each key As GBasic.GTicketCodeUsage In allTickets.Keys
                    ticketsToSelect(key) = allTickets(key)
                Next

            End If

        End If

        ' Fills both grids from the freshly split dictionaries.
        UpdateGridViews()

    End Sub

    Private Sub UpdateGridViews()

        Dim formatedText1 As String
        Dim formatedText2 As String

        ' Zero time: every row is first written with From 0 and "00:00", and selected rows get
        ' their real From value further down.
        Dim time As New GBasic.GBLong
        time.Value = 0

        ' The grids are rebuilt from scratch on each call, so the dictionaries are the only state
        ' that lasts between calls.
        dataTableToSelect.Rows.Clear()

        If ticketsToSelect IsNot Nothing AndAlso ticketsToSelect.Count > 0 Then

            For Each ticket As GTicket In ticketsToSelect.Values

                formatedText1 = GetNumberOfUnitsFormatedText(time)
                formatedText2 = GetNumberOfUnitsFormatedText(ticket.PermissionNumberOfUnits)

                ' Values follow the column order from SetGridDataSource. The Code cell joins
                ' ticket code and minimum unit.
                dataTableToSelect.Rows.Add(New Object() {0, _
                                                          formatedText1, _
                                                          ticket.PermissionNumberOfUnits.Value, _
                                                          formatedText2, _
                                                          ticket.CompanyCode.Value, _
                                                          ticket.Code.Value & ticket.MinUnit, _
                                                          ticket.Label.Value})

            Next

        End If

        GridToSelect.Update()



        ' Sorted by unit count, so a value's position is its rank among the selected Until values.
        ' Tickets with equal counts share one entry.
        Dim selectedNumberOfUnits As New SortedList(Of Double, Double)

        dataTableSelected.Rows.Clear()

        If selectedTickets IsNot Nothing AndAlso selectedTickets.Count > 0 Then

            For Each ticket As GTicket In selectedTickets.Values

                formatedText1 = GetNumberOfUnitsFormatedText(time)
                formatedText2 = GetNumberOfUnitsFormatedText(ticket.PermissionNumberOfUnits)


                selectedNumberOfUnits(ticket.PermissionNumberOfUnits.Value) = ticket.PermissionNumberOfUnits.Value

                dataTableSelected.Rows.Add(New Object() {0, _
                                                          formatedText1, _
                                                          ticket.PermissionNumberOfUnits.Value, _
                                                          formatedText2, _
                                                          ticket.CompanyCode.Value, _
                                                          ticket.Code.Value & ticket.MinUnit, _
                                                          ticket.Label.Value})

            Next

        End If

        GridSelected.Update()

        ' Resetting to -1 covers the case where every ticket has been removed from the selected
        ' list.
        maximumTimeValue = -1

        If selectedNumberOfUnits.Count > 0 Then

            ' Walks the rows through the view, which may be sorted, and reads each row's own Until
            ' value before writing From to that same row handle.
            For i As Integer = 0 To dataTableSelected.Rows.Count - 1

                Dim nb As Double = CDbl(GridViewSelected.GetRowCellValue(i, CUNTIL))

                ' IndexOfKey always finds nb here, because every selected ticket's unit count was
                ' stored as a key above.
                Dim index As Integer = selectedNumberOfUnits.IndexOfKey(nb)

                If maximumTimeValue < nb Then
                    maximumTimeValue = nb
                End If

                ' Example: selected Until values 30, 60 and 120. The 30 row has index 0 and gets
                ' From 0 ("00:00"). The 60 row has index 1 and gets 30 + 1 = 31 ("00:31"). The 120
                ' row gets 61 ("01:01").
                If index = 0 Then

                    GridViewSelected.SetRowCellValue(i, CFROM, 0)
                    GridViewSelected.SetRowCellValue(i, CFROM_DISPLAYED, GetNumberOfUnitsFormatedText(time))


                Else

                    Dim numberOfMinuteUnits As New GBasic.GBLong

                    numberOfMinuteUnits.Value = CInt(selectedNumberOfUnits.Values(index - 1) + 1)

                    GridViewSelected.SetRowCellValue(i, CFROM, numberOfMinuteUnits.Value)
                    GridViewSelected.SetRowCellValue(i, CFROM_DISPLAYED, GetNumberOfUnitsFormatedText(numberOfMinuteUnits))

                End If

            Next

        End If


    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click


        ' Closing runs next and may ask the user before unsaved edits are dropped.
        Me.Close()

    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click

    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click

        ' Stays True when nothing was modified, so the form then closes without any database work.
        Dim valid As Boolean = True

        Dim numberOfUnitsInError As Dictionary(Of Double, Double) = New Dictionary(Of Double, Double)

        ' Two tickets with the same Until value would collapse into one SortedList entry in
        ' UpdateGridViews. Saving is therefore refused with message 5, and the form stays open.
        For Each ticket As GTicket In selectedTickets.Values
            Dim permissionNumberOfUnits As Integer = ticket.PermissionNumberOfUnits.Value
            If Not numberOfUnitsInError.ContainsKey(permissionNumberOfUnits) Then
                numberOfUnitsInError(permissionNumberOfUnits) = permissionNumberOfUnits
            Else

                Dim message As New GBasic.GError

                message.Init(GGlobal.MMessage, 238, 5, GBasic.GDeclaration.EErrorLevel.ELError)

                GUI.GErrorMessage.Display(message, True)

                Return

            End If
        Next


        If Modify Then

            GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor

            ' The label is always taken from the form. Code and company are set only when
            ' creating.
            Contract.Label.Value = mskLabel.Text

            If GCreate Then
                Contract.Code.Value = mskCode.Text
                Contract.CompanyCode.Value = GGlobal.UI.Company.Code.Value
                valid = Contract.AddNew(True)
            Else
                valid = Contract.Update(True)
            End If

            ' Links are rewritten as a whole: all are deleted, then each selected key is looked up
            ' with FindTicket and linked. The loop stops at the first failure.
            If valid And UpdLink Then

                valid = Contract.DeleteAllLink(True)

                If valid Then

                    Dim ticket As GTicket = Nothing

                    For Each key As GBasic.GTicketCodeUsage In selectedTickets.Keys

                        ticket = New GTicket

                        valid = UpgradeSupport.GDataGDGlobal_definst.GD.FindTicket(New GBasic.GBString(key.CompanyCode), New GBasic.GBString(key.Code), key.Usage, ticket)

                        If valid Then

                            valid = Contract.LinkTicket(ticket, True)

                        End If

                        If Not valid Then
                            Exit For
                        End If

                    Next

                End If

            End If

            ' Receives the combined result of every step above. It is reached even when AddNew or
            ' Update failed.
            UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(valid)

            GGlobal.mdiMainForm.Cursor = Cursors.Default

        End If

        If valid Then
            ' Cleared before Close so that Closing does not ask about changes that were just
            ' saved.
            Modify = False
            Close()
        Else
            GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True)
        End If

    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change

        ' Any typing marks the form modified and re-checks whether OK may be enabled.
        Modify = True

        UpdateContext()

    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change

        Modify = True

        UpdateContext()

    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        ' Each selected row's key is rebuilt from its company and code cells. Only keys found in
        ' ticketsToSelect are moved, and then both grids are refreshed.
        Dim selectedRows As Integer() = GridViewToSelect.GetSelectedRows()

        If selectedRows IsNot Nothing AndAlso selectedRows.Length > 0 Then

            For Each index As Integer In selectedRows

                Dim key As New GBasic.GTicketCodeUsage(CStr(GridViewToSelect.GetRowCellValue(index, CCOMPANY)), _
                                                       CStr(GridViewToSelect.GetRowCellValue(index, CCODE)))

                If ticketsToSelect.ContainsKey(key) Then

                    selectedTickets(key) = ticketsToSelect(key)

                    ticketsToSelect.Remove(key)

                End If

            Next

            UpdateGridViews()

        End If

        ' Runs even when no row was selected, so pressing the button always marks the links to be
        ' rewritten.
        UpdLink = True
        Modify = True
        UpdateContext()

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        ' Mirror of cmdAdd_Click: the selected rows are moved back to the available dictionary.
        Dim selectedRows As Integer() = GridViewSelected.GetSelectedRows

        If selectedRows IsNot Nothing AndAlso selectedRows.Length > 0 Then

            For Each index As Integer In selectedRows

                Dim key As New GBasic.GTicketCodeUsage(CStr(GridViewSelected.GetRowCellValue(index, CCOMPANY)), _
                                                       CStr(GridViewSelected.GetRowCellValue(index, CCODE)))

                If selectedTickets.ContainsKey(key) Then

                    ticketsToSelect(key) = selectedTickets(key)

                    selectedTickets.Remove(key)

                End If

            Next

            UpdateGridViews()

        End If

        ' Runs even when no row was selected, so pressing the button always marks the links to be
        ' rewritten.
        UpdLink = True
        Modify = True
        UpdateContext()

    End Sub

    Private Sub mdiPaylaterNoLinearContract_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim PeriodOK As Boolean = True

        ' Read first, because LoadMessage and UpdateContext both depend on it.
        AllowUpd = GGlobal.UI.Cashier.Allow("SGDPaylaterNoLinearUpd")

        ' Create mode covers a contract with an empty code as well as a copy made through Init.
        GCreate = Contract.Code.Value = "" Or GCreateFrom

        If GCreate Then

            lblCodevalue.Visible = False

            ' IIf picks the "create from" or "new" message. The spaces around it separate it from
            ' the caption parts in LoadMessage.
            Title = " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage((IIf(GCreateFrom, GUI.GDeclaration.EGGUIDglobalMessages.EGUCreateFrom, GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)))) & " "

            lblCompanyCode.Visible = False
            lblCompanyCodeValue.Visible = False

        Else

            mskCode.Visible = False
            lblCodevalue.Text = Contract.Code.Value
            mskLabel.Text = Contract.Label.Value
            mskCode.Text = Contract.Code.Value

            ' A contract owned by another company is shown read-only: the label and move buttons
            ' are disabled and the owning company is displayed.
            If PeriodOK And GGlobal.UI.Company.Code.Value <> Contract.CompanyCode.Value Then

                mskLabel.GEnabled = False
                cmdAdd.Enabled = False
                cmdDelete.Enabled = False
                lblCompanyCode.Visible = True
                lblCompanyCodeValue.Visible = True
                lblCompanyCodeValue.Text = Contract.CompanyCode.Value

            Else
                lblCompanyCode.Visible = False
                lblCompanyCodeValue.Visible = False
            End If

        End If

        ' Order matters. Captions come first for the grid columns, the tables must exist before
        ' InitSelectionInLists fills them, and UpdateContext needs the selection counts.
        LoadMessage()

        SetGridDataSource()

        InitSelectionInLists()

        UpdateContext()

        GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor
        GGlobal.mdiMainForm.CenterMDI(Me)
        ' Set after the text boxes were filled, since filling them can raise the Change handlers
        ' that set Modify. A copy starts modified with links pending, so OK saves the copy and all
        ' its links.
        Modify = GCreateFrom
        UpdLink = GCreateFrom


        WindowState = FormWindowState.Maximized

        GGlobal.mdiMainForm.Cursor = Cursors.Default

    End Sub

    Private Sub mdiPaylaterNoLinearContract_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        Dim messageBox As New GUI.GMessageBox

        ' Asks only when there are edits the user was allowed to make. Answering No cancels the
        ' close.
        If Modify And AllowUpd Then
            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' Removes the entry added by Form_Initialize_Renamed, so the MDIs collection does not keep
        ' a closed form.
        If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then
            GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
        End If

        ' Returns to the list form only when no other form of this type is still open.
        If GGlobal.UI.ReturnList Then
            If GGlobal.mdiMainForm.IsOpen(Me.GetType) = False Then
                Me.Hide()
                GGlobal.ShowFormList(GetType(frmPaylaterNoLinearContractList))
            End If
        End If

    End Sub



    Private Sub GridViewToSelect_CustomDrawCell(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles GridViewToSelect.CustomDrawCell


        ' Grays the cell text when the ticket label is disabled. Handled stays False so the grid
        ' still draws the cell, just with the changed color.
        If LabelTicketsToSelect.Enabled Then
            e.Appearance.BeginUpdate()
            e.Appearance.ForeColor = Color.Black
            e.Appearance.EndUpdate()
            e.Handled = False
        Else
            e.Appearance.BeginUpdate()
            e.Appearance.ForeColor = SystemColors.GradientActiveCaption
            e.Appearance.EndUpdate()
            e.Handled = False
        End If

    End Sub

    Private Sub GridViewSelected_CustomDrawCell(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles GridViewSelected.CustomDrawCell

        If LabelTicketsToSelect.Enabled Then

            e.Appearance.BeginUpdate()
            e.Appearance.ForeColor = Color.Black

            ' Negative row handles belong to rows that are not data rows, so only data cells are
            ' checked.
            If e.RowHandle >= 0 Then
                ' The row whose Until equals the largest selected value shows maximumTimeMessage
                ' instead of its "hh:mm" text.
                If e.Column.FieldName = CUNTIL_DISPLAYED AndAlso maximumTimeValue <> -1 Then
                    If GridViewSelected.GetRowCellValue(e.RowHandle, CUNTIL) = maximumTimeValue Then
                        e.DisplayText = maximumTimeMessage
                    End If
                End If
            End If

            e.Appearance.EndUpdate()
            e.Handled = False
        Else
            e.Appearance.BeginUpdate()
            e.Appearance.ForeColor = SystemColors.GradientActiveCaption
            e.Appearance.EndUpdate()
            e.Handled = False
        End If

    End Sub

    ''' <summary>
    ''' Header text color follows the ticket label's enabled state. Sorted columns get a sort glyph
    ''' from imageListSortOrder in place of the painter's own.
    ''' </summary>
    Private Sub GridView_CustomDrawColumnHeader(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.ColumnHeaderCustomDrawEventArgs) Handles GridViewSelected.CustomDrawColumnHeader, GridViewToSelect.CustomDrawColumnHeader
        If LabelTicketsToSelect.Enabled Then
            e.Appearance.ForeColor = SystemColors.ActiveCaptionText
        Else
            e.Appearance.ForeColor = SystemColors.InactiveCaptionText
        End If
        If e.Column Is Nothing OrElse e.Column.SortOrder = DevExpress.Data.ColumnSortOrder.None Then Return
        ' Find the Sort Shape element 
        Dim element As DevExpress.Utils.Drawing.DrawElementInfo = Nothing
        For Each ei As DevExpress.Utils.Drawing.DrawElementInfo In CType(e.Info, DevExpress.Utils.Drawing.HeaderObjectInfoArgs).InnerElements
            If TypeOf ei.ElementPainter Is DevExpress.Utils.Drawing.SortedShapeObjectPainter Then
                element = ei
                Exit For
            End If
        Next
        If element Is Nothing Then Return
        Dim bounds As Rectangle = element.ElementInfo.Bounds
        ' Empty bounds make the default painter skip the built-in sort shape. The saved bounds are
        ' put back afterwards to place the custom image.
        element.ElementInfo.Bounds = Rectangle.Empty
        ' Draw the header 
        e.Painter.DrawObject(e.Info)
        ' Restore the bounds and draw the Sort Shape 
        element.ElementInfo.Bounds = bounds
        ' Image 0 stands for ascending and image 1 for descending.
        Dim index As Integer = IIf(e.Column.SortOrder = DevExpress.Data.ColumnSortOrder.Descending, 1, 0)
        ' The image is centered in the glyph area and shifted left by 5 and up by 1. With a bounds
        ' width of 20 and an image width of 16, x = X + 2 - 5 = X - 3.
        Dim x As Integer = CInt(bounds.X + (bounds.Width - imageListSortOrder.ImageSize.Width) / 2 - 5)
        Dim y As Integer = CInt(bounds.Y + (bounds.Height - imageListSortOrder.ImageSize.Height) / 2 - 1)
        e.Graphics.DrawImageUnscaled(imageListSortOrder.Images(index), x, y)
        ' Marks the header as fully drawn so the grid does not paint it again.
        e.Handled = True
    End Sub

    Private Sub GridViewToSelect_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridViewToSelect.DoubleClick
        ' A double click does the same as the button, but only while the button is enabled.
        If cmdAdd.Enabled Then
            Me.cmdAdd_Click(Me, System.EventArgs.Empty)
        End If
    End Sub

    Private Sub GridViewSelected_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridViewSelected.DoubleClick
        If cmdDelete.Enabled Then
            Me.cmdDelete_Click(Me, System.EventArgs.Empty)
        End If
    End Sub

    Private Sub GridViewToSelect_SelectionChanged(ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) Handles GridViewToSelect.SelectionChanged
        ' The add button is enabled only while at least one available row is selected.
        Dim selectedRows As Integer() = GridViewToSelect.GetSelectedRows()
        cmdAdd.Enabled = (selectedRows IsNot Nothing AndAlso selectedRows.Length > 0)
    End Sub

    Private Sub GridViewSelected_SelectionChanged(ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) Handles GridViewSelected.SelectionChanged
        ' The delete button is enabled only while at least one selected row is selected.
        Dim selectedRows As Integer() = GridViewSelected.GetSelectedRows()
        cmdDelete.Enabled = (selectedRows IsNot Nothing AndAlso selectedRows.Length > 0)
    End Sub

    Private Function GetNumberOfUnitsFormatedText(ByVal numberOfMinuteUnits As GBasic.GBLong) As String
        ' Integer division gives the hours and Mod gives the minutes, each padded to two digits:
        ' 135 gives "02:15" and 0 gives "00:00".
        Return (numberOfMinuteUnits.Value \ 60).ToString("00") & ":" & (numberOfMinuteUnits.Value Mod 60).ToString("00")
    End Function

End Class
