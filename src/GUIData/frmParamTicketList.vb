' Lists ticket-to-price-group settings (ParamTicket rows joined to their Ticket rows) in a
' filterable, sortable, multi-select grid, and starts the open, create, copy, delete and print
' actions on them. MakeReq builds the grid's SQL from the filter controls and the shared sort
' state, and CountReq repeats the same WHERE clause to fill the status-bar count. UpdateContext
' recomputes which buttons are enabled after each selection, load or delete. Filter values and the
' grid position go into GGlobal on Closing and Deactivate, and Load reads the filters back, so the
' list reopens as it was left. Printing branches on the frmPrintList choice: one branch runs a SQL
' UNION report, and the others set a report document's formulas and selection formula.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData
Imports GUI
Imports GTemplate

''' <summary>
''' Form holding the list; every action that opens or creates an editor closes this form afterwards.
''' </summary>
Friend Class frmParamTicketList
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Helper bound to this form in Load so it can centre the window.
	''' </summary>
	Dim MyForm As New GForm
	''' <summary>
	''' Grid wrapper that owns the query (Req), row count and selected bookmarks; TL is its
	''' underlying grid.
	''' </summary>
	Dim MyList As New GTDBGrid
	Dim TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	''' <summary>
	''' Stays False until Load has finished configuring the grid, so UpdateContext ignores earlier
	''' calls.
	''' </summary>
	Dim formLoaded As Boolean = False
	''' <summary>
	''' Localised suffix shown after the row count in the status bar; filled by LoadMessage.
	''' </summary>
	Dim StatusMessage As String
	''' <summary>
	''' Grid column indices. The order must match the DataField bindings in Load, and MakeReq's
	''' ORDER BY switch compares the clicked column index against them.
	''' </summary>
	Const CPRICEGROUPCODE As Short = 0
	Const CPRICEGROUPCOMPANY As Short = 1
	Const CTICKETCODE As Short = 2
	Const CCODE As Short = 3
	Const CMINUNIT As Short = 4
    Const CTCOMPANY As Short = 5
    Const CLABEL As Short = 6

	Dim AllowUpd As Boolean
	Dim ReportSort As String
	''' <summary>
	''' Heading and filter-field colour that marks price-group columns, built from RGB(134, 168,
	''' 246).
	''' </summary>
	Dim PGCOLOR As System.Drawing.Color = System.Drawing.ColorTranslator.FromWin32(RGB(134, 168, 246))
	''' <summary>
	''' Heading and filter-field colour that marks ticket columns and ticket filters.
	''' </summary>
	Dim TICKETCOLOR As System.Drawing.Color = System.Drawing.ColorTranslator.FromOle(7468541)
	''' <summary>
	''' Sort column and direction are Shared, so a reopened list keeps the last sort. The default 0
	''' (CPRICEGROUPCODE) sorts by price group first.
	''' </summary>
	Private Shared colOrder As Short = 0
	Private Shared descOrder As Boolean = False
	''' <summary>
	''' Members are message indices passed to FindMessage. EREdit is 0 and the count runs up to
	''' ETRDuplicate at 20; ETRNoPrintable is forced to 22, so index 21 is skipped and ETREndSeason
	''' becomes 23 and ETRDepositAllowed 24.
	''' </summary>
	Private Enum ETicketReport
		EREdit
		ERCopyRight
		ETRTicket
		ETRLabel
		ETRPriceGroup
		ETRValidity
		ETRAutorisation
		ETRPrinting
		ETRFormat
		ETRLinkTicket
		ETRMoreInfo
		ETRDefault
		ETRProrata
		ETRDiscount
		ETRManual
		ETRAutomatic
		ETRUnit
        ETRDuration
		ETRNone
		ETRPrintable
		ETRDuplicate
		ETRNoPrintable = 22
		ETREndSeason
        ETRDepositAllowed
	End Enum
	''' <summary>
	''' Message indices for the linked-ticket report labels, numbered from 0 in declaration order.
	''' </summary>
	Private Enum ELinkTicketReport
		ELTRTicket
		ELTRLabel
		ELTRQuantityDeducted
		ELTRLinkTicketType
		ELTROnePrinting
		ELTRSupportUsed
		ELTRFreeLink
		ELTRMoreInfoLink
		ELTRNo
		ELTRYes
	End Enum
	''' <summary>
	''' Message indices for the linked additional-information report labels, numbered from 0.
	''' </summary>
	Private Enum ELinkMoreInfoReport
		ELMIRTicket
		ELMIRLabel
		ELMIRUse
		ELMIRStored
		ELMIRObligatory
		ELMIRSortNum
		ELMIRStartDate
		ELMIREndDate
		ELMIRNo
		ELMIRYes
	End Enum
	''' <summary>
	''' Message indices for report window titles, used with mdiTicketPrintList.
	''' </summary>
	Private Enum ERTitle
		ERLTicketList
		ERLLinkTicketList
		ERlLinkMoreInfoList
		ERLTicketPerDuplicate
	End Enum
	''' <summary>
	''' Values 0 to 4 follow declaration order and ELfraList is pinned to 11, the same index
	''' LoadMessage uses for the frame caption.
	''' </summary>
	Private Enum ELabel
		EColCode
		EColPriceGroup
		EColMinUnit
		ETitle
		EStatus
		ELfraList = 11
	End Enum
	
	''' <summary>
	''' Enables buttons from the permission flag, the visible row count and the current selection.
	''' Delete also requires that no selected row is already open in an editor and that the user
	''' owns every selected row.
	''' </summary>
	Private Sub UpdateContext()
		If formLoaded Then
			cmdDelete.Enabled = AllowUpd And TL.VisibleRows > 0 And IsOpen() Is Nothing And OwnParamTicket()
			cmdNew.Enabled = AllowUpd
			' Copy works from the current row only, so it is blocked when two or more rows are
			' selected.
			cmdNewCopy.Enabled = AllowUpd And TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2
			' A single selected row can always be opened; several rows together need ownership of
			' all of them.
			cmdOpen.Enabled = TL.VisibleRows > 0 And ((MyList.SelBookmarks.Count > 1 And OwnParamTicket()) Or (MyList.SelBookmarks.Count = 1))
            cmdPrint.Enabled = TL.VisibleRows > 0
        End If
	End Sub

    ' Veifie si le tarif sélectionné appartient à la fournisseur courant
    Private Function OwnParamTicket() As Boolean
        If UI.Cashier.IsAdmin Then Return True

        Dim PT As New GParamTicket
        Dim CompCode As New GBString
        Dim TicketCode As New GBString
        Dim TicketLevel As New GBString
        Dim PriceGroupCode As New GBString
        Dim MinUnit As Short
        For Each i As Object In MyList.SelBookmarks
            TicketCode.Value = TL.Columns(CTICKETCODE).CellText(i)
            CompCode.Value = TL.Columns(CTCOMPANY).CellText(i)
            TicketLevel.Value = TL.Columns(CPRICEGROUPCOMPANY).CellText(i)
            PriceGroupCode.Value = TL.Columns(CPRICEGROUPCODE).CellText(i)
            ' Implicit conversion under Option Strict Off; a non-numeric cell text throws here.
            MinUnit = TL.Columns(CMINUNIT).CellText(i)

            If Not GDataGDGlobal_definst.GD.FindParamTicket(TicketLevel, PriceGroupCode, CompCode, TicketCode, MinUnit, PT) Then Return False

            If UI.Company.Code.Value <> PT.CompanyCode.Value Then Return False
            If Not String.IsNullOrEmpty(PT.ExternalRef.Value) Then Return False
        Next
        Return True
    End Function

	''' <summary>
	''' Empties all four filters and runs the list command, so the grid is re-queried with no
	''' criteria.
	''' </summary>
	Private Sub cmdClean_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClean.Click
        GComboPG.Text = ""
        mskCode.Text = ""
        mskMinUnit.Text = ""
        mskMaxUnit.Text = ""
		cmdList_Click(cmdList, New System.EventArgs())
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' After confirmation, deletes each selected row in turn and stops at the first lookup or
	''' delete that fails. Rows deleted before the failure stay deleted, and one error message is
	''' shown at the end.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim PT As New GParamTicket
		Dim nResult As Boolean
		Dim PriceGroupCode As New GBString
		Dim PriceGroupCompany As New GBString
		Dim TicketCode As New GBString
		Dim TicketLevel As New GBString
		Dim MinUnit As Short
		
		nResult = True

		If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
			' Wait cursor stays on until the list has been rebuilt below.
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

			For Each i As Object In MyList.SelBookmarks
				PriceGroupCompany.Value = CStr(TL.Columns(CPRICEGROUPCODE).CellText(i))
				PriceGroupCode.Value = CStr(TL.Columns(CPRICEGROUPCOMPANY).CellText(i))
				TicketCode.Value = CStr(TL.Columns(CTICKETCODE).CellText(i))
				TicketLevel.Value = CStr(TL.Columns(CTCOMPANY).CellText(i))
				MinUnit = CShort(TL.Columns(CMINUNIT).CellText(i))
				nResult = GDataGDGlobal_definst.GD.FindParamTicket(PriceGroupCode, PriceGroupCompany, TicketLevel, TicketCode, MinUnit, PT)
				If nResult Then
					nResult = PT.Delete(True)
				End If
				If (Not nResult) Then
					Exit For
				End If
			Next i

			If (Not nResult) Then
				GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
			End If

			' Passes the current bookmark under the same ParamTicket key that RefreshList reads
			' back with GetCurRows, so the grid can reposition near where it was.
			GGlobal.ChangeCurRows(CStr(GGlobal.EMessageList.ParamTicket), CStr(TL.Bookmark))
			RefreshList()
			UpdateContext()
			' Rebuilds the query from the filters as well, which also refreshes the list and the
			' buttons a second time.
			cmdList_Click(eventSender, eventArgs)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	
	''' <summary>
	''' Rebuilds the query from the current filters and reloads the grid. It then hands the Enter
	''' key back to Open, because the filter fields' Enter handlers had pointed AcceptButton at this
	''' button.
	''' </summary>
	Private Sub cmdList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdList.Click
		GGlobal.ChangeCurRows(CStr(ELabel.EStatus), "")
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		MyList.Req = MakeReq()
		RefreshList()
		UpdateContext()
		Me.Cursor = System.Windows.Forms.Cursors.Default
		AcceptButton = cmdOpen
		TDBGrid1.Focus()
	End Sub
	
	''' <summary>
	''' Does not show the editor here: it stores the editor and the EShowNew action in GGlobal and
	''' closes this list.
	''' </summary>
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim F As New frmNewParamTicket
        F.Copy = False
		GGlobal.FormToShow = F
		GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
		Me.Close()
	End Sub
	
	''' <summary>
	''' Prefills the editor with the current row's full key (ticket code, min unit, company, price
	''' group and its company) and the display code, for example "ABC1..5".
	''' </summary>
	Private Sub cmdNewCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewCopy.Click
		Dim F As New frmNewParamTicket
        F.Copy = True
        F.CodeTicket = TL.Columns(CCODE).Text
        F.Param_Ticket.Ticket_Code.Value = TL.Columns(CTICKETCODE).Text
        F.Param_Ticket.Ticket_MinUnit = CShort(TL.Columns(CMINUNIT).Text)
        F.Param_Ticket.Ticket_CompanyCode.Value = TL.Columns(CTCOMPANY).Text
        F.Param_Ticket.PriceGroup_Code.Value = TL.Columns(CPRICEGROUPCODE).Text
        F.Param_Ticket.PriceGroup_CompanyCode.Value = TL.Columns(CPRICEGROUPCOMPANY).Text
		GGlobal.FormToShow = F
		GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
		Me.Close()
	End Sub
	
	''' <summary>
	''' If any selected row is already in an open ticket editor, that window is restored and focused
	''' instead of opening a new one. Otherwise a single new editor receives one GParamTicket key
	''' per selected row. The list closes in both cases.
	''' </summary>
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Dim i As Object
		Dim PT As GParamTicket
        Dim F As Form
        Dim Tick As mdiTicket

		If MyList.SelBookmarks.Count = 0 Then Exit Sub
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' IsOpen only compares ticket code and min unit, so a row is matched to an editor whatever
        ' its price group.
        F = IsOpen()
        If Not F Is Nothing Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            F.WindowState = FormWindowState.Normal
            F.Focus()
            Me.Close()
            Exit Sub
        End If
        Tick = New mdiTicket

		For Each i In MyList.SelBookmarks
            PT = New GParamTicket
            PT.Ticket_Code.Value = CStr(TL.Columns(CTICKETCODE).CellText(i))
            PT.Ticket_MinUnit = CShort(TL.Columns(CMINUNIT).CellText(i))
            PT.Ticket_CompanyCode.Value = CStr(TL.Columns(CTCOMPANY).CellText(i))
            PT.PriceGroup_CompanyCode.Value = CStr(TL.Columns(CPRICEGROUPCOMPANY).CellText(i))
            PT.PriceGroup_Code.Value = CStr(TL.Columns(CPRICEGROUPCODE).CellText(i))
            ' Same value on every pass; it marks the editor as working on ParamTicket keys rather
            ' than tickets.
            Tick.TicketOrParamTicket = False
            Tick.ParamTicks.Add(PT)
		Next i
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Tick.Show()
		Me.Close()
	End Sub
	
	''' <summary>
	''' Asks frmPrintList which report to print; an empty Text_Renamed means the dialog was
	''' cancelled. "0" builds a SQL UNION report and exits early. "1" and "2" set up linked-ticket
	''' or additional-information reports, and any other value prints the per-duplicate report;
	''' these three share the connection and display setup at the end.
	''' </summary>
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		Dim PFV As frmPrintList
		Dim TIK As GReportDoc
        Dim PrintFileName As String
        Dim ReportSort As New GBString
        Dim TitleString As String
        Dim Avecura As String
        Dim ReportQuery As String

		PFV = New frmPrintList
		TIK = New GUI.GReportDoc
        PFV.BButtons = True
        PrintList = EPrintReport.EPRParamTicketList

		PFV.ShowDialog()
		If PFV.Text_Renamed = "" Then
			PFV.Dispose()
			Exit Sub
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Stays empty unless a filter is set. It is then a space plus the localised "selection
        ' criteria" text, appended to the report titles so the output shows it was filtered.
        Avecura = String.Empty

        ' Uses the same filter tests as GetQueryFilter, so the note appears exactly when that
        ' method adds criteria beyond the reserved-price-group exclusion.
        If GComboPG.SelectedIndex <> -1 OrElse mskCode.Text <> "" OrElse mskMinUnit.Text <> "" OrElse mskMaxUnit.Text <> "" Then
            Avecura += " " + GBasicGBGlobal_definst.GB.VBtoCR(GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUSelectionCriteria)))
        End If

	If PFV.Text_Renamed = "0" Then
		Dim ReportFormula As List(Of String) = New List(Of String)
        ' Each entry is a Name='text' formula; VBtoCR is applied to each localised text before it
        ' is quoted. The header formula combines the edit label, the current time and the active
        ' season label.
        ReportFormula.Add("FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.EREdit)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'")
        ReportFormula.Add("FGH2Ticket='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRTicket)) & "'")
        ReportFormula.Add("FGH2Label='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRLabel)) & "'")
        ReportFormula.Add("FGH2PriceGroup='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRPriceGroup)) & "'")
        ReportFormula.Add("FGH2Validity='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRValidity)) & "'")
        ReportFormula.Add("FGH2Autorisation='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRAutorisation)) & "'")
        ReportFormula.Add("FGH2Printing='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRPrinting)) & "'")
        ReportFormula.Add("FGH2Format='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRFormat)) & "'")
        ReportFormula.Add("FGH2LinkTicket='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRLinkTicket)) & "'")
        ReportFormula.Add("FGH2MoreInfo='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRMoreInfo)) & "'")
        ReportFormula.Add("FDefault='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRDefault)) & "'")
        ReportFormula.Add("FProrata='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRProrata)) & "'")
        ReportFormula.Add("FDiscount='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRDiscount)) & "'")
        ReportFormula.Add("FManual='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRManual)) & "'")
        ReportFormula.Add("FAutomatic='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRAutomatic)) & "'")
        ReportFormula.Add("FUnit='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRUnit)) & "'")
        ReportFormula.Add("FNone='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRNone)) & "'")
        ReportFormula.Add("FEndSeason='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETREndSeason)) & "'")
        ' Duration unit names come from the data layer's message list, keyed by its reference unit
        ' enum rather than by this form's enums.
        ReportFormula.Add("FDUMinute='" & GBasicGBGlobal_definst.GB.VBtoCR(GDataGDGlobal_definst.GD.MMessage.FindMessage(GGlobal.EMessageList.DurationUnit, GData.GDeclaration.ERefUnit.ERUMinute)) & "'")
        ReportFormula.Add("FDUHour='" & GBasicGBGlobal_definst.GB.VBtoCR(GDataGDGlobal_definst.GD.MMessage.FindMessage(GGlobal.EMessageList.DurationUnit, GData.GDeclaration.ERefUnit.ERUHour)) & "'")
        ReportFormula.Add("FDUDay='" & GBasicGBGlobal_definst.GB.VBtoCR(GDataGDGlobal_definst.GD.MMessage.FindMessage(GGlobal.EMessageList.DurationUnit, GData.GDeclaration.ERefUnit.ERUDay)) & "'")
        ReportFormula.Add("FDUWeek='" & GBasicGBGlobal_definst.GB.VBtoCR(GDataGDGlobal_definst.GD.MMessage.FindMessage(GGlobal.EMessageList.DurationUnit, GData.GDeclaration.ERefUnit.ERUWeek)) & "'")
        ReportFormula.Add("FDUMonth='" & GBasicGBGlobal_definst.GB.VBtoCR(GDataGDGlobal_definst.GD.MMessage.FindMessage(GGlobal.EMessageList.DurationUnit, GData.GDeclaration.ERefUnit.ERUMonth)) & "'")
        ReportFormula.Add("FDUYear='" & GBasicGBGlobal_definst.GB.VBtoCR(GDataGDGlobal_definst.GD.MMessage.FindMessage(GGlobal.EMessageList.DurationUnit, GData.GDeclaration.ERefUnit.ERUYear)) & "'")
        ReportFormula.Add("FGH1Company='" & UI.Company.Name.VBtoCR & " (" & UI.Company.Code.VBtoCR & ")'")
        ReportFormula.Add("FPrintable='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRPrintable)) & "'")
        ReportFormula.Add("FDuplicate='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRDuplicate)) & "'")
        ReportFormula.Add("FNoPrintable='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRNoPrintable)) & "'")
        ReportFormula.Add("FShowPriceGroup='1'")
        ReportFormula.Add("FDepositAllowed='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRDepositAllowed)) & "'")

        ' Configuration du rapport
        TitleString = MMessage.FindMessage(GGlobal.EMessageList.mdiTicketPrintList, ERTitle.ERLTicketList) & Avecura
        ' Report file name is read from configuration with an empty default and is resolved under
        ' G7Path.
        GGlobal.Config.ReadString("ParamTicketDetailList", "Report", "", PrintFileName, False)
		PrintFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & PrintFileName

        ' on ajoute le champ EndSeason, taxCode, Tax_CompanyCode, ValidityDate, Duration, DurationUnit
        ReportQuery = _
            ("(SELECT Company.Name,Ticket.CompanyCode,Ticket.Code,Ticket.MinUnit,Ticket.MaxUnit") & _
            (",Ticket.Label,PriceGroup.Label as PriceGroupLabel,ParamTicket.PriceGroup_CompanyCode") & _
            (",ParamTicket.PriceGroup_Code,ParamTicket.Ticket_Code,ParamTicket.Ticket_MinUnit,ParamTicket.Calendar_CompanyCode,ParamTicket.Calendar_Code") & _
            (",ParamTicket.Valid,ParamTicket.DefaultPrice,ParamTicket.ProrataPrice") & _
            (",ParamTicket.Discount,ParamTicket.PriceMode,ParamTicket.Tax_CompanyCode,ParamTicket.TaxCode") & _
            (",ParamTicket.Duplicate,ParamTicket.VariableSupport,ParamTicket.Printable,ParamTicket.Support_CompanyCode") & _
            (",ParamTicket.Support_Code,ParamTicket.ValidityDateType,ParamTicket.ValidityDate, ParamTicket.EndSeason, ParamTicket.Duration, ParamTicket.DurationUnit") & _
            (",ParamTicket.PermissionType,ParamTicket.PermissionNumberOfUnits,ParamTicket.DepositAllowed") & _
            (" FROM Company, Ticket, ParamTicket, PriceGroup") & _
            (" WHERE Ticket.CompanyCode ") & UI.Company.ConfigCodeToSQLEgal(True) & _
            (" AND Ticket.CompanyCode=Company.Code") & _
            (" AND Ticket.CompanyCode=ParamTicket.Ticket_CompanyCode") & _
            (" AND Ticket.Code=ParamTicket.Ticket_Code") & _
            (" AND Ticket.MinUnit=ParamTicket.Ticket_MinUnit") & _
            (" AND ParamTicket.CompanyCode=PriceGroup.CompanyCode") & _
            (" AND ParamTicket.PriceGroup_Code=PriceGroup.Code") & _
            (" AND Ticket.Type = 1") & _
            (" AND ParamTicket.ValidityDateType <> 4") & _
            (GetQueryFilter())
            ' on ajoute le champ EndSeason, Duration, DurationUnit
        ReportQuery &= ") UNION (" & _
            ("SELECT Company.Name,Ticket.CompanyCode,Ticket.Code,Ticket.MinUnit,Ticket.MaxUnit") & _
            (",Ticket.Label,PriceGroup.Label as PriceGroupLabel,ParamTicket.PriceGroup_CompanyCode") & _
            (",ParamTicket.PriceGroup_Code,ParamTicket.Ticket_Code,ParamTicket.Ticket_MinUnit,ParamTicket.Calendar_CompanyCode,ParamTicket.Calendar_Code") & _
            (",ParamTicket.Valid,ParamTicket.DefaultPrice,ParamTicket.ProrataPrice") & _
            (",ParamTicket.Discount,ParamTicket.PriceMode,ParamTicket.Tax_CompanyCode,ParamTicket.TaxCode") & _
            (",ParamTicket.Duplicate,ParamTicket.VariableSupport,ParamTicket.Printable,ParamTicket.Support_CompanyCode") & _
            (",ParamTicket.Support_Code,ParamTicket.ValidityDateType,InfoListItem.Label, ParamTicket.EndSeason, ParamTicket.Duration, ParamTicket.DurationUnit") & _
            (",ParamTicket.PermissionType,ParamTicket.PermissionNumberOfUnits,ParamTicket.DepositAllowed") & _
            (" FROM Company, Ticket, ParamTicket, PriceGroup, InfolistItem") & _
            (" WHERE Ticket.CompanyCode ") & UI.Company.ConfigCodeToSQLEgal(True) & _
            (" AND Ticket.CompanyCode=Company.Code") & _
            (" AND Ticket.CompanyCode=ParamTicket.Ticket_CompanyCode") & _
            (" AND Ticket.Code=ParamTicket.Ticket_Code") & _
            (" AND Ticket.MinUnit=ParamTicket.Ticket_MinUnit") & _
            (" AND ParamTicket.CompanyCode=PriceGroup.CompanyCode") & _
            (" AND ParamTicket.PriceGroup_Code=PriceGroup.Code") & _
            (" AND Ticket.Type = 1") & _
            (" AND ParamTicket.ValidityDateType = 4") & _
            (" AND InfoListItem.CompanyCode = Company.Code") & _
            (" AND InfoListItem.InfoList_Code") & GDataGDGlobal_definst.GD.GDConfig.EndValidityList_Code.VBtoSQLEgal & _
            (" AND InfoListItem.Code = ParamTicket.EndValidityReference_Code") & _
            (GetQueryFilter()) & ")"

        ' The detail report is first built from the query, then shown with the title, file and
        ' formulas. Exit Sub below keeps this branch away from the shared report-document setup.
        GReport.GReportTicketDetailList.Make(UI.Company, ReportQuery)
        GReport.GReportTicketDetailList.Edit(UI.Company, 0, TitleString, PrintFileName, ReportFormula)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		PFV.Dispose()
		
		Exit Sub
	End If
	' Formula slots are filled by index, and the texts come from the linked-ticket message list.
	' The selection formula limits the report to the configured companies plus the same filters,
	' written in report syntax by MakeReportFilter.
	If PFV.Text_Renamed = "1" Then
		GGlobal.Config.ReadString("LinkTicketDetailList", "Report", "", PrintFileName, False)
		TIK.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & PrintFileName
		TIK.WindowTitle = MMessage.FindMessage(GGlobal.EMessageList.mdiTicketPrintList, ERTitle.ERLLinkTicketList) & Avecura
		TIK.ReportTitle = MMessage.FindMessage(GGlobal.EMessageList.mdiTicketPrintList, ERTitle.ERLLinkTicketList) & Avecura
        TIK.Formulas(0) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.EREdit)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
        TIK.Formulas(1) = "FGH2Ticket='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkTicketReport, ELinkTicketReport.ELTRTicket)) & "'"
        TIK.Formulas(2) = "FGH2Label='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkTicketReport, ELinkTicketReport.ELTRLabel)) & "'"
        TIK.Formulas(3) = "FGH2QuantityDeducted='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkTicketReport, ELinkTicketReport.ELTRQuantityDeducted)) & "'"
        TIK.Formulas(4) = "FGH2LinkTicketType='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkTicketReport, ELinkTicketReport.ELTRLinkTicketType)) & "'"
        TIK.Formulas(5) = "FGH2OnePrinting='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkTicketReport, ELinkTicketReport.ELTROnePrinting)) & "'"
        TIK.Formulas(7) = "FGH2FreeLink='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkTicketReport, ELinkTicketReport.ELTRFreeLink)) & "'"
        TIK.Formulas(8) = "FGH2MoreInfoLink='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkTicketReport, ELinkTicketReport.ELTRMoreInfoLink)) & "'"
        TIK.Formulas(9) = "FNo='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkTicketReport, ELinkTicketReport.ELTRNo)) & "'"
        TIK.Formulas(10) = "FYes='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkTicketReport, ELinkTicketReport.ELTRYes)) & "'"
        TIK.Formulas(11) = "FPFCopyRight='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ERCopyRight)) & "'"
        TIK.Formulas(12) = "FGH1Company='" & UI.Company.Name.VBtoCR & " (" & UI.Company.Code.VBtoCR & ")'"
        ' Link type names come from the data layer's messages for mandatory, recommended and
        ' optional links.
        TIK.Formulas(13) = "FMandatory='" & GBasicGBGlobal_definst.GB.VBtoCR(GDataGDGlobal_definst.GD.MMessage.FindMessage(GGlobal.EMessageList.LinkTicketType, GData.GDeclaration.ELinkTicketType.ELTTMandatory)) & "'"
        TIK.Formulas(14) = "FRecommended='" & GBasicGBGlobal_definst.GB.VBtoCR(GDataGDGlobal_definst.GD.MMessage.FindMessage(GGlobal.EMessageList.LinkTicketType, GData.GDeclaration.ELinkTicketType.ELTTRecommended)) & "'"
        TIK.Formulas(15) = "FOptional='" & GBasicGBGlobal_definst.GB.VBtoCR(GDataGDGlobal_definst.GD.MMessage.FindMessage(GGlobal.EMessageList.LinkTicketType, GData.GDeclaration.ELinkTicketType.ELTTOptional)) & "'"
        TIK.SelectionFormula = "{LTicket.CompanyCode} " & UI.Company.ConfigCodeToSQLEgal(True) & MakeReportFilter()

        ElseIf PFV.Text_Renamed = "2" Then
            GGlobal.Config.ReadString("LinkMoreInfoDetailList", "Report", "", PrintFileName, False)
        TIK.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & PrintFileName
        TIK.WindowTitle = MMessage.FindMessage(GGlobal.EMessageList.mdiTicketPrintList, ERTitle.ERlLinkMoreInfoList) & Avecura
        TIK.ReportTitle = MMessage.FindMessage(GGlobal.EMessageList.mdiTicketPrintList, ERTitle.ERlLinkMoreInfoList) & Avecura
        TIK.Formulas(0) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.EREdit)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
        TIK.Formulas(1) = "FGH2Ticket='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkMoreInfoReport, ELinkMoreInfoReport.ELMIRTicket)) & "'"
        TIK.Formulas(2) = "FGH2Label='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkMoreInfoReport, ELinkMoreInfoReport.ELMIRLabel)) & "'"
        TIK.Formulas(3) = "FGH2Use='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkMoreInfoReport, ELinkMoreInfoReport.ELMIRUse)) & "'"
        TIK.Formulas(4) = "FGH2Stored='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkMoreInfoReport, ELinkMoreInfoReport.ELMIRStored)) & "'"
        TIK.Formulas(5) = "FGH2Obligatory='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkMoreInfoReport, ELinkMoreInfoReport.ELMIRObligatory)) & "'"
        TIK.Formulas(6) = "FGH2Order='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkMoreInfoReport, ELinkMoreInfoReport.ELMIRSortNum)) & "'"
        TIK.Formulas(7) = "FGH2StartDate='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkMoreInfoReport, ELinkMoreInfoReport.ELMIRStartDate)) & "'"
        TIK.Formulas(8) = "FGH2EndDate='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkMoreInfoReport, ELinkMoreInfoReport.ELMIREndDate)) & "'"
        TIK.Formulas(9) = "FNo='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkMoreInfoReport, ELinkMoreInfoReport.ELMIRNo)) & "'"
        TIK.Formulas(10) = "FYes='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiLinkMoreInfoReport, ELinkMoreInfoReport.ELMIRYes)) & "'"
        TIK.Formulas(11) = "FPFCopyRight='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ERCopyRight)) & "'"
        TIK.Formulas(12) = "FGH1Company='" & UI.Company.Name.VBtoCR & " (" & UI.Company.Code.VBtoCR & ")'"
        TIK.SelectionFormula = "{Ticket.CompanyCode} " & UI.Company.ConfigCodeToSQLEgal(True) & MakeReportFilter()
    Else
        GGlobal.Config.ReadString("SpecializedTicketPerDuplicate", "Report", "DesignReport\SpecializedTicketPerDuplicate.rpt", PrintFileName, False)
        TIK.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & PrintFileName
        TIK.WindowTitle = MMessage.FindMessage(GGlobal.EMessageList.mdiTicketPrintList, ERTitle.ERLTicketPerDuplicate)
        TIK.ReportTitle = MMessage.FindMessage(GGlobal.EMessageList.mdiTicketPrintList, ERTitle.ERLTicketPerDuplicate)
		
		TIK.Formulas(0) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.EREdit)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
        TIK.Formulas(1) = "FPFCopyRight='" & GBasicGBGlobal_definst.GB.VBtoCR(GGPLApplication_definst.GetCopyright) & "'"
        TIK.Formulas(2) = "FRHCompany='" & UI.Company.Name.VBtoCR & " (" & UI.Company.Code.VBtoCR & ")'"
        TIK.Formulas(3) = "FPHTicket='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(GGlobal.EMessageList.mdiTicketReport, ETicketReport.ETRTicket)) & "'"
        TIK.SelectionFormula = "{ParamTicket.PriceGroup_Code}<>'GESKI'"
    End If

        ' Shared by the branches above: tells the report whether other suppliers' configurations
        ' are included. It also sets the output destination chosen in the dialog and an ODBC-style
        ' connect string built from the data source name and the session's user credentials before
        ' the report is run.
        TIK.ParameterFields(0) = "PIsOtherConfigSuppliers;" & UI.Company.IsOtherConfigSuppliers.ToString & ";TRUE"
		TIK.WindowState = System.Windows.Forms.FormWindowState.Maximized
		TIK.Destination = PFV.destination
        TIK.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
		TIK.Action = 1
		PFV.Dispose()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
    ''' <summary>
    ''' SQL form of the on-screen filters for the print query, each clause starting with " AND ". It
    ''' always excludes the reserved price group. Min/max bounds keep tickets whose whole unit range
    ''' lies inside the bounds: with 5 and 10, a ticket spanning 6..8 stays and one spanning 4..8 is
    ''' dropped.
    ''' </summary>
    Private Function GetQueryFilter() As String
        Dim Limitation As New GBString
        Dim Query As String

        Query = " AND ParamTicket.PriceGroup_Code " & GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLDiff

        ' Price-group criteria are added only when the combo has a selected item, and both the
        ' code and its company suffix are constrained.
        If GComboPG.SelectedIndex <> -1 Then
            Limitation.Value = GComboPG.GetSelectedCode
            Query &= " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "ParamTicket.PriceGroup_Code ", Limitation.TranslateLikeCriteria(True), False)

            Limitation.Value = GComboPG.GetSelectedSuffix
            Query &= " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "ParamTicket.PriceGroup_CompanyCode ", Limitation.TranslateLikeCriteria(True), False)
        End If

        If mskCode.Text <> "" Then
            Limitation.Value = Trim(mskCode.Text)
            Query &= " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Ticket.Code", Limitation.TranslateLikeCriteria(True), False)
        End If

        ' CShort throws on non-numeric text or values outside -32768..32767.
        If mskMinUnit.Text <> "" Then Query &= " AND Ticket.MinUnit>=" & CShort(Trim(mskMinUnit.Text))

        If mskMaxUnit.Text <> "" Then Query &= " AND Ticket.MaxUnit<=" & CShort(Trim(mskMaxUnit.Text))

        Return Query
    End Function

    ''' <summary>
    ''' Same criteria as GetQueryFilter, written as a report selection formula with braced field
    ''' names. Both methods must be changed together, or printed reports stop matching the print
    ''' query.
    ''' </summary>
    Private Function MakeReportFilter() As String
        Dim Limitation As New GBString
        Dim Query As String

        Query = " AND {ParamTicket.PriceGroup_Code} " & GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLDiff

        If GComboPG.SelectedIndex <> -1 Then
            Limitation.Value = GComboPG.GetSelectedCode
            Query &= " AND " & GBasicGBGlobal_definst.GB.CreateCRLimitation(True, "{ParamTicket.PriceGroup_Code} ", Limitation.TranslateLikeCRCriteria(True), False)

            Limitation.Value = GComboPG.GetSelectedSuffix
            Query &= " AND " & GBasicGBGlobal_definst.GB.CreateCRLimitation(True, "{ParamTicket.PriceGroup_CompanyCode} ", Limitation.TranslateLikeCRCriteria(True), False)
        End If

        If mskCode.Text <> "" Then
            Limitation.Value = Trim(mskCode.Text)
            Query &= " AND " & GBasicGBGlobal_definst.GB.CreateCRLimitation(True, "{Ticket.Code}", Limitation.TranslateLikeCRCriteria(True), False)
        End If

        If mskMinUnit.Text <> "" Then Query &= " AND {Ticket.MinUnit} >=" & CShort(Trim(mskMinUnit.Text))

        If mskMaxUnit.Text <> "" Then Query &= " AND {Ticket.MaxUnit} <=" & CShort(Trim(mskMaxUnit.Text))

        Return Query
    End Function

	''' <summary>
	''' Puts focus on the price-group filter every time the form becomes active.
	''' </summary>
	Private Sub frmParamTicketList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		GComboPG.Focus()
	End Sub
	
	''' <summary>
	''' Reloads the grid and, when the wrapper reports -1 rows, takes the count from CountReq. It
	''' updates the status bar, then returns to the position stored under the ParamTicket key, or to
	''' the first row if none is stored.
	''' </summary>
	Private Sub RefreshList()
		MyList.Refresh()
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq()
		End If
		GGlobal.mdiMainForm.MyStatusBar.State(GForm.EStatusBar.ESBInfo, CStr(MyList.RowCount) & " " & StatusMessage)
		If MyList.RowCount > 0 Then
			If GGlobal.GetCurRows(CStr(GGlobal.EMessageList.ParamTicket)) = "" Then
				TL.MoveFirst()
			Else
				' If moving to the stored offset fails (for example, fewer rows now exist), the
				' handler moves one row back instead of raising an error.
				On Error GoTo Err_MoveLast
				TL.MoveRelative(0, CInt(GGlobal.GetCurRows(CStr(GGlobal.EMessageList.ParamTicket))))
			End If
		End If
		Exit Sub
