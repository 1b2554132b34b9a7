' Loads, validates and reacts to the ticket form's link-candidate list, more-info list and grid,
' and print-format grid. Each loader builds an SQL string and fills either a list box (through
' MakeItemList) or a two-dimensional array that is then bound to its grid. Loaders read the first
' element of Tickets when TicketOrParamTicket is True, and of ParamTickets otherwise; when Simple
' is False, the grid loaders leave their grids empty. Edit handlers set Modify, click and
' selection handlers enable the matching add or delete button, and double-clicks run the add
' button's Click through PerformClick.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic
Partial Friend Class mdiTicket
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Rebuilds lstTicket with normal-type tickets, sorted by code and unit range. It skips any
	''' ticket whose code is already in the edited set or that FindLinkTicketInGrid reports as
	''' already linked.
	''' </summary>
	Private Sub LoadListTicket()
		
		Dim Rac As String
		Dim tGB As New GBasic.GBString
		Dim IL As New GBasic.GItemList(True, True)
		Dim itm As GBasic.GItem
		
		
		lstTicket.Items.Clear()
		Rac = " SELECT CompanyCode,Code,MinUnit,MaxUnit,Label"
		Rac = Rac & " FROM Ticket"
		Rac = Rac & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		
		' The filter is used only when the trimmed text is non-blank. TranslateLikeCriteria turns
		' the typed text into the pattern that CreateSQLLimitation applies to Ticket.Code.
		If Trim(txtFilterOut.Text) <> "" Then 'same key not in second list
			tGB.Value = Trim(txtFilterOut.Text)
			Rac = Rac & " AND " & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Ticket.Code" & "", tGB.TranslateLikeCriteria(True), False)
		End If
		
		
		Rac = Rac & " AND Type=" & GBasic.GSTypeTicket.GSNormal
		Rac = Rac & " ORDER BY Code,MinUnit,MaxUnit"
		
		IL = GData.GTicket.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, Rac, "Code", "CompanyCode", "Label", "MinUnit", "MaxUnit")
		
		' In ticket mode, exclusion checks item codes against the keys of the Tickets collection.
		If TicketOrParamTicket Then
			For	Each itm In IL
				If Not UpgradeSupport.GBasicGBGlobal_definst.GB.ExistColItem(Tickets, itm.Code)  And Not FindLinkTicketInGrid(itm) Then
					lstTicket.Items.Add(itm)
				End If
			Next 
		Else 
			' In parameter mode, a key set is built from each parameter ticket's code followed by
			' its MinUnit, so code "ABC" with MinUnit 2 gives "ABC2". The Contains check skips
			' repeats, because Collection.Add throws on a duplicate key.
			Dim Col As New Collection
			Dim ColKey As String = String.Empty
			Dim MinUnit As Short
			For	Each Param As GData.GParamTicket In ParamTickets
				MinUnit = Param.Ticket_MinUnit
				ColKey = Param.Ticket_Code.Value & MinUnit.ToString
				If Not Col.Contains(ColKey) Then
					Col.Add(ColKey, ColKey)
				End If
			Next
			For	Each itm In IL
				If Not UpgradeSupport.GBasicGBGlobal_definst.GB.ExistColItem(Col, itm.Code)  And Not FindLinkTicketInGrid(itm) Then
					lstTicket.Items.Add(itm)
				End If
			Next 
		End If
		
	End Sub
	''' <summary>
	''' Fills the ByRef outputs only when the item has a label; with an empty label, the caller's
	''' values stay unchanged. MinUnit comes from the Usage that GTicketCodeUsage derives from the
	''' item code, MaxUnit is reset to 0, and Label receives the trimmed second part that Separate
	''' produces on a space.
	''' </summary>
	Private Sub TextlstTicket(ByVal it As GBasic.GItem, ByRef MinUnit As Short, ByRef MaxUnit As Short, ByRef Label As String)
		
		Dim Pos0 As String
		Dim Pos1 As String
		
		Dim TC As GBasic.GTicketCodeUsage
		Dim Sep As GBasic.GBString
		
		If it.Label <> "" Then
			TC = New GBasic.GTicketCodeUsage("", it.Code)
			MinUnit = TC.Usage
			MaxUnit = 0
			TC = Nothing
			Sep = New GBasic.GBString(it.Label)
			Pos0 = ""
			Pos1 = ""
			Sep.Separate(" ", Pos0, Pos1)
			Label = Pos1.Trim()
		End If
		
	End Sub
	''' <summary>
	''' Splits the item label on single spaces: the first word is dropped, the second goes to emet,
	''' the third to Support, and the trimmed rest to Label. For "A B C D E" the trace is Str "B C D
	''' E", emet "B", Str "C D E", Support "C", Label "D E". Each Left call needs a space to follow
	''' its word.
	''' </summary>
	Private Sub TextlstPrint(ByVal It As GBasic.GItem, ByRef Support As String, ByRef emet As String, ByRef Label As String)
		
		Dim Str As String
		Dim i As Integer
		
		Str = It.Label
		If Str <> "" Then
			i = InStr(Str, " ")
			Str = Mid(Str, i + 1)
			Str = Trim(Str)
			i = InStr(Str, " ")
			emet = VB.Left(Str, i - 1)
			Str = Mid(Str, i + 1)
			Str = Trim(Str)
			i = InStr(Str, " ")
			Support = VB.Left(Str, i - 1)
			Label = Mid(Str, i + 1)
			Label = Trim(Label)
		End If
		
	End Sub
	''' <summary>
	''' A cleared calendar clears the sale validity rule, and any chosen calendar selects the
	''' start-validity-date rule. UpdateContext then refreshes the form for the new state.
	''' </summary>
	Private Sub GComboCalendar_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCalendar.Change
		
		Modify = True
		
		If GComboCalendar.SelectedIndex = -1 Then
			GEcmbSaleValidityRule.BoundText = ""
		Else 
			GEcmbSaleValidityRule.BoundText = CStr(GData.GDeclaration.ESaleValidityRule.ESVRStartValidityDate)
		End If
		
		UpdateContext()
		
	End Sub
	''' <summary>
	''' Only marks the form as modified; unlike the calendar and tax combos, it does not call
	''' UpdateContext.
	''' </summary>
	Private Sub GECmbSaleValidityRule_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcmbSaleValidityRule.Change
		Modify = True
		
	End Sub
	Private Sub GComboTax_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboTax.Change
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Row is -1 when the grid has no current row, so both link controls stay as they were until a
	''' row exists.
	''' </summary>
	Private Sub List_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGridLinkTicket.Click
		If TDBGridLinkTicket.Row <> -1 Then
			cmdDeleteLink.Enabled = True
			chkLinkedCancelable.Enabled = True
		End If
	End Sub
	
	Private Sub ListCPrint_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles ListCPrint.AfterColUpdate
		Modify = True
	End Sub
	
	Private Sub ListCPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListCPrint.Click
		If ListCPrint.Row <> -1 Then
			CmdDeleteCPrint.Enabled = True
		End If
	End Sub
	
	Private Sub ListMoreInfo_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListMoreInfo.Click
		If ListMoreInfo.Row <> -1 Then
			cmdDeleteMoreInfo.Enabled = True
		End If
	End Sub
	
	Private Sub ListMoreInfo_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles ListMoreInfo.AfterColUpdate
		Modify = True
	End Sub
	
	
	''' <summary>
	''' Checks a more-info cell edit before it is committed and, on a rejected value, writes
	''' e.OldValue back into the column. The column indices follow the ArrayMoreInfo layout from
	''' loadGridMoreInfo: 2 Use, 3 to 5 flags, 6 MIOrder, 7 StartDate, 8 EndDate.
	''' </summary>
	Private Sub ListMoreInfo_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles ListMoreInfo.BeforeColUpdate
		Dim MinU As Short
		
		Dim gr As C1.Win.C1TrueDBGrid.C1TrueDBGrid = sender
		
		Dim newColumn As C1.Win.C1TrueDBGrid.C1DataColumn = gr.Columns(e.ColIndex)
		Dim Ticket As GData.GTicket = Nothing
		Dim ParamTicket As GData.GParamTicket = Nothing
		
		' The first ticket or parameter ticket supplies the minimum unit that case 2 uses as its
		' lower bound.
		If TicketOrParamTicket Then
			Ticket = Tickets(1)
		Else 
			ParamTicket = ParamTickets(1)
		End If
		
		Select Case e.ColIndex
			' An empty start date is rejected. An empty end date is accepted, with its old value
			' set to DBNull, meaning no upper bound.
			Case 7, 8
				If GUI.GTDBGrid.IsDateEmpty(newColumn.Text) Then 
					If e.ColIndex = 8 Then 
						e.OldValue = System.DBNull.Value
					Else 
						GoTo ListMoreInfo_BeforeColUpdate_err
					End If
				Else 
					If IsDate(newColumn.Text) Then 
						If e.ColIndex = 7 Then 
							If Not IsDBNull(gr.Columns(8).Value) Then 
								' A start date is accepted only when it is not after a non-null
								' end date. For example, start 10/03 against end 05/03 restores
								' the old start.
								If CDate(newColumn.Text) <= CDate(gr.Columns(8).Value) Then 
								Else 
									GoTo ListMoreInfo_BeforeColUpdate_err
								End If
							End If
						Else 
							' An end date must not precede the start date in column 7, so an equal
							' pair is accepted.
							If CDate(gr.Columns(7).Value) <= CDate(newColumn.Text) Then 
							Else 
								GoTo ListMoreInfo_BeforeColUpdate_err
							End If
						End If
					Else 
						' When a non-date is typed into the end date over an old value that is
						' also not a date, the old value becomes DBNull and is written back,
						' which clears the cell.
						If e.ColIndex <> 7 Then 
							If Not IsDate(e.OldValue) Then 
								e.OldValue = System.DBNull.Value
								gr.Columns(e.ColIndex).Value = e.OldValue
								Exit Sub
							End If
						End If
						GoTo ListMoreInfo_BeforeColUpdate_err
					End If
				End If
				
			' Use must convert to Short, or the Catch restores the cell. It must also be at least
			' the ticket's MinUnit: with MinUnit 2, entering 1 is rejected.
			Case 2
				Try
					MinU = ListMoreInfo.Columns(e.ColIndex).Value
				Catch ex As Exception
					GoTo ListMoreInfo_BeforeColUpdate_err
				End Try
				
				If TicketOrParamTicket Then 
					If MinU < Ticket.MinUnit Then 
						GoTo ListMoreInfo_BeforeColUpdate_err
					End If
				Else 
					If MinU < ParamTicket.Ticket_MinUnit Then 
						GoTo ListMoreInfo_BeforeColUpdate_err
					End If
				End If
			' MIOrder must convert to Short and lie in 0 to 99, so 99 passes and 100 or -1 is
			' restored.
			Case 6
				Try
					MinU = gr.Columns(e.ColIndex).Value
				Catch ex As Exception
					GoTo ListMoreInfo_BeforeColUpdate_err
				End Try
				
				If MinU < 0 Or MinU >= 100 Then 
					GoTo ListMoreInfo_BeforeColUpdate_err
				End If
			' The three boolean flag columns are accepted without checks.
			Case 3, 4, 5
				
		End Select 
		
		Exit Sub
		
