' Stores batch definitions in the Batch table and their export links in BatchExport, runs a batch,
' and works out the default dates a batch runs over. Each write method can open and close its own
' transaction or join the caller's. Run sets the public fields RunningBatch, StartRunDate and
' NumCounterList for the length of one run, then clears them together with StartDate and EndDate.
' It writes trace, batch and summary files into a timestamped archive folder and runs each linked
' export in turn. RunNotAutomatic fills StartDate and EndDate through SetDefaultRunningDates
' before the run. The FindFirst/FindNext pairs keep their open result sets in fields between
' calls.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData
Imports Microsoft.VisualBasic.Compatibility

Friend Class GMBatch
	
    ''' <summary>
    ''' The batch being run, set at the start of Run and cleared to Nothing when Run returns.
    ''' </summary>
    Public RunningBatch As GBatch
    ''' <summary>
    ''' Set to 1 at the start of every Run.
    ''' </summary>
    Public BatchLineNumber As Integer
    Public StartDate As GBDate
    Public EndDate As GBDate
	''' <summary>
	''' The start time of the current run; it is the same GBDate object as Run's local startRun.
	''' </summary>
	Public StartRunDate As GBDate
    ''' <summary>
    ''' A new, empty collection is created at the start of every Run. SaveNumCounters writes back
    ''' whatever it holds once all exports have succeeded.
    ''' </summary>
    Public NumCounterList As GCollectionGNumCounter
	
    ''' <summary>
    ''' CloseAllResults closes this field. Find declares its own local of the same name, so Find
    ''' does not use this field.
    ''' </summary>
    Dim result As GMDBResultSet

    Private Enum EGMBatch
        EBatchNotFound
    End Enum
	
	''' <summary>
	''' Builds the shared column list, every column prefixed with the B alias. Find and both
	''' FindFirst queries use it, and InitWithResult reads these columns by name, so a column added
	''' there must also be added here. The prefix matters in the BatchExport join, where CompanyCode
	''' exists in both tables.
	''' </summary>
	Private Function GetFieldList() As String
        Dim ret As String
        ret = "B.CompanyCode,B.Code,B.Label,B.BatchPath,B.BatchPathLine,B.AppendFile"
        ret = ret & ",B.AllowAutomatic,B.TraceLevel,B.ArchivePath,B.LastEndDate,B.DefaultStartDate,B.DefaultStartDateOffset,B.DefaultEndDate, B.DefaultEndDateOffset, B.ShellCmd,B.CultureName,B.EncodingMode"
        GetFieldList = ret
	End Function
	
	''' <summary>
	''' Inserts one Batch row. When GCommit is True the method opens its own transaction and passes
	''' the outcome to EndTransaction. When it is False the insert runs inside whatever transaction
	''' the caller holds. If BeginTransaction fails, no SQL runs and False is returned.
	''' </summary>
	Public Function AddNew(ByVal Batch As GBatch, ByVal GCommit As Boolean) As Boolean
        Dim ret As Boolean
        Dim sqlstr As String
        ret = True
		
		If GCommit Then
            ret = GGlobal.MDB.BeginTransaction
		End If
		
		If ret Then
            ' The column list and the VALUES list must stay in the same order. The four
            ' default-date columns are listed start, end, start offset, end offset in both places.
            sqlstr = "INSERT INTO Batch (CompanyCode,Code,Label,BatchPath,BatchPathLine,AppendFile"
            sqlstr = sqlstr & ",AllowAutomatic,TraceLevel,ArchivePath,LastEndDate"
            sqlstr = sqlstr & ",DefaultStartDate,DefaultEndDate,DefaultStartDateOffset,DefaultEndDateOffset,ShellCmd,CultureName,EncodingMode)"
            sqlstr = sqlstr & " VALUES(" & Batch.CompanyCode.VBtoSQL
            sqlstr = sqlstr & "," & Batch.Code.VBtoSQL
            sqlstr = sqlstr & "," & Batch.Label.VBtoSQL
            sqlstr = sqlstr & "," & Batch.BatchPath.VBtoSQL
            sqlstr = sqlstr & "," & Batch.BatchPathLine.VBtoSQL
            ' The two Boolean flags and LastEndDate are converted using the database's BaseType.
            ' Enum and numeric fields such as TraceLevel are concatenated as their numeric value.
            sqlstr = sqlstr & "," & Batch.AppendFile.VBtoSQL(GGlobal.MDB.BaseType)
            sqlstr = sqlstr & "," & Batch.AllowAutomatic.VBtoSQL(GGlobal.MDB.BaseType)
            sqlstr = sqlstr & "," & Batch.TraceLevel
            sqlstr = sqlstr & "," & Batch.ArchivePath.VBtoSQL
            sqlstr = sqlstr & "," & Batch.LastEndDate.DateVBtoSQL(GGlobal.MDB.BaseType)
            sqlstr = sqlstr & "," & Batch.DefaultStartDate
            sqlstr = sqlstr & "," & Batch.DefaultEndDate
            sqlstr = sqlstr & "," & Batch.DefaultStartDateOffset
            sqlstr = sqlstr & "," & Batch.DefaultEndDateOffset
            sqlstr = sqlstr & "," & Batch.ShellCmd.VBtoSQL
            sqlstr = sqlstr & "," & Batch.CultureName.VBtoSQL
            sqlstr = sqlstr & "," & Batch.EncodingMode

			sqlstr = sqlstr & ")"
			
            ret = GGlobal.MDB.ExecuteQuery(sqlstr)
		End If
		
		If GCommit Then
            GGlobal.MDB.EndTransaction(ret)
		End If
		
        AddNew = ret
	End Function
	
	''' <summary>
	''' Removes the batch's export links and then the Batch row itself. Both statements share the
	''' one transaction opened here, because the unlink call is made with GCommit False. If
	''' unlinking fails, the Batch row is not deleted.
	''' </summary>
	Public Function Delete(ByVal Batch As GBatch, ByVal GCommit As Boolean) As Boolean
        Dim ret As Boolean
        Dim sqlstr As String
		ret = True
		
		If GCommit Then
            ret = GGlobal.MDB.BeginTransaction
		End If
		
		If ret Then
			ret = UnlinkAllExportFromBatch(Batch, FALSE)
		End If
		
		If ret Then
			sqlstr = "DELETE FROM Batch WHERE Code" & Batch.Code.VBtoSQLEgal
			sqlstr = sqlstr & " AND CompanyCode" & Batch.CompanyCode.VBtoSQLEgal
			
            ret = GGlobal.MDB.ExecuteQuery(sqlstr)
		End If
		
		If GCommit Then
            GGlobal.MDB.EndTransaction(ret)
		End If
		
		Delete = ret
	End Function

    ''' <summary>
    ''' Adds one BatchExport row linking the batch to an export. NumOrder is stored as given to set
    ''' that export's position within the batch.
    ''' </summary>
    Public Function LinkExportToBatch(ByVal Batch As GBatch, ByVal Export_Code As GBString, ByVal NumOrder As Short, ByVal GCommit As Boolean) As Boolean
        Dim ret As Boolean
        Dim sqlstr As String
        ret = True

        If GCommit Then
            ret = GGlobal.MDB.BeginTransaction
        End If

        If ret Then
            sqlstr = "INSERT INTO BatchExport (CompanyCode,Batch_Code,Export_Code,NumOrder)"
            sqlstr = sqlstr & "VALUES (" & Batch.CompanyCode.VBtoSQL & "," & Batch.Code.VBtoSQL
            sqlstr = sqlstr & "," & Export_Code.VBtoSQL & "," & NumOrder & ")"
            ret = GGlobal.MDB.ExecuteQuery(sqlstr)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ret)
        End If

        LinkExportToBatch = ret
    End Function
	
    ''' <summary>
    ''' Sets BatchPathLine to NULL on every batch of the line's company that points at the line;
    ''' those batches stay in the table. Use this before a line is removed.
    ''' </summary>
    Public Function UnlinkAllBatchFromLine(ByVal Line As GLine, ByVal GCommit As Boolean) As Boolean
        Dim ret As Boolean
        Dim sqlstr As String
        ret = True

        If GCommit Then
            ret = GGlobal.MDB.BeginTransaction()
        End If

        If ret Then
            sqlstr = "UPDATE Batch SET BatchPathLine=NULL"
            sqlstr = sqlstr & " WHERE CompanyCode" & Line.CompanyCode.VBtoSQLEgal
            sqlstr = sqlstr & " AND BatchPathLine" & Line.Code.VBtoSQLEgal
            ret = GGlobal.MDB.ExecuteQuery(sqlstr)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ret)
        End If

        UnlinkAllBatchFromLine = ret
    End Function
    ''' <summary>
    ''' Deletes every BatchExport row for the batch's company and code. Delete calls it with GCommit
    ''' False so that it joins Delete's transaction.
    ''' </summary>
    Public Function UnlinkAllExportFromBatch(ByVal Batch As GBatch, ByVal GCommit As Boolean) As Boolean
        Dim ret As Boolean
        Dim sqlstr As String
        ret = True

        If GCommit Then
            ret = GGlobal.MDB.BeginTransaction()
        End If

        If ret Then
            sqlstr = "DELETE FROM BatchExport WHERE CompanyCode" & Batch.CompanyCode.VBtoSQLEgal
            sqlstr = sqlstr & " AND Batch_Code" & Batch.Code.VBtoSQLEgal
            ret = GGlobal.MDB.ExecuteQuery(sqlstr)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(ret)
        End If

        UnlinkAllExportFromBatch = ret
    End Function

    ''' <summary>
    ''' Loads one batch by company and code into the caller's Batch. It succeeds only when exactly
    ''' one row matches. Zero rows, several rows or a failed query all record message 8, with the
    ''' code, as an error, and return False. The result set is closed on every path before
    ''' returning.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Batch As GBatch) As Boolean
        Dim ret As Boolean
        Dim rowCount As Integer
        Dim sqlstr As String
        Dim result As GMDBResultSet = Nothing

        sqlstr = "SELECT " & GetFieldList()
        sqlstr = sqlstr & " FROM Batch as B"
        sqlstr = sqlstr & " WHERE B.Code" & Code.VBtoSQLEgal
        sqlstr = sqlstr & " AND B.CompanyCode" & CompanyCode.VBtoSQLEgal

        ret = GGlobal.MDB.ExecuteQueryWithResult(sqlstr, result, rowCount)
        ret = ret And (rowCount = 1)
        If ret Then
            Call InitWithResult(result, Batch)
        Else
            Call GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, 8, 0, GBasic.GDeclaration.EErrorLevel.ELError, "GMBatch", "Find", Code.Value, "", 0, "")
        End If
        If Not result Is Nothing Then result.Close()

        Find = ret
    End Function
	
    ''' <summary>
    ''' Kept open between FindFirstBatchUsingLine and FindNextBatchUsingLine. A second FindFirst
    ''' call replaces it, so two iterations over lines cannot be nested.
    ''' </summary>
    Dim ResultUsingLine As GMDBResultSet
    ''' <summary>
    ''' Starts an iteration, ordered by code, over the batches whose BatchPathLine is this line. On
    ''' True, Batch holds the first row and the result set stays open for FindNextBatchUsingLine.
    ''' When no row matches, the set is closed and False is returned.
    ''' </summary>
    Public Function FindFirstBatchUsingLine(ByVal Line As GLine, ByRef Batch As GBatch) As Boolean
        Dim ret As Boolean
        Dim rowCount As Integer
        Dim sqlstr As String

        ret = True


        sqlstr = "SELECT " & GetFieldList()
        sqlstr = sqlstr & " FROM Batch as B"
        sqlstr = sqlstr & " WHERE B.CompanyCode" & Line.CompanyCode.VBtoSQLEgal
        sqlstr = sqlstr & " AND B.BatchPathLine" & Line.Code.VBtoSQLEgal
        sqlstr = sqlstr & " ORDER BY B.Code"

        ret = GGlobal.MDB.ExecuteQueryWithResult(sqlstr, ResultUsingLine, rowCount)
        If ret Then
            If rowCount <> 0 Then
                Call InitWithResult(ResultUsingLine, Batch)
            Else
                ResultUsingLine.Close()
                ret = False
            End If
        End If

        FindFirstBatchUsingLine = ret
    End Function
    ''' <summary>
    ''' Valid only after FindFirstBatchUsingLine has returned True. It advances the shared result
    ''' set and returns False once the rows run out.
    ''' </summary>
    Public Function FindNextBatchUsingLine(ByRef Batch As GBatch) As Boolean
        Dim ret As Boolean
        ret = FindNextBatchInResult(ResultUsingLine, Batch)
        FindNextBatchUsingLine = ret
    End Function
	
    ''' <summary>
    ''' Kept separate from ResultUsingLine, so an iteration over batches by export can run while one
    ''' over batches by line is in progress.
    ''' </summary>
    Dim ResultUsingExport As GMDBResultSet
    ''' <summary>
    ''' Starts an ordered iteration over the batches linked to an export through BatchExport. The
    ''' join matches on both Batch_Code and CompanyCode, so a batch code reused by another company
    ''' is not picked up.
    ''' </summary>
    Public Function FindFirstBatchUsingExport(ByVal Export As GExport, ByRef Batch As GBatch) As Boolean
        Dim ret As Boolean
        Dim rowCount As Integer
        Dim sqlstr As String

        ret = True

        sqlstr = "SELECT " & GetFieldList()
        sqlstr = sqlstr & " FROM Batch as B, BatchExport as BE"
        sqlstr = sqlstr & " WHERE BE.CompanyCode" & Export.CompanyCode.VBtoSQLEgal
        sqlstr = sqlstr & " AND BE.Export_Code" & Export.Code.VBtoSQLEgal
        sqlstr = sqlstr & " AND BE.Batch_Code=B.Code"
        sqlstr = sqlstr & " AND BE.CompanyCode=B.CompanyCode"
        sqlstr = sqlstr & " ORDER BY B.Code"

        ret = GGlobal.MDB.ExecuteQueryWithResult(sqlstr, ResultUsingExport, rowCount)
        If ret Then
            If rowCount <> 0 Then
                Call InitWithResult(ResultUsingExport, Batch)
            Else
                ResultUsingExport.Close()
                ret = False
            End If
        End If

        FindFirstBatchUsingExport = ret
    End Function
    ''' <summary>
    ''' Valid only after FindFirstBatchUsingExport has returned True. It continues that iteration.
    ''' </summary>
    Public Function FindNextBatchUsingExport(ByRef Batch As GBatch) As Boolean
        Dim ret As Boolean
        ret = FindNextBatchInResult(ResultUsingExport, Batch)
        FindNextBatchUsingExport = ret
    End Function

    ''' <summary>
    ''' Moves to the next row. At end of data it closes the set and returns False; otherwise it
    ''' loads the row into Batch. A caller that stops before EOF leaves the set open until
    ''' CloseAllResults.
    ''' </summary>
    Private Function FindNextBatchInResult(ByRef result As GMDBResultSet, ByRef Batch As GBatch) As Boolean
        Dim ret As Boolean

        ret = True

        result.MoveNext()

        If result.EOF Then
            result.Close()
            ret = False
        End If

        If ret Then
            Call InitWithResult(result, Batch)
        End If

        FindNextBatchInResult = ret
    End Function
	
	''' <summary>
	''' Rewrites every column except Code and CompanyCode, which form the WHERE key. A batch's code
	''' therefore cannot be changed through this method.
	''' </summary>
	Public Function Update(ByVal Batch As GBatch, ByVal GCommit As Boolean) As Boolean
        Dim ret As Boolean
        Dim sqlstr As String
        ret = True

        If GCommit Then
            ret = GGlobal.MDB.BeginTransaction
        End If

        If ret Then
            sqlstr = "UPDATE Batch SET Label=" & Batch.Label.VBtoSQL
            sqlstr = sqlstr & ",AppendFile=" & Batch.AppendFile.VBtoSQL(GGlobal.MDB.BaseType)
            sqlstr = sqlstr & ",BatchPath=" & Batch.BatchPath.VBtoSQL
            sqlstr = sqlstr & ",BatchPathLine=" & Batch.BatchPathLine.VBtoSQL
            sqlstr = sqlstr & ",AllowAutomatic=" & Batch.AllowAutomatic.VBtoSQL(GGlobal.MDB.BaseType)
            sqlstr = sqlstr & ",TraceLevel=" & Batch.TraceLevel
            sqlstr = sqlstr & ",ArchivePath=" & Batch.ArchivePath.VBtoSQL
            sqlstr = sqlstr & ",LastEndDate=" & Batch.LastEndDate.DateVBtoSQL(GGlobal.MDB.BaseType)
            sqlstr = sqlstr & ",DefaultStartDate=" & Batch.DefaultStartDate
            sqlstr = sqlstr & ",DefaultEndDate=" & Batch.DefaultEndDate
            sqlstr = sqlstr & ",DefaultStartDateOffset=" & Batch.DefaultStartDateOffset
            sqlstr = sqlstr & ",DefaultEndDateOffset=" & Batch.DefaultEndDateOffset
            sqlstr = sqlstr & ",ShellCmd=" & Batch.ShellCmd.VBtoSQL
            sqlstr = sqlstr & ",CultureName=" & Batch.CultureName.VBtoSQL
            sqlstr = sqlstr & ",EncodingMode=" & Batch.EncodingMode
            sqlstr = sqlstr & " WHERE Code" & Batch.Code.VBtoSQLEgal
            sqlstr = sqlstr & " AND CompanyCode" & Batch.CompanyCode.VBtoSQLEgal
            ret = GGlobal.MDB.ExecuteQuery(sqlstr)

        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(ret)
        End If

        Update = ret
    End Function
	
	''' <summary>
	''' On Error Resume Next lets each Close run even when an earlier result set is Nothing or
	''' already closed.
	''' </summary>
	Public Sub CloseAllResults()
		
		On Error Resume Next
        result.Close()
        ResultUsingLine.Close()
        ResultUsingExport.Close()
	End Sub
	
    ''' <summary>
    ''' Copies the current row into Batch. String and date fields go through SQLToVB, the two flags
    ''' are assigned straight to Value, and the enum columns are cast from their stored numbers.
    ''' </summary>
    Private Sub InitWithResult(ByRef result As GMDBResultSet, ByRef Batch As GBatch)
        Batch.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        Batch.Code.SQLToVB(result.rdoColumns("Code").Value)
        Batch.Label.SQLToVB(result.rdoColumns("Label").Value)
        Batch.BatchPathLine.SQLToVB(result.rdoColumns("BatchPathLine").Value)
        Batch.BatchPath.SQLToVB(result.rdoColumns("BatchPath").Value)
        Batch.AppendFile.Value = result.rdoColumns("AppendFile").Value
        Batch.AllowAutomatic.Value = result.rdoColumns("AllowAutomatic").Value
        Batch.ArchivePath.SQLToVB(result.rdoColumns("ArchivePath").Value)
        Batch.TraceLevel = CType(result.rdoColumns("TraceLevel").Value, GDeclaration.ETraceLevel)
        Batch.LastEndDate.SQLToVB(result.rdoColumns("LastEndDate").Value)
        Batch.DefaultStartDate = CType(result.rdoColumns("DefaultStartDate").Value, GDeclaration.EDefaultRunningDate)
        Batch.DefaultEndDate = CType(result.rdoColumns("DefaultEndDate").Value, GDeclaration.EDefaultRunningDate)
        Batch.DefaultStartDateOffset = result.rdoColumns("DefaultStartDateOffset").Value
        Batch.DefaultEndDateOffset = result.rdoColumns("DefaultEndDateOffset").Value
        Batch.ShellCmd.SQLToVB(result.rdoColumns("ShellCmd").Value)
        Batch.CultureName.SQLToVB(result.rdoColumns("CultureName").Value)
        Batch.EncodingMode = CType(result.rdoColumns("EncodingMode").Value, GDeclaration.EEncodingMode)
    End Sub
    ''' <summary>
    ''' Expects the 14-character stamp from DateToDir: yyyyMMddHHmmss becomes the date in the current
    ''' culture's short form (the form DateToDir reads back), Separator, HH:mm:ss.
    ''' </summary>
    Public Function DirToDate(ByRef s As String, ByRef Separator As String) As String
        Dim Ret As String
        Ret = DateSerial(Left(s, 4), Mid(s, 5, 2), Mid(s, 7, 2)).ToShortDateString() & Separator & Mid(s, 9, 2) & ":" & Mid(s, 11, 2) & ":" & Right(s, 2)
        DirToDate = Ret
    End Function
    ''' <summary>
    ''' VB6.Format reads s as a date and writes it out as a 14-digit stamp. The mm after yyyy is the
    ''' month, and the mm after hh is the minutes. Run passes DateTimeFormatString here, so s must
    ''' be in a form the current culture can parse.
    ''' </summary>
    Public Function DateToDir(ByRef s As String) As String
        Dim Ret As String
        Ret = VB6.Format(s, "yyyymmddhhmmss")
        DateToDir = Ret
    End Function
    ''' <summary>
    ''' directory must be the 14-character stamp alone. A folder name that still carries the Code-
    ''' prefix built in Run would shift every field DirToDate cuts out.
    ''' </summary>
    Public Function GetArchiveTitle(ByRef Batch As GBatch, ByRef directory As String) As String
        Dim Ret As String
        Ret = Batch.Label.Value & " " & Me.DirToDate(directory, "-")
        GetArchiveTitle = Ret
    End Function
    ''' <summary>
    ''' Writes the summary block: the header, the run mode, the cashier code (only in non-automatic
    ''' runs with a cashier set), the start and end dates when they are set, the start, end and
    ''' duration lines, then the status, with ErrMessage added on failure.
    ''' </summary>
    Private Sub WriteSummary(ByRef Batch As GBatch, ByRef startRun As GBDate, ByRef endRun As GBDate, ByRef success As Boolean)
        Dim slen As String
        Dim start As String
        Dim fin As String
        Dim sHeaderAndToto As String = ""
        Dim iLenHeaderAndTotoGreater As Short

        GGlobal.SummaryFile.WriteLine_Renamed((GGlobal.MMessage.FindMessage(34, 0)))
        GGlobal.SummaryFile.WriteLine_Renamed(" " & (GGlobal.MMessage.FindMessage(34, 1)) & " " & CStr(IIf(GGlobal.Automatic, (GGlobal.MMessage.FindMessage(34, 2)), (GGlobal.MMessage.FindMessage(34, 3)))))
        If Not GGlobal.Automatic And GGlobal.GGEXPI.Cashier IsNot Nothing Then
            GGlobal.SummaryFile.WriteLine_Renamed(" " & (GGlobal.MMessage.FindMessage(34, 4)) & " " & GGlobal.GGEXPI.Cashier.Code.Value)
        End If
        If Not StartDate Is Nothing Then
            sHeaderAndToto = " " & (GGlobal.MMessage.FindMessage(34, 5)) & " " & StartDate.DateFormatString
        End If
        If Not EndDate Is Nothing Then
            sHeaderAndToto = sHeaderAndToto & " " & (GGlobal.MMessage.FindMessage(34, 6)) & " " & EndDate.DateFormatString
        End If
        If sHeaderAndToto <> "" Then
            GGlobal.SummaryFile.WriteLine_Renamed(sHeaderAndToto)
        End If

        start = GGlobal.MMessage.FindMessage(34, 7)
        fin = GGlobal.MMessage.FindMessage(34, 8)
        slen = GGlobal.MMessage.FindMessage(34, 12)

        ' iLenHeaderAndTotoGreater is the length of the longest of the start, end and duration
        ' labels. Each of the three lines passes it to Tabul.
        iLenHeaderAndTotoGreater = IIf(Len(start) > Len(fin), Len(start), Len(fin))
        iLenHeaderAndTotoGreater = IIf(Len(slen) > iLenHeaderAndTotoGreater, Len(slen), iLenHeaderAndTotoGreater)

        GGlobal.SummaryFile.WriteLine_Renamed(" " & GBasicGBGlobal_definst.GB.Tabul(start, iLenHeaderAndTotoGreater) & " : " & startRun.DateTimeFormatString)
        GGlobal.SummaryFile.WriteLine_Renamed(" " & GBasicGBGlobal_definst.GB.Tabul(fin, iLenHeaderAndTotoGreater) & " : " & endRun.DateTimeFormatString)
        ' The difference of the two OLE dates is a number of days, formatted as a time. For
        ' example, 0.0625 days is shown as 01:30:00.
        GGlobal.SummaryFile.WriteLine_Renamed(" " & GBasicGBGlobal_definst.GB.Tabul(slen, iLenHeaderAndTotoGreater) & " : " & VB6.Format(endRun.Value.ToOADate - startRun.Value.ToOADate, "hh:nn:ss"))
		
        sHeaderAndToto = GGlobal.MMessage.FindMessage(34, 9)
        If success Then
            GGlobal.SummaryFile.WriteLine_Renamed(" " & sHeaderAndToto & " " & (GGlobal.MMessage.FindMessage(34, 10)))
        Else
            GGlobal.SummaryFile.WriteLine_Renamed(" " & sHeaderAndToto & " " & (GGlobal.MMessage.FindMessage(34, 11)))
            GGlobal.SummaryFile.WriteLine_Renamed(" " & GGlobal.ErrMessage)
        End If
    End Sub
	
	'UPGRADE_NOTE: Result was upgraded to Result_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
	Public Function Run(ByRef Batch As GBatch) As Boolean
        Dim xplo As GExport = New GExport
        Dim Exist, Result_Renamed As Boolean
        Dim troiscent7 As String
        Dim startRun As GBDate = New GBDate
        Dim endRun As GBDate = New GBDate
        Dim path As String = ""
        Dim targetfile As GBasicFile = New GBasicFile
        Dim d As GDrive = New GDrive
        Dim targetFilename As String = ""
        Dim batchpath As String = ""

        ' MLine.InternalRef is reset to 0 before any export runs.
        GGlobal.MLine.InternalRef = 0

        RunningBatch = Batch
        StartRunDate = startRun
        ' A fresh collection, so no counters from an earlier run are saved again.
        NumCounterList = New GCollectionGNumCounter

        startRun.Value = Now
        BatchLineNumber = 1
        Result_Renamed = True
        frmWorking.DefInstance.DisplayStatus(GGlobal.MMessage.FindMessage(33, 0) & "...")
        troiscent7 = Batch.ArchivePath.Value & "\" & Batch.Code.Value & "-" & Me.DateToDir(startRun.DateTimeFormatString())
        ' The trace file is set up with the batch's encoding and trace level before the archive
        ' folder is created.
        Call GGlobal.TraceFile.Init(troiscent7 & "\Trace.txt", GDeclaration.EFileType.EFTTrace, Batch.EncodingMode, Batch.TraceLevel)
        If Result_Renamed Then
            Result_Renamed = GBasicGBGlobal_definst.GB.MakeDirectory(troiscent7)
        End If
        frmWorking.DefInstance.DisplayStatus("")
        ' If the archive folder cannot be made, the run ends here. The shared fields are cleared
        ' and no batch or summary file is set up, so no summary is written.
        If Not Result_Renamed Then
            GBasicGBGlobal_definst.GB.Error.Level = GBasic.GDeclaration.EErrorLevel.ELError
            Batch.Trace((GGlobal.ErrMessage))
            StartDate = Nothing
            EndDate = Nothing
            StartRunDate = Nothing
            RunningBatch = Nothing
            NumCounterList = Nothing
            Run = False
            Exit Function
        End If
        Call GGlobal.BatchFile.Init(troiscent7 & "\Batch.txt", GDeclaration.EFileType.EFTBatch, Batch.EncodingMode)
        Call GGlobal.SummaryFile.Init(troiscent7 & "\Summary.txt", GDeclaration.EFileType.EFTSummary, Batch.EncodingMode)

        Batch.Trace((GGlobal.MMessage.FindMessage(33, 1)))

        If Result_Renamed Then
            If Batch.AppendFile.Value Then
                Batch.Trace((GGlobal.MMessage.FindMessage(33, 2)))
                GBasicGBGlobal_definst.GB.AnalyzePath(Batch.BatchPath.Value, path, targetFilename)
                Result_Renamed = GBasicGBGlobal_definst.GB.DirIsAccessible(path, True)
                If Result_Renamed Then
                    ' An existing target file is copied into the archive as Batch.txt, so export
                    ' output is added after its earlier content. When no file exists yet, an empty
                    ' one is created.
                    If GBasicGBGlobal_definst.GB.ExistFile(Batch.BatchPath.Value, True) <> "" Then
                        Batch.Trace((GGlobal.MMessage.FindMessage(33, 3)))
                        Result_Renamed = GBasicGBGlobal_definst.GB.CopyFile(Batch.BatchPath.Value, troiscent7 & "\Batch.txt", True)
                    Else
                        Result_Renamed = GGlobal.BatchFile.CreateEmptyFile()
                    End If
                End If
                If Not Result_Renamed Then
                    GGlobal.GGEXPI.Error.Level = GBasic.GDeclaration.EErrorLevel.ELError
                End If
            Else
                Result_Renamed = GGlobal.BatchFile.CreateEmptyFile()
            End If
        End If

        If Result_Renamed Then
            xplo.NumOrder = 0
            ' Exports come back from Batch.FindFirstExport and FindNextExport one at a time.
            ' RunningExport is set before each Run so the export code can reach it.
            Exist = Batch.FindFirstExport(xplo)
            While Exist
                GGlobal.MExport.RunningExport = xplo
                xplo.NumOrder = xplo.NumOrder + 1
                Result_Renamed = xplo.Run
                If Not Result_Renamed Then
                    ' On the first failed export its open result sets are closed and the loop
                    ' stops, so later exports are not run.
                    GGlobal.MExport.CloseAllResults()
                    Exit While
                End If
                Exist = Batch.FindNextExport(xplo)
            End While
            If Result_Renamed Then
                ' Counters are saved only after every export has succeeded.
                Result_Renamed = SaveNumCounters()
            End If
        End If
        If Result_Renamed And Batch.ShellCmd.Value <> "" Then
            Result_Renamed = ExecuteShellCmd(Batch, troiscent7)
        End If

        If Result_Renamed Then
            ' GetBatchPath gives the final file location: from the line when BatchPathLine is set,
            ' otherwise BatchPath itself. An empty path means Batch.txt stays only in the archive.
            Result_Renamed = GetBatchPath(Batch, batchpath)
        End If
        If Result_Renamed Then
            If batchpath <> "" Then
                Batch.Trace(GGlobal.MMessage.FindMessage(33, 4))
                targetfile.Path = batchpath
                ' The target folder is created if needed before the archive's Batch.txt is copied
                ' over the target file.
                GBasicGBGlobal_definst.GB.MakeDirectory(targetfile.GetDirPath())
                If Result_Renamed Then
                    Result_Renamed = GBasicGBGlobal_definst.GB.CopyFile(troiscent7 & "\Batch.txt", batchpath, True)
                End If
                If Not Result_Renamed Then
                    GGlobal.GGEXPI.Error.Level = GBasic.GDeclaration.EErrorLevel.ELError
                End If
            End If
        End If

        ' LastEndDate moves forward only on success and only when an end date was set for this
        ' run. Runs without dates leave it unchanged. The Update call commits on its own.
        If Result_Renamed And GGlobal.MBatch.EndDate IsNot Nothing Then
            Batch.LastEndDate.Value = GGlobal.MBatch.EndDate.Value
            Result_Renamed = Batch.Update(True)
        End If

        If Not Result_Renamed Then
            Batch.Trace(GGlobal.ErrMessage)
        End If
		
        ' The summary is written for every run that got its archive folder, whether it succeeded
        ' or failed.
        endRun.Value = Now
        Call Me.WriteSummary(Batch, startRun, endRun, Result_Renamed)

        Batch.Trace(GGlobal.MMessage.FindMessage(33, 5))
        'UPGRADE_NOTE: Object RunningBatch may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        StartDate = Nothing
        EndDate = Nothing
        StartRunDate = Nothing
        RunningBatch = Nothing
        NumCounterList = Nothing
        GGlobal.MExport.RunningExport = Nothing
        Run = Result_Renamed
    End Function
	
	
	''' <summary>
	''' Interactive entry point. When the batch needs dates, it creates StartDate and EndDate, fills
	''' them with defaults, and shows frmDates, which shares the canceled flag. If the dialog was
	''' not canceled, frmWorking is shown with the batch. On cancel the dates are cleared. Returns
	''' True unless the dialog was canceled.
	''' </summary>
	Public Function RunNotAutomatic(ByRef Batch As GBatch) As Boolean
        Dim canceled As GBBoolean = New GBBoolean
        Dim F As frmDates = New frmDates
        canceled.Value = False
        If Batch.NeedDates Then
            GGlobal.MBatch.StartDate = New GBDate
            GGlobal.MBatch.EndDate = New GBDate
            GGlobal.MBatch.SetDefaultRunningDates(Batch)
            'UPGRADE_NOTE: Form method frmDates.Init may have changed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
            F.canceled = canceled
            F.ShowDialog()
            System.Windows.Forms.Application.DoEvents()
        End If
        If Not canceled.Value Then
            'UPGRADE_NOTE: Set property frmWorking.batch. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="DC3C49DF-D3A0-4FD4-96B3-0BFE0EA041F1"'
            frmWorking.DefInstance.Batch = Batch
            frmWorking.DefInstance.ShowDialog()
        Else
            GGlobal.MBatch.StartDate = Nothing
            GGlobal.MBatch.EndDate = Nothing
        End If
        RunNotAutomatic = Not canceled.Value
    End Function
    ''' <summary>
    ''' Replaces %File in the command with the full path of the archive's Batch.txt, then starts it
    ''' with Shell. Shell returns once the process has started, so success here means only that it
    ''' launched. On a launch error the command text and error number are recorded.
    ''' </summary>
    Private Function ExecuteShellCmd(ByRef Batch As GBatch, ByRef PathArchive As String) As Boolean
        Dim s As GBString
        On Error GoTo SetErrMsg
        s = New GBString
        s.Value = Batch.ShellCmd.Value
        s.Replace("%File", PathArchive & "\Batch.txt")
        'UPGRADE_WARNING: Couldn't resolve default property of object Shell(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Shell(s.Value, AppWinStyle.NormalFocus)
        ExecuteShellCmd = True
        Exit Function
SetErrMsg:
        ExecuteShellCmd = False
        GGlobal.GGEXPI.Error.InitWithString(Err.Description, GBasic.GDeclaration.EErrorLevel.ELError, "GMBatch", "ExecuteShellCmd", "[" & s.Value & "]", Err.Description, Err.Number, "")
    End Function
    ''' <summary>
    ''' StartDate and EndDate must already be objects. The end date is worked out first, because
    ''' EDRDEndDateMinusOffset counts back from it. For example, an offset of 7 gives a start date 7
    ''' days before the end date.
    ''' </summary>
    Public Sub SetDefaultRunningDates(ByVal Batch As GBatch)
        EndDate.Value = GetDefaultRunningDate(Batch.DefaultEndDate, Batch.DefaultEndDateOffset, Batch.LastEndDate)

        If Batch.DefaultStartDate = GDeclaration.EDefaultRunningDate.EDRDEndDateMinusOffset Then
            StartDate.Value = EndDate.Value.AddDays(-Batch.DefaultStartDateOffset)
        Else
            StartDate.Value = GetDefaultRunningDate(Batch.DefaultStartDate, Batch.DefaultStartDateOffset, Batch.LastEndDate)
        End If
    End Sub
    ''' <summary>
    ''' Turns a default-date choice into a date. Choices based on Now keep the current time of day;
    ''' month boundaries are taken at midnight. EDRDLastEndDatePlusOne gives the day after
    ''' LastEndDate, or Now if no end date was ever stored. Any choice not listed, including
    ''' EDRDEndDateMinusOffset if it is used as an end date, falls back to Now.
    ''' </summary>
    Private Function GetDefaultRunningDate(ByVal DefaultRunningDate As GDeclaration.EDefaultRunningDate, ByVal Offset As Integer, ByVal BatchLastEndDate As GBDate) As Date
        Dim Result As Date
        Select Case DefaultRunningDate
            Case GDeclaration.EDefaultRunningDate.EDRDStartSeason
                Result = GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
            Case GDeclaration.EDefaultRunningDate.EDRDEndSeason
                Result = GDataGDGlobal_definst.GD.GDConfig.EndDate.Value
            Case GDeclaration.EDefaultRunningDate.EDRDStartLastMonth
                Result = FirstDayOfLastMonth(Now)
            Case GDeclaration.EDefaultRunningDate.EDRDLastEndDatePlusOne
                If BatchLastEndDate.DateIsNull Then
                    Result = Now
                Else
                    Result = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, BatchLastEndDate.Value)
                End If
            Case GDeclaration.EDefaultRunningDate.EDRDEndLastMonth
                ' The day before the first of the current month is the last day of the previous
                ' month.
                Result = DateAdd(Microsoft.VisualBasic.DateInterval.Day, -1, FirstDayOfMonth(Now))
            Case GDeclaration.EDefaultRunningDate.EDRDStartMonth
                Result = FirstDayOfMonth(Now)
            Case GDeclaration.EDefaultRunningDate.EDRDEndMonth
                Result = LastDayOfMonth(Now)
            Case GDeclaration.EDefaultRunningDate.EDRDPreviousMonday
                Result = GetPreviousDate(DayOfWeek.Monday)
            Case GDeclaration.EDefaultRunningDate.EDRDPreviousTuesday
                Result = GetPreviousDate(DayOfWeek.Tuesday)
            Case GDeclaration.EDefaultRunningDate.EDRDPreviousWednesday
                Result = GetPreviousDate(DayOfWeek.Wednesday)
            Case GDeclaration.EDefaultRunningDate.EDRDPreviousThursday
                Result = GetPreviousDate(DayOfWeek.Thursday)
            Case GDeclaration.EDefaultRunningDate.EDRDPreviousFriday
                Result = GetPreviousDate(DayOfWeek.Friday)
            Case GDeclaration.EDefaultRunningDate.EDRDPreviousSaturday
                Result = GetPreviousDate(DayOfWeek.Saturday)
            Case GDeclaration.EDefaultRunningDate.EDRDPreviousSunday
                Result = GetPreviousDate(DayOfWeek.Sunday)
            Case GDeclaration.EDefaultRunningDate.EDRDNextMonday
                Result = GetNextDate(DayOfWeek.Monday)
            Case GDeclaration.EDefaultRunningDate.EDRDNextTuesday
                Result = GetNextDate(DayOfWeek.Tuesday)
            Case GDeclaration.EDefaultRunningDate.EDRDNextWednesday
                Result = GetNextDate(DayOfWeek.Wednesday)
            Case GDeclaration.EDefaultRunningDate.EDRDNextThursday
                Result = GetNextDate(DayOfWeek.Thursday)
            Case GDeclaration.EDefaultRunningDate.EDRDNextFriday
                Result = GetNextDate(DayOfWeek.Friday)
            Case GDeclaration.EDefaultRunningDate.EDRDNextSaturday
                Result = GetNextDate(DayOfWeek.Saturday)
            Case GDeclaration.EDefaultRunningDate.EDRDNextSunday
                Result = GetNextDate(DayOfWeek.Sunday)
            Case GDeclaration.EDefaultRunningDate.EDRDTodayMinusOffset
                ' With offset 3 this gives the same time 3 days ago; a negative offset moves
                ' forward.
                Result = (Now).AddDays(0 - Offset)
            Case GDeclaration.EDefaultRunningDate.EDRDTodayPlusOffset
                Result = (Now).AddDays(Offset)
            Case GDeclaration.EDefaultRunningDate.EDRDToday
                Result = Now
            Case Else
                Result = Now
        End Select
        Return Result
    End Function
    ''' <summary>
    ''' Always 1 to 7 days back, never today. With Monday asked for on a Wednesday, (3+6-1) Mod 7 =
    ''' 1, so it goes back 2 days. On a Monday itself, (1+6-1) Mod 7 = 6, so it goes back 7 days to
    ''' the Monday before.
    ''' </summary>
    Private Function GetPreviousDate(ByVal PreviousDayOfWeek As DayOfWeek) As Date
        Return Now().AddDays(0 - ((Now.DayOfWeek + 6 - CInt(PreviousDayOfWeek)) Mod 7) - 1)
    End Function
    ''' <summary>
    ''' Always 1 to 7 days ahead. With Friday asked for on a Wednesday, (6+5-3) Mod 7 = 1, so it
    ''' goes forward 2 days. On a Friday itself it goes forward 7 days.
    ''' </summary>
    Private Function GetNextDate(ByVal NextDayOfWeek As DayOfWeek) As Date
        Return Now().AddDays(((6 + CInt(NextDayOfWeek) - Now.DayOfWeek) Mod 7) + 1)
    End Function
    ''' <summary>
    ''' Steps back from the first of this month, so a January date gives the first of December of
    ''' the previous year.
    ''' </summary>
    Private Function FirstDayOfLastMonth(ByRef d As Date) As Date
        Return FirstDayOfMonth(d).AddMonths(-1)
    End Function
    Private Function FirstDayOfMonth(ByVal d As Date) As Date
        Return New DateTime(d.Year, d.Month, 1)
    End Function
    Private Function LastDayOfMonth(ByVal d As Date) As Date
        Return New DateTime(d.Year, d.Month, DateTime.DaysInMonth(d.Year, d.Month))
    End Function
    Private Function GetDayInWeek(ByVal dow As DayOfWeek) As Date
        Return Now.AddDays(dow - Now.DayOfWeek)
    End Function
    ''' <summary>
    ''' When BatchPathLine is set, Path comes from that line of the active company, through
    ''' Line.Find, GetAllColExp and MLine.RunToFilePath, and any failure returns False. Otherwise
    ''' Path is BatchPath unchanged and the result is True.
    ''' </summary>
    Private Function GetBatchPath(ByRef Batch As GBatch, ByRef Path As String) As Boolean
        Dim Exist As Boolean
        Dim Line As GLine = New GLine
        If Batch.BatchPathLine.Value <> "" Then
            Exist = Line.Find(GGlobal.GGEXPI.Company.Code, Batch.BatchPathLine)
            If Exist Then Exist = Line.GetAllColExp()
            If Exist Then Exist = GGlobal.MLine.RunToFilePath(Line, Path)
        Else
            Exist = True
            Path = Batch.BatchPath.Value
        End If
        GetBatchPath = Exist
    End Function
    ''' <summary>
    ''' Updates every counter in NumCounterList in one transaction, each with GCommit False, and
    ''' stops at the first failure. An empty list just begins and ends the transaction.
    ''' </summary>
    Private Function SaveNumCounters() As Boolean
        Dim ret As Boolean
        Dim numCo As GNumCounter = New GNumCounter
        ret = GGlobal.MDB.BeginTransaction()
        If ret Then
            For Each numCo In NumCounterList
                ret = numCo.Update(False)
                If Not ret Then
                    Exit For
                End If
            Next
        End If
        GGlobal.MDB.EndTransaction(ret)
        SaveNumCounters = ret
    End Function
	
    ''' <summary>
    ''' Deletes every subfolder of ArchivePath whose name begins with the batch code and a dash, the
    ''' naming Run uses for archive folders. The folder name is upper-cased but Code is not, so a
    ''' match needs Code in upper case. A failed delete does not stop the loop.
    ''' </summary>
    Public Sub ClearHistory(ByRef Batch As GBatch)
		Dim result As Boolean
		Dim Exist As Boolean
		
		Dim subDirectoryFound As String = ""
		Dim d As GDirectory = New GDirectory()

		d.Root = Batch.ArchivePath.Value
		
        Exist = d.FindFirstSubDirectoryWithoutPath(subDirectoryFound)
        While Exist
            If UCase(Mid(subDirectoryFound, 1, Len(Batch.Code.Value) + 1)) = (Batch.Code.Value & "-") Then
                result = GBasicGBGlobal_definst.GB.DeleteAllDirectory(Batch.ArchivePath.Value & "\" & subDirectoryFound)
            End If
            Exist = d.FindNextSubDirectoryWithoutPath(subDirectoryFound)
        End While
    End Sub
	
    Private Sub Class_Terminate_Renamed()
        StartDate = Nothing
        EndDate = Nothing
    End Sub

    ''' <summary>
    ''' Gives the first six report formula slots, 0 to 5. Slots after EFHGroupTableExp are reached
    ''' by adding to it.
    ''' </summary>
    Private Enum EBatchTreeList
        ETitle
        EFRHNow
        EFHWorkingDate
        EFHTypeExp
        EFHOffset
        EFHGroupTableExp
    End Enum
    ''' <summary>
    ''' Fills the batch tree report and opens it maximized in a window. List is passed as the
    ''' BatchCode parameter. The fixed labels take formula slots 0 to 12. Then one formula per
    ''' message in group 45 (FWD plus code) and then group 14 (FTE plus code) take the following
    ''' slots in order, starting at 13.
    ''' </summary>
    Public Sub PrintBatchTree(ByVal List As String)

        Dim ok As Boolean
        Dim sPath As String = ""
        Dim Message_Renamed As GMessage = New GMessage
        Dim myCompany As GCompany = New GCompany
        Dim report As GUI.GReportDoc = New GUI.GReportDoc

        report.Reset()

        Call GDataGDGlobal_definst.GD.FindCompany(GGlobal.GGEXPI.Company.Code, myCompany)
        report.FFormulas(EBatchTreeList.ETitle) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(51, 1)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.ActiveSeasonLabel & "'"
        report.FFormulas(EBatchTreeList.EFRHNow) = "FRHEditComp='" & myCompany.Name.VBtoCR & " (" & myCompany.Code.VBtoCR & ")'"
        report.ReportTitle = GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(51, 0))
        report.WindowTitle = report.ReportTitle
        report.WindowState = System.Windows.Forms.FormWindowState.Maximized
        report.Destination = GUI.GReportViewer.DestinationEnum.gwDeviceWindow
        report.ParameterFields(0) = "BatchCode;" & List & ";TRUE"
        report.FFormulas(EBatchTreeList.EFHWorkingDate) = "FHBatch='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(32, 0)) & ":'"
        report.FFormulas(EBatchTreeList.EFHTypeExp) = "FHExport='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(32, 1)) & ":'"
        report.FFormulas(EBatchTreeList.EFHOffset) = "FHTableExp='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(32, 2)) & ":'"
        report.FFormulas(EBatchTreeList.EFHGroupTableExp) = "FHLine='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(32, 3)) & ":'"
        report.FFormulas(EBatchTreeList.EFHGroupTableExp + 1) = "FHLimit='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(32, 5)) & ":'"
        report.FFormulas(EBatchTreeList.EFHGroupTableExp + 2) = "FHWorkingDate='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(51, 2)) & ":'"
        report.FFormulas(EBatchTreeList.EFHGroupTableExp + 3) = "FHTypeExp='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(51, 3)) & ":'"
        report.FFormulas(EBatchTreeList.EFHGroupTableExp + 4) = "FHOffset='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(51, 4)) & ":'"
        report.FFormulas(EBatchTreeList.EFHGroupTableExp + 5) = "FHGroupTableExp='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(51, 5)) & ":'"
        'Response to yes no
        report.FFormulas(EBatchTreeList.EFHGroupTableExp + 6) = "FYes='" & GGlobal.MMessage.FindMessage(43, 1) & "'"
        report.FFormulas(EBatchTreeList.EFHGroupTableExp + 7) = "FNo='" & GGlobal.MMessage.FindMessage(43, 0) & "'"

		Dim m As Short
        m = EBatchTreeList.EFHGroupTableExp + 8
        Dim Exist As Boolean
        Exist = GGlobal.MMessage.FindFirstMessage(45, Message_Renamed)
        While Exist
            report.FFormulas(m) = "FWD" & Message_Renamed.Code & "='" & GBasicGBGlobal_definst.GB.VBtoCR(Message_Renamed.Message) & "'"
            m = m + 1
            Exist = GGlobal.MMessage.FindNextMessage(Message_Renamed)
        End While


        Exist = GGlobal.MMessage.FindFirstMessage(14, Message_Renamed)
        While Exist
            report.FFormulas(m) = "FTE" & Message_Renamed.Code & "='" & GBasicGBGlobal_definst.GB.VBtoCR(Message_Renamed.Message) & "'"
            m = m + 1
            Exist = GGlobal.MMessage.FindNextMessage(Message_Renamed)
        End While

        ' The report file name comes from the BatchTree setting under Report, defaulting to
        ' DesignReport\EXPBatchTree.rpt, relative to G7Path.
        ok = GGlobal.Config.ReadString("Report", "BatchTree", "DesignReport\EXPBatchTree.rpt", sPath, False)
        report.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & sPath
        report.Connect = "DSN=" & GGlobal.GGEXPI.DSN & ";" & "UID=" & GBasicGBGlobal_definst.GB.UserName & ";" & "PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
        ' Action is set only after every formula, parameter and connection property has been set.
        report.Action = 1
    End Sub
End Class
