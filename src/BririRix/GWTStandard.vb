' Runs one standard table export. It finds the export's line and optional limit, runs the source
' query chosen by the export type, filters each returned row against lookup lists, and inserts the
' rows that pass into the Tmp table before calling the line's own Run. The private helpers compute
' the working period, map invoice references to ticket keys and build ticket-to-group lists that
' the row loop consults. StartDate and EndDate are filled at the start of Run and set back to
' Nothing at its end. The five Is...Allowed members answer capability questions for the interface.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class GWTStandard
	Implements GWTInterface

	''' <summary>
	''' Working period for the current run, shifted by the export's day offset when that offset is
	''' not zero. It is Nothing outside Run, and it stays Nothing when the export has no working
	''' date or the batch lacks either date.
	''' </summary>
	Private StartDate As GBasic.GBDate
	Private EndDate As GBasic.GBDate

	Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Returns True only when every step succeeded, from the line lookup to the final Line.Run.
	''' Each step runs only while [Return] is still True, and row-level failures jump to
	''' Error_Renamed, so tracing and cleanup happen on every path.
	''' </summary>
	Function Run(ByRef TableExp As GTableExp) As Boolean Implements GWTInterface.Run

		Dim ABool As GBasic.GBBoolean
		Dim AccList As GBasic.GCollectionGBString
		Dim ColExp As GColExp
		Dim GroupCCList As GBasic.GCollectionGBString
		Dim ADate As GBasic.GBDate


		Dim i As Short
		Dim ok As Boolean
		Dim WhereClause As String
		Dim UseCC As Boolean
		Dim Limit As GLimit
		Dim UseTicketAcc As Boolean
		Dim UseTicketType As Boolean
		Dim Line As GLine
		Dim [Return] As Boolean

		Dim Query As String
		Dim NbLine As Integer
		Dim End_Renamed As Boolean
		Dim rds As GBasic.GMDBResultSet = Nothing
		Dim AOString As GBasic.GBString
		Dim TList As GBasic.GCollectionGBString = Nothing
		Dim TTList As GBasic.GCollectionGBString = Nothing

		Query = ""

		AccList = Nothing
		GroupCCList = Nothing
		TTList = Nothing
		ABool = New GBasic.GBBoolean
		AOString = New GBasic.GBString
		Line = New GLine
		Limit = New GLimit
		TableExp.Trace(GGlobal.MMessage.FindMessage(33, 1))
		' Fills StartDate and EndDate for this run before any query is built.
		Call GetRunningDatesWithOffset(TableExp)
		GGlobal.MTableExp.RunningTableExp_LineNum = 1
		[Return] = Line.Find(TableExp.CompanyCode, TableExp.Line_Code)
		If [Return] Then
			[Return] = Line.GetAllColExp()
			' A line with no column expressions ends the run at the label, and Run then returns
			' whatever GetAllColExp returned.
			If Line.ColExpList.Count = 0 Then
				GoTo Error_Renamed
			End If
		End If
		' The header is written here only for a line found, when table exports are not grouped and a
		' header type is set.
		If [Return] And Not GGlobal.MExport.RunningExport.GroupTableExp.Value And Not TableExp.HeadLineType = GDeclaration.EHeadLineType.EHLTNone Then
			[Return] = GGlobal.MTableExp.WriteHeadLine(TableExp.HeadLineType, Line)
		End If
		If [Return] Then
			If [Return] And TableExp.Limit_Code.Value <> "" Then
				[Return] = Limit.Find(TableExp.CompanyCode, TableExp.Limit_Code)
				If [Return] Then
					Call Limit.GetAllCriteria()
					For i = 1 To Limit.CriteriaList.Count
						' Bit test: the criterion applies only if its Flag contains every bit of
						' TypeExp. For example, Flag 6 with TypeExp 2 gives 6 And 2 = 2, so no
						' warning. TypeExp 1 gives 0, so a warning is traced and the run
						' continues.
						If (Limit.CriteriaList.Item(i).RefCriteria.Flag And TableExp.TypeExp) <> TableExp.TypeExp Then
							GGlobal.GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.ERunGlobalErrMsg.ERGEMLimitNotUsed, True), GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GWTStandard", "Run", Limit.Code.Value & " [" & GGlobal.MMessage.FindMessage(3, Limit.CriteriaList.Item(i).Criteria) & "]", "", 0, "")
							TableExp.Trace(GGlobal.ErrMessage)
						End If
					Next 
				End If
			End If
			' These flags decide below whether the account and ticket-type lists actually filter
			' rows. Building a list without its flag set has no filtering effect.
			UseTicketAcc = Limit.UseCriteria(GDeclaration.ERefCriteria.ERCTicketAcc)
			UseTicketType = Limit.UseCriteria(GDeclaration.ERefCriteria.ERCTicketType)
			UseCC = Line.UseDBRefInfo()
			If [Return] And UseCC Then
				TableExp.Trace(GGlobal.MMessage.FindMessage(33, 6))
				frmWorking.DefInstance.DisplayStatus(GGlobal.MMessage.FindMessage(33, 6) & "...")
				' Each export type uses its own query builder and database connection, and some
				' types also build lookup lists. A type with no matching case runs no query and
				' leaves rds as Nothing.
				Select Case TableExp.TypeExp
					Case GDeclaration.EExportType.EETPaymentOrder
						[Return] = MakeQueryPaymentOrder(Line, Limit, TableExp.WorkingDate, DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash, Query)
						If [Return] Then
							[Return] = DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResultNoNbr(Query, rds)
						End If
					Case GDeclaration.EExportType.EETInvoicePayment
						[Return] = MakeQueryInvoicePayment(Line, Limit, TableExp.WorkingDate, Query)
						If [Return] Then
							[Return] = GInvoicingGIGlobal_definst.GI.ExecuteQueryWithResultNoNbr(Query, rds)
						End If
						If [Return] Then
							[Return] = BuildCCs(Line, Limit, GDataGDGlobal_definst.GD.BaseType, GroupCCList)
						End If
					Case GDeclaration.EExportType.EETInvoice
						[Return] = MakeQueryInvoice(Line, Limit, TableExp.WorkingDate, Query)
						If [Return] Then
							[Return] = GInvoicingGIGlobal_definst.GI.ExecuteQueryWithResultNoNbr(Query, rds)
						End If
						If [Return] Then
							[Return] = BuildCCs(Line, Limit, GDataGDGlobal_definst.GD.BaseType, GroupCCList)
						End If
						If [Return] Then
							[Return] = BuildAccs(Line, Limit, AccList)
						End If
						If [Return] Then
							[Return] = BuildTTypes(Line, Limit, TTList)
						End If
					Case GDeclaration.EExportType.EETPayment
						[Return] = MakeQueryPayment(Line, Limit, TableExp.WorkingDate, Query)
						If [Return] Then
							[Return] = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(Query, rds)
						End If
						If [Return] Then
							[Return] = BuildCCs(Line, Limit, GDataGDGlobal_definst.GD.BaseType, GroupCCList)
						End If
					Case GDeclaration.EExportType.EETSale
						[Return] = MakeQuerySale(Line, Limit, TableExp.WorkingDate, Query)
						If [Return] Then
							[Return] = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(Query, rds)
						End If
						If [Return] Then
							[Return] = BuildAccs(Line, Limit, AccList)
						End If
						If [Return] Then
							[Return] = BuildTTypes(Line, Limit, TTList)
						End If
						If [Return] Then
							[Return] = BuildTs(Line, Limit, TList)
						End If
						If [Return] Then
							[Return] = BuildCCs(Line, Limit, GDataGDGlobal_definst.GD.BaseType, GroupCCList)
						End If