' Single rejection path: the cell gets back the value it had before the edit.
ListMoreInfo_BeforeColUpdate_err: 
		gr.Columns(e.ColIndex).Value = e.OldValue
		
	End Sub
	
	Private Sub ListPrint_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles ListPrint.AfterColUpdate
		Modify = True
	End Sub
	
	Private Sub ListPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListPrint.Click
		If ListPrint.Row <> -1 Then
			cmdDeletePrint.Enabled = True
		End If
	End Sub
	
	''' <summary>
	''' Resetting the selection on every change keeps lstCodes display-only. The nested event this
	''' raises sets -1 again, which changes nothing, so it does not recurse further.
	''' </summary>
	Private Sub lstCodes_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCodes.SelectedIndexChanged
		lstCodes.SelectedIndex = -1
	End Sub
	
	''' <summary>
	''' Selecting enables Add, and clearing the selection here does not disable it again.
	''' </summary>
	Private Sub lstCPrint_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCPrint.SelectedIndexChanged
		If lstCPrint.SelectedIndex <> -1 Then
			cmdAddCPrint.Enabled = True
		End If
	End Sub
	
	Private Sub lstCPrint_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCPrint.DoubleClick
		If lstCPrint.SelectedIndex <> -1 Then
			cmdAddCPrint.PerformClick()
		End If
	End Sub
	
	Private Sub lstMoreInfo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstMoreInfo.SelectedIndexChanged
		If lstMoreInfo.SelectedIndex <> -1 Then
			cmdAddMoreInfo.Enabled = True
		End If
	End Sub
	
	Private Sub lstMoreInfo_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstMoreInfo.DoubleClick
		If lstMoreInfo.SelectedIndex <> -1 Then
			cmdAddMoreInfo.PerformClick()
		End If
	End Sub
	
	Private Sub lstPrint_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstPrint.SelectedIndexChanged
		If lstPrint.SelectedIndex <> -1 Then
			cmdAddPrint.Enabled = True
		End If
	End Sub
	
	Private Sub lstPrint_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstPrint.DoubleClick
		If lstPrint.SelectedIndex <> -1 Then
			cmdAddPrint.PerformClick()
		End If
	End Sub
	
	Private Sub lstTicket_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstTicket.SelectedIndexChanged
		If lstTicket.SelectedIndex <> -1 Then
			cmdAddLink.Enabled = True
		End If
	End Sub
	
	Private Sub lstTicket_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstTicket.DoubleClick
		If lstTicket.SelectedIndex <> -1 Then
			cmdAddLink.PerformClick()
		End If
	End Sub
	
	''' <summary>
	''' Fills ListMoreInfo with the more-info entries attached to the current ticket, ordered by
	''' MIOrder. Ticket mode matches rows under the reserved price group, and parameter mode matches
	''' the parameter ticket's own price group and company code.
	''' </summary>
	Private Sub loadGridMoreInfo()
		
		Dim Rac As String
		Dim RS As GBasic.GMDBResultSet = Nothing
		Dim S As String
		Dim B As Boolean
		Dim I16 As Short
		Dim D As New GBasic.GBDate
		Dim i As Integer
		Dim Ticket As GData.GTicket
		Dim ParamTicket As GData.GParamTicket
		
		
		If Simple Then
			
			
			If TicketOrParamTicket Then 
				Ticket = Tickets(1)
				Rac = "SELECT MoreInfo_CompanyCode,MoreInfo_Code,[Use],Store,Obligatory,MIOrder,StartDate,EndDate,Label,ApplyForAll"
				Rac = Rac & " FROM PriceGroupTicketMoreInfo as TMI, MoreInfo MI"
				Rac = Rac & " WHERE TMI.Ticket_CompanyCode " & Ticket.CompanyCode.VBtoSQLEgal
				Rac = Rac & " AND TMI.PriceGroup_Code " & UpgradeSupport.GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLEgal
				Rac = Rac & " AND TMI.Ticket_Code " & Ticket.Code.VBtoSQLEgal
				Rac = Rac & " AND TMI.Ticket_MinUnit=" & Ticket.MinUnit
				Rac = Rac & " AND TMI.MoreInfo_Code=MI.Code "
				Rac = Rac & " AND TMI.MoreInfo_CompanyCode=MI.CompanyCode "
				Rac = Rac & " ORDER BY TMI.MIOrder"
			Else 
				ParamTicket = ParamTickets(1)
				Rac = "SELECT MoreInfo_CompanyCode,MoreInfo_Code,[Use],Store,Obligatory,MIOrder,StartDate,EndDate,Label,ApplyForAll"
				Rac = Rac & " FROM PriceGroupTicketMoreInfo as TMI, MoreInfo MI"
				Rac = Rac & " WHERE TMI.CompanyCode " & ParamTicket.CompanyCode.VBtoSQLEgal
				Rac = Rac & " AND TMI.PriceGroup_Code " & ParamTicket.PriceGroup_Code.VBtoSQLEgal
				Rac = Rac & " AND TMI.Ticket_Code " & ParamTicket.Ticket_Code.VBtoSQLEgal
				Rac = Rac & " AND TMI.Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit
				Rac = Rac & " AND TMI.MoreInfo_Code=MI.Code "
				Rac = Rac & " AND TMI.CompanyCode=MI.CompanyCode "
				Rac = Rac & " ORDER BY TMI.MIOrder"
			End If
			
			
			
			' NbrMoreInfo receives the row count, which sizes the array and the read loop below.
			UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Rac, RS, NbrMoreInfo)
			
			' Redim gives rows 0 to NbrMoreInfo-1 and columns 0 to 9: with 3 rows, indices 0 to 2;
			' with 0 rows, the range 0 to -1 is empty.
			ArrayMoreInfo.Redim(0, NbrMoreInfo - 1, 0, 9)
			' Reads exactly one result row per array row, advancing with MoveNext, so the count
			' and the result set must agree.
			For	i = ArrayMoreInfo.LowerBound(1) To ArrayMoreInfo.UpperBound(1)
				S = RS.rdoColumns("MoreInfo_Code").Value
				ArrayMoreInfo.Value(i, 0) = Trim(S)
				S = RS.rdoColumns("MoreInfo_CompanyCode").Value
				ArrayMoreInfo.Value(i, 1) = Trim(S)
				' Array columns do not follow the SELECT order: ApplyForAll goes to 3, Store to 4
				' and Obligatory to 5, matching the indices ListMoreInfo_BeforeColUpdate
				' validates.
				I16 = RS.rdoColumns("Use").Value
				ArrayMoreInfo.Value(i, 2) = I16
				B = RS.rdoColumns("Store").Value
				ArrayMoreInfo.Value(i, 4) = B
				B = RS.rdoColumns("Obligatory").Value
				ArrayMoreInfo.Value(i, 5) = B
				B = RS.rdoColumns("ApplyForAll").Value
				ArrayMoreInfo.Value(i, 3) = B
				I16 = RS.rdoColumns("MIOrder").Value
				ArrayMoreInfo.Value(i, 6) = I16
				D.Value = RS.rdoColumns("StartDate").Value
				ArrayMoreInfo.Value(i, 7) = D.Value
				' EndDate passes through SQLToVB so a null end date is stored as DBNull. The date
				' checks treat DBNull as an open-ended range.
				D.SQLToVB(RS.rdoColumns("EndDate").Value)
				If Not D.DateIsNull Then
					ArrayMoreInfo.Value(i, 8) = D.Value
				Else 
					ArrayMoreInfo.Value(i, 8) = System.DBNull.Value
				End If
				S = RS.rdoColumns("Label").Value
				ArrayMoreInfo.Value(i, 9) = S
				RS.MoveNext()
			Next 
			RS.Close()
			
		Else 
			' Without Simple, the array is sized to zero rows so the grid binds empty.
			NbrMoreInfo = 0
			ArrayMoreInfo.Redim(0, NbrMoreInfo - 1, 0, 9)
		End If
		
		ArrayMoreInfo.BindToGrid(ListMoreInfo)
		
		' Delete is only disabled here; it is enabled by clicking a row.
		If NbrMoreInfo = 0 Then
			cmdDeleteMoreInfo.Enabled = False
		End If
		
		ListMoreInfo.Splits(0).DisplayColumns(1).Width = 140
		ListMoreInfo.Splits(0).DisplayColumns(0).Width = 140
		ListMoreInfo.Splits(0).DisplayColumns(2).Width = 110
		ListMoreInfo.Splits(0).DisplayColumns(3).Width = 110
		ListMoreInfo.Splits(0).DisplayColumns(4).Width = 110
		ListMoreInfo.Splits(0).DisplayColumns(5).Width = 120
		ListMoreInfo.Splits(0).DisplayColumns(6).Width = 110
		ListMoreInfo.Splits(0).DisplayColumns(7).Width = 140
		ListMoreInfo.Splits(0).DisplayColumns(8).Width = 140
		
		' The code, company code and label columns are locked and shown grey, and the company code
		' column is visible only when IsOtherConfigSuppliers is set.
		ListMoreInfo.Splits(0).DisplayColumns(9).Locked = True
		ListMoreInfo.Splits(0).DisplayColumns(9).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
		ListMoreInfo.Splits(0).DisplayColumns(0).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
		ListMoreInfo.Splits(0).DisplayColumns(0).Locked = True
		ListMoreInfo.Splits(0).DisplayColumns(1).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
		ListMoreInfo.Splits(0).DisplayColumns(1).Locked = True
		ListMoreInfo.Splits(0).DisplayColumns(1).Visible = GGlobal.UI.Company.IsOtherConfigSuppliers
		
	End Sub
	''' <summary>
	''' Adds to lstMoreInfo the more-info entries whose InfoSys equals False. With Simple, the NOT
	''' EXISTS subquery also leaves out entries already attached to the current ticket.
	''' </summary>
	Private Sub loadLstMoreInfo()
		
		Dim Rac As String
		Dim B As New GBasic.GBBoolean
		Dim IL As New GBasic.GItemList(True, True)
		Dim Ticket As GData.GTicket
		Dim ParamTicket As GData.GParamTicket
		
		
		
		' False is converted by VBtoSQL into the literal for the database's BaseType, so the
		' filter keeps non-system entries.
		B.Value = False
		
		If Simple Then
			If TicketOrParamTicket Then 
				Ticket = Tickets(1)
				Rac = " SELECT Code,Label,CompanyCode"
				Rac = Rac & " FROM MoreInfo "
				Rac = Rac & " WHERE MoreInfo.CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
				Rac = Rac & " AND MoreInfo.InfoSys=" & B.VBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
				
				Rac = Rac & " AND  NOT EXISTS (SELECT MoreInfo_Code FROM PriceGroupTicketMoreInfo "
				Rac = Rac & " WHERE Ticket_CompanyCode " & Ticket.CompanyCode.VBtoSQLEgal
				Rac = Rac & " AND PriceGroup_Code " & UpgradeSupport.GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLEgal
				Rac = Rac & " AND Ticket_Code " & Ticket.Code.VBtoSQLEgal
				Rac = Rac & " AND Ticket_MinUnit=" & Ticket.MinUnit
				
				Rac = Rac & " AND MoreInfo.CompanyCode=PriceGroupTicketMoreInfo.MoreInfo_CompanyCode "
				Rac = Rac & " AND MoreInfo.Code=PriceGroupTicketMoreInfo.MoreInfo_Code "
				Rac = Rac & " ) "
				
				Rac = Rac & " ORDER BY Code,Label"
			Else 
				ParamTicket = ParamTickets(1)
				Rac = " SELECT Code,Label,CompanyCode"
				Rac = Rac & " FROM MoreInfo"
				' Unlike the other two queries, parameter mode limits both the entries and the
				' subquery to the current company code rather than the configured company codes.
				Rac = Rac & " WHERE MoreInfo.CompanyCode " & GGlobal.UI.Company.Code.VBtoSQLEgal
				Rac = Rac & " AND MoreInfo.InfoSys=" & B.VBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
				Rac = Rac & " AND  NOT EXISTS (SELECT MoreInfo_Code FROM PriceGroupTicketMoreInfo "
				Rac = Rac & " WHERE CompanyCode " & GGlobal.UI.Company.Code.VBtoSQLEgal
				Rac = Rac & " AND PriceGroup_Code " & ParamTicket.PriceGroup_Code.VBtoSQLEgal
				Rac = Rac & " AND Ticket_Code " & ParamTicket.Ticket_Code.VBtoSQLEgal
				Rac = Rac & " AND Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit
				
				Rac = Rac & " AND MoreInfo.CompanyCode=PriceGroupTicketMoreInfo.CompanyCode "
				Rac = Rac & " AND MoreInfo.Code=PriceGroupTicketMoreInfo.MoreInfo_Code "
				Rac = Rac & " ) "
				Rac = Rac & " ORDER BY Code,Label"
			End If
		Else 
			Rac = " SELECT Code,Label,CompanyCode"
			Rac = Rac & " FROM MoreInfo "
			Rac = Rac & " WHERE MoreInfo.CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
			Rac = Rac & " AND MoreInfo.InfoSys=" & B.VBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
			Rac = Rac & " ORDER BY Code,Label"
		End If
		
		' MakeItemList turns each row into an item built from the Code, CompanyCode and Label
		' columns.
		IL = GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, Rac, "Code", "CompanyCode", "Label")
		
		
		lstMoreInfo.Items.AddRange(IL.ToArray)
		
	End Sub
	
	''' <summary>
	''' Fills ListPrint with the sale print formats linked to the current ticket. Each format is
	''' joined to its printing format and printer type and ordered by printer type label, then
	''' format code.
	''' </summary>
	Private Sub LoadGridPrint()
		
		Dim Rac As String
		Dim RS As GBasic.GMDBResultSet = Nothing
		Dim S As String
		Dim D As New GBasic.GBDate
		Dim i As Integer
		Dim Ticket As GData.GTicket
		Dim ParamTicket As GData.GParamTicket
		
		If Simple Then
			
			If TicketOrParamTicket Then 
				Ticket = Tickets(1)
				Rac = "SELECT PF.Support_Code AS SCode,PF.Code AS PFCode,PF.Label AS PFLabel,PF.CompanyCode,"
				Rac = Rac & "PT.Label AS PTLabel"
				Rac = Rac & " FROM PriceGroupTicketPrintFormat AS TPF,"
				Rac = Rac & "PrintingFormat AS PF, PrinterType AS PT"
				Rac = Rac & " WHERE TPF.Ticket_CompanyCode " & Ticket.CompanyCode.VBtoSQLEgal
				Rac = Rac & " AND TPF.PriceGroup_CompanyCode " & Ticket.CompanyCode.VBtoSQLEgal
				Rac = Rac & " AND TPF.PriceGroup_Code " & UpgradeSupport.GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLEgal
				Rac = Rac & " AND TPF.Ticket_Code " & Ticket.Code.VBtoSQLEgal
				Rac = Rac & " AND TPF.Ticket_MinUnit=" & Ticket.MinUnit
				Rac = Rac & " AND TPF.PrintingFormat_Code=PF.Code "
				Rac = Rac & " AND TPF.PrintingFormat_CompanyCode=PF.CompanyCode "
				Rac = Rac & " AND PF.PrinterType_Code=PT.Code "
				' Only links of the sale print format type are read; other PFType values are
				' ignored.
				Rac = Rac & " AND TPF.PFType=" & CInt(GData.GDeclaration.EPFType.EPFTSale)
				Rac = Rac & " ORDER BY PT.Label,PF.Code "
				
			Else 
				ParamTicket = ParamTickets(1)
				Rac = "SELECT PF.Support_Code AS SCode,PF.Code AS PFCode,PF.Label AS PFLabel,PF.CompanyCode,"
				Rac = Rac & "PT.Label AS PTLabel"
				Rac = Rac & " FROM PriceGroupTicketPrintFormat AS TPF,PrintingFormat AS PF,PrinterType as PT"
				Rac = Rac & " WHERE TPF.Ticket_CompanyCode " & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
				Rac = Rac & " AND TPF.PriceGroup_CompanyCode " & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
				Rac = Rac & " AND TPF.PriceGroup_Code " & ParamTicket.PriceGroup_Code.VBtoSQLEgal
				Rac = Rac & " AND TPF.Ticket_Code " & ParamTicket.Ticket_Code.VBtoSQLEgal
				Rac = Rac & " AND TPF.Ticket_MinUnit=" & ParamTicket.Ticket_MinUnit
				Rac = Rac & " AND TPF.PrintingFormat_Code=PF.Code"
				Rac = Rac & " AND TPF.PrintingFormat_CompanyCode=PF.CompanyCode "
				Rac = Rac & " AND PF.PrinterType_Code=PT.Code"
				Rac = Rac & " AND TPF.PFType=" & CInt(GData.GDeclaration.EPFType.EPFTSale)
				Rac = Rac & " ORDER BY PT.Label,PF.Code"
			End If
			
			UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Rac, RS, NbrPrint)
			
			' Columns are 0 format code, 1 company code, 2 printer type label, 3 support code and
			' 4 format label. With zero rows, Redim gives an empty array.
			ArrayPrint.Redim(0, NbrPrint - 1, 0, 4)
			For	i = ArrayPrint.LowerBound(1) To ArrayPrint.UpperBound(1)
				S = RS.rdoColumns("PFCode").Value
				ArrayPrint.Value(i, 0) = Trim(S)
				S = RS.rdoColumns("CompanyCode").Value
				ArrayPrint.Value(i, 1) = Trim(S)
				S = RS.rdoColumns("PFLabel").Value
				ArrayPrint.Value(i, 4) = Trim(S)
				S = RS.rdoColumns("PTLabel").Value
				ArrayPrint.Value(i, 2) = Trim(S)
				' OrElse makes the comparison with the undefined support run only for non-null
				' codes. Null or undefined supports show MSupportLabel instead.
				If IsDBNull(RS.rdoColumns("SCode").Value) OrElse RS.rdoColumns("SCode").Value = UpgradeSupport.GDataGDGlobal_definst.GD.UndefinedSupport.Value Then
					S = MSupportLabel
				Else 
					S = RS.rdoColumns("SCode").Value
				End If
				ArrayPrint.Value(i, 3) = Trim(S)
				RS.MoveNext()
			Next 
			RS.Close()
			
			' All columns are greyed and company code is shown only with IsOtherConfigSuppliers.
			' This styling is applied only when rows were loaded under Simple.
			ListPrint.Splits(0).DisplayColumns(3).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
			ListPrint.Splits(0).DisplayColumns(2).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
			ListPrint.Splits(0).DisplayColumns(0).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
			ListPrint.Splits(0).DisplayColumns(4).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
			ListPrint.Splits(0).DisplayColumns(1).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
			ListPrint.Splits(0).DisplayColumns(1).Visible = GGlobal.UI.Company.IsOtherConfigSuppliers
		Else 
			NbrPrint = 0
			ArrayPrint.Redim(0, NbrPrint - 1, 0, 4)
		End If
		
		ArrayPrint.BindToGrid(ListPrint)
		
		' Delete is disabled when the grid is empty; a row click enables it again.
		If NbrPrint = 0 Then
			cmdDeletePrint.Enabled = False
		End If
		
	End Sub
End Class
