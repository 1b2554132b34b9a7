' Stores export definitions in the Export table, links them to table exps (ExportTableExp) and
' batches (BatchExport), and runs an export. Every writing method opens its own transaction only
' when GCommit is True, so Delete can call the unlink helpers with False and keep all three
' deletes in one transaction. The FindFirst/FindNext pairs act as cursors: FindFirst runs a query
' into a class-level result set and loads the first row, and FindNext advances that same result
' set, closing it at the end. Run executes the export's table exps in order, then can balance rows
' in the Sort table and write the file from it.
Option Strict Off
Option Explicit On
Friend Class GMExport
	
	Public RunningExport As GExport
	''' <summary>
	''' Reset to 1 at the start of each Run.
	''' </summary>
	Public RunningExport_LineNum As Long
	
	''' <summary>
	''' Copied from the export at the start of Run.
	''' </summary>
	Public GroupTableExp As Boolean
	''' <summary>
	''' Passed to GGlobal.MLine.WriteFileFromSort when a grouped export is written.
	''' </summary>
	Public FirstLine As GLine
	Private Enum EGMexport
		EExportNotFound = 0
	End Enum

    ''' <summary>
    ''' Filled by GetBalancingLineFromExport during a grouped Run and read by BalanceExport. Run
    ''' sets it back to Nothing before returning.
    ''' </summary>
    Public BalancingLine As GLine
	
	Private Result As GBasic.GMDBResultSet
	''' <summary>
	''' Cursor shared by FindFirstExportUsingTableExp and FindNextExportUsingTableExp. It stays open
	''' between the two calls.
	''' </summary>
	Private ResultUsingTableExp As GBasic.GMDBResultSet
	''' <summary>
	''' Cursor shared by FindFirstExportFromBatch and FindNextExportFromBatch.
	''' </summary>
	Private ResultFromBatch As GBasic.GMDBResultSet
	
	Private Sub Class_Terminate_Renamed()
		FirstLine = Nothing
		RunningExport = Nothing
	End Sub
	''' <summary>
	''' Inserts one link row. NumOrder records the table exp's position within the export. If
	''' BeginTransaction fails, the insert is skipped and False is returned. EndTransaction is
	''' passed the final outcome.
	''' </summary>
	Public Function LinkTableExpToExport(ByVal Export As GExport, ByVal TableExp_Code As GBasic.GBString, ByVal NumOrder As Short, ByVal GCommit As Boolean) As Boolean
		Dim SQLstring As String
		Dim Valid As Boolean
		
		Valid = True
		If GCommit Then
			Valid = GGlobal.MDB.BeginTransaction
		End If
		If Valid Then
			SQLstring = "INSERT INTO ExportTableExp (CompanyCode,Export_Code,TableExp_Code,NumOrder)"
			SQLstring = SQLstring & "VALUES (" & Export.CompanyCode.VBtoSQL
			SQLstring = SQLstring & "," & Export.Code.VBtoSQL
			SQLstring = SQLstring & "," & TableExp_Code.VBtoSQL
			SQLstring = SQLstring & "," & NumOrder
			SQLstring = SQLstring & ")"
			
			Valid = GGlobal.MDB.ExecuteQuery(SQLstring)
		End If
		If GCommit Then
			GGlobal.MDB.EndTransaction(Valid)
		End If
		
		LinkTableExpToExport = Valid
	End Function
	''' <summary>
	''' Deletes every table-exp link of the export. VBtoSQLEgal supplies both the comparison
	''' operator and the literal, because the column name is concatenated directly before it.
	''' </summary>
	Public Function UnlinkAllTableExpFromExport(ByVal Export As GExport, ByVal GCommit As Boolean) As Boolean
		Dim SQLstring As String
		Dim Valid As Boolean
		
		Valid = True
		
		If GCommit Then
			Valid = GGlobal.MDB.BeginTransaction
		End If
		If Valid Then
			SQLstring = "DELETE FROM ExportTableExp"
			SQLstring = SQLstring & " WHERE CompanyCode" & Export.CompanyCode.VBtoSQLEgal
			SQLstring = SQLstring & " AND Export_Code" & Export.Code.VBtoSQLEgal
			Valid = GGlobal.MDB.ExecuteQuery(SQLstring)
		End If
		If GCommit Then
			GGlobal.MDB.EndTransaction(Valid)
		End If
		UnlinkAllTableExpFromExport = Valid
	End Function
	''' <summary>
	''' Used only by Delete, inside Delete's transaction.
	''' </summary>
	Private Function UnlinkAllBatchFromExport(ByVal Export As GExport, ByVal GCommit As Boolean) As Boolean
		Dim SQLstring As String
		Dim Valid As Boolean
		
		Valid = True
		
		If GCommit Then
			Valid = GGlobal.MDB.BeginTransaction
		End If
		If Valid Then
			SQLstring = "DELETE FROM BatchExport"
			SQLstring = SQLstring & " WHERE CompanyCode" & Export.CompanyCode.VBtoSQLEgal
			SQLstring = SQLstring & " AND Export_Code" & Export.Code.VBtoSQLEgal
			
			Valid = GGlobal.MDB.ExecuteQuery(SQLstring)
		End If
		If GCommit Then
			GGlobal.MDB.EndTransaction(Valid)
		End If
		UnlinkAllBatchFromExport = Valid
	End Function
	''' <summary>
	''' The row is located by Code and CompanyCode, so those key values are never changed here. Only
	''' Label and GroupTableExp are rewritten.
	''' </summary>
	Public Function Update(ByVal Export As GExport, ByVal GCommit As Boolean) As Boolean
		Dim SQLstring As String
		Dim Valid As Boolean
		
		Valid = True
		If GCommit Then
			Valid = GGlobal.MDB.BeginTransaction
		End If
		If Valid Then
			SQLstring = "UPDATE Export SET Label=" & Export.Label.VBtoSQL
			' The boolean literal is rendered according to the database type reported by
			' GGlobal.MDB.BaseType.
			SQLstring = SQLstring & ", GroupTableExp=" & Export.GroupTableExp.VBtoSQL(GGlobal.MDB.BaseType)
			SQLstring = SQLstring & " WHERE Code" & Export.Code.VBtoSQLEgal
			SQLstring = SQLstring & " AND CompanyCode" & Export.CompanyCode.VBtoSQLEgal
			Valid = GGlobal.MDB.ExecuteQuery(SQLstring)
		End If
		If GCommit Then
			GGlobal.MDB.EndTransaction(Valid)
		End If
		Update = Valid
	End Function
	Public Function AddNew(ByVal Export As GExport, ByVal GCommit As Boolean) As Boolean
		Dim SQLstring As String
		Dim Valid As Boolean
		
		Valid = True
		If GCommit Then
			Valid = GGlobal.MDB.BeginTransaction
		End If
		If Valid Then
			SQLstring = "INSERT INTO Export (CompanyCode,Code,Label,GroupTableExp)"
			SQLstring = SQLstring & "VALUES(" & Export.CompanyCode.VBtoSQL
			SQLstring = SQLstring & "," & Export.Code.VBtoSQL
			SQLstring = SQLstring & "," & Export.Label.VBtoSQL
			SQLstring = SQLstring & "," & Export.GroupTableExp.VBtoSQL(GGlobal.MDB.BaseType)
			SQLstring = SQLstring & ")"
			
			Valid = GGlobal.MDB.ExecuteQuery(SQLstring)
		End If
		If GCommit Then
			GGlobal.MDB.EndTransaction(Valid)
		End If
		AddNew = Valid
	End Function
	''' <summary>
	''' With no batch using the export, this returns True without showing anything. Otherwise the
	''' user is shown the list of blocking batches, and the result is True only when the dialog
	''' returns OK.
	''' </summary>
	Public Function IsDeleteValid(ByVal Export As GExport) As Boolean
		Dim BlocColl As Collection
		Dim DeleteList As GUI.GDeleteList
		Dim Batch As GBatch
		Dim BoolFind As Boolean
		
		BlocColl = New Collection
		DeleteList = New GUI.GDeleteList
		Batch = New GBatch
		
		IsDeleteValid = True
		
		' The same Batch object is refilled on each FindNext call until the batch cursor reports
		' no more rows.
		BoolFind = GGlobal.MBatch.FindFirstBatchUsingExport(Export, Batch)
		Do While BoolFind
            BlocColl.Add(GGlobal.MMessage.FindMessage(32, 0) & " " & Batch.Code.Value & " " & Batch.Label.Value)
            BoolFind = GGlobal.MBatch.FindNextBatchUsingExport(Batch)
		Loop 
		
		If BlocColl.Count > 0 Then
			DeleteList.EnableDelete = True 
			DeleteList.ObjectCode = Export.Code.Value
			IsDeleteValid = (UpgradeSupport.GUIGUIGlobal_definst.GU.ShowDeleteList(DeleteList, BlocColl) = System.Windows.Forms.DialogResult.OK)
		End If
	End Function
	''' <summary>
	''' Link rows are removed before the Export row: batch links first, then table-exp links. A
	''' failing step skips all later steps. This method does not call IsDeleteValid, so any
	''' confirmation must happen before it is called.
	''' </summary>
	Public Function Delete(ByVal Export As GExport, ByVal GCommit As Boolean) As Boolean
		Dim SQLstring As String
		Dim Valid As Boolean
		
		Valid = True
		
		If GCommit Then
			Valid = GGlobal.MDB.BeginTransaction
		End If
		If Valid Then
			Valid = UnlinkAllBatchFromExport(Export, False)
		End If
		If Valid Then
			Valid = UnlinkAllTableExpFromExport(Export, False)
		End If
		If Valid Then
			SQLstring = "DELETE FROM Export"
			SQLstring = SQLstring & " WHERE Code" & Export.Code.VBtoSQLEgal
			SQLstring = SQLstring & " AND CompanyCode" & Export.CompanyCode.VBtoSQLEgal
			Valid = GGlobal.MDB.ExecuteQuery(SQLstring)
		End If
		If GCommit Then
			GGlobal.MDB.EndTransaction(Valid)
		End If
		
		Delete = Valid
	End Function
	''' <summary>
	''' Every query that uses this list must alias Export as E. InitWithResult reads these columns
	''' by name.
	''' </summary>
	Private Function GetFieldList() As String
		GetFieldList = "E.CompanyCode, E.Code, E.Label, E.GroupTableExp"
	End Function
	
	''' <summary>
	''' Uses its own local result set, which is closed on every path.
	''' </summary>
	Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Export As GExport) As Boolean
		
		Dim Valid As Boolean
		Dim NumRows As Integer
		Dim SQLstring As String
        Dim Result As GBasic.GMDBResultSet = Nothing

        SQLstring = "SELECT " & GetFieldList()
		SQLstring = SQLstring & " FROM Export as E"
		SQLstring = SQLstring & " WHERE Code" & Code.VBtoSQLEgal()
		SQLstring = SQLstring & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()
		
		Valid = GGlobal.MDB.ExecuteQueryWithResult(SQLstring, Result, NumRows)
		
		' Success needs exactly one row. For example, a query that runs but returns 0 rows, or 2
		' rows for the same key, gives False and records message 13 as an info-level error.
		Valid = Valid And (NumRows = 1)
		If Valid Then 
			Call InitWithResult(Result, Export)
		Else
			GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, 13, 0, GBasic.GDeclaration.EErrorLevel.EInfo, "GMExport", "Find", Code.Value)
		End If
		
		If Not Result Is Nothing Then Result.Close()
		Find = Valid
	End Function
	''' <summary>
	''' Returns distinct exports linked to the table exp, ordered by export code. On success the
	''' result stays open in ResultUsingTableExp for FindNextExportUsingTableExp.
	''' </summary>
	Public Function FindFirstExportUsingTableExp(ByVal TableExp As GTableExp, ByRef Export As GExport) As Boolean
		Dim Valid As Boolean
		Dim NumRows As Integer
		Dim SQLstring As String
		
		Valid = True
		SQLstring = "SELECT DISTINCT " & GetFieldList()
		SQLstring = SQLstring & " FROM Export as E, ExportTableExp as ETE"
		SQLstring = SQLstring & " WHERE ETE.CompanyCode" & TableExp.CompanyCode.VBtoSQLEgal
		SQLstring = SQLstring & " AND ETE.TableExp_Code" & TableExp.Code.VBtoSQLEgal
		SQLstring = SQLstring & " AND ETE.Export_Code=E.Code"
		SQLstring = SQLstring & " AND ETE.companyCode=E.CompanyCode"
		
		SQLstring = SQLstring & " ORDER BY E.Code"
		Valid = GGlobal.MDB.ExecuteQueryWithResult(SQLstring, ResultUsingTableExp, NumRows)
		
		If Valid Then
			' An empty result is closed here, so a following FindNext call has no open cursor to
			' use.
			If NumRows <> 0 Then
				Call InitWithResult(ResultUsingTableExp, Export)
			Else
				ResultUsingTableExp.Close()
				Valid = False
			End If
		End If
		
		FindFirstExportUsingTableExp = Valid
	End Function
	''' <summary>
	''' Only valid after FindFirstExportUsingTableExp has returned True. Once this returns False,
	''' the cursor is closed.
	''' </summary>
	Public Function FindNextExportUsingTableExp(ByRef Export As GExport) As Boolean
		FindNextExportUsingTableExp = FindNextExportInResult(ResultUsingTableExp, Export)
	End Function
	
	''' <summary>
	''' Advances the given cursor and closes it when it reaches EOF. Export is changed only when a
	''' row was found.
	''' </summary>
	Private Function FindNextExportInResult(ByVal Result As GBasic.GMDBResultSet, ByRef Export As GExport) As Boolean
		Dim Valid As Boolean
		
		Valid = True
		
		Result.MoveNext()
		If Result.EOF Then
			Result.Close()
			Valid = False
		End If
		If Valid Then 
			Call InitWithResult(Result, Export)
		End If
		FindNextExportInResult = Valid
	End Function
	
	''' <summary>
	''' Exports come back in the batch's NumOrder sequence.
	''' </summary>
	Public Function FindFirstExportFromBatch(ByVal Batch As GBatch, ByRef Export As GExport) As Boolean
		Dim Valid As Boolean
		Dim NumRows As Integer
		Dim SQLstring As String
		
		Valid = True
		
		SQLstring = "SELECT " & GetFieldList()
		SQLstring = SQLstring & " FROM BatchExport as BE, Export as E"
		SQLstring = SQLstring & " WHERE BE.CompanyCode" & Batch.CompanyCode.VBtoSQLEgal
		SQLstring = SQLstring & " AND BE.Batch_Code" & Batch.Code.VBtoSQLEgal
		SQLstring = SQLstring & " AND BE.CompanyCode=E.CompanyCode"
		SQLstring = SQLstring & " AND BE.Export_Code=E.Code"
		SQLstring = SQLstring & " ORDER BY NumOrder"
		
		Valid = GGlobal.MDB.ExecuteQueryWithResult(SQLstring, ResultFromBatch, NumRows)
		
		If Valid Then
			If NumRows <> 0 Then
				Call InitWithResult(ResultFromBatch, Export)
			Else
				ResultFromBatch.Close()
				Valid = False
			End If
		End If
		
		FindFirstExportFromBatch = Valid
	End Function
	Public Function FindNextExportFromBatch(ByRef Export As GExport) As Boolean
		FindNextExportFromBatch = FindNextExportInResult(ResultFromBatch, Export)
	End Function
	''' <summary>
	''' On Error Resume Next keeps going when a result is Nothing or already closed, so the
	''' remaining results are still closed.
	''' </summary>
	Public Sub CloseAllResults()
		On Error Resume Next
		Call Result.Close()
		Call ResultFromBatch.Close()
		Call ResultUsingTableExp.Close()
    End Sub

    ''' <summary>
    ''' Copies the current row of the result into Export. The result's position is left unchanged.
    ''' </summary>
    Private Sub InitWithResult(ByVal Result As GBasic.GMDBResultSet, ByRef Export As GExport)
        Export.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        Export.Code.SQLToVB(Result.rdoColumns("Code").Value)
        Export.Label.SQLToVB(Result.rdoColumns("Label").Value)
        Export.GroupTableExp.Value = CBool(Result.rdoColumns("GroupTableExp").Value)
    End Sub

    Public Function Run(ByRef Export As GExport) As Boolean
        Dim TableExp As GTableExp
        Dim BoolFind As Boolean
        Dim NumOrder As Short
        Dim Valid As Boolean
        TableExp = New GTableExp

        ' Each table exp is numbered by its position in the loop. For example, the third table exp
        ' run gets NumOrder 3.
        NumOrder = 1

        RunningExport_LineNum = 1

        GroupTableExp = Export.GroupTableExp.Value

        Valid = True

        Call Export.Trace(GGlobal.MMessage.FindMessage(33, 1))

        ' The balancing line is searched for only in grouped mode. If that search returns False,
        ' no table exp is run.
        If Export.GroupTableExp.Value Then
            Valid = GetBalancingLineFromExport(Export, BalancingLine)
        End If
        If Valid Then
            BoolFind = Export.FindFirstTableExp(TableExp)
            Do While BoolFind
                ' The running table exp and its number are published on GGlobal.MTableExp before
                ' TableExp.Run is called.
                GGlobal.MTableExp.RunningTableExp = TableExp
                TableExp.NumOrder = NumOrder
                GGlobal.MTableExp.CurrentNum = NumOrder

                Valid = TableExp.Run()
                If Valid = False Then
                    ' On the first failure, the table-exp results are closed and the remaining
                    ' table exps are not run.
                    Call GGlobal.MTableExp.CloseAllResults()
                    Exit Do
                End If
                NumOrder = NumOrder + 1

                BoolFind = Export.FindNextTableExp(TableExp)
            Loop
        End If

        ' BALANCE EXPORT

        If Valid And (Not BalancingLine Is Nothing) Then
            ' Balancing happens only when every table exp succeeded and a balancing line was
            ' found.
            Call Export.Trace(GGlobal.MMessage.FindMessage(33, 17))
            Valid = BalanceExport(Export)
        End If

        If Valid And Export.GroupTableExp.Value Then
            Call Export.Trace(GGlobal.MMessage.FindMessage(33, 16))
            ' The output file is written from the Sort table only in grouped mode.
            Valid = GGlobal.MLine.WriteFileFromSort(Export, FirstLine)
        End If
        If Not Valid Then
            Call Export.Trace(GGlobal.ErrMessage)
        End If
        ' Cleared on every path, so no stale table exp or balancing line remains after Run
        ' returns.
        GGlobal.MTableExp.RunningTableExp = Nothing
        BalancingLine = Nothing

        Call Export.Trace(GGlobal.MMessage.FindMessage(33, 5))
        Run = Valid
    End Function

    ' *************************************************************************************
    ' BALANCE EXPORT CORE
    ' *************************************************************************************
    '
    ' * Extract diff from sort
    ' * Find all fields that compose tierce. (normally fields that could be used to sum Col
    ' * Loop throught the cursor with this fields.
    '   * Group subSum by Tierce field
    ' * Get the subsum of the diff group by the tierce field
    ' * Update the record in the sort
    ' *

    Public Function BalanceExport(ByRef Export As GExport) As Boolean

        Dim SQLstring As String
        Dim ColSignedList As String = ""
        Dim ColFieldList As New GBasic.GCollectionString
        Dim BoolOK As Boolean
        Dim CurrentSort As GBasic.GMDBResultSet = Nothing
        Dim Err_ As GBasic.GMDBResultSet = Nothing
        Dim SubSumParam As GBasic.GBString
        Dim Diff As Double
        Dim ColNumInLine As Short
        Dim ColNumInFields As Short
        Dim I As Integer
        BoolOK = True

        SubSumParam = New GBasic.GBString
        ' Collects the columns flagged BalancingGroup on the line held by GGlobal.MExport. For
        ' example, if columns 2 and 5 are flagged, ColSignedList is "Col2,Col5" and ColFieldList
        ' holds Col2 and Col5.
        For ColNumInLine = 1 To GGlobal.MExport.BalancingLine.ColExpList.Count
            If GGlobal.MExport.BalancingLine.ColExpList.Item(ColNumInLine).BalancingGroup.Value Then
                If ColFieldList.Count > 0 Then
                    ColSignedList = ColSignedList & ","
                End If
                ColSignedList = ColSignedList & "Col" & ColNumInLine
                Call ColFieldList.Add("Col" & ColNumInLine)
            End If
        Next
        ' When no column is flagged, no query is run and True is returned.
        If ColSignedList <> "" Then

            ' For each distinct combination of group-column values among rows of the balancing
            ' line, selects only the row with the highest InternalRef. That row absorbs its
            ' group's difference.
            SQLstring = "SELECT * FROM Sort"
            SQLstring = SQLstring & " WHERE InternalRef IN"
            SQLstring = SQLstring & "(SELECT Max(InternalRef) as IRef"
            SQLstring = SQLstring & " FROM Sort"
            SQLstring = SQLstring & " WHERE LineCode=" & BalancingLine.Code.VBtoSQL
            SQLstring = SQLstring & " GROUP BY " & ColSignedList
            SQLstring = SQLstring & ")"

            BoolOK = GGlobal.WMDB.ExecuteQueryWithResultNoNbr(SQLstring, CurrentSort)

            ' FOR EACH
            ' FIND THE SUM GROUP BY THE VARIABLE SIGNED GROUP

            If BoolOK Then
                ' Each selected row is processed once. The loop stops as soon as BoolOK turns
                ' False.
                Do While Not CurrentSort.EOF And BoolOK
                    For ColNumInFields = 1 To BalancingLine.ColExpList.Count
                        If GGlobal.MColExp.IsBalancingColExp(BalancingLine.ColExpList.Item(ColNumInFields)) Then
                            ' For balancing column N, sums ColNDiff over every Sort row whose
                            ' group columns equal the current row's values. The filter has no
                            ' LineCode condition.
                            SQLstring = "SELECT Sum(Col" & ColNumInFields & "Diff) as Diff," & ColSignedList
                            SQLstring = SQLstring & " FROM Sort"
                            SQLstring = SQLstring & " WHERE "
                            For I = 1 To ColFieldList.Count
                                If I > 1 Then
                                    SQLstring = SQLstring & " AND "
                                End If
                                ' SubSumParam is reused as a scratch value: first to render each
                                ' group value as a comparison literal, later to hold the summed
                                ' difference.
                                SubSumParam.SQLToVB(CurrentSort.rdoColumns(ColFieldList.Item(I)))
                                SQLstring = SQLstring & ColFieldList.Item(I) & SubSumParam.VBtoSQLEgal
                            Next
                            SQLstring = SQLstring & " GROUP BY " & ColSignedList

                            ' The previous sub-sum result is closed before Err_ receives a new
                            ' one.
                            If Not Err_ Is Nothing Then
                                Err_.Close()
                                Err_ = Nothing
                            End If
                            BoolOK = GGlobal.WMDB.ExecuteQueryWithResultNoNbr(SQLstring, Err_)
                            If BoolOK Then
                                ' The WHERE clause fixes every grouped column, so the GROUP BY
                                ' yields at most one group, and its Diff is read from the current
                                ' row.
                                SubSumParam.SQLToVB(Err_.rdoColumns("Diff"))

                                Diff = CDbl(SubSumParam.Value)
                                ' A zero difference leaves the row unchanged. For example, with
                                ' Col3Signed = 100 and a summed Col3Diff of -0.5, Col3 becomes
                                ' 99.5. With ELFAbs and Col3Signed = -100, it becomes Abs(-100.5)
                                ' = 100.5.
                                If Diff <> 0 Then
                                    ' The per-record trace is written only for admin cashiers.
                                    If GGlobal.GGEXPI.Cashier.IsAdmin Then
                                        Call Export.Trace(GGlobal.MMessage.FindMessage(33, 17) & " Enreg " & CurrentSort.rdoColumns("InternalRef").Value & " : " & CurrentSort.rdoColumns("Col" & ColNumInFields).Value & "->" & CurrentSort.rdoColumns("Col" & ColNumInFields & "Signed").Value & IIf(Diff > 0, "+", "") & SubSumParam.Value)
                                    End If
                                    SQLstring = "UPDATE Sort"
                                    SQLstring = SQLstring & " SET Col" & ColNumInFields & "="

                                    If BalancingLine.ColExpList.Item(ColNumInFields).LateFunction = GDeclaration.ELateFunction.ELFAbs Then
                                        SQLstring = SQLstring & "Abs(Col" & ColNumInFields & "Signed+" & SubSumParam.VBtoSQL & ")"
                                    Else
                                        SQLstring = SQLstring & "Col" & ColNumInFields & "Signed+" & SubSumParam.VBtoSQL
                                    End If

                                    SQLstring = SQLstring & " WHERE InternalRef=" & CurrentSort.rdoColumns("InternalRef").Value
                                    BoolOK = GGlobal.WMDB.ExecuteQuery(SQLstring)
                                    ' A failed update leaves the column loop, and the outer loop
                                    ' then ends because BoolOK is False.
                                    If BoolOK = False Then
                                        Exit For
                                    End If
                                End If
                            End If
                        End If

                    Next ColNumInFields
                    CurrentSort.MoveNext()
                Loop
            End If
        End If
        ' Only the last sub-sum result is still open at this point, because each earlier one is
        ' closed before Err_ is reassigned.
        If Not Err_ Is Nothing Then Err_.Close()
        If Not CurrentSort Is Nothing Then CurrentSort.Close()

        BalanceExport = BoolOK

    End Function
    ''' <summary>
    ''' Walks every table exp of the export. The first one whose line has at least one balancing col
    ''' exp supplies BalancingLine. Later table exps are still visited but no longer searched.
    ''' </summary>
    Public Function GetBalancingLineFromExport(ByRef Export As GExport, ByRef BalancingLine As GLine) As Boolean

        Dim TableExp As GTableExp

        TableExp = New GTableExp

        Dim Line As GLine

        ' A single GLine instance is reused for every lookup. Once it is assigned to
        ' BalancingLine, the search stops, so it is not reloaded.
        Line = New GLine

        Dim BoolFind As Boolean
        Dim Valid As Boolean
        Dim CountBalancingColExp As Integer
        Dim I As Short

        ' Reset first so the caller sees Nothing when no balancing line exists.
        BalancingLine = Nothing
        Valid = True

        BoolFind = Export.FindFirstTableExp(TableExp)

        Do While BoolFind

            If BalancingLine Is Nothing And (TableExp.Line_Code.Value <> "") Then

                Valid = Line.Find(TableExp.CompanyCode, TableExp.Line_Code)

                If Valid Then
                    Valid = GGlobal.MColExp.CountBalancingColExpFromLine(Line, CountBalancingColExp)
                End If

                ' The count check avoids loading all col exps for lines that have no balancing
                ' column.
                If Valid And (CountBalancingColExp > 0) Then

                    Valid = Line.GetAllColExp()
                    For I = 1 To Line.ColExpList.Count
                        If GGlobal.MColExp.IsBalancingColExp(Line.ColExpList(I)) Then
                            BalancingLine = Line
                            Exit For
                        End If
                    Next
                End If
            End If
            BoolFind = Export.FindNextTableExp(TableExp)
        Loop
        ' The result reflects the last line that was checked, not the whole list (True when no table exp has a line).
        GetBalancingLineFromExport = Valid
    End Function
End Class
