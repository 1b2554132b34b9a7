' Manages stored limits. It inserts, updates and deletes limit rows, with deletion also removing
' the limit's criteria and unlinking its table expressions. It loads one limit by company and
' code, writes a limit to the summary file, and turns a limit's criteria list into SQL filter
' text. The write methods share one pattern: when GCommit is True they open a transaction on
' GGlobal.MDB and close it with the success flag, and otherwise they run inside the caller's
' transaction, as Delete arranges for its dependent calls. Each MakeQuery function scans
' Limit.CriteriaList for entries of one criteria reference and returns text that starts with " AND
' ", for appending to an existing WHERE clause, or an empty string when no entry matches.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports GBasic
Imports GUI
Imports GData
Imports GDeclaration

Friend Class GMLimit
	
	Private Enum EGMLimit
		ELimitNotFound = 0
	End Enum
	
	''' <summary>
	''' Builds one message line per table expression that still uses the limit. With none, it
	''' returns True without prompting. Otherwise it shows the delete list dialog and returns True
	''' only when the user closes it with OK.
	''' </summary>
	Public Function IsDeleteValid(ByVal Limit As GLimit) As Boolean
		Dim Tab As Collection
		Dim DeleteList As New GDeleteList
		Dim ReturnValue As Boolean
		Dim Found As Boolean
           Dim TableExp As New GTableExp

           Tab = New Collection


           ReturnValue = True
           ' FindFirst fills TableExp in place and FindNext continues from that same instance, so
           ' one object must be passed to both for the walk to advance.
           Found = GGlobal.MTableExp.FindFirstTableExpUsingLimit(Limit, TableExp)
           Do While Found
               Tab.Add(GGlobal.MMessage.FindMessage(32, 2) & " " & TableExp.Code.Value & " " & TableExp.Label.Value)
               Found = GGlobal.MTableExp.FindNextTableExpUsingLimit(TableExp)
           Loop
           If Tab.Count > 0 Then
               DeleteList.EnableDelete = True
               DeleteList.ObjectCode = Limit.Code.Value
               ReturnValue = (UpgradeSupport.GUIGUIGlobal_definst.GU.ShowDeleteList(DeleteList, Tab) = System.Windows.Forms.DialogResult.OK)
           End If

           IsDeleteValid = ReturnValue
	End Function
	
	''' <summary>
	''' Inserts one Limit row with each field formatted by its own VBtoSQL. With GCommit True, a
	''' failed BeginTransaction skips the insert and the method returns False.
	''' </summary>
	Public Function AddNew(ByVal Limit As GLimit, ByVal GCommit As Boolean) As Boolean
		Dim SQL As String
		Dim ReturnValue As Boolean
		
		ReturnValue = True
		'Begin the transaction
		If GCommit Then ReturnValue = GGlobal.MDB.BeginTransaction
		If ReturnValue Then
			SQL = "INSERT INTO [Limit] (CompanyCode,Code,Label,Comment)"
			SQL = SQL & "VALUES (" & Limit.CompanyCode.VBtoSQL()
			SQL = SQL & "," & Limit.Code.VBtoSQL()
			SQL = SQL & "," & Limit.Label.VBtoSQL()
			SQL = SQL & "," & Limit.Comment.VBtoSQL()
			SQL = SQL & ")"
			
			ReturnValue = GGlobal.MDB.ExecuteQuery(SQL)
		End If
		
		'End of the transaction
		If GCommit Then GGlobal.MDB.EndTransaction(ReturnValue)
		
		AddNew = ReturnValue
	End Function
	
	''' <summary>
	''' Removes dependents before the limit itself: first the criteria rows, then the table
	''' expression links, then the Limit row. It passes False to both helpers so they join this
	''' transaction. A failing step skips every later step, and the failure reaches EndTransaction.
	''' </summary>
	Public Function Delete(ByVal Limit As GLimit, ByVal GCommit As Boolean) As Boolean
		Dim SQL As String
		Dim ReturnValue As Boolean
		
		ReturnValue = True
		
		'Begin the transaction
		If GCommit Then ReturnValue = GGlobal.MDB.BeginTransaction
		
		If ReturnValue Then
			ReturnValue = GGlobal.MLimitCriteria.DeleteAllCriteriaFromLimit(Limit, False)
		End If
		
		If ReturnValue Then ReturnValue = GGlobal.MTableExp.UnlinkAllTableExpFromLimit(Limit, False)
		
		If ReturnValue Then
			' VBtoSQLEgal must supply the comparison operator as well as the literal, since no "="
			' is written after the column name.
			SQL = "DELETE FROM [Limit] WHERE Code" & Limit.Code.VBtoSQLEgal
			SQL = SQL & " AND CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
			ReturnValue = GGlobal.MDB.ExecuteQuery(SQL)
		End If
		
		'End of the transaction
		If GCommit Then GGlobal.MDB.EndTransaction(ReturnValue)
		
		Delete = ReturnValue
	End Function
	
	''' <summary>
	''' Rewrites only Label and Comment. CompanyCode and Code only select the row, so a limit cannot
	''' be renamed here.
	''' </summary>
	Public Function Update(ByVal Limit As GLimit, ByVal GCommit As Boolean) As Boolean
		Dim SQL As String
		Dim ReturnValue As Boolean
		
		ReturnValue = True
		'Begin the transaction
		If GCommit Then ReturnValue = GGlobal.MDB.BeginTransaction
		
		If ReturnValue Then
			SQL = "UPDATE [Limit] SET Label=" & Limit.Label.VBtoSQL
			SQL = SQL & ", Comment=" & Limit.Comment.VBtoSQL
			SQL = SQL & " WHERE Code" & Limit.Code.VBtoSQLEgal
			SQL = SQL & " AND CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
			
			ReturnValue = GGlobal.MDB.ExecuteQuery(SQL)
		End If
		
		'End de la transaction
		If GCommit Then GGlobal.MDB.EndTransaction(ReturnValue)
		
		Update = ReturnValue
	End Function
	
	''' <summary>
	''' Succeeds only when the query runs and returns exactly one row, and then fills the caller's
	''' Limit. A missing row or duplicates record error message 7 with the code through
	''' GGEXPI.Error. The result set is closed on both paths.
	''' </summary>
	Public Function Find(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Limit As GLimit) As Boolean
		Dim SQL As String
		Dim ReturnValue As Boolean
		Dim result As GBasic.GMDBResultSet = Nothing
		Dim nbRow As Integer
		
		SQL = "SELECT CompanyCode, Code, Label, Comment"
		SQL = SQL & " FROM [Limit] WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
		SQL = SQL & " AND Code" & Code.VBtoSQLEgal
		
		ReturnValue = GGlobal.MDB.ExecuteQueryWithResult(SQL, result, nbRow)
		ReturnValue = ReturnValue And (nbRow = 1)
		
		If ReturnValue Then
			Call InitWithResult(result, Limit)
		Else
			Call GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, 7, , , "GMLimit", "Find", Code.Value)
		End If
		If Not result Is Nothing Then result.Close()
		
		Find = ReturnValue
	End Function
	
	''' <summary>
	''' Reads the current row of the result set into the existing field objects through SQLToVB, so
	''' Limit's fields must already be created.
	''' </summary>
	Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef Limit As GLimit)
           Limit.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
           Limit.Code.SQLToVB(result.rdoColumns("Code").Value)
           Limit.Label.SQLToVB(result.rdoColumns("Label").Value)
           Limit.Comment.SQLToVB(result.rdoColumns("Comment").Value)
	End Sub
	
	''' <summary>
	''' Writes a header line with message (32,5), the code and the label. It then loads the criteria
	''' through GetAllCriteria and asks each criterion to describe itself. If loading reports
	''' failure, only the header is written.
	''' </summary>
	Public Sub Describe(ByVal Limit As GLimit)
		Dim CriteriaCount As Short
		Dim Found As Boolean
		
		With GGlobal.SummaryFile
               .WriteLine_Renamed("  " & GGlobal.MMessage.FindMessage(32, 5) & " " & Limit.Code.Value & " " & Limit.Label.Value)
               Found = Limit.GetAllCriteria
			
			If Found Then
				
				For CriteriaCount = 1 To Limit.CriteriaList.Count
					Call Limit.CriteriaList.Item(CriteriaCount).Describe()
				Next 
			End If
		End With
	End Sub
	
	' ==============================================================================
	' Teste si un critere est utilise dans la limitation ou non.
	' ==============================================================================
	Public Function UseCriteria(ByVal Limit As GLimit, ByVal Criteria As GDeclaration.ERefCriteria) As Boolean
		Dim CriteriaCount As Short
		Dim Found As Boolean
		
		Found = False
		' Stops at the first entry carrying the same criteria reference. An empty list returns
		' False.
		For CriteriaCount = 1 To Limit.CriteriaList.Count
			If Limit.CriteriaList.Item(CriteriaCount).Criteria = Criteria Then
				Found = True
				Exit For
			End If
		Next 
		
		UseCriteria = Found
	End Function
	
	''' <summary>
	''' Places the operator for the comparison between the column and the raw value, with no
	''' quoting. For example, ECGreaterEgal with "Amt" and "100" gives "Amt&gt;=100". A comparison
	''' outside the listed cases gives "".
	''' </summary>
	Private Function CreateSQLLimitationNumeric(ByRef Comparison As EComparison, ByRef Criteria As String, ByRef Value As String, Optional ByRef NumValue As Boolean = False) As String
		Dim SQLString As String
		
		SQLString = ""
		If Comparison = EComparison.ECEgal Then
			SQLString = Criteria & "=" & Value
		Else
			Select Case Comparison
				Case EComparison.ECDiff
					SQLString = SQLString & Criteria & "<>" & Value
				Case EComparison.ECGreater
					SQLString = SQLString & Criteria & ">" & Value
				Case EComparison.ECLower
					SQLString = SQLString & Criteria & "<" & Value
				Case EComparison.ECGreaterEgal
					SQLString = SQLString & Criteria & ">=" & Value
				Case EComparison.ECLowerEgal
					SQLString = SQLString & Criteria & "<=" & Value
			End Select
		End If
		
		CreateSQLLimitationNumeric = SQLString
	End Function
	
	''' <summary>
	''' Swaps the placeholders "SYS_LIMIT1" and "SYS_LIMIT2" for the batch start and end dates as
	''' date literals for the given driver. Any other value is returned unchanged.
	''' </summary>
	Private Function MakeQuerySystem(ByRef Val_Renamed As String, ByRef BaseType As GBasic.EDBDriverType) As String
		Dim ReturnString As String
		
		ReturnString = Val_Renamed
		
		Select Case ReturnString
			Case "SYS_LIMIT" & CStr(1)
				ReturnString = GGlobal.MBatch.StartDate.DateTimeVBtoSQL(BaseType)
			Case "SYS_LIMIT" & CStr(2)
				ReturnString = GGlobal.MBatch.EndDate.DateTimeVBtoSQL(BaseType)
		End Select
		
		MakeQuerySystem = ReturnString
	End Function
	
	''' <summary>
	''' Builds a numeric filter for one criteria reference. Equality entries share one parenthesised
	''' OR group, and every other comparison is ANDed after the group is closed. Example for Field
	''' "Amt" with (=,10), (=,20), (&gt;,5): " AND (Amt=10 OR Amt=20)  AND Amt&gt;5". The group
	''' opens only when the first matching entry is an equality, so this layout expects equality
	''' entries to precede the others.
	''' </summary>
	Public Function MakeQueryLimitNumeric(ByVal Limit As GLimit, ByVal Criteria As GDeclaration.ERefCriteria, ByVal Field As String, ByVal BaseType As GBasic.EDBDriverType) As String
		Dim CriteriaCount As Short
		Dim ReturnSQLString As String
		Dim ValidRetrieva As Boolean
		Dim CriteriaLimitNumberChoice As Short
		Dim NextOR As Boolean 'If the next complex includes an OR
		Dim RefCriteria As GRefCriteria
		Dim Val1 As GBasic.GBString
		
		ReturnSQLString = ""
		Val1 = New GBasic.GBString
		RefCriteria = New GRefCriteria
		ValidRetrieva = RefCriteria.Find(Criteria)
		
		If Not Limit.CriteriaList Is Nothing Then
               For CriteriaCount = 1 To Limit.CriteriaList.Count
                   If Limit.CriteriaList.Item(CriteriaCount).Criteria = Criteria Then
                       CriteriaLimitNumberChoice = CriteriaLimitNumberChoice + 1

                       ' Passing the value through MakeQuerySystem lets a limit refer to the batch
                       ' dates. Other values go into the SQL as written.
                       Val1.Value = Me.MakeQuerySystem(Limit.CriteriaList.Item(CriteriaCount).Val.Value, BaseType)
                       If Limit.CriteriaList.Item(CriteriaCount).Comparison = EComparison.ECEgal Then
                           NextOR = True
                           ' CriteriaLimitNumberChoice counts matching entries, so only the first
                           ' one opens the group and later equalities join it with OR.
                           If CriteriaLimitNumberChoice = 1 Then
                               ReturnSQLString = ReturnSQLString & " AND ("
                           Else
                               ReturnSQLString = ReturnSQLString & " OR "
                           End If
                       Else
                           If NextOR Then
                               NextOR = False
                               ReturnSQLString = ReturnSQLString & ") "
                           End If
                           ReturnSQLString = ReturnSQLString & " AND "
                       End If
                       ReturnSQLString = ReturnSQLString & Me.CreateSQLLimitationNumeric(Limit.CriteriaList.Item(CriteriaCount).Comparison, Field, Val1.Value)
                   End If
               Next
               ' Closes a group that is still open when the last matching entry was an equality.
               If NextOR Then
                   NextOR = False
                   ReturnSQLString = ReturnSQLString & ") "
               End If
		End If
		
		MakeQueryLimitNumeric = ReturnSQLString
	End Function
	
	''' <summary>
	''' Uses the same grouping as MakeQueryLimitNumeric, but text is produced by
	''' GB.CreateSQLLimitation. That call only learns whether the comparison is equality, so the
	''' particular non-equality operator is not passed on.
	''' </summary>
	Public Function MakeQueryLimit(ByVal Limit As GLimit, ByVal Criteria As GDeclaration.ERefCriteria, ByVal Field As String) As String
		Dim CriteriaCount As Short
		Dim ReturnSQLString As String
		Dim ValidRetrieva As Boolean
		Dim CriteriaLimitNumberChoice As Short
		Dim NextOR As Boolean 'If the next complex includes an OR
		Dim RefCriteria As GRefCriteria
		Dim Val1 As GBasic.GBString
		
		ReturnSQLString = ""
		Val1 = New GBasic.GBString
		RefCriteria = New GRefCriteria
		' Loads the criteria definition so that its DataType can decide below whether values get
		' LIKE translation.
		ValidRetrieva = RefCriteria.Find(Criteria)
		
		If Not Limit.CriteriaList Is Nothing Then
			For CriteriaCount = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(CriteriaCount).Criteria = Criteria Then
					CriteriaLimitNumberChoice = CriteriaLimitNumberChoice + 1
					
					Val1.Value = Limit.CriteriaList.Item(CriteriaCount).Val.Value
					' A comma marks a list value, and numeric criteria keep their literal. Both
					' are left untranslated, and every other value goes through
					' TranslateLikeCriteria.
					If InStr(Val1.Value, ",") = 0 And RefCriteria.DataType <> GDeclaration.EDataType.EDTNum Then
						Val1.Value = Val1.TranslateLikeCriteria
					End If
					
					If Limit.CriteriaList.Item(CriteriaCount).Comparison = EComparison.ECEgal Then
						NextOR = True
						If CriteriaLimitNumberChoice = 1 Then
							ReturnSQLString = ReturnSQLString & " AND ("
						Else
							ReturnSQLString = ReturnSQLString & " OR "
						End If
					Else
						If NextOR Then
							NextOR = False
							ReturnSQLString = ReturnSQLString & ") "
						End If
						ReturnSQLString = ReturnSQLString & " AND "
					End If
					ReturnSQLString = ReturnSQLString & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(Limit.CriteriaList.Item(CriteriaCount).Comparison = EComparison.ECEgal, Field, Val1.Value)
				End If
			Next 
			If NextOR Then
				NextOR = False
				ReturnSQLString = ReturnSQLString & ") "
			End If
		End If
		
		MakeQueryLimit = ReturnSQLString
	End Function
	
	' Identique a la precedente sauf qu'on inclut les lignes qui ont le champ NULL
	Public Function MakeQueryLimitWithNull(ByVal Limit As GLimit, ByVal Criteria As GDeclaration.ERefCriteria, ByVal Field As String) As String
		Dim CriteriaCount As Short
		Dim ReturnSQLString As String
		Dim CriteriaLimitNumberChoice As Short
		Dim NextOR As Boolean 'If the next complex includes an OR
		Dim Val1 As GBasic.GBString
		
		Val1 = New GBasic.GBString
		ReturnSQLString = ""
		
		If Not Limit.CriteriaList Is Nothing Then
			For CriteriaCount = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(CriteriaCount).Criteria = Criteria Then
					CriteriaLimitNumberChoice = CriteriaLimitNumberChoice + 1
					
					Val1.Value = Limit.CriteriaList.Item(CriteriaCount).Val.Value
					If InStr(Val1.Value, ",") = 0 Then
						Val1.Value = Val1.TranslateLikeCriteria
					End If
					
					If Limit.CriteriaList.Item(CriteriaCount).Comparison = EComparison.ECEgal Then
						NextOR = True
						If CriteriaLimitNumberChoice > 1 Then
							ReturnSQLString = ReturnSQLString & " OR "
						Else
							ReturnSQLString = ReturnSQLString & " AND ( "
						End If
						' Tests the stored value rather than the translated Val1, so translation
						' cannot change whether the NULL keyword is recognised. Case and
						' surrounding spaces are ignored.
						If Trim(UCase(Limit.CriteriaList.Item(CriteriaCount).Val.Value)) = "NULL" Then
							ReturnSQLString = ReturnSQLString & Field & " IS NULL "
						Else
							ReturnSQLString = ReturnSQLString & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, Field, Val1.Value)
						End If
					Else
						' A non-equality entry closes any open OR group and is ANDed as a negative
						' match, with False passed to CreateSQLLimitation.
						If NextOR Then
							NextOR = False
							ReturnSQLString = ReturnSQLString & " )"
						End If
						ReturnSQLString = ReturnSQLString & " AND "
						ReturnSQLString = ReturnSQLString & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(False, Field, Val1.Value)
					End If
				End If
			Next 
			If NextOR Then
				ReturnSQLString = ReturnSQLString & " ) "
			End If
		End If
		
		MakeQueryLimitWithNull = ReturnSQLString
	End Function
	
	' Fonction creant une requete SQL du type
	' DetailExpence.xxx Like 'AAAA * BBBB *'
	' Utilisee pour limiter sur certains criteres boolean (non flag).
	Public Function MakeQueryLimitBoolean(ByVal Limit As GLimit, ByVal Criteria As GDeclaration.ERefCriteria, ByVal Field As String, ByVal BaseType As EDBDriverType) As String
		Dim CriteriaCount As Short
		Dim ReturnSQLString As String
		Dim Val1 As GBasic.GBBoolean
		
		ReturnSQLString = ""
		Val1 = New GBasic.GBBoolean
		
		If Not Limit.CriteriaList Is Nothing Then
			For CriteriaCount = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(CriteriaCount).Criteria = Criteria Then
					' Any comparison other than equality negates the value.
					' CBool throws InvalidCastException when Val is not convertible to
					' Boolean.
					Val1.Value = (CBool(Limit.CriteriaList.Item(CriteriaCount).Val.Value) = (Limit.CriteriaList.Item(CriteriaCount).Comparison = EComparison.ECEgal))
					' Assignment replaces the text rather than appending, so only the last
					' matching entry takes effect. Example: Val "True" with a non-equality
					' comparison gives Val1 = (True = False) = False.
					ReturnSQLString = " AND " & Field & "=" & Val1.VBtoSQL(BaseType)
				End If
			Next 
		End If
		
		MakeQueryLimitBoolean = ReturnSQLString
	End Function
	
	' Creee une requete de limitation sur un numero de billet de transport
	Public Function MakeQueryTs(ByVal Limit As GLimit) As String
		Dim CriteriaCount As Short
		Dim ReturnSQLString As String
		Dim CriteriaLimitNumberChoice As Short
		Dim TicketList As GBasic.GBString
		Dim NextOR As Boolean
		
		ReturnSQLString = ""
		TicketList = New GBasic.GBString
		
		If Not Limit.CriteriaList Is Nothing Then
			For CriteriaCount = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(CriteriaCount).Criteria = ERefCriteria.ERCTicket Then
					CriteriaLimitNumberChoice = CriteriaLimitNumberChoice + 1
					' The group opens on the first ticket entry of any comparison, while NextOR is
					' set only by equality entries.
					If CriteriaLimitNumberChoice = 1 Then
						ReturnSQLString = ReturnSQLString & " AND ("
					End If
					If Limit.CriteriaList.Item(CriteriaCount).Comparison = EComparison.ECEgal Then
						If NextOR Then
							ReturnSQLString = ReturnSQLString & " OR "
						End If
						TicketList.Value = Limit.CriteriaList.Item(CriteriaCount).Val.Value
						If InStr(TicketList.Value, ",") <> 0 Then
							ReturnSQLString = ReturnSQLString & " Code IN ( " & UpgradeSupport.GBasicGBGlobal_definst.GB.PrepareTicketEnumCriteria(TicketList.Value) & ")"
						Else
							Dim ticket As New GBasic.GTicketCodeUsage("", TicketList.Value)
							TicketList.Value = ticket.Code
							ticket = Nothing
                               TicketList.Value = TicketList.TranslateLikeCriteria()
                               ReturnSQLString = ReturnSQLString & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, " Code ", TicketList.Value)
						End If
						NextOR = True
					End If
				End If
			Next 
			
			If CriteriaLimitNumberChoice > 0 Then ReturnSQLString = ReturnSQLString & ")"
		End If
		
		' Without any equality entry the built text would be " AND ()", so it is discarded and ""
		' is returned.
		If NextOR Then
			MakeQueryTs = ReturnSQLString
		Else
			MakeQueryTs = ""
		End If
	End Function
	
	''' <summary>
	''' Builds ticket filters against the SO.TicketCode and SO.TicketUsage columns. A value may be a
	''' wildcard pattern, a single ticket that GTicketCodeUsage splits into code and usage, or a
	''' comma list. Equality entries are ORed in one group, and non-equality entries are ANDed as
	''' negations.
	''' </summary>
	Public Function MakeQueryTicketLimit(ByVal Limit As GLimit, ByVal BaseType As EDBDriverType) As String
		Dim CriteriaCount As Short
		Dim ReturnSQLString As String
		Dim CriteriaLimitNumberChoice As Short
		Dim Val1 As GBasic.GBString
		Dim TicketCode As String
		Dim minUsage_Renamed As GBasic.GBString
		Dim NextOR As Boolean 'If the next complex includes an OR
		
		ReturnSQLString = ""
		Val1 = New GBasic.GBString
		minUsage_Renamed = New GBasic.GBString
		
		
		If Not Limit.CriteriaList Is Nothing Then
			For CriteriaCount = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(CriteriaCount).Criteria = ERefCriteria.ERCTicket Then
					Dim isQuery As Boolean
					CriteriaLimitNumberChoice = CriteriaLimitNumberChoice + 1
					
					Val1.Value = Limit.CriteriaList.Item(CriteriaCount).Val.Value
					'Check here if the criteria are ready to put in a SQL query
                       If (InStr(Val1.Value, "?") <> 0) Or (InStr(Val1.Value, "*") <> 0) Then
                           isQuery = True
                       Else
                           isQuery = False
                       End If
					
					If InStr(Val1.Value, ",") = 0 Then
						If Not isQuery Then
							Dim Ticket As New GTicketCodeUsage(String.Empty, Val1.Value)
							' When parsing yields a code, the usage goes to minUsage and the code
							' to Val1. Otherwise the roles swap: minUsage gets the empty code and
							' Val1 the usage text, so the numeric test below fails and only
							' TicketCode is matched.
							If Not String.IsNullOrEmpty(Ticket.Code) Then
								minUsage_Renamed.Value = Ticket.Usage.ToString
								Val1.Value = Ticket.Code
							Else
								minUsage_Renamed.Value = Ticket.Code
								Val1.Value = Ticket.Usage.ToString
							End If
                               Ticket = Nothing
						End If
                           Val1.Value = Val1.TranslateLikeCriteria()
					End If
					
					If Limit.CriteriaList.Item(CriteriaCount).Comparison = EComparison.ECEgal Then
						NextOR = True
						If CriteriaLimitNumberChoice > 1 Then
							ReturnSQLString = ReturnSQLString & " OR "
						Else
							ReturnSQLString = ReturnSQLString & " AND ( "
						End If
						
						If InStr(Val1.Value, ",") = 0 Then
							If isQuery Then
								' Right('0'+usage,2) pads a one-digit usage to two characters. For
								' example, code "ABC " with usage 3 gives "ABC03", and usage 12
								' gives "ABC12".
								TicketCode = " (RTRIM(SO.TicketCode)+Right('0'+" & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(BaseType, "RTRIM(SO.TicketUsage)") & ",2))"
                                   ReturnSQLString = ReturnSQLString & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, TicketCode, Val1.Value)
							ElseIf Trim(minUsage_Renamed.Value) <> String.Empty And IsNumeric(Trim(minUsage_Renamed.Value)) Then
                                   ReturnSQLString = ReturnSQLString & " ( "
                                   ReturnSQLString = ReturnSQLString & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "SO.TicketCode", Val1.Value)
                                   ' The usage must fit a Short; a larger value raises an overflow
                                   ' in CShort.
                                   ReturnSQLString = ReturnSQLString & " AND SO.TicketUsage =" & CStr(CInt(CShort(minUsage_Renamed.Value))) & " ) "
                               Else
                                   ReturnSQLString = ReturnSQLString & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "SO.TicketCode", Val1.Value)
                               End If
						Else
							TicketCode = " (RTRIM(SO.TicketCode)+Right('0'+" & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(BaseType, "RTRIM(SO.TicketUsage)") & ",2))"
							' List values are compared with the padded code-and-usage expression,
							' so list items must be written in that combined form.
							ReturnSQLString = ReturnSQLString & TicketCode & " IN ( " & UpgradeSupport.GBasicGBGlobal_definst.GB.PrepareEnumCriteria(Val1.Value) & ")"
						End If
					Else
						If NextOR Then
							ReturnSQLString = ReturnSQLString & " ) "
							NextOR = False
						End If
						If InStr(Val1.Value, ",") = 0 Then
							If isQuery Then
								TicketCode = " (RTRIM(SO.TicketCode)+Right('0'+" & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(BaseType, "RTRIM(SO.TicketUsage)") & ",2))"
								ReturnSQLString = ReturnSQLString & " AND "
                                   ReturnSQLString = ReturnSQLString & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(False, TicketCode, Val1.Value)
							ElseIf Trim(minUsage_Renamed.Value) <> String.Empty And IsNumeric(Trim(minUsage_Renamed.Value)) Then
                                   ' Negates the combined code-and-usage match as one unit, so
                                   ' tickets with the same code but a different usage still pass.
                                   ReturnSQLString = ReturnSQLString & " AND ( NOT ( "
                                   ReturnSQLString = ReturnSQLString & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "SO.TicketCode", Val1.Value)
                                   ReturnSQLString = ReturnSQLString & " AND SO.TicketUsage =" & CStr(CInt(CShort(minUsage_Renamed.Value))) & " ) ) "
                               Else
                                   ReturnSQLString = ReturnSQLString & " AND " & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(False, "SO.TicketCode", Val1.Value)
                               End If
						Else
							' This expression carries its own leading " AND ", unlike the equality
							' branch, which joins through the OR group.
							TicketCode = " AND (RTRIM(SO.TicketCode)+Right('0'+" & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(BaseType, "RTRIM(SO.TicketUsage)") & ",2))"
							ReturnSQLString = ReturnSQLString & TicketCode & " NOT IN ( " & UpgradeSupport.GBasicGBGlobal_definst.GB.PrepareEnumCriteria(Val1.Value) & ")"
						End If
					End If
				End If
			Next 
			If NextOR Then
				ReturnSQLString = ReturnSQLString & " ) "
			End If
		End If
		
		MakeQueryTicketLimit = ReturnSQLString
	End Function
End Class