#If AccountingVersion Then
					Case GDeclaration.EExportType.EETSaleCTNum
						[Return] = MakeQuerySaleCTNum(Line, Limit, TableExp.WorkingDate, Query)
						If [Return] Then
							[Return] = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(Query, rds)
						End If
						If [Return] Then
							[Return] = BuildAccs(Line, Limit, AccList)
						End If
						If [Return] Then
							[Return] = BuildTTypes(Line, Limit, TTList)
						End If
						If [Return] Then
							[Return] = BuildTs(Line, Limit, TList)
						End If
						If [Return] Then
							[Return] = BuildCCs(Line, Limit, GDataGDGlobal_definst.GD.BaseType, GroupCCList)
						End If
#End If
					Case GDeclaration.EExportType.EEVoucher
						[Return] = MakeQueryVoucher(Line, Limit, TableExp.WorkingDate, Query)
						If [Return] Then
							[Return] = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(Query, rds)
						End If
						If [Return] Then
							[Return] = BuildAccs(Line, Limit, AccList)
						End If
						If [Return] Then
							[Return] = BuildTTypes(Line, Limit, TTList)
						End If
						If [Return] Then
							[Return] = BuildTs(Line, Limit, TList)
						End If
						If [Return] Then
							[Return] = BuildCCs(Line, Limit, GDataGDGlobal_definst.GD.BaseType, GroupCCList)
						End If
					Case GDeclaration.EExportType.EETContractCustomer
						[Return] = MakeQueryCC(Line, Limit, TableExp.WorkingDate, Query)
						If [Return] Then
							[Return] = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(Query, rds)
						End If
					Case GDeclaration.EExportType.EEClient
						[Return] = MakeQueryClient(Line, Limit, TableExp.WorkingDate, Query)
						If [Return] Then
							[Return] = DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResultNoNbr(Query, rds)
						End If
					Case GDeclaration.EExportType.EEClientSale
						[Return] = MakeQueryClientSale(Line, Limit, TableExp.WorkingDate, Query)
						If [Return] Then
							[Return] = DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResultNoNbr(Query, rds)
						End If
						If [Return] Then
							[Return] = BuildAccs(Line, Limit, AccList)
						End If
						If [Return] Then
							[Return] = BuildTTypes(Line, Limit, TTList)
						End If
					Case GDeclaration.EExportType.EEClientPayment
						[Return] = MakeQueryClientPayment(Line, Limit, TableExp.WorkingDate, Query)
						If [Return] Then
							[Return] = DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResultNoNbr(Query, rds)
						End If
					Case GDeclaration.EExportType.EEClientBadgeHisto
						[Return] = MakeQueryBadgeHisto(Line, Limit, TableExp.WorkingDate, Query)
						If [Return] Then
							[Return] = DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResultNoNbr(Query, rds)
						End If
					Case GDeclaration.EExportType.EETMileHisto
						[Return] = MakeQueryMileHisto(Line, Limit, TableExp.WorkingDate, Query)
						If [Return] Then
							[Return] = DallaBexGGCGlobal_definst.GGC.ExecuteQueryWithResultNoNbr(Query, rds)
						End If
				End Select
				' On failure the error level is reset to 0, and for admin cashiers the query text
				' that was built is written to the trace.
				If Not [Return] Then
					GGlobal.GGEXPI.Error.Level = 0
					If GGlobal.GGEXPI.Cashier.IsAdmin = True Then
						TableExp.Trace(Query)
					End If
				End If
			End If
			If [Return] Then
				If GGlobal.GGEXPI.Cashier.IsAdmin = True Then
					TableExp.Trace(Query)
				End If
				TableExp.Trace(GGlobal.MMessage.FindMessage(33, 7))
				[Return] = GGlobal.MLine.CreateTmpTable(Line)
			End If
			' Only the first table export of a grouped export records its line in MExport and
			' creates the sort table.
			If [Return] And GGlobal.MExport.GroupTableExp And GGlobal.MTableExp.CurrentNum = 1 Then
				GGlobal.MExport.FirstLine = Line
				[Return] = GGlobal.MLine.CreateSortTable(Line)
			End If
			If [Return] Then
				TableExp.Trace(GGlobal.MMessage.FindMessage(33, 8))
				' Without a result set End_Renamed stays False. The loop below then runs once,
				' building a single row without reading any result columns.
				If Not rds Is Nothing Then
					End_Renamed = rds.EOF
				End If
				Do While Not End_Renamed
					ok = True
					' A row passes through up to four filters in turn. Each filter rejects the row
					' when its list returns Nothing or an empty value for the row's key. This
					' filter's key joins the trimmed company code, ticket code and min unit: "C1",
					' "T7" and "2" give "C1T72".
					If ok And Not (TList Is Nothing) Then
						AOString = TList.FindItem(Trim(rds.rdoColumns("TicketCompanyCode").Value) & Trim(rds.rdoColumns("TicketCode").Value) & Trim(rds.rdoColumns("TicketMinUnit").Value))
						ok = Not (AOString Is Nothing) AndAlso Not (AOString.Value = "")
					End If
					' For invoices the key comes from the invoice reference through
					' GetTicketForInvoice, so a reference without a ticket falls back to one of
					' its two fixed keys. Other types key on ticket code plus min unit.
					If ok And Not (AccList Is Nothing) And UseTicketAcc Then
						If TableExp.TypeExp = GDeclaration.EExportType.EETInvoice Then
							Dim temp_Renamed As String
							temp_Renamed = Trim(rds.rdoColumns("Reference").Value)
							WhereClause = GetTicketForInvoice(temp_Renamed, CType(rds.rdoColumns("IType").Value, GInvoicing.GDeclaration.EInvoiceType))
							AOString = AccList.FindItem(WhereClause)
						Else
							AOString = AccList.FindItem(Trim(rds.rdoColumns("TicketCode").Value) & Trim(rds.rdoColumns("TicketMinUnit").Value))
						End If
						ok = Not (AOString Is Nothing) AndAlso Not (AOString.Value = "")
					End If
					If ok And Not (TTList Is Nothing) And UseTicketType Then
						If TableExp.TypeExp = GDeclaration.EExportType.EETInvoice Then
							Dim temp_Renamed As String
							temp_Renamed = Trim(rds.rdoColumns("Reference").Value)
							WhereClause = GetTicketForInvoice(temp_Renamed, CType(rds.rdoColumns("IType").Value, GInvoicing.GDeclaration.EInvoiceType))
							AOString = TTList.FindItem(WhereClause)
						Else
							AOString = TTList.FindItem(Trim(rds.rdoColumns("TicketCode").Value) & Trim(rds.rdoColumns("TicketMinUnit").Value))
						End If
						ok = Not (AOString Is Nothing) AndAlso Not (AOString.Value = "")
					End If
					' An empty CCCode leaves AOString with an empty value, so such rows are
					' rejected whenever GroupCCList exists.
					If ok And Not (GroupCCList Is Nothing) Then
						AOString = New GBasic.GBString
						AOString.SQLToVB((rds.rdoColumns("CCCode")))
						If AOString.Value <> "" Then
							AOString = GroupCCList.FindItem(Trim(rds.rdoColumns("CCCode").Value))
						End If
						ok = Not (AOString Is Nothing) AndAlso Not (AOString.Value = "")
					End If
					If ok Then

						' Values are listed by position with no column names, in the order of
						' Line.ColExpList.
						Query = "INSERT INTO Tmp VALUES ("
						For i = 1 To Line.ColExpList.Count
							ColExp = Line.ColExpList.Item(i)
							If i > 1 Then Query = Query & ","
							If GGlobal.MRefInfo.IsDBRefInfo(ColExp.RefInfo_Code) Then
								' Database-backed expressions read the result column named "Col"
								' plus their position. For example, the third expression reads
								' Col3, so each query builder must expose columns under those
								' names.
								ColExp.Val.SQLToVB((rds.rdoColumns("Col" & CStr(i))))
								If ColExp.Val.Value <> "" Then
									' Expansions run only on non-empty values and in this fixed
									' order. Any expansion that fails aborts the whole run.
									If ColExp.NeedExpandPaymentType Then
										[Return] = ColExp.ExpandPaymentType()
										If Not [Return] Then
											GoTo Error_Renamed
										End If
									End If
									If ColExp.NeedExpandLuhnKey Then
										[Return] = ColExp.ExpandLuhnKey()
										If Not [Return] Then
											GoTo Error_Renamed
										End If
									End If
									If ColExp.NeedExpandSDValidity Then
										[Return] = ColExp.ExpandSDValidity()
										If Not [Return] Then
											GoTo Error_Renamed
										End If
									End If
									If ColExp.NeedExpandSDCustomerType Then
										[Return] = ColExp.ExpandSDCustomerType()
										If Not [Return] Then
											GoTo Error_Renamed
										End If
									End If
									If ColExp.NeedExpandNbRefUnit Then
										[Return] = ColExp.ExpandNbRefUnit()
										If Not [Return] Then
											GoTo Error_Renamed
										End If
									End If
									If ColExp.NeedExpandCC Then
										[Return] = ColExp.ExpandCC()
										If Not [Return] Then
											GoTo Error_Renamed
										End If
									End If
									If ColExp.NeedExpandTs Then
										[Return] = ColExp.ExpandTs(TList)
										If Not [Return] Then
											GoTo Error_Renamed
										End If
									End If
									If ColExp.NeedExpandCategory Then
										[Return] = ColExp.ExpandCategory()
										If Not [Return] Then
											GoTo Error_Renamed
										End If
									End If
									If ColExp.NeedExpandAccs Or ColExp.NeedExpandTTypes Then
										' For invoices the value is first replaced by the ticket
										' key derived from the reference and invoice type.
										If TableExp.TypeExp = GDeclaration.EExportType.EETInvoice Then
											ColExp.Val.Value = GetTicketForInvoice(ColExp.Val.Value, CType(rds.rdoColumns("IType").Value, GInvoicing.GDeclaration.EInvoiceType))
										End If
										' A value beginning with # skips account and ticket-type
										' expansion. If both flags are set, only the account
										' expansion runs.
										If Left(ColExp.Val.Value, 1) <> "#" Then
											If ColExp.NeedExpandAccs Then
												[Return] = ColExp.ExpandAccs(AccList)
											ElseIf ColExp.NeedExpandTTypes Then 
												[Return] = ColExp.ExpandTTypes(TTList)
											End If
											If Not [Return] Then
												GoTo Error_Renamed
											End If
										End If
									End If
								End If
							Else
								ColExp.SetNoDBVal()
							End If
							' Empty values and fixed ref infos both take the expression's default
							' value, so a fixed ref info ignores whatever was read or set above.
							If ColExp.Val.Value = "" Or GGlobal.MRefInfo.IsFixedRefInfo(ColExp.RefInfo_Code) Then
								ColExp.Val.Value = ColExp.DefaultValue
							End If
							' EEFMinus negates numeric-looking values only. For example, "12.5"
							' becomes -12.5, while non-numeric text is left unchanged.
							If ColExp.RefInfo.IsNumeric() Then
								Select Case ColExp.EarlyFunction
									Case GDeclaration.EEarlyFunction.EEFMinus
										If IsNumeric(ColExp.Val.Value) Then
											ColExp.Val.Value = -(ColExp.Val.Value)
										End If
								End Select
							End If
							' Translate is skipped for the sign late function and for data type 5,
							' whose value is converted with CBool below.
							If (ColExp.LateFunction <> GDeclaration.ELateFunction.ELFSign) And (ColExp.RefInfo.DataType <> 5) Then
								[Return] = ColExp.Translate()
								If Not [Return] Then
									GoTo Error_Renamed
								End If
							End If
							' Data type 0 is written as piped text and types 1 and 4 as doubles.
							' Type 2 is written as a date, or as a null date when the value does
							' not parse. Type 5 is written as a boolean.
							Select Case ColExp.RefInfo.DataType
								Case 0
									AOString = New GBasic.GBString
									AOString.Value = ColExp.Val.Value
									Query = Query & GGlobal.VBToSQLWithPipe(AOString)
								Case 1, 4
									Query = Query & GGlobal.DblVBToSQL(ColExp.Val.Value)
								Case 2
									ADate = New GBasic.GBDate
									If VB.IsDate(ColExp.Val.Value) Then
										ADate.Value = CDate(ColExp.Val.Value)
									Else
										ADate.SetDateNull()
									End If
									Query = Query & ADate.DateTimeVBtoSQL(GGlobal.WMDB.BaseType)
								Case 5
									ABool = New GBasic.GBBoolean
									ABool.Value = CBool(ColExp.Val.Value)
									Query = Query & ABool.VBtoSQL(GGlobal.WMDB.BaseType)
							End Select

						Next 
						Query = Query & ")"
						' Any failure above has already jumped to Error_Renamed, so here [Return]
						' guards only the insert itself.
						If [Return] Then [Return] = GGlobal.WMDB.ExecuteQuery(Query)
						If Not [Return] Then
							GoTo Error_Renamed
						End If
						NbLine = NbLine + 1
						' The status line refreshes on every tenth inserted row: 10, 20, 30 and so
						' on.
						If NbLine Mod 10 = 0 Then
							frmWorking.DefInstance.DisplayStatus(NbLine & " " & GGlobal.MMessage.FindMessage(33, 9))
						End If

					End If
					' Without a result set the single pass ends the loop. Otherwise the loop
					' advances until EOF.
					If rds Is Nothing Then
						End_Renamed = True
					Else
						rds.MoveNext()
						End_Renamed = rds.EOF
					End If
				Loop 
			End If
			If [Return] Then
				TableExp.Trace(GGlobal.MMessage.FindMessage(33, 8) & ": " & CStr(NbLine) & " " & GGlobal.MMessage.FindMessage(33, 9))
				' Line.Run is called only when at least one row was inserted. With zero rows the
				' run still counts as successful.
				If NbLine > 0 Then
					[Return] = Line.Run()
				End If
			End If
		End If

