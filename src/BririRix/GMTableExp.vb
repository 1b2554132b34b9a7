Friend Class GMTableExp
	
	Private Enum EGMTableExp
		ETableExpNotFound = 1
	End Enum
	
	Public RunningTableExp As GTableExp
	Public RunningTableExp_LineNum As Integer
	
	Public CurrentNum As Short
	
	''' <summary>
	''' Of the four cursor fields, this is the one that only CloseAllResults touches.
	''' </summary>
	Private Result As GBasic.GMDBResultSet
	''' <summary>
	''' Holds the cursor opened by FindFirstTableExpFromExport and advanced by
	''' FindNextTableExpFromExport. A new FindFirst call overwrites the field, so iteration starts
	''' over.
	''' </summary>
	Private ResultFromExport As GBasic.GMDBResultSet
	Private ResultUsingLimit As GBasic.GMDBResultSet
	Private ResultUsingLine As GBasic.GMDBResultSet
	
	''' <summary>
	''' Drops the reference held in RunningTableExp when the object terminates.
	''' </summary>
	Private Sub Class_Terminate_Renamed()
		RunningTableExp = Nothing
	End Sub
	
	''' <summary>
	''' The worker comes from TableExp.TypeExp. Each later step runs only if every earlier step
	''' succeeded, so a failed start tag means the worker and the end tag never run. A section tag
	''' is written only when the running export does not group table exports and the tag is not
	''' empty.
	''' </summary>
	Public Function Run(ByRef TableExp As GTableExp) As Boolean
		Dim ok As Boolean
		
		Dim Worker As GWTInterface = Nothing
		
		ok = GetWorker(TableExp.TypeExp, Worker)
		
		If ok And Not MExport.RunningExport.GroupTableExp.Value And TableExp.StartSectionTag.Value <> "" Then
			ok = BatchFile.WriteLine_Renamed(TableExp.StartSectionTag.Value)
		End If
		
		If ok Then
			ok = Worker.Run(TableExp)
		End If
		
		If ok And Not MExport.RunningExport.GroupTableExp.Value And TableExp.EndSectionTag.Value <> "" Then
			ok = BatchFile.WriteLine_Renamed(TableExp.EndSectionTag.Value)
		End If
		
		Run = ok
		
	End Function
	
	''' <summary>
	''' Builds one header line by joining one piece of text per column, in column order, and writes
	''' it to the batch file.
	''' </summary>
	Public Function WriteHeadLine(ByRef HeadLineType As EHeadLineType, ByRef Line As GLine) As Boolean
		
		Dim ColExp As GColExp
		
		Dim ok As Boolean
		Dim Tmp As String
		Dim S As String
		
		Tmp = ""
		S = ""
		ok = True
		
		For Each ColExp In Line.ColExpList
			' Separator columns are translated and their value is used whatever HeadLineType is.
			' If a translation fails, the loop stops, nothing is written and False is returned.
			If ColExp.RefInfo_Code = ERefInfoCode.ERISeparator Then
				ok = ColExp.Translate
				Tmp = ColExp.Val.Value
				If Not ok Then
					Exit For
				End If
			Else
				' Every other column gives either the label message for its RefInfo code or the
				' column's own comment, depending on the header type.
				Select Case HeadLineType
					Case EHeadLineType.EHLTRefInfoLabel
						Tmp = MMessage.FindMessage(0, ColExp.RefInfo_Code)
					Case EHeadLineType.EHLTColExpComment
						Tmp = ColExp.Comment.Value
				End Select
			End If
			S = S & Tmp
		Next
		
		If ok Then
			ok = BatchFile.WriteLine_Renamed(S)
		End If
		
		WriteHeadLine = ok
		
	End Function
	
	''' <summary>
	''' Returns a comma-separated list of export type codes that must be excluded. If the current
	''' company cannot be found, the result is just "-1".
	''' </summary>
	Public Function GetForbiddenTypeExpList(ByRef AllowFilePathType As Boolean) As String
		
		Dim Company As GData.GCompany
		
		Dim ok As Boolean
		
		Company = New GData.GCompany
		
		ok = GDataGDGlobal_definst.GD.FindCompany(GGEXPI.Company.Code, Company)
		
		' Starting with "-1" means the list is never empty. For example, with the company found,
		' file paths not allowed and every module allowed, the result is "-1," followed by the
		' value of EETFilePath.
		GetForbiddenTypeExpList = "-1"
		
		If ok Then
			
			If Not AllowFilePathType Then
				GetForbiddenTypeExpList = GetForbiddenTypeExpList & "," & CStr(EExportType.EETFilePath)
			End If
			
			If Not Company.Allow("SEPFreeTimeCard") Then
				GetForbiddenTypeExpList = GetForbiddenTypeExpList & "," & CStr(EExportType.EEFreeTimeTickets)
			End If
			
			If Not Company.Allow("SCustomerRelationshipManagement") Then
				GetForbiddenTypeExpList = GetForbiddenTypeExpList & "," & CStr(EExportType.EEClientPayment)
				GetForbiddenTypeExpList = GetForbiddenTypeExpList & "," & CStr(EExportType.EEClient)
				GetForbiddenTypeExpList = GetForbiddenTypeExpList & "," & CStr(EExportType.EETContractCustomer)
				GetForbiddenTypeExpList = GetForbiddenTypeExpList & "," & CStr(EExportType.EEClientSale)
				
				' This check sits inside the CRM check, so mile history is forbidden only when the
				' company has neither customer relationship management nor the loyalty miles card.
				If Not Company.Allow("SEPLoyaltyMilesCard") Then
					GetForbiddenTypeExpList = GetForbiddenTypeExpList & "," & CStr(EExportType.EETMileHisto)
				End If
			End If
		End If
		
	End Function
	
	''' <summary>
	''' Each name selected here must match a column that InitWithResult reads, because every lookup
	''' shares this list.
	''' </summary>
	Private Function GetFieldList() As String
		
		GetFieldList = "TE.CompanyCode, TE.Code, TE.Label, TE.TypeExp, TE.WorkingDate"
		GetFieldList = GetFieldList & ", TE.Line_Code, TE.Limit_Code, TE.Offset, TE.StartSectionTag"
		GetFieldList = GetFieldList & ", TE.EndSectionTag, TE.HeadLineType"
		
	End Function
	
	''' <summary>
	''' Looks up one table export by company and code and fills TableExp from it.
	''' </summary>
	Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef TableExp As GTableExp) As Boolean
		
		Dim NbrResultRecord As Integer
		Dim ResultQueryTableExp As GBasic.GMDBResultSet
		Dim Query As String
		Dim ok As Boolean
		
		ResultQueryTableExp = Nothing
		Query = "SELECT " & GetFieldList
		Query = Query & " FROM TableExp as TE"
		Query = Query & " WHERE Code" & Code.VBtoSQLEgal
		Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
		
		ok = MDB.ExecuteQueryWithResult(Query, ResultQueryTableExp, NbrResultRecord)
		
		' Exactly one row is required. No row, several rows or a failed query all set the
		' not-found error for this code and return False.
		ok = ok And (NbrResultRecord = 1)
		
		If ok Then
			
			Call InitWithResult(ResultQueryTableExp, TableExp)
			
		Else
			
			GGEXPI.Error.Init(MMessage, 9, 1, 0, "GMGMTableExp", "Find", Code.Value, "", 0, "")
			
		End If
		
		' The result set is local, so it is closed here on both paths.
		If Not ResultQueryTableExp Is Nothing Then
			ResultQueryTableExp.Close()
		End If
		
		Find = ok
		
	End Function
	
	''' <summary>
	''' Follows the ExportTableExp link rows for one export and returns the linked table exports in
	''' NumOrder order.
	''' </summary>
	Public Function FindFirstTableExpFromExport(ByVal Export As GExport, ByRef TableExp As GTableExp) As Boolean
		
		Dim NbrResultRecord As Integer
		Dim ok As Boolean
		Dim Query As String
		
		ok = True
		
		Query = "SELECT " & GetFieldList
		Query = Query & " FROM TableExp as TE, ExportTableExp as ETE"
		Query = Query & " WHERE ETE.CompanyCode" & Export.CompanyCode.VBtoSQLEgal
		Query = Query & " AND ETE.Export_Code" & Export.Code.VBtoSQLEgal
		
		Query = Query & " AND ETE.CompanyCode=TE.CompanyCode"
		Query = Query & " AND ETE.TableExp_Code=TE.Code"
		
		Query = Query & " ORDER BY NumOrder"
		
		ok = MDB.ExecuteQueryWithResult(Query, ResultFromExport, NbrResultRecord)
		
		' If rows exist, the first one is loaded and ResultFromExport stays open for
		' FindNextTableExpFromExport. If there are none, the cursor is closed and False is
		' returned. If the query itself fails, nothing is closed here.
		If ok Then
			If NbrResultRecord <> 0 Then
				Call InitWithResult(ResultFromExport, TableExp)
			Else
				ResultFromExport.Close()
				ok = False
			End If
		End If
		
		FindFirstTableExpFromExport = ok
		
	End Function
	
	''' <summary>
	''' Lists the company's table exports that use the given line, ordered by code. The first row is
	''' loaded and ResultUsingLine stays open for FindNextTableExpUsingLine.
	''' </summary>
	Public Function FindFirstTableExpUsingLine(ByVal Line As GLine, ByRef TableExp As GTableExp) As Boolean
		
		Dim NbrResultRecord As Integer
		Dim ok As Boolean
		Dim Query As String
		
		ok = True
		
		Query = "SELECT " & GetFieldList
		Query = Query & " FROM TableExp as TE"
		
		Query = Query & " WHERE CompanyCode" & Line.CompanyCode.VBtoSQLEgal
		Query = Query & " AND Line_Code" & Line.Code.VBtoSQLEgal
		
		Query = Query & " ORDER BY Code"
		
		ok = MDB.ExecuteQueryWithResult(Query, ResultUsingLine, NbrResultRecord)
		
		If ok Then
			If NbrResultRecord <> 0 Then
				Call InitWithResult(ResultUsingLine, TableExp)
			Else
				ResultUsingLine.Close()
				ok = False
			End If
		End If
		
		FindFirstTableExpUsingLine = ok
		
	End Function
	
	''' <summary>
	''' Lists the company's table exports that use the given limit, ordered by code. The cursor
	''' handling matches the line variant, using ResultUsingLimit.
	''' </summary>
	Public Function FindFirstTableExpUsingLimit(ByVal Limit As GLimit, ByRef TableExp As GTableExp) As Boolean
		
		Dim NbrResultRecord As Integer
		Dim ok As Boolean
		Dim Query As String
		
		ok = True
		
		Query = "SELECT " & GetFieldList
		Query = Query & " FROM TableExp as TE"
		
		Query = Query & " WHERE CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
		Query = Query & " AND Limit_Code" & Limit.Code.VBtoSQLEgal
		
		Query = Query & " ORDER BY Code"
		
		ok = MDB.ExecuteQueryWithResult(Query, ResultUsingLimit, NbrResultRecord)
		
		If ok Then
			If NbrResultRecord <> 0 Then
				Call InitWithResult(ResultUsingLimit, TableExp)
			Else
				ResultUsingLimit.Close()
				ok = False
			End If
		End If
		
		FindFirstTableExpUsingLimit = ok
		
	End Function
	
	Public Function FindNextTableExpUsingLimit(ByRef TableExp As GTableExp) As Boolean
		
		FindNextTableExpUsingLimit = FindNextTableExpInResult(ResultUsingLimit, TableExp)
		
	End Function
	
	Public Function FindNextTableExpUsingLine(ByRef TableExp As GTableExp) As Boolean
		
		FindNextTableExpUsingLine = FindNextTableExpInResult(ResultUsingLine, TableExp)
		
	End Function
	
	Public Function FindNextTableExpFromExport(ByRef TableExp As GTableExp) As Boolean
		
		FindNextTableExpFromExport = FindNextTableExpInResult(ResultFromExport, TableExp)
		
	End Function
	
	''' <summary>
	''' Moves the given cursor forward. At the end, the cursor is closed and False is returned, so
	''' callers loop until False. Otherwise the new current row is loaded into TableExp.
	''' </summary>
	Private Function FindNextTableExpInResult(ByRef Result As GBasic.GMDBResultSet, ByRef TableExp As GTableExp) As Boolean
		
		Dim ok As Boolean
		
		ok = True
		
		Result.MoveNext()
		
		If Result.EOF Then
			Result.Close()
			ok = False
		End If
		
		If ok Then
			Call InitWithResult(Result, TableExp)
		End If
		
		FindNextTableExpInResult = ok
		
	End Function
	
	''' <summary>
	''' Closes all four cursors. Resume Next lets each Close be tried even when an earlier field is
	''' Nothing or already closed.
	''' </summary>
	Public Sub CloseAllResults()
		On Error Resume Next 'sert à rien
		Call Result.Close()
		Call ResultFromExport.Close()
		Call ResultUsingLimit.Close()
		Call ResultUsingLine.Close()
	End Sub
	
	''' <summary>
	''' Copies the current row into TableExp. Text columns go through SQLToVB.
	''' </summary>
	Private Sub InitWithResult(ByVal Result As GBasic.GMDBResultSet, ByRef TableExp As GTableExp)
		
		TableExp.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
		TableExp.Code.SQLToVB(Result.rdoColumns("Code").Value)
		
		' The label is read without trimming, so leading and trailing spaces are kept.
		TableExp.Label.Value = SQLToVBWithoutTrim(Result.rdoColumns("Label").Value)
		TableExp.TypeExp = Result.rdoColumns("TypeExp").Value
		TableExp.WorkingDate = Result.rdoColumns("WorkingDate").Value
		
		TableExp.Line_Code.SQLToVB(Result.rdoColumns("Line_Code").Value)
		TableExp.Limit_Code.SQLToVB(Result.rdoColumns("Limit_Code").Value)
		
		TableExp.Offset = Result.rdoColumns("Offset").Value
		
		TableExp.StartSectionTag.SQLToVB(Result.rdoColumns("StartSectionTag").Value)
		TableExp.EndSectionTag.SQLToVB(Result.rdoColumns("EndSectionTag").Value)
		TableExp.HeadLineType = Result.rdoColumns("HeadLineType").Value
		
	End Sub
	
	''' <summary>
	''' Builds a collection of group codes of the given group type, keyed by trimmed ticket code
	''' followed by trimmed MinUnit. For example, ticket "A1" with MinUnit 5 gets the key "A15".
	''' </summary>
	Private Function BuildGroupList(ByVal Limit As GLimit, ByVal GroupCriteria As ERefCriteria, ByVal GroupType As GBasic.GBString, ByRef GroupList As GBasic.GCollectionGBString) As Boolean
		
		Dim NbrResultRecord As Integer
		Dim ResultGroupList As GBasic.GMDBResultSet
		Dim Query As String
		Dim ok As Boolean
		Dim i As Short
		
		ResultGroupList = Nothing
		ok = True
		
		GroupList = New GBasic.GCollectionGBString
		
		Query = "SELECT DISTINCT T.Code,T.MinUnit,GT.Group_Code"
		Query = Query & " FROM Ticket as T, GroupTicket as GT"
		
		Query = Query & " WHERE GT.CompanyCode=T.CompanyCode"
		Query = Query & " AND GT.Ticket_Code=T.Code"
		Query = Query & " AND GT.Ticket_MinUnit=T.MinUnit"
		
		Query = Query & " AND T.CompanyCode" & GGEXPI.Company.Code.VBtoSQLEgal
		
		Query = Query & " AND GT.Group_Type" & GroupType.VBtoSQLEgal
		
		' The ticket restriction from the limit applies to the joined Ticket rows.
		Query = Query & Limit.MakeQueryTs
		
		' For each limit criterion equal to GroupCriteria, one more Group_Code restriction is
		' appended. Nothing is added when the list is Nothing or GroupCriteria is ERCNone.
		If (Not (Limit.CriteriaList Is Nothing)) And GroupCriteria <> ERefCriteria.ERCNone Then
			
			For i = 1 To Limit.CriteriaList.Count
				
				If Limit.CriteriaList.Item(i).Criteria = GroupCriteria Then
					
					Query = Query & Limit.MakeQueryLimit(GroupCriteria, "GT.Group_Code")
					
				End If
				
			Next
			
		End If
		
		ok = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(Query, ResultGroupList)
		
		If ok Then
			
			Dim GroupFromExport, GroupFromTicket As GBasic.GBString
			
			' Two fixed group codes are added first, each keyed by its own value, before any
			' ticket rows.
			GroupFromExport = New GBasic.GBString
			GroupFromExport.Value = "SYS_ACC_COM"
			GroupList.Add(GroupFromExport, GroupFromExport.Value, Nothing, Nothing)
			
			GroupFromTicket = New GBasic.GBString
			GroupFromTicket.Value = "SYS_ACC_BED"
			GroupList.Add(GroupFromTicket, GroupFromTicket.Value, Nothing, Nothing)
			
			' Errors raised inside the loop are ignored, so a row whose Add fails is skipped and
			' reading continues with the next row.
			On Error Resume Next
			
			Do While Not ResultGroupList.EOF
				
				GroupFromTicket = New GBasic.GBString
				GroupFromTicket.SQLToVB(ResultGroupList.rdoColumns("Group_Code"))
				GroupList.Add(GroupFromTicket, Trim(ResultGroupList.rdoColumns("Code").Value) & Trim(ResultGroupList.rdoColumns("MinUnit").Value), Nothing, Nothing)
				
				ResultGroupList.MoveNext()
				
			Loop
			
			On Error GoTo 0
			
		End If
		
		BuildGroupList = ok
		
	End Function
	
	''' <summary>
	''' Builds the account groups only when the limit filters on the ticket accounting criterion or
	''' the line shows the account group code. Otherwise Accs stays Nothing, which callers must
	''' allow for.
	''' </summary>
	Private Function BuildAccs(ByRef Line As GLine, ByRef Limit As GLimit, ByRef Accs As GBasic.GCollectionGBString) As Boolean
		
		Dim ok As Boolean
		ok = True
		Accs = Nothing
		
		If Limit.UseCriteria(ERefCriteria.ERCTicketAcc) OrElse Line.UseRefInfo(ERefInfoCode.ERITicketAccGroup_Code) Then
			ok = BuildGroupList(Limit, ERefCriteria.ERCTicketAcc, GDataGDGlobal_definst.GD.GetGroupTypeCode(0), Accs)
		End If
		
		BuildAccs = ok
		
	End Function
	
	''' <summary>
	''' Works like BuildAccs, but for ticket type groups. TTypes stays Nothing unless the limit
	''' filters on ticket type or the line shows the ticket type group code.
	''' </summary>
	Private Function BuildTTypes(ByRef Line As GLine, ByRef Limit As GLimit, ByRef TTypes As GBasic.GCollectionGBString) As Boolean
		
		Dim ok As Boolean
		ok = True
		TTypes = Nothing
		
		If Limit.UseCriteria(ERefCriteria.ERCTicketType) OrElse Line.UseRefInfo(ERefInfoCode.ERITicketTypeGroup_Code) Then
			ok = BuildGroupList(Limit, ERefCriteria.ERCTicketType, GDataGDGlobal_definst.GD.GetGroupTypeCode(3), TTypes)
		End If
		
		BuildTTypes = ok
		
	End Function
	
	''' <summary>
	''' Builds ticket labels keyed by trimmed company code, code and MinUnit, but only when at least
	''' one column of the line needs tickets expanded. Otherwise Ts is Nothing.
	''' </summary>
	Private Function BuildTs(ByVal Line As GLine, ByVal Limit As GLimit, ByRef Ts As GBasic.GCollectionGBString) As Boolean
		
		Dim NbrResultRecord As Integer
		Dim ResultTs As GBasic.GMDBResultSet
		Dim Query As String
		Dim ok As Boolean
		Dim T As GBasic.GBString
		Dim ColExp As GColExp
		Dim i As Short
		
		ResultTs = Nothing
		ok = True
		
		Ts = Nothing
		
		' The scan stops at the first column that needs expansion, because one such column is
		' enough to create the collection.
		For i = 1 To Line.ColExpList.Count
			If Line.ColExpList.Item(i).NeedExpandTs Then
				Ts = New GBasic.GCollectionGBString
				Exit For
			End If
		Next
		
		If Not Ts Is Nothing Then
			
			Query = "SELECT CompanyCode,Code,MinUnit,Label FROM Ticket"
			
			Query = Query & " WHERE CompanyCode" & GGEXPI.Company.Code.VBtoSQLEgal
			
			Query = Query & Limit.MakeQueryTs
			
			ok = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(Query, ResultTs)
			
			If ok Then
				
				' As in BuildGroupList, a row whose Add raises an error is skipped without
				' stopping the loop.
				On Error Resume Next
				Do While Not ResultTs.EOF
					
					T = New GBasic.GBString
					
					T.SQLToVB(ResultTs.rdoColumns("Label"))
					
					Ts.Add(T, Trim(ResultTs.rdoColumns("CompanyCode").Value) & Trim(ResultTs.rdoColumns("Code").Value) & Trim(ResultTs.rdoColumns("MinUnit").Value), Nothing, Nothing)
					
					ResultTs.MoveNext()
					
				Loop
				On Error GoTo 0
				
			End If
			
		End If
		
		BuildTs = ok
		
	End Function
	
	''' <summary>
	''' Collects the codes of contract customers that match the limit's customer-type and
	''' order-entry criteria, keyed by trimmed code. CCs stays Nothing when neither criterion is
	''' used.
	''' </summary>
	Private Function BuildCCs(ByVal Line As GLine, ByVal Limit As GLimit, ByVal BaseType As GBasic.GDeclaration.EDBDriverType, ByRef CCs As GBasic.GCollectionGBString) As Boolean
		
		Dim NbrResultRecord As Integer
		Dim ResultCCs As GBasic.GMDBResultSet
		Dim Query As String
		Dim ok As Boolean
		Dim T As GBasic.GBString
		
		ResultCCs = Nothing
		ok = True
		
		CCs = Nothing
		
		If Limit.UseCriteria(ERefCriteria.ERCContractCustomerType) Or Limit.UseCriteria(ERefCriteria.ERCCCOrderEntry) Then
			
			CCs = New GBasic.GCollectionGBString
			
			Query = "SELECT Code,CustomerType"
			
			Query = Query & " FROM ContractCustomer"
			
			Query = Query & " WHERE CompanyCode" & GGEXPI.Company.Code.VBtoSQLEgal
			
			Query = Query & Limit.MakeQueryLimit(ERefCriteria.ERCContractCustomerType, "CustomerType")
			' BaseType is passed to MakeQueryLimitBoolean, which builds the OrderEntry condition.
			Query = Query & Limit.MakeQueryLimitBoolean(ERefCriteria.ERCCCOrderEntry, "OrderEntry", BaseType)
			
			ok = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(Query, ResultCCs)
			
			If ok Then
				
				On Error Resume Next
				Do While Not ResultCCs.EOF
					
					T = New GBasic.GBString
					
					T.SQLToVB(ResultCCs.rdoColumns("Code"))
					
					CCs.Add(T, Trim(ResultCCs.rdoColumns("Code").Value), Nothing, Nothing)
					
					ResultCCs.MoveNext()
					
				Loop
				On Error GoTo 0
				
			End If
			
		End If
		
		BuildCCs = ok
		
	End Function
	
	''' <summary>
	''' Lists every export that still references this table export. If any exist, the delete-list
	''' dialog is shown and the result is whether the user confirmed with OK. If none exist, the
	''' result is True without asking.
	''' </summary>
	Public Function IsDeleteValid(ByVal TableExp As GTableExp) As Boolean
		
		Dim strObjects As Collection
		Dim DL As GUI.GDeleteList
		Dim Export As GExport
		Dim ok, UsedObj As Boolean
		
		strObjects = New Collection
		DL = New GUI.GDeleteList
		Export = New GExport
		
		ok = True
		
		UsedObj = MExport.FindFirstExportUsingTableExp(TableExp, Export)
		
		Do While UsedObj
			strObjects.Add(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDObjectNames, GDeclaration.EObjectName.EONExport) & " " & Export.Code.Value & " " & Export.Label.Value)
			UsedObj = MExport.FindNextExportUsingTableExp(Export)
		Loop
		
		If strObjects.Count > 0 Then
			DL.EnableDelete = True
			DL.ObjectCode = TableExp.Code.Value
			ok = (GUIGUIGlobal_definst.GU.ShowDeleteList(DL, strObjects) = System.Windows.Forms.DialogResult.OK)
		End If
		
		IsDeleteValid = ok
		
	End Function
	
	''' <summary>
	''' The link rows are removed first, inside this same transaction because GCommit False is
	''' passed. Only then is the TableExp row deleted, so a failure keeps both changes together.
	''' </summary>
	Public Function Delete(ByVal TableExp As GTableExp, ByVal GCommit As Boolean) As Boolean
		
		Dim ok As Boolean
		Dim Query As String
		
		ok = True
		
		If GCommit Then
			ok = MDB.BeginTransaction
		End If
		
		If ok Then
			
			ok = UnlinkAllExportFromTableExp(TableExp, False)
			
		End If
		
		If ok Then
			
			Query = "DELETE FROM TableExp WHERE Code" & TableExp.Code.VBtoSQLEgal
			Query = Query & " AND CompanyCode" & TableExp.CompanyCode.VBtoSQLEgal
			
			ok = MDB.ExecuteQuery(Query)
			
		End If
		
		' EndTransaction receives the outcome, even when BeginTransaction failed, so the
		' transaction is closed according to success.
		If GCommit Then
			Call MDB.EndTransaction(ok)
		End If
		
		Delete = ok
		
	End Function
	
	''' <summary>
	''' Removes every ExportTableExp link row for this table export. The table export itself is not
	''' touched.
	''' </summary>
	Private Function UnlinkAllExportFromTableExp(ByVal TableExp As GTableExp, ByVal GCommit As Boolean) As Boolean
		
		Dim ok As Boolean
		Dim Query As String
		Dim Model As String
		
		ok = True
		
		If GCommit Then
			ok = MDB.BeginTransaction
		End If
		
		If ok Then
			
			Query = "DELETE FROM ExportTableExp WHERE CompanyCode" & TableExp.CompanyCode.VBtoSQLEgal
			Query = Query & " AND TableExp_Code" & TableExp.Code.VBtoSQLEgal
			
			ok = MDB.ExecuteQuery(Query)
			
		End If
		
		If GCommit Then
			Call MDB.EndTransaction(ok)
		End If
		
		UnlinkAllExportFromTableExp = ok
		
	End Function
	
	''' <summary>
	''' Detaches all of the company's table exports from the given line by setting their Line_Code
	''' to NULL. The table exports themselves are kept.
	''' </summary>
	Public Function UnlinkAllTableExpFromLine(ByVal Line As GLine, ByVal GCommit As Boolean) As Boolean
		
		Dim ok As Boolean
		Dim Query As String
		Dim Model As String
		
		ok = True
		
		If GCommit Then
			ok = MDB.BeginTransaction
		End If
		
		If ok Then
			
			Query = "UPDATE TableExp SET Line_Code=NULL"
			
			Query = Query & " WHERE CompanyCode" & Line.CompanyCode.VBtoSQLEgal
			Query = Query & " AND Line_Code" & Line.Code.VBtoSQLEgal
			
			ok = MDB.ExecuteQuery(Query)
			
		End If
		
		If GCommit Then
			Call MDB.EndTransaction(ok)
		End If
		
		UnlinkAllTableExpFromLine = ok
		
	End Function
	
	''' <summary>
	''' Detaches table exports from the given limit in the same way, by setting Limit_Code to NULL.
	''' </summary>
	Public Function UnlinkAllTableExpFromLimit(ByVal Limit As GLimit, ByVal GCommit As Boolean) As Boolean
		
		Dim ok As Boolean
		Dim Query As String
		Dim Model As String
		
		ok = True
		
		If GCommit Then
			ok = MDB.BeginTransaction
		End If
		
		If ok Then
			
			Query = "UPDATE TableExp SET Limit_Code=NULL"
			
			Query = Query & " WHERE CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
			Query = Query & " AND Limit_Code" & Limit.Code.VBtoSQLEgal
			
			ok = MDB.ExecuteQuery(Query)
			
		End If
		
		If GCommit Then
			Call MDB.EndTransaction(ok)
		End If
		
		UnlinkAllTableExpFromLimit = ok
		
	End Function
	
	''' <summary>
	''' Rewrites the editable columns of one table export. Code, CompanyCode and TypeExp are not in
	''' the SET list, so an update never changes them.
	''' </summary>
	Public Function Update(ByVal TableExp As GTableExp, ByVal GCommit As Boolean) As Boolean
		
		Dim ok As Boolean
		Dim Query As String
		
		ok = True
		
		If GCommit Then
			ok = MDB.BeginTransaction
		End If
		
		If ok Then
			Query = "UPDATE TableExp SET Label=" & TableExp.Label.VBtoSQL
			Query = Query & ", Line_Code=" & TableExp.Line_Code.VBtoSQL
			Query = Query & ", Limit_Code=" & TableExp.Limit_Code.VBtoSQL
			Query = Query & ", WorkingDate=" & CStr(TableExp.WorkingDate)
			' Offset is bracketed because OFFSET is an SQL keyword.
			Query = Query & ", [Offset]=" & CStr(TableExp.Offset)
			Query = Query & ", HeadLineType=" & CStr(TableExp.HeadLineType)
			Query = Query & ", StartSectionTag=" & TableExp.StartSectionTag.VBtoSQL
			Query = Query & ", EndSectionTag=" & TableExp.EndSectionTag.VBtoSQL
			
			Query = Query & " WHERE Code" & TableExp.Code.VBtoSQLEgal
			Query = Query & " AND CompanyCode" & TableExp.CompanyCode.VBtoSQLEgal
			
			ok = MDB.ExecuteQuery(Query)
			
		End If
		
		If GCommit Then
			Call MDB.EndTransaction(ok)
		End If
		
		Update = ok
		
	End Function
	
	''' <summary>
	''' Inserts one table export with every column. The order of the column list must match the
	''' order of the VALUES entries below.
	''' </summary>
	Public Function AddNew(ByVal TableExp As GTableExp, ByVal GCommit As Boolean) As Boolean
		
		Dim ok As Boolean
		Dim Query As String
		
		ok = True
		
		If GCommit Then
			ok = MDB.BeginTransaction
		End If
		
		If ok Then
			
			Query = "INSERT INTO TableExp (CompanyCode,Code,Label,TypeExp,WorkingDate"
			Query = Query & ",[Offset],Line_Code,Limit_Code,HeadLineType,StartSectionTag,EndSectionTag)"
			Query = Query & "VALUES(" & TableExp.CompanyCode.VBtoSQL
			Query = Query & "," & TableExp.Code.VBtoSQL
			Query = Query & "," & TableExp.Label.VBtoSQL
			Query = Query & "," & CStr(TableExp.TypeExp)
			Query = Query & "," & CStr(TableExp.WorkingDate)
			Query = Query & "," & CStr(TableExp.Offset)
			Query = Query & "," & TableExp.Line_Code.VBtoSQL
			Query = Query & "," & TableExp.Limit_Code.VBtoSQL
			Query = Query & "," & CStr(TableExp.HeadLineType)
			Query = Query & "," & TableExp.StartSectionTag.VBtoSQL
			Query = Query & "," & TableExp.EndSectionTag.VBtoSQL
			Query = Query & ")"
			ok = MDB.ExecuteQuery(Query)
		End If
		
		If GCommit Then
			Call MDB.EndTransaction(ok)
		End If
		
		AddNew = ok
		
	End Function
	
End Class