Err_MoveLast: 
		TL.MovePrevious()
	End Sub
	
	''' <summary>
	''' Saves the row count and current bookmark under the ParamTicket key and clears the status-bar
	''' text while another window is active.
	''' </summary>
	Private Sub frmParamTicketList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
		GGlobal.SaveCurRows(CStr(GGlobal.EMessageList.ParamTicket), CShort(MyList.RowCount), CStr(TL.Bookmark))
		GGlobal.mdiMainForm.MyStatusBar.State(GForm.EStatusBar.ESBInfo, "")
	End Sub
	
	''' <summary>
	''' Order matters here. Filters are restored from GGlobal and the combo is filled before its
	''' item is reselected. Both come before MakeReq builds the query, and the query is set before
	''' Init loads the grid.
	''' </summary>
	Private Sub frmParamTicketList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		MyForm.Frm = Me
		MyForm.CenterScreen()
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		AllowUpd = UI.Cashier.Allow("SGDParamTicketUpd")
		
		mskCode.Text = GGlobal.PTicketCode
		mskMinUnit.Text = GGlobal.PTicketMinunit
		mskMaxUnit.Text = GGlobal.PTicketMaxUnit
		
		LoadCombo()
		GComboPG.SelectItemByCodeAndSuffix(GGlobal.PPriceGroupCode, GGlobal.PPriceGroupCompanyCode)
		
		MyList.List = TDBGrid1
		TL = MyList.List
		MyList.MultipleSelect = True
		MyList.Req = MakeReq()
		' Opens the grid on the application's data source; the two numeric arguments are passed to
		' the wrapper unchanged.
		MyList.Init(GDataGDGlobal_definst.GD.DSN, 3, 0.46)
		' DataField names must match the column aliases produced by MakeReq.
		TL.Columns(CCODE).DataField = "TicketCodeUnit"
		TL.Columns(CTICKETCODE).DataField = "TicketCode"
		TL.Columns(CTCOMPANY).DataField = "CompanyCode"
		TL.Columns(CPRICEGROUPCODE).DataField = "PriceGroup_Code"
		TL.Columns(CPRICEGROUPCOMPANY).DataField = "PriceGroup_CompanyCode"
		TL.Columns(CMINUNIT).DataField = "TicketMinUnit"
        TL.Columns(CLABEL).DataField = "Label"
		
		TL.Splits(0).DisplayColumns(CPRICEGROUPCODE).Width = 100
		
		' Min unit and raw ticket code stay hidden but are still read as row keys for lookup,
		' delete, copy and open.
		TL.Splits(0).DisplayColumns(CMINUNIT).Visible = False
		TL.Splits(0).DisplayColumns(CTICKETCODE).Visible = False
		
		TL.Splits(0).DisplayColumns(CCODE).HeadingStyle.BackColor = TICKETCOLOR
        TL.Splits(0).DisplayColumns(CTCOMPANY).HeadingStyle.BackColor = TICKETCOLOR
		' Company columns are shown only when other suppliers' configurations are included,
		' because otherwise every row has the same company.
		TL.Splits(0).DisplayColumns(CTCOMPANY).Visible = UI.Company.IsOtherConfigSuppliers
		
		mskCode.BackColor = TICKETCOLOR
		mskMinUnit.BackColor = TICKETCOLOR
		mskMaxUnit.BackColor = TICKETCOLOR
		
		TL.Splits(0).DisplayColumns(CPRICEGROUPCODE).HeadingStyle.BackColor = PGCOLOR
		TL.Splits(0).DisplayColumns(CPRICEGROUPCOMPANY).HeadingStyle.BackColor = PGCOLOR
		TL.Splits(0).DisplayColumns(CPRICEGROUPCOMPANY).Visible = UI.Company.IsOtherConfigSuppliers
		GComboPG.BackColor = PGCOLOR
		
		LoadMessage()
		RefreshList()
		UpdateContext()
		formLoaded = True
		UpdateContext()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Fills captions, the window title and the status suffix from the ParamTicket message list,
	''' using indices 0 to 4 and 11; shared texts come from the global translator.
	''' </summary>
	Private Sub LoadMessage()
		TL.Columns(CCODE).Caption = GGlobal.MMessage.FindMessage(GGlobal.EMessageList.ParamTicket, 0)
        TL.Columns(CTCOMPANY).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
        TL.Columns(CPRICEGROUPCODE).Caption = GGlobal.MMessage.FindMessage(GGlobal.EMessageList.ParamTicket, 1)
        TL.Columns(CPRICEGROUPCOMPANY).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
		TL.Columns(CMINUNIT).Caption = GGlobal.MMessage.FindMessage(GGlobal.EMessageList.ParamTicket, 2)
        TL.Columns(CLABEL).Caption = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColLabel))

		Me.Text = GGlobal.MMessage.FindMessage(GGlobal.EMessageList.ParamTicket, 3)

		StatusMessage = GGlobal.MMessage.FindMessage(GGlobal.EMessageList.ParamTicket, 4)
		
		cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
		cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
		cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
		cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
		cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
        cmdNewCopy.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCreateFrom)
        fraList.Text = GGlobal.MMessage.FindMessage(GGlobal.EMessageList.ParamTicket, 11)
        cmdList.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUList)
        cmdClean.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear)
    End Sub
	
	''' <summary>
	''' Builds the grid query. TicketCodeUnit joins the trimmed code, min unit, ".." and max unit,
	''' so code ABC with units 1 and 5 shows as "ABC1..5". GCStr produces the number-to-text
	''' conversion for the current database type.
	''' </summary>
	Private Function MakeReq() As String
        Dim Req As String
        Dim Limitation As New GBString


        Req = "SELECT ltrim(rtrim(Code))+ltrim(rtrim(" & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GDataGDGlobal_definst.GD.BaseType, "MinUnit") & "))+'..'+ltrim(rtrim(" & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GDataGDGlobal_definst.GD.BaseType, "MaxUnit") & ")) as TicketCodeUnit, " & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GDataGDGlobal_definst.GD.BaseType, "Ticket_MinUnit") & " as TicketMinUnit,Ticket.Code as TicketCode, Ticket.CompanyCode, PriceGroup_Code,PriceGroup_CompanyCode, Label"
        Req &= " FROM ParamTicket, Ticket"
        Req &= " WHERE ParamTicket.CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
        Req &= " AND PriceGroup_Code " & GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLDiff
        Req &= " AND Ticket.CompanyCode=ParamTicket.Ticket_CompanyCode "
        Req &= " AND Ticket.Code=ParamTicket.Ticket_Code "
        Req &= " AND Ticket.MinUnit=ParamTicket.Ticket_MinUnit"

        ' Filters match GetQueryFilter, except that the price group is tested through the combo's
        ' selected code being non-empty, not its selected index.
        If Trim(mskCode.Text) <> "" Then
            Limitation.Value = Trim(mskCode.Text)
            Req &= " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Ticket.Code", Limitation.TranslateLikeCriteria(True), False)
        End If

        If Trim(mskMinUnit.Text) <> "" Then Req &= " AND  Ticket.MinUnit >= " & CShort(Trim(mskMinUnit.Text))

        If Trim(mskMaxUnit.Text) <> "" Then Req &= " AND  Ticket.MaxUnit <= " & CShort(Trim(mskMaxUnit.Text))

        Limitation.Value = GComboPG.GetSelectedCode
        If Limitation.Value <> "" Then
            Req &= " AND  PriceGroup_Code " & Limitation.VBtoSQLEgal
            Limitation.Value = GComboPG.GetSelectedSuffix
            Req &= " AND  PriceGroup_CompanyCode " & Limitation.VBtoSQLEgal
        End If

        ' The sort keys depend on the clicked column, and every key but the last gets the
        ' direction. The direction appended after the Select finishes the last key. Example:
        ' column 3 descending gives "Code DESC, MinUnit DESC, MaxUnit DESC", and the label column
        ' gives "Label DESC".
        Req &= " ORDER BY "
		Select Case colOrder
            Case CCODE
                Req &= "Code" & IIf(descOrder, " DESC", " ASC")
                Req &= ", MinUnit" & IIf(descOrder, " DESC", " ASC")
                Req &= ", MaxUnit"
            Case CLABEL
                Req &= "Label"
            Case CTCOMPANY
                Req &= "CompanyCode" & IIf(descOrder, " DESC", " ASC")
                Req &= ", Code" & IIf(descOrder, " DESC", " ASC")
                Req &= ", MinUnit" & IIf(descOrder, " DESC", " ASC")
                Req &= ", MaxUnit"
            Case CPRICEGROUPCODE
                Req &= "PriceGroup_Code" & IIf(descOrder, " DESC", " ASC")
                Req &= ", Code" & IIf(descOrder, " DESC", " ASC")
                Req &= ", MinUnit" & IIf(descOrder, " DESC", " ASC")
                Req &= ", MaxUnit"
            ' Columns 1, 2 and 4 (price-group company, ticket code, min unit) all sort by
            ' price-group company first.
            Case Else
                Req &= "PriceGroup_CompanyCode" & IIf(descOrder, " DESC", " ASC")
                Req &= ", PriceGroup_Code" & IIf(descOrder, " DESC", " ASC")
                Req &= ", Code" & IIf(descOrder, " DESC", " ASC")
                Req &= ", MinUnit" & IIf(descOrder, " DESC", " ASC")
                Req &= ", MaxUnit"
        End Select
        Req &= IIf(descOrder, " DESC", " ASC")

        MakeReq = Req
	End Function
	
	''' <summary>
	''' Counts rows with the same FROM and WHERE as MakeReq, without ORDER BY. It must stay in step
	''' with MakeReq, or the status-bar count will not match the grid. A failed query gives 0.
	''' </summary>
	Private Function CountReq() As Integer
		Dim RQ As String
		Dim RS As GMDBResultSet = Nothing
		Dim NbrRow As Integer
        Dim Limitation As New GBString
		
		RQ = "SELECT count(*) as Nbr "
        RQ &= " FROM ParamTicket, Ticket"
        RQ &= " WHERE ParamTicket.CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
        RQ &= " AND PriceGroup_Code " & GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLDiff
        RQ &= " AND Ticket.CompanyCode=ParamTicket.Ticket_CompanyCode "
        RQ &= " AND Ticket.Code=ParamTicket.Ticket_Code "
        RQ &= " AND Ticket.MinUnit=ParamTicket.Ticket_MinUnit"

        If Trim(mskCode.Text) <> "" Then
            Limitation.Value = Trim(mskCode.Text)
            RQ &= " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Ticket.Code", Limitation.TranslateLikeCriteria(True), False)
        End If

        If Trim(mskMinUnit.Text) <> "" Then RQ &= " AND Ticket.MinUnit >= " & CShort(Trim(mskMinUnit.Text))

        If Trim(mskMaxUnit.Text) <> "" Then RQ &= " AND Ticket.MaxUnit <= " & CShort(Trim(mskMaxUnit.Text))

        Limitation.Value = GComboPG.GetSelectedCode
        If Limitation.Value <> "" Then
            RQ &= " AND  PriceGroup_Code " & Limitation.VBtoSQLEgal
            Limitation.Value = GComboPG.GetSelectedSuffix
            RQ &= " AND  PriceGroup_CompanyCode " & Limitation.VBtoSQLEgal
        End If

        If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(RQ, RS, NbrRow) Then
            CountReq = RS.rdoColumns("Nbr").Value
        Else
            CountReq = 0
        End If
    End Function
	
	''' <summary>
	''' Fills the price-group filter with groups of the configured companies, excluding the reserved
	''' group and ordered by code then company. Items are keyed by Code with CompanyCode as suffix
	''' and show Label.
	''' </summary>
	Private Sub LoadCombo()
		Dim req As String
	
        req = "SELECT Code,Label,CompanyCode"
		req = req & " FROM PriceGroup "
        req &= " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        req &= " AND Code " & GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLDiff
		req = req & " ORDER BY Code,CompanyCode"
        GComboPG.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, req, "Code", "CompanyCode", "Label"))
	End Sub
	
	''' <summary>
	''' Stores the filter values and grid position in GGlobal for the next Load. Cancel goes through
	''' Short and back: True becomes -1 and then True again, so the close is never changed here.
	''' </summary>
	Private Sub frmParamTicketList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Dim Cancel As Short = CShort(eventArgs.Cancel)
		GGlobal.PTicketCode = mskCode.Text
		GGlobal.PTicketMinunit = mskMinUnit.Text
		GGlobal.PTicketMaxUnit = mskMaxUnit.Text
		GGlobal.PPriceGroupCode = GComboPG.GetSelectedCode
		GGlobal.PPriceGroupCompanyCode = GComboPG.GetSelectedSuffix
        GGlobal.SaveCurRows(CStr(GGlobal.EMessageList.ParamTicket), CShort(MyList.RowCount), CStr(TL.Bookmark))
        eventArgs.Cancel = Cancel
	End Sub
	
	''' <summary>
	''' Disposes the combo with errors ignored, then clears the status-bar text.
	''' </summary>
	Private Sub frmParamTicketList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		On Error Resume Next
		GComboPG.Dispose()
		On Error GoTo 0
        GGlobal.mdiMainForm.MyStatusBar.State(GForm.EStatusBar.ESBInfo, "")
    End Sub

    ''' <summary>
    ''' Returns the first open mdiTicket among the main form's MDI children that holds a ParamTicket
    ''' with the same ticket code (compared trimmed and upper-cased) and min unit as any selected
    ''' row, or Nothing. The return type is Object.
    ''' </summary>
    Private Function IsOpen()
        Dim i, MDi As Object
        Dim PTicket As String
        Dim PMinUnit As Short
        Dim miTick As mdiTicket
        Dim ticketCode1 As GBString
        Dim minunitbstring As Short

        For Each i In MyList.SelBookmarks
            PTicket = CStr(TL.Columns(CTICKETCODE).CellText(i))
            ' If the min-unit text does not convert, the error is ignored and PMinUnit keeps its
            ' previous value (0 for the first row).
            On Error Resume Next
            PMinUnit = CShort(TL.Columns(CMINUNIT).CellText(i))
            On Error GoTo 0
            For Each MDi In GGlobal.mdiMainForm.MDIs
                If TypeName(MDi) = "mdiTicket" Then
                    miTick = MDi
                    For Each pTick As GParamTicket In miTick.ParamTicks
                        ticketCode1 = pTick.Ticket_Code
                        minunitbstring = pTick.Ticket_MinUnit
                        If ticketCode1.Value.ToUpper.Trim = PTicket.ToUpper.Trim And _
                           minunitbstring = PMinUnit Then
                            IsOpen = miTick
                            Exit Function
                        End If
                    Next
                End If
            Next
        Next i
        IsOpen = Nothing
    End Function
	''' <summary>
	''' While a filter field has focus, Enter runs the list query; cmdList_Click later restores Open
	''' as AcceptButton.
	''' </summary>
	Private Sub GComboPG_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPG.Enter
		AcceptButton = cmdList
	End Sub
	Private Sub mskCode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Enter
		AcceptButton = cmdList
	End Sub
	Private Sub mskMaxUnit_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskMaxUnit.Enter
		AcceptButton = cmdList
	End Sub
	Private Sub mskMinUnit_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskMinUnit.Enter
		AcceptButton = cmdList
	End Sub

    ''' <summary>
    ''' Double-click opens only when the button would be enabled, so the selection rules in
    ''' UpdateContext still apply.
    ''' </summary>
    Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
        If cmdOpen.Enabled Then cmdOpen_Click(cmdOpen, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Adds the new current row to the selection while fewer rows are selected than the list holds,
    ''' then refreshes the buttons.
    ''' </summary>
    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        If MyList.SelBookmarks.Count < MyList.RowCount Then MyList.SelBookmarks.Add(TL.Bookmark)
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Clicking the sorted column again flips the direction; clicking another column sorts it
    ''' ascending. The shared sort state is then used to rebuild and reload the query.
    ''' </summary>
    Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        If e.ColIndex = colOrder Then
            descOrder = Not descOrder
        Else
            descOrder = False
        End If
        colOrder = CShort(e.ColIndex)
        MyList.Req = MakeReq()
        RefreshList()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Dividing KeyData by &amp;H10000 leaves the modifier bits: 1 for Shift, 2 for Control, 4 for
    ''' Alt. Delete with no modifier runs the Delete button. Control alone with A selects every row,
    ''' starting from the first.
    ''' </summary>
    Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        Dim KeyCode, Shift As Short
        KeyCode = e.KeyCode
        Shift = e.KeyData \ &H10000
        If cmdDelete.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
            cmdDelete.PerformClick()
        ElseIf Shift = 2 And KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0 Then 'Control-A
            TL.MoveFirst()
            MyList.SelectAllRows()
            UpdateContext()
        End If
    End Sub

    ''' <summary>
    ''' Any change in selection can change which buttons are allowed.
    ''' </summary>
    Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub
End Class