' Reached both normally and through GoTo. In either case the error is traced if one occurred, the
' dates are cleared and the result set is closed.
Error_Renamed: 
		If Not [Return] Then
			TableExp.Trace(GGlobal.ErrMessage)
		End If

		TableExp.Trace(GGlobal.MMessage.FindMessage(33, 5))

		' Clearing the fields makes the next Run recompute the period rather than reuse this run's
		' dates.
		StartDate = Nothing
		EndDate = Nothing

		If Not rds Is Nothing Then rds.Close()
		Run = [Return]

	End Function

	''' <summary>
	''' All five capability checks return True for every export type except EETFilePath.
	''' </summary>
	Function IsOperationAllowed(ByRef TypeExp As GDeclaration.EExportType) As Boolean Implements GWTInterface.IsOperationAllowed

		IsOperationAllowed = TypeExp <> GDeclaration.EExportType.EETFilePath

	End Function

    Function IsLateFunctionAllowed(ByRef TypeExp As GDeclaration.EExportType) As Boolean Implements GWTInterface.IsLateFunctionAllowed

        IsLateFunctionAllowed = TypeExp <> GDeclaration.EExportType.EETFilePath

    End Function

    Function IsEarlyFunctionAllowed(ByRef TypeExp As GDeclaration.EExportType) As Boolean Implements GWTInterface.IsEarlyFunctionAllowed

        IsEarlyFunctionAllowed = TypeExp <> GDeclaration.EExportType.EETFilePath

    End Function

    Function IsBalancingAllowed(ByRef TypeExp As GDeclaration.EExportType) As Boolean Implements GWTInterface.IsBalancingAllowed

        IsBalancingAllowed = TypeExp <> GDeclaration.EExportType.EETFilePath

    End Function

    Function IsLimitAllowed(ByRef TypeExp As GDeclaration.EExportType) As Boolean Implements GWTInterface.IsLimitAllowed

        IsLimitAllowed = TypeExp <> GDeclaration.EExportType.EETFilePath

    End Function

    ''' <summary>
    ''' Nothing is set unless the export uses a working date and the batch has both dates. With
    ''' offset 0 the batch date objects themselves are shared. Otherwise new dates are shifted by
    ''' Offset days, for example offset -1 turns batch days 10–12 into 9–11.
    ''' </summary>
    Private Sub GetRunningDatesWithOffset(ByRef TableExp As GTableExp)

        If TableExp.WorkingDate <> GDeclaration.EWorkingDate.EWDNone And Not GGlobal.MBatch.StartDate Is Nothing And Not GGlobal.MBatch.EndDate Is Nothing Then
            If TableExp.Offset = 0 Then
                StartDate = GGlobal.MBatch.StartDate
                EndDate = GGlobal.MBatch.EndDate
            Else
                StartDate = New GBasic.GBDate
                EndDate = New GBasic.GBDate
                StartDate.Value = DateAdd(DateInterval.Day, CDbl(TableExp.Offset), GGlobal.MBatch.StartDate.Value)
                EndDate.Value = DateAdd(DateInterval.Day, CDbl(TableExp.Offset), GGlobal.MBatch.EndDate.Value)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Looks up the ticket for the reference within the current company. It returns the ticket code
    ''' joined with its min unit, or an empty string when no ticket is found.
    ''' </summary>
    Private Function FindTicketFromInvoiceRef(ByRef Reference As String) As String

        Dim AOGTicket As GData.GTicket

        AOGTicket = GData.GDataProxy.GetTicket(New GBasic.GTicketCodeUsage(GGlobal.GGEXPI.Company.Code.Value, Reference))
        If Not AOGTicket Is Nothing Then
            FindTicketFromInvoiceRef = AOGTicket.Code.Value & AOGTicket.MinUnit
        Else
            FindTicketFromInvoiceRef = ""
        End If

    End Function

    ''' <summary>
    ''' Never returns an empty string. When the reference has no ticket, behalf-of-customer invoices
    ''' get "SYS_ACC_BED" and every other invoice type gets "SYS_ACC_COM".
    ''' </summary>
    Private Function GetTicketForInvoice(ByRef Reference As String, ByRef IType As GInvoicing.GDeclaration.EInvoiceType) As String

        Dim ATicket As New GData.GTicket
        Dim ATString As New GBasic.GBString

        GetTicketForInvoice = FindTicketFromInvoiceRef(Reference)
        If GetTicketForInvoice = "" Then
            Select Case IType
                Case GInvoicing.GDeclaration.EInvoiceType.EITBehalfOfCustomer
                    GetTicketForInvoice = "SYS_ACC_BED"
                Case Else
                    GetTicketForInvoice = "SYS_ACC_COM"
            End Select
        End If

    End Function

    ''' <summary>
    ''' Builds a collection that maps each ticket key (code plus min unit) to its group code, for
    ''' groups of the given type in the current company. It returns the query's success, and
    ''' GroupList is replaced by a new collection even when the query fails.
    ''' </summary>
    Private Function BuildGroupList(ByRef Limit As GLimit, ByRef GroupCriteria As GDeclaration.ERefCriteria, ByRef GroupType As GBasic.GBString, ByRef GroupList As GBasic.GCollectionGBString) As Boolean

        Dim i As Short
        Dim Return_Renamed As Boolean
        Dim Query As String
        Dim rds As GBasic.GMDBResultSet = Nothing
        Dim LGString As GBasic.GBString

        Return_Renamed = True
        GroupList = New GBasic.GCollectionGBString
        ' DISTINCT removes duplicate ticket/group pairs. A ticket in several groups of this type
        ' still yields several rows with the same key.
        Query = "SELECT DISTINCT T.Code,T.MinUnit,GT.Group_Code"
        Query = Query & " FROM Ticket as T, GroupTicket as GT"
        Query = Query & " WHERE GT.CompanyCode=T.CompanyCode"
        Query = Query & " AND GT.Ticket_Code=T.Code"
        Query = Query & " AND GT.Ticket_MinUnit=T.MinUnit"
        Query = Query & " AND T.CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal
        Query = Query & " AND GT.Group_Type" & GroupType.VBtoSQLEgal
        Query = Query & Limit.MakeQueryTs
        ' Only the first criterion equal to GroupCriteria adds a limit clause on GT.Group_Code.
        ' ERCNone, or a missing criteria list, adds none.
        If Not (Limit.CriteriaList Is Nothing) And Not GroupCriteria = GDeclaration.ERefCriteria.ERCNone Then
            For i = 1 To Limit.CriteriaList.Count
                If Limit.CriteriaList.Item(i).Criteria = GroupCriteria Then
                    Query = Query & Limit.MakeQueryLimit(GroupCriteria, "GT.Group_Code")
                    Exit For
                End If
            Next 
        End If
        Return_Renamed = GGlobal.WMDB.ExecuteQueryWithResultNoNbr(Query, rds)
        If Return_Renamed Then
            ' The two fixed keys that GetTicketForInvoice can return are added first, each with
            ' itself as value, so those keys always find a non-empty entry.
            LGString = New GBasic.GBString
            LGString.Value = "SYS_ACC_COM"
            GroupList.Add(LGString, LGString.Value)
            LGString = New GBasic.GBString
            LGString.Value = "SYS_ACC_BED"
            GroupList.Add(LGString, LGString.Value)
            ' Errors inside the loop are ignored, so a row whose Add fails is skipped and reading
            ' continues with the next row. Error handling is restored after the loop.
            On Error Resume Next
            Do While Not rds.EOF
                LGString = New GBasic.GBString
                LGString.SQLToVB((rds.rdoColumns("Group_Code")))
                GroupList.Add(LGString, Trim(rds.rdoColumns("Code").Value) & Trim(rds.rdoColumns("MinUnit").Value))
                rds.MoveNext()
            Loop 
            On Error GoTo 0
        End If
        BuildGroupList = Return_Renamed

    End Function

End Class
