' Loads ticket definitions from the database and builds selectable lists of tickets that can be
' reloaded. Queries are assembled as SQL strings, with each value appended through VBtoSQLEgal()
' or SQLToVB(). They run through GGlobal.MDB or GGlobal.GDI, and the rows are copied into GTicket
' objects or GItemList entries. Each ticket is identified by the triple CompanyCode, Code and
' MinUnit. The paylater lookup at the end hands its work to a contract object that GGlobal.GDI
' resolves.
Imports GBasic

Partial Friend Class GMTicket

	'----------------------------------------------------------------------------------------------------

	'----------------------------------------------------------------------------------------------------
	Public Function FindAllTickets(CompanyCode As GBString, ProductType_CompanyCode As GBString, ProductType_Code As GBString, CustomerType_CompanyCode As GBString, CustomerType_Code As GBString, Unit_CompanyCode As GBString, Unit_Code As GBString, Usage As Short, ByRef Tickets As List(Of GTicket)) As Boolean
		' Appends to the caller's Tickets list, which must already exist and is not cleared. Each
		' filter pair (product type, customer type, unit) is applied only when both of its codes
		' are non-null and non-empty. Only the subset of columns copied by InitTicket ends up on
		' each ticket.
		Dim rs As GMDBResultSet = Nothing
		Dim ticket As New GTicket
		Try
			Dim req = "SELECT * FROM Ticket"
			req &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
			' If only one code of a pair is filled, the whole pair is ignored rather than
			' filtering on half a key.
			If ProductType_CompanyCode IsNot Nothing AndAlso Not String.IsNullOrEmpty(ProductType_CompanyCode.Value) AndAlso ProductType_Code IsNot Nothing AndAlso Not String.IsNullOrEmpty(ProductType_Code.Value) Then
				req &= " AND ProductType_CompanyCode" & ProductType_CompanyCode.VBtoSQLEgal()
				req &= " AND ProductType_Code" & ProductType_Code.VBtoSQLEgal()
			End If
			If CustomerType_CompanyCode IsNot Nothing AndAlso Not String.IsNullOrEmpty(CustomerType_CompanyCode.Value) AndAlso CustomerType_Code IsNot Nothing AndAlso Not String.IsNullOrEmpty(CustomerType_Code.Value) Then
				req &= " AND CustomerType_CompanyCode" & CustomerType_CompanyCode.VBtoSQLEgal()
				req &= " AND CustomerType_Code" & CustomerType_Code.VBtoSQLEgal()
			End If
			If Unit_CompanyCode IsNot Nothing AndAlso Not String.IsNullOrEmpty(Unit_CompanyCode.Value) AndAlso Unit_Code IsNot Nothing AndAlso Not String.IsNullOrEmpty(Unit_Code.Value) Then
				req &= " AND Unit_CompanyCode" & Unit_CompanyCode.VBtoSQLEgal()
				req &= " AND Unit_Code" & Unit_Code.VBtoSQLEgal()
			End If
			' Usage must fall inside the ticket's unit range. With Usage = 3, a ticket with
			' MinUnit 1 and MaxUnit 5 is kept, but one with MinUnit 4 is dropped. A value of 0 or
			' below applies no range filter.
			If Usage > 0 Then
				req &= " AND MinUnit<=" & Usage
				req &= " AND MaxUnit>=" & Usage
			End If

			' The sort order comes from the product ordering that GDI defines for this company. An
			' empty prefix is passed because only the Ticket table is queried.
			req &= GGlobal.GDI.OrderByClause(CompanyCode, GDeclaration.EDataType.EDTProduct, "")
			Dim nbr As Integer
			' ret reports whether the query succeeded, so a query that matches no rows still
			' returns True with nothing added.
			Dim ret As Boolean = GGlobal.MDB.ExecuteQueryWithResult(req, rs, nbr)
			If ret Then
				While Not rs.EOF
					' InitTicket fills the current instance from the current row before it is
					' stored in the list.
					InitTicket(rs, ticket)
					Tickets.Add(ticket)
					ticket = Nothing
					' A fresh GTicket is needed for every row because the list keeps references.
					' Reusing one object would leave every entry showing the last row read.
					ticket = New GTicket
					rs.MoveNext()
				End While
			End If
			Return ret
		Finally
			' The result set is closed on every exit path, including when an exception comes from
			' InitTicket or the query.
			If rs IsNot Nothing Then
				rs.Close()
			End If
		End Try
	End Function

	'--------------------------------------------------------------------------------------------
	Private Sub InitAllPropertiesTicket(ByVal ticketResult As GMDBResultSet, ByRef Ticket As GTicket, Optional PGCode As String = Nothing)

		' Uses the caller's price group code when one is given, otherwise the reserved price group
		' from GDI. The rest of the method copies every Ticket column onto the object.
		If Not String.IsNullOrEmpty(PGCode) Then
			Ticket.PriceGroupCode = PGCode
		Else
			Ticket.PriceGroupCode = GGlobal.GDI.ReservedPriceGroup.Value
		End If
		' SQLToVB converts the raw column value, which may be DBNull, into the GB wrapper.
		' Plain-typed properties are assigned the raw value directly.
		Ticket.CompanyCode.SQLToVB(ticketResult.rdoColumns("CompanyCode").Value)
		Ticket.Code.SQLToVB(ticketResult.rdoColumns("Code").Value)
		Ticket.MinUnit = ticketResult.rdoColumns("MinUnit").Value
		Ticket.MaxUnit = ticketResult.rdoColumns("MaxUnit").Value
		Ticket.TType = ticketResult.rdoColumns("Type").Value
		Ticket.ValidityDateType = ticketResult.rdoColumns("ValidityDateType").Value
		Ticket.ValidityDate.SQLToVB(ticketResult.rdoColumns("ValidityDate").Value)
		' Boolean, date and numeric-style wrappers also receive the database base type, so
		' conversion can follow that engine's storage format.
		Ticket.EndSeason.SQLToVB(ticketResult.rdoColumns("EndSeason").Value, GGlobal.MDB.BaseType)
		Ticket.Duration.SQLToVB(ticketResult.rdoColumns("Duration").Value)
		Ticket.DurationUnit = ticketResult.rdoColumns("DurationUnit").Value
		Ticket.WithoutUsage.SQLToVB(ticketResult.rdoColumns("WithoutUsage").Value, GGlobal.MDB.BaseType)
		Ticket.Printable.SQLToVB(ticketResult.rdoColumns("Printable").Value, GGlobal.MDB.BaseType)
		Ticket.OnePrinting.SQLToVB(ticketResult.rdoColumns("OnePrinting").Value, GGlobal.MDB.BaseType)
		Ticket.Duplicate.SQLToVB(ticketResult.rdoColumns("Duplicate").Value, GGlobal.MDB.BaseType)
		Ticket.PriceMode = ticketResult.rdoColumns("PriceMode").Value
		Ticket.Tax_CompanyCode.SQLToVB(ticketResult.rdoColumns("Tax_CompanyCode").Value)
		Ticket.TaxCode.SQLToVB(ticketResult.rdoColumns("TaxCode").Value)
		Ticket.DefaultPrice.SQLToVB(ticketResult.rdoColumns("DefaultPrice").Value, GGlobal.MDB.BaseType)
		Ticket.ProrataPrice.SQLToVB(ticketResult.rdoColumns("ProrataPrice").Value, GGlobal.MDB.BaseType)
		Ticket.Discount.SQLToVB(ticketResult.rdoColumns("Discount").Value, GGlobal.MDB.BaseType)
		Ticket.Valid.SQLToVB(ticketResult.rdoColumns("Valid").Value, GGlobal.MDB.BaseType)
		Ticket.VariableSupport.SQLToVB(ticketResult.rdoColumns("VariableSupport").Value, GGlobal.MDB.BaseType)
		Ticket.Label.SQLToVB(ticketResult.rdoColumns("Label").Value)
		Ticket.InsertDate.SQLToVB(ticketResult.rdoColumns("InsertDate").Value)
		Ticket.UpdateDate.SQLToVB(ticketResult.rdoColumns("UpdateDate").Value)
		Ticket.ProductType_CompanyCode.SQLToVB(ticketResult.rdoColumns("ProductType_CompanyCode").Value)
		Ticket.ProductType_Code.SQLToVB(ticketResult.rdoColumns("ProductType_Code").Value)
		Ticket.CustomerType_CompanyCode.SQLToVB(ticketResult.rdoColumns("CustomerType_CompanyCode").Value)
		Ticket.CustomerType_Code.SQLToVB(ticketResult.rdoColumns("CustomerType_Code").Value)
		Ticket.Unit_CompanyCode.SQLToVB(ticketResult.rdoColumns("Unit_CompanyCode").Value)
		Ticket.Unit_Code.SQLToVB(ticketResult.rdoColumns("Unit_Code").Value)
		Ticket.Calendar_CompanyCode.SQLToVB(ticketResult.rdoColumns("Calendar_CompanyCode").Value)
		Ticket.Calendar_Code.SQLToVB(ticketResult.rdoColumns("Calendar_Code").Value)
		Ticket.Calendar_Type.SQLToVB(ticketResult.rdoColumns("Calendar_Type").Value)
		Ticket.SaleValidityRule = ticketResult.rdoColumns("SaleValidityRule").Value
		Ticket.Support_CompanyCode.SQLToVB(ticketResult.rdoColumns("Support_CompanyCode").Value)
		Ticket.Support_Code.SQLToVB(ticketResult.rdoColumns("Support_Code").Value)
		Ticket.CRetraining.SQLToVB(ticketResult.rdoColumns("CRetraining").Value, GGlobal.MDB.BaseType)
		Ticket.CRetrainingType = ticketResult.rdoColumns("CRetrainingType").Value
		Ticket.CDuplicate.SQLToVB(ticketResult.rdoColumns("CDuplicate").Value, GGlobal.MDB.BaseType)
		Ticket.CSupport_CompanyCode.SQLToVB(ticketResult.rdoColumns("CSupport_CompanyCode").Value)
		Ticket.CSupport_Code.SQLToVB(ticketResult.rdoColumns("CSupport_Code").Value)
		Ticket.CVariableSupport.SQLToVB(ticketResult.rdoColumns("CVariableSupport").Value, GGlobal.MDB.BaseType)
		Ticket.RefundTicket_CompanyCode.SQLToVB(ticketResult.rdoColumns("RefundTicket_CompanyCode").Value)
		Ticket.RefundTicket_Code.SQLToVB(ticketResult.rdoColumns("RefundTicket_Code").Value)
		Ticket.RefundTicket_MinUnit.SQLToVB(ticketResult.rdoColumns("RefundTicket_MinUnit").Value)
		Ticket.ReloadGroupTicket_CompanyCode.SQLToVB(ticketResult.rdoColumns("ReloadGroupTicket_CompanyCode").Value)
		Ticket.ReloadGroupTicket_Code.SQLToVB(ticketResult.rdoColumns("ReloadGroupTicket_Code").Value)
		' A NULL PermissionType becomes 0, because the Value is assigned to a plain property
		' instead of going through SQLToVB.
		Ticket.PermissionType = IIf(IsDBNull(ticketResult.rdoColumns("PermissionType").Value), 0, ticketResult.rdoColumns("PermissionType").Value)
		Ticket.PermissionNumberOfUnits.SQLToVB(ticketResult.rdoColumns("PermissionNumberOfUnits").Value)
		Ticket.DuplicatePrintingFormat_Code.SQLToVB(ticketResult.rdoColumns("DuplicatePrintingFormat_Code").Value)
		Ticket.DuplicatePrintingFormat_CompanyCode.SQLToVB(ticketResult.rdoColumns("DuplicatePrintingFormat_CompanyCode").Value)
		Ticket.ExternalRef.SQLToVB(ticketResult.rdoColumns("ExternalRef").Value)
		Ticket.DepositAllowed.SQLToVB(ticketResult.rdoColumns("DepositAllowed").Value)
		Ticket.B2CRequired.SQLToVB(ticketResult.rdoColumns("B2CRequired").Value)
		Ticket.PaylaterContractOver_CompanyCode.SQLToVB(ticketResult.rdoColumns("PaylaterContractOver_CompanyCode").Value)
		Ticket.PaylaterContractOver_Code.SQLToVB(ticketResult.rdoColumns("PaylaterContractOver_Code").Value)
		Ticket.PaylaterContractOver_Type = ticketResult.rdoColumns("PaylaterContractOver_Type").Value
		Ticket.PaylaterContractRefund_CompanyCode.SQLToVB(ticketResult.rdoColumns("PaylaterContractRefund_CompanyCode").Value)
		Ticket.PaylaterContractRefund_Code.SQLToVB(ticketResult.rdoColumns("PaylaterContractRefund_Code").Value)
		Ticket.PaylaterContractRefund_Type = ticketResult.rdoColumns("PaylaterContractRefund_Type").Value
		Ticket.LinkedCancelable.SQLToVB(ticketResult.rdoColumns("LinkedCancelable").Value)
		Ticket.TomorrowSaleAllowed.SQLToVB(ticketResult.rdoColumns("TomorrowSaleAllowed").Value)
		Ticket.DepositRequired.SQLToVB(ticketResult.rdoColumns("DepositRequired").Value)
		Ticket.SortOrder = ticketResult.rdoColumns("SortOrder").Value
		Ticket.UsedForStock.SQLToVB(ticketResult.rdoColumns("UsedForStock").Value)
		Ticket.EndValidityReference_CompanyCode.SQLToVB(ticketResult.rdoColumns("EndValidityReference_CompanyCode").Value)
		Ticket.EndValidityReference_Code.SQLToVB(ticketResult.rdoColumns("EndValidityReference_Code").Value)

	End Sub

	''' <summary>
	''' Light version of the row copy, used by FindAllTickets: it fills only identity, range, type,
	''' label, dates, classification codes, stock flag and sort order. Price, validity and printing
	''' fields keep their defaults.
	''' </summary>
	Private Sub InitTicket(ByVal ticketResult As GMDBResultSet, ByRef Ticket As GTicket)

		Ticket.CompanyCode.SQLToVB(ticketResult.rdoColumns("CompanyCode").Value)
		Ticket.Code.SQLToVB(ticketResult.rdoColumns("Code").Value)
		Ticket.MinUnit = ticketResult.rdoColumns("MinUnit").Value
		Ticket.MaxUnit = ticketResult.rdoColumns("MaxUnit").Value
		Ticket.TType = ticketResult.rdoColumns("Type").Value
		Ticket.Label.SQLToVB(ticketResult.rdoColumns("Label").Value)
		Ticket.InsertDate.SQLToVB(ticketResult.rdoColumns("InsertDate").Value)
		Ticket.UpdateDate.SQLToVB(ticketResult.rdoColumns("UpdateDate").Value)
		Ticket.ProductType_CompanyCode.SQLToVB(ticketResult.rdoColumns("ProductType_CompanyCode").Value)
		Ticket.ProductType_Code.SQLToVB(ticketResult.rdoColumns("ProductType_Code").Value)
		Ticket.CustomerType_CompanyCode.SQLToVB(ticketResult.rdoColumns("CustomerType_CompanyCode").Value)
		Ticket.CustomerType_Code.SQLToVB(ticketResult.rdoColumns("CustomerType_Code").Value)
		Ticket.Unit_CompanyCode.SQLToVB(ticketResult.rdoColumns("Unit_CompanyCode").Value)
		Ticket.Unit_Code.SQLToVB(ticketResult.rdoColumns("Unit_Code").Value)
		Ticket.UsedForStock.SQLToVB(ticketResult.rdoColumns("UsedForStock").Value)
		Ticket.SortOrder = ticketResult.rdoColumns("SortOrder").Value

	End Sub

	'----------------------------------------------------------------- GetTypeOfTicket : recupere le type d'un ticket (TicketGroup)
	' Input : un ticket valide
	' Return : TicketGroupCode (modifie) , True ou False
	'-------------------------------------------------------------------------------------------------
	Public Function GetTypeOfTicket(ByRef TicketGroupCode As GBString, Ticket As GTicket) As Boolean

		' Looks up the group of the "type" group kind that the ticket belongs to. The ticket is
		' matched by its full key: company, code and MinUnit.
		Dim rs As GMDBResultSet = Nothing
		Dim ret As Boolean
		Dim nbr As Integer

		Dim req As String = "SELECT Group_Code"

		req = req & " FROM GroupTicket"
		req = req & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal()

		req = req & " AND Group_Type" & GGlobal.GDI.GetGroupTypeCode(GDeclaration.EGroupTypeCode.EGTCTYPE).VBtoSQLEgal()
		req = req & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal()
		req = req & " AND Ticket_MinUnit=" & Ticket.MinUnit

		' Success needs both a working query and exactly one matching row. With zero or several
		' rows the result is False and TicketGroupCode is left unchanged.
		ret = GGlobal.MDB.ExecuteQueryWithResult(req, rs, nbr) And (nbr = 1)
		If ret Then
			' Reads the current row, which is the single row the nbr = 1 check guarantees.
			TicketGroupCode.SQLToVB(rs.rdoColumns("Group_Code").Value)
		End If

		' The result set is closed whether or not a row was read.
		If rs IsNot Nothing Then
			rs.Close()
		End If

		Return ret

	End Function

	''' <summary>
	''' Lists the tickets in the reload group attached to Ticket. When the price group has a group
	''' code, the list is narrowed to tickets that also belong to that group. Returns Nothing when
	''' there is no reload group or it cannot be found, and an empty list when nothing matches.
	''' </summary>
	Public Function GetReloadTicketsSki370(PriceGroup As GPriceGroup, ByVal CashDeskModelCode As String, Ticket As GTicket) As GItemList

		Dim req As String
		' Determine sur quel groupe il y a recharge dans LTT
		Dim GroupType As New GGroupType
		Dim GroupLTT As New GGroup

		' An empty ReloadGroupTicket_Code means the ticket has no reload group, so no list is
		' produced.
		If Ticket.ReloadGroupTicket_Code.Value = "" Then
			'Il n'y a pas de LTT_RechargeTicket pour Ticket, pas de liste
			Return Nothing
		End If

		' The group is resolved with the reloading group type, so FindGroup only matches groups of
		' that kind.
		GroupType.Code.Value = GGlobal.GDI.GetGroupTypeCode(GDeclaration.EGroupTypeCode.EGTCReloading).Value

		' GroupLTT is filled by FindGroup. Its type and code then drive the GT1 join below.
		If Not GGlobal.GDI.FindGroup(Ticket.CompanyCode, GroupType.Code, Ticket.ReloadGroupTicket_Code, GroupLTT) Then
			Return Nothing
		End If


		'Requete pour obtenir les tickets selon produit, pseudo, device, groupe, priceGroup (meme format que pour la sale)
		req = "SELECT Ticket.Code, Ticket.MinUnit, Ticket.CompanyCode, Ticket.Label"
		req = req & " FROM Ticket, GroupTicket as GT1 "
		' GT2 is added to the FROM list only when a price group group is set. The matching GT2
		' conditions further down follow the same test, so the alias is never left unjoined.
		If PriceGroup.Group_Code.Value <> "" Then
			req = req & ", GroupTicket as GT2"
		End If
		' Tickets are limited to the price group's company, not to the company of the ticket being
		' reloaded.
		req = req & " WHERE Ticket.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal()
		req = req & " AND GT1.Group_Type" & GroupLTT.GroupType_Code.VBtoSQLEgal()
		req = req & " AND GT1.Group_Code" & GroupLTT.Code.VBtoSQLEgal()
		req = req & " AND GT1.Ticket_Code = Ticket.Code"
		req = req & " AND GT1.Ticket_MinUnit = Ticket.MinUnit"
		req = req & " AND GT1.Ticket_CompanyCode = Ticket.CompanyCode"
		If PriceGroup.Group_Code.Value <> "" Then
			req = req & " AND GT2.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal()
			req = req & " AND GT2.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal()
			req = req & " AND GT2.Ticket_Code = Ticket.Code "
			req = req & " AND GT2.Ticket_MinUnit = Ticket.MinUnit"
			req = req & " AND GT2.Ticket_CompanyCode = Ticket.CompanyCode"
		End If

		' The "Ticket" prefix is passed here because this query joins several tables.
		req &= GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, GDeclaration.EDataType.EDTProduct, "Ticket")

		Return MakeItemListFromQuery(req)

	End Function

	''' <summary>
	''' Runs req and turns each row into a GItem. The query must return Code, MinUnit, CompanyCode
	''' and Label columns. Returns Nothing if the query fails, and an empty list if it returns no
	''' rows.
	''' </summary>
	Private Function MakeItemListFromQuery(req As String) As GItemList
		Dim rs As GMDBResultSet = Nothing

		If Not GGlobal.GDI.ExecuteQueryWithResultNoNbr(req, rs) Then
			Return Nothing
		End If

		Dim list As New GItemList(True, True)
		While Not rs.EOF
			' Valeur d'affichage = code ticket+MinUnit+" "+Libelle
			Dim ticketCode = GBString.ConvertFromSQL(rs.rdoColumns("Code").Value)
			' MinUnit is converted to Short and becomes part of the item key, so two tickets with
			' the same code but different MinUnit stay distinct.
			Dim minUnit = CShort(rs.rdoColumns("MinUnit").Value)
			Dim CompanyCode = GBString.ConvertFromSQL(rs.rdoColumns("CompanyCode").Value)
			' For code "ABC", MinUnit 2 and label "Day pass", the key is "ABC2" and the display
			' text is "ABC2 Day pass".
			Dim label As String = ticketCode & minUnit.ToString() & " " & GBString.ConvertFromSQL(rs.rdoColumns("Label").Value)

			' The company code is stored beside the key, so the item carries the ticket's whole
			' identity.
			list.Add(New GItem(ticketCode & minUnit.ToString(), CompanyCode, label))
			rs.MoveNext()
		End While
		rs.Close()

		Return list
	End Function

	''' <summary>
	''' Like GetReloadTicketsSki370, but each ticket must also have a ParamTicket row with the same
	''' PermissionType as Ticket. That row must also either define PermissionNumberOfUnits or use
	''' manual pricing. ParamTicket rows for the given price group are used first, with a fallback
	''' to the reserved price group.
	''' </summary>
	Public Function GetReloadTicketsHSH2(PriceGroup As GPriceGroup, ByVal CashDeskModelCode As String, Ticket As GTicket) As GItemList

		Dim req As String
		' Determine sur quel groupe il y a recharge dans LTT
		Dim GroupType As New GGroupType
		Dim GroupLTT As New GGroup

		If Ticket.ReloadGroupTicket_Code.Value = "" Then
			'Il n'y a pas de LTT_RechargeTicket pour Ticket, pas de liste
			Return Nothing
		End If

		GroupType.Code.Value = GGlobal.GDI.GetGroupTypeCode(GDeclaration.EGroupTypeCode.EGTCReloading).Value

		If Not GGlobal.GDI.FindGroup(Ticket.CompanyCode, GroupType.Code, Ticket.ReloadGroupTicket_Code, GroupLTT) Then
			Return Nothing
		End If

		'Requete pour obtenir les tickets selon produit, pseudo, device, groupe, priceGroup (meme format que pour la sale)
		req = "SELECT Ticket.Code, Ticket.MinUnit, Ticket.CompanyCode, Ticket.Label, Ticket.SortOrder"
		' PT links each ticket to its per-price-group settings. SortOrder is selected alongside
		' the item columns, although MakeItemListFromQuery does not read it.
		req = req & " FROM Ticket, ParamTicket as PT, GroupTicket as GT1 "
		If PriceGroup.Group_Code.Value <> "" Then
			req = req & ",GroupTicket as GT2"
		End If
		' Unlike the Ski370 variant, the company filter uses the reloaded ticket's company, not
		' the price group's.
		req = req & " WHERE Ticket.CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal()
		req = req & " AND GT1.Group_Type" & GGlobal.GDI.GetGroupTypeCode(GDeclaration.EGroupTypeCode.EGTCReloading).VBtoSQLEgal()
		req = req & " AND GT1.Group_Code" & GroupLTT.Code.VBtoSQLEgal()
		' Here the reload group is also matched on its company code, not only on its type and
		' code.
		req = req & " AND GT1.Group_CompanyCode" & GroupLTT.CompanyCode.VBtoSQLEgal()
		req = req & " AND GT1.Ticket_Code = Ticket.Code"
		req = req & " AND GT1.Ticket_MinUnit=Ticket.MinUnit"
		req = req & " AND GT1.Ticket_CompanyCode=Ticket.CompanyCode"
		req = req & " AND PT.Ticket_CompanyCode=Ticket.CompanyCode"
		req = req & " AND PT.Ticket_Code=Ticket.Code"
		req = req & " AND PT.Ticket_MinUnit=Ticket.MinUnit"
		' Only tickets whose ParamTicket permission type equals the source ticket's permission
		' type can be offered as reloads.
		req = req & " AND PT.PermissionType=" & Ticket.PermissionType
		' A ticket qualifies when it has a configured number of units or is priced manually, so
		' every listed item can be given a quantity or a price.
		req = req & " AND (PT.PermissionNumberOfUnits IS NOT NULL OR PT.PriceMode=" & GDeclaration.ETicketPriceMode.ETPMManualPrice & ")"

		If PriceGroup.Group_Code.Value <> "" Then
			req = req & " AND GT2.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal()
			req = req & " AND GT2.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal()
			req = req & " AND GT2.Group_CompanyCode" & PriceGroup.Group_CompanyCode.VBtoSQLEgal()
			req = req & " AND GT2.Ticket_Code=Ticket.Code "
			req = req & " AND GT2.Ticket_MinUnit=Ticket.MinUnit"
			req = req & " AND GT2.Ticket_CompanyCode=Ticket.CompanyCode"
		End If

		' The right-hand side uses req before this assignment, so both UNION halves share the same
		' joins and filters. The first half takes ParamTicket rows of the given price group. The
		' second half takes rows of the reserved price group under GDI's company, but only for
		' tickets that have no ParamTicket row for the given price group code with the same price
		' group company as the outer PT row. UNION also removes rows that appear in both halves.
		req = req & " AND PT.PriceGroup_Code" & PriceGroup.Code.VBtoSQLEgal() & " AND PT.PriceGroup_CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal() &
			" UNION " &
			req &
			" AND PT.PriceGroup_Code" & GGlobal.GDI.ReservedPriceGroup.VBtoSQLEgal() & " AND PT.PriceGroup_CompanyCode" & GGlobal.GDI.CompanyCode.VBtoSQLEgal() &
			" AND NOT EXISTS(SELECT PT2.Ticket_Code FROM ParamTicket " &
																" AS PT2 WHERE PT2.PriceGroup_Code" &
																PriceGroup.Code.VBtoSQLEgal() &
																" AND PT2.PriceGroup_CompanyCode=PT." &
																"PriceGroup_CompanyCode AND " &
																"PT2.Ticket_CompanyCode=PT.Ticket_CompanyCode AND PT2.Ticket_Code = PT.Ticket_Code AND PT2.Ticket_MinUnit = PT.Ticket_MinUnit)"

		' The ORDER BY is appended after the whole UNION, so it sorts the combined result. An
		' empty prefix is passed here.
		req &= GGlobal.GDI.OrderByClause(PriceGroup.CompanyCode, GDeclaration.EDataType.EDTProduct, "")

		Return MakeItemListFromQuery(req)

	End Function

	''' <summary>
	''' Returns paylater data only for a negative RemainingCredit on a ticket that names an
	''' over-contract. The work is handed to the contract resolved from the ticket's contract type,
	''' company and code. Otherwise it returns Nothing, with both output arguments reset.
	''' </summary>
	Public Function GetPaylaterDataHSH2(PriceGroup As GPriceGroup, Ticket As GTicket, RemainingCredit As Integer, ByRef PermissionNumberOfUnits As Integer, ByRef Amount As GBDouble) As GTicketCodeUsage

		' The outputs are reset first so every early return leaves PermissionNumberOfUnits at 0
		' and Amount as a new 0.0.
		PermissionNumberOfUnits = 0
		Amount = New GBDouble(0.0)

		' OrElse stops at the first true test, so the Ticket member reads run only once Ticket is
		' known to be non-null. A credit of 0 or above, for example 0 or 12, returns Nothing,
		' while -5 continues.
		If RemainingCredit >= 0 OrElse Ticket Is Nothing OrElse Ticket.PaylaterContractOver_Type = GDeclaration.ETicketPaylaterContractType.eTPCTNone OrElse String.IsNullOrEmpty(Ticket.PaylaterContractOver_CompanyCode.Value) OrElse String.IsNullOrEmpty(Ticket.PaylaterContractOver_Code.Value) OrElse PriceGroup Is Nothing Then
			Return Nothing
		End If

		Dim cont As GAbstractGPaylaterContract = Nothing
		' cont stays Nothing unless FindPaylaterContract succeeds, and it is dereferenced only
		' after that success.
		If Not GGlobal.GDI.FindPaylaterContract(Ticket.PaylaterContractOver_Type, Ticket.PaylaterContractOver_CompanyCode, Ticket.PaylaterContractOver_Code, cont) Then
			Return Nothing
		End If

		' The contract computes the result and may overwrite PermissionNumberOfUnits and Amount
		' through the ByRef arguments.
		Return cont.GetPaylaterData(PriceGroup, RemainingCredit, PermissionNumberOfUnits, Amount)

	End Function

End Class
