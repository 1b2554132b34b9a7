' Manages export lines and runs them. A line is a row of the Line table, keyed by company code and
' code, with an ordered list of column expressions that become output fields. AddNew, Update, Find
' and Delete maintain that row; Delete first removes or unlinks the rows that depend on it. Run
' reads the Tmp table built by CreateTmpTable through the query MakeQueryRun writes, then either
' writes each formatted row to the batch file or, when export grouping is on, stores it in the
' Sort table built by CreateSortTable. WriteFileFromSort reads Sort back in sort order and writes
' the file, so Run's insert must match CreateSortTable's column layout, and the running line
' counters on MBatch, MTableExp and MExport go up once for each written row.
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic

Friend Class GMLine
    ''' <summary>
    ''' Error numbers passed to Error.Init when a lookup or validation in this class fails.
    ''' </summary>
    Private Enum EGMLine
        ELineNotFound = 0
        EFieldNotValid = 1
        EEmptyZoneNotAllowed = 2
    End Enum
    Private Enum EReportLine
        EFRHNow = 0
        EFRHRefInfoLabel
        EFRHTranslation
        EFRHOperation
        EFRHSort
        EFRHValue
        EFRHFormatCol
        EFRHSizeMin
        EFRHSizeMax
        EFRHComment
    End Enum

    ''' <summary>
    ''' Key for each row Run inserts into Sort. Run increments it once per result row and no shown
    ''' code resets it, so keys keep rising across runs on the same instance.
    ''' </summary>
    Public InternalRef As Int32

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Inserts the Line row. When GCommit is True the insert gets its own transaction and the
    ''' outcome goes to EndTransaction; when False the caller owns the transaction. If
    ''' BeginTransaction fails, no insert is attempted.
    ''' </summary>
    Public Function AddNew(ByVal Line As GLine, ByVal GCommit As Boolean) As Boolean

        Dim SQLQuery As String
        Dim Success As Boolean = True

        If GCommit Then Success = MDB.BeginTransaction()

        If Success Then
            SQLQuery = "INSERT INTO Line (CompanyCode,Code,Label,TypeExp)"
            SQLQuery = SQLQuery & "VALUES (" & Line.CompanyCode.VBtoSQL()
            SQLQuery = SQLQuery & "," & Line.Code.VBtoSQL()
            SQLQuery = SQLQuery & "," & Line.Label.VBtoSQL()
            ' TypeExp is stored as its integer enum value, and InitWithResult reads it back the
            ' same way.
            SQLQuery = SQLQuery & "," & CInt(Line.TypeExp)
            SQLQuery = SQLQuery & ")"
            Success = MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then MDB.EndTransaction(Success)

        AddNew = Success

    End Function

    ''' <summary>
    ''' Returns True when nothing references the line. Otherwise it lists each table export and
    ''' batch that uses the line and asks the user to confirm; it returns True only if the dialog
    ''' closes with OK.
    ''' </summary>
    Public Function IsDeleteValid(Line As GLine) As Boolean

        Dim TableExp As GTableExp
        Dim Success As Boolean
        Dim Present As New Collection
        Dim DList As New GUI.GDeleteList
        Dim Batch As GBatch

        TableExp = New GTableExp
        Batch = New GBatch

        IsDeleteValid = True

        Success = MTableExp.FindFirstTableExpUsingLine(Line, TableExp)
        ' Walks every table export linked to the line with the first/next pair, adding one "object
        ' name code label" entry per match.
        Do While Success
            Present.Add(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDObjectNames, GDeclaration.EObjectName.EONTableExp) _
                & " " _
                & TableExp.Code.Value _
                & " " _
                & TableExp.Label.Value)
            Success = MTableExp.FindNextTableExpUsingLine(TableExp)
        Loop

        Success = MBatch.FindFirstBatchUsingLine(Line, Batch)
        Do While Success
            Present.Add(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDObjectNames, GDeclaration.EObjectName.EONBatch) _
                & " " _
                & Batch.Code.Value _
                & " " _
                & Batch.Label.Value)
            Success = MBatch.FindNextBatchUsingLine(Batch)
        Loop

        ' With no references, no dialog is shown and the default True from above is kept.
        If Present.Count > 0 Then
            DList.EnableDelete = True
            DList.ObjectCode = Line.Code.Value
            IsDeleteValid = (GU.ShowDeleteList(DList, Present) = System.Windows.Forms.DialogResult.OK)
        End If

    End Function

    ''' <summary>
    ''' Deletes the line and what depends on it, in this order: its column expressions are deleted,
    ''' table exports and batches are unlinked, and then the Line row is deleted. Each step runs
    ''' only if the previous one succeeded. The helpers get False so they join this method's
    ''' transaction, or the caller's when GCommit is False.
    ''' </summary>
    Public Function Delete(ByVal Line As GLine, ByVal GCommit As Boolean) As Boolean

        Dim SQLQuery As String
        Dim Success As Boolean

        Success = True

        If GCommit Then Success = MDB.BeginTransaction()
        If Success Then Success = MColExp.DeleteAllColExpFromLine(Line, False)
        If Success Then Success = MTableExp.UnlinkAllTableExpFromLine(Line, False)
        If Success Then Success = MBatch.UnlinkAllBatchFromLine(Line, False)
        If Success Then
            SQLQuery = "DELETE FROM Line" _
                & " WHERE Code" & Line.Code.VBtoSQLEgal() _
                & " AND CompanyCode" & Line.CompanyCode.VBtoSQLEgal()
            Success = MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then MDB.EndTransaction(Success)

        Delete = Success

    End Function

    ''' <summary>
    ''' Changes only the label. Code and CompanyCode form the WHERE key, and TypeExp is left as it
    ''' is.
    ''' </summary>
    Public Function Update(ByVal Line As GLine, ByVal GCommit As Boolean) As Boolean

        Dim Success As Boolean
        Dim SQLQuery As String

        Success = True

        If GCommit Then Success = MDB.BeginTransaction()
        If Success Then
            SQLQuery = "UPDATE Line SET Label=" & Line.Label.VBtoSQL()
            SQLQuery = SQLQuery _
                & " WHERE Code" & Line.Code.VBtoSQLEgal() _
                & " AND CompanyCode" & Line.CompanyCode.VBtoSQLEgal()
            Success = MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then MDB.EndTransaction(Success)

        Update = Success

    End Function

    ''' <summary>
    ''' Loads the line with the given company and code into Line. Success needs exactly one matching
    ''' row, so zero rows or duplicate rows both record ELineNotFound (with the code as detail) and
    ''' leave Line unchanged. The result set is closed on both paths.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Line As GLine) As Boolean

        Dim Success As Boolean
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim NumRows As Int32
        Dim SQLQuery As String

        SQLQuery = "SELECT CompanyCode, Code, Label, TypeExp"
        SQLQuery = SQLQuery & " FROM Line WHERE Code" & Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND CompanyCode" & CompanyCode.VBtoSQLEgal()

        Success = MDB.ExecuteQueryWithResult(SQLQuery, Result, NumRows)
        ' Both operands are evaluated, so a failed query, which returns no rows, also fails this
        ' test.
        Success = Success And (NumRows = 1)
        If Success Then
            InitWithResult(Result, Line)
        Else
            GGlobal.GGEXPI.Error.Init(MMessage, 1, EGMLine.ELineNotFound, 0, "GMLine", "Find", Code.Value, "", 0, "")
        End If
        If Result IsNot Nothing Then
            Result.Close()
        End If

        Find = Success

    End Function

    ''' <summary>
    ''' Copies the four Line columns from the current row of Result into Line. It is called only
    ''' after Find has checked that there is exactly one row.
    ''' </summary>
    Private Sub InitWithResult(ByVal Result As GBasic.GMDBResultSet, ByRef Line As GLine)

        Line.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        Line.Code.SQLToVB(Result.rdoColumns("Code").Value)
        Line.Label.SQLToVB(Result.rdoColumns("Label").Value)
        Line.TypeExp = Result.rdoColumns("TypeExp").Value

    End Sub

    Private Function MakeQueryRun(ByVal Line As GLine) As String

        Dim I As Int16
        Dim J As Int16
        Dim Found As Boolean
        Dim FoundSort As Boolean
        Dim SQLQuery As String

        SQLQuery = "SELECT "
        ' One pass writes the select list and also records whether any column groups or sorts,
        ' which decides whether the GROUP BY and ORDER BY clauses are added.
        For I = 1 To Line.ColExpList.Count
            If Line.ColExpList(I).Operation = GDeclaration.EOperation.EOGroup Then Found = True
            If Line.ColExpList(I).Sort <> GDeclaration.ESort.ESNone Then FoundSort = True
            If I > 1 Then SQLQuery = SQLQuery & ","
            Select Case Line.ColExpList(I).Operation
                Case GDeclaration.EOperation.EOCount
                    SQLQuery = SQLQuery & "Count(Tmp.Col" & I & ") as Col" & I
                Case GDeclaration.EOperation.EOMin
                    SQLQuery = SQLQuery & "Min(Tmp.Col" & I & ") as Col" & I
                Case GDeclaration.EOperation.EOMax
                    SQLQuery = SQLQuery & "Max(Tmp.Col" & I & ") as Col" & I
                Case GDeclaration.EOperation.EOSum
                    SQLQuery = SQLQuery & "Sum(Tmp.Col" & I & ") as Col" & I
                ' Group columns and columns with no operation are selected bare, so they must
                ' appear in GROUP BY whenever any aggregate is used.
                Case Else
                    SQLQuery = SQLQuery & "Col" & I
            End Select

        Next

        SQLQuery = SQLQuery & " FROM Tmp"

        If Found Then
            ' J counts the columns already emitted, so commas go between entries but not before
            ' the first.
            J = 0
            SQLQuery = SQLQuery & " GROUP BY "
            For I = 1 To Line.ColExpList.Count
                If Line.ColExpList(I).Operation = GDeclaration.EOperation.EOGroup Then
                    J = J + 1
                    If J > 1 Then SQLQuery = SQLQuery & ","
                    SQLQuery = SQLQuery & "Col" & I
                End If
            Next
        End If

        If FoundSort Then
            J = 0
            SQLQuery = SQLQuery & " ORDER BY "
            For I = 1 To Line.ColExpList.Count
                If Line.ColExpList(I).Sort <> GDeclaration.ESort.ESNone Then
                    J = J + 1
                    If J > 1 Then SQLQuery = SQLQuery & ","
                    SQLQuery = SQLQuery & "Col" & I
                End If
                ' ESDesc is never ESNone, so DESC always follows the column name that was just
                ' appended.
                If Line.ColExpList(I).Sort = GDeclaration.ESort.ESDesc Then SQLQuery = SQLQuery & " DESC"
            Next
        End If

        MakeQueryRun = SQLQuery

    End Function

    ''' <summary>
    ''' Runs one line: it executes MakeQueryRun's query on Tmp and computes each visible column (or
    ''' every column, when grouping) for each result row. Each row is then either appended to the
    ''' batch file or inserted into Sort. Any failure leaves CR False, exits the row loop, traces
    ''' the error text, and becomes the return value.
    ''' </summary>
    Public Function Run(ByRef Line As GLine) As Boolean

        Dim I As Short
        Dim ColExp As GColExp
        Dim DBDate As GBasic.GBDate
        Dim ReportLine As String = ""
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim BalancingValue As String = ""
        Dim BalancingDiff As GBasic.GBString
        Dim CR As Boolean
        Dim SQLQuery As String
        Dim AmountReal As Double

        DBDate = New GBasic.GBDate
        BalancingDiff = New GBasic.GBString

        Line.Trace(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDTrace, GDeclaration.ETraceMessage.ETMStartWork))

        SQLQuery = MakeQueryRun(Line)
        CR = WMDB.ExecuteQueryWithResultNoNbr(SQLQuery, Result)
        ' A failed query sets the error level to 0, and the SQL itself is traced only for admin
        ' cashiers.
        If Not CR Then
            GGlobal.GGEXPI.Error.Level = 0
            If GGlobal.GGEXPI.Cashier.IsAdmin() Then Line.Trace(SQLQuery)
        End If

        If CR Then
            Do While Not Result.EOF
                ReportLine = ""

                InternalRef = InternalRef + 1
                ' Sort row prefix: InternalRef, line code, the running table export's code and its
                ' current number, in the order CreateSortTable declares them.
                SQLQuery = "INSERT INTO Sort VALUES (" & InternalRef & "," & Line.Code.VBtoSQL()
                SQLQuery = SQLQuery & "," & MTableExp.RunningTableExp.Code.VBtoSQL()
                SQLQuery = SQLQuery & "," & MTableExp.CurrentNum

                For I = 1 To Line.ColExpList.Count
                    ColExp = Line.ColExpList(I)

                    ' This condition must match the one in CreateSortTable, or the VALUES list and
                    ' the Sort columns will not line up.
                    If ColExp.Visible.Value Or MExport.GroupTableExp Then

                        SQLQuery = SQLQuery & ","

                        ' Running line numbers and counters replace the query value. Every other
                        ' reference info takes ColI of the current Tmp result row, untrimmed.
                        Select Case ColExp.RefInfo_Code
                            Case GDeclaration.ERefInfoCode.ERI_RunningBatch_LineNum
                                ColExp.Val.Value = MBatch.BatchLineNumber
                            Case GDeclaration.ERefInfoCode.ERI_RunningTableExp_LineNum
                                ColExp.Val.Value = MTableExp.RunningTableExp_LineNum
                            Case GDeclaration.ERefInfoCode.ERI_RunningExport_LineNum
                                ColExp.Val.Value = MExport.RunningExport_LineNum
                            Case GDeclaration.ERefInfoCode.ERINumCounter
                                CR = ColExp.GetNumCounterValue()
                                ' Exit Do leaves the whole row loop, not just the column loop. CR
                                ' is already False, so the failure is reported after the loop.
                                If Not CR Then Exit Do
                            Case Else
                                ColExp.Val.Value = SQLToVBWithoutTrim(Result.rdoColumns("Col" & I).Value)
                        End Select

                        ' When the balancing line marks the column at the same index, the signed
                        ' value and its difference are staged here. They are appended right after
                        ' this column's value, which fills the ColISigned and ColIDiff columns of
                        ' Sort.
                        If MExport.BalancingLine IsNot Nothing AndAlso MColExp.IsBalancingColExp(MExport.BalancingLine.ColExpList(I)) Then
                            CR = MColExp.GetBalancingDiff(ColExp, BalancingDiff)
                            If Not CR Then Exit Do
                            BalancingValue = "," & GGlobal.DblVBToSQL(ColExp.Val.Value)
                            BalancingValue += "," & GGlobal.DblVBToSQL(BalancingDiff.Value)
                        End If

                        Select Case ColExp.RefInfo_Code
                            Case GDeclaration.ERefInfoCode.ERIAccountingDayNumber
                                ' VB6 Format with "y" yields the day of the year, such as 32 for 1
                                ' February.
                                ColExp.Val.Value = VB6.Format(ColExp.Val.Value, "y")
                            Case GDeclaration.ERefInfoCode.ERISecondAmount
                                ' Converts the amount from the main currency to the second
                                ' currency, and a failed conversion stops the run.
                                CR = GD.MainCurrency.Convert(ColExp.Val.Value, GD.SecondCurrency, AmountReal)
                                If Not CR Then Exit Do
                                ColExp.Val.Value = AmountReal
                        End Select
                        ' Late functions apply only to numeric values. Sign goes through
                        ' Translate, Abs takes the magnitude, and Minus negates it; other values
                        ' pass through unchanged.
                        If IsNumeric(ColExp.Val.Value) Then
                            Select Case ColExp.LateFunction
                                Case GDeclaration.ELateFunction.ELFSign
                                    ColExp.Translate()
                                Case GDeclaration.ELateFunction.ELFAbs
                                    ColExp.Val.Value = Math.Abs(CDbl(ColExp.Val.Value))
                                Case GDeclaration.ELateFunction.ELFMinus
                                    ColExp.Val.Value = -ColExp.Val.Value
                            End Select
                        End If
                        ' Data type 5, the boolean type in CreateTmpTable, is always translated.
                        ' On failure, the partial ReportLine built so far is traced.
                        If ColExp.RefInfo.DataType = 5 Then
                            CR = ColExp.Translate()
                            If Not CR Then
                                Line.Trace(ReportLine)
                                Exit Do
                            End If
                        End If

                        ' In grouped mode the value is stored raw, without FormatVal or zero
                        ' suppression, because WriteFileFromSort formats it later. Text columns
                        ' and Sign columns go in as strings, using BalancingDiff as a scratch
                        ' holder.
                        If MExport.GroupTableExp Then
                            If (ColExp.RefInfo.DataType = 0) Or (ColExp.LateFunction = GDeclaration.ELateFunction.ELFSign) Then
                                BalancingDiff.Value = ColExp.Val.Value
                                SQLQuery = SQLQuery & VBToSQLWithPipe(BalancingDiff)
                            ElseIf ColExp.RefInfo.IsNumeric() Then
                                SQLQuery = SQLQuery & DblVBToSQL(ColExp.Val.Value)
                            ElseIf ColExp.RefInfo.DataType = 2 Then
                                DBDate.Value = ColExp.Val.Value
                                SQLQuery = SQLQuery & DBDate.DateTimeVBtoSQL(GGlobal.WMDB.BaseType)
                            End If
                            ' Staged balancing values are appended once and then cleared, so they
                            ' never carry over into the next column.
                            SQLQuery = SQLQuery & BalancingValue
                            BalancingValue = ""
                        Else
                            CR = ColExp.FormatVal()
                            If Not CR Then
                                Line.Trace(ReportLine)
                                Exit Do
                            End If
                            ' And binds tighter than AndAlso, so the comparison with 0 runs only
                            ' when the value is non-empty and numeric, which avoids a failed
                            ' conversion.
                            If (Not ColExp.AllowZero.Value) _
                                And ColExp.Val.Value <> "" _
                                And IsNumeric(ColExp.Val.Value) _
                                AndAlso ColExp.Val.Value = 0 Then
                                ' A zero in a column that disallows zero drops the whole row:
                                ' nothing is written and the running counters do not advance.
                                GoTo NextRecord
                            Else
                                ReportLine = ReportLine & ColExp.Val.Value
                            End If
                        End If

                    End If

                Next

            ' All columns are done: the insert is closed and executed in grouped mode; otherwise
            ' the formatted line is written and all three running line counters advance.
            If CR Then
                    If MExport.GroupTableExp Then
                        SQLQuery = SQLQuery & ")"
                        If CR Then
                            CR = WMDB.ExecuteQuery(SQLQuery)
                            If Not CR Then
                                GGlobal.GGEXPI.Error.Level = 0
                                If GGlobal.GGEXPI.Cashier.IsAdmin() Then Line.Trace(SQLQuery)
                            End If
                        End If
                    Else
                        CR = GGlobal.BatchFile.WriteLine_Renamed(ReportLine)
                        MBatch.BatchLineNumber = MBatch.BatchLineNumber + 1
                        MTableExp.RunningTableExp_LineNum = MTableExp.RunningTableExp_LineNum + 1
                        MExport.RunningExport_LineNum = MExport.RunningExport_LineNum + 1
                    End If
                End If
NextRecord:
            ' The cursor advances only while CR holds, so the first failure ends the loop.
            If CR Then Result.MoveNext() Else Exit Do
        Loop
        End If
        If Result IsNot Nothing Then
            Result.Close()
        End If

        ' The error text is traced once here, whichever step failed.
        If Not CR Then Line.Trace(GGlobal.ErrMessage())

        Line.Trace(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDTrace, GDeclaration.ETraceMessage.ETMEndWork))

        Run = CR

    End Function

    ''' <summary>
    ''' Writes the file from the Sort table that Run filled in grouped mode. Rows are ordered by
    ''' FirstLine's sort columns and then by table export number. Each row is formatted with the
    ''' columns of the line named in its LineCode, and FirstLine supplies the column count and the
    ''' sort spec.
    ''' </summary>
    Public Function WriteFileFromSort(ByRef Export As GExport, ByRef FirstLine As GLine) As Boolean

        Dim Line As GLine
        Dim LineCode As GBasic.GBString
        Dim LineColl As Collection
        Dim SQLQuery As String
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim CR As Boolean
        Dim I As Short
        Dim ReportLine As String

        LineColl = New Collection
        LineCode = New GBasic.GBString

        SQLQuery = "SELECT LineCode,TableExpNum"
        For I = 1 To FirstLine.ColExpList.Count
            SQLQuery = SQLQuery & ",Col" & I
        Next
        SQLQuery = SQLQuery & " FROM Sort"
        ' Every sort column is followed by a comma, and TableExpNum always ends the list, so the
        ' clause is valid even when no column sorts.
        SQLQuery = SQLQuery & " ORDER BY "
        For I = 1 To FirstLine.ColExpList.Count
            If FirstLine.ColExpList(I).Sort <> GDeclaration.ESort.ESNone Then
                SQLQuery = SQLQuery & "Col" & I
                If FirstLine.ColExpList(I).Sort = GDeclaration.ESort.ESDesc Then SQLQuery = SQLQuery & " DESC"
                SQLQuery = SQLQuery & ","
            End If
        Next
        SQLQuery = SQLQuery & "TableExpNum"

        CR = GGlobal.WMDB.ExecuteQueryWithResultNoNbr(SQLQuery, Result)
        If Not CR Then
            GGlobal.GGEXPI.Error.Level = 0
            If GGlobal.GGEXPI.Cashier.IsAdmin() Then Export.Trace(SQLQuery)
        End If

        If CR Then
            Do While Not Result.EOF
                ' Sort's LineCode is Char(5): read back padded, which PostgreSQL's Line.Code (varchar) doesn't equal.
                LineCode.SQLToVB(RTrim(Result.rdoColumns("LineCode").Value))
                ' Each distinct line code is looked up and its column expressions are loaded only
                ' once. The GLine is then cached in LineColl, keyed by code, for the later rows.
                Line = GB.FindColItem(LineColl, LineCode.Value)
                If Line Is Nothing Then
                    Line = New GLine
                    Line.Find(GGEXPI.Company.Code, LineCode)
                    LineColl.Add(Line, LineCode.Value)
                    Line.GetAllColExp()
                End If

                ReportLine = ""
                For I = 1 To FirstLine.ColExpList.Count

                    ' Unlike Run, only visible columns are output here. Running line numbers come
                    ' from the counters as they stand when the row is written.
                    If Line.ColExpList(I).Visible.Value Then

                        Select Case Line.ColExpList(I).RefInfo_Code
                            Case GDeclaration.ERefInfoCode.ERI_RunningBatch_LineNum
                                Line.ColExpList(I).Val.Value = MBatch.BatchLineNumber
                            Case GDeclaration.ERefInfoCode.ERI_RunningTableExp_LineNum
                                Line.ColExpList(I).Val.Value = MTableExp.RunningTableExp_LineNum
                            Case GDeclaration.ERefInfoCode.ERI_RunningExport_LineNum
                                Line.ColExpList(I).Val.Value = MExport.RunningExport_LineNum
                            Case Else
                                Line.ColExpList(I).Val.Value = SQLToVBWithoutTrim(Result.rdoColumns("Col" & I).Value)
                        End Select

                        CR = Line.ColExpList(I).FormatVal()
                        If Not CR Then
                            Line.Trace(ReportLine)
                            Exit Do
                        End If
                        ' Zero suppression here tests the column's declared numeric type rather
                        ' than the value, and a hit skips the whole row as in Run.
                        If (Not Line.ColExpList(I).AllowZero.Value) _
                            And Line.ColExpList(I).Val.Value <> "" _
                            And Line.ColExpList(I).RefInfo.IsNumeric() _
                            AndAlso Line.ColExpList(I).Val.Value = 0 Then
                            GoTo NextRecord
                        Else
                            ReportLine = ReportLine & Line.ColExpList(I).Val.Value
                        End If
                    End If

                Next

                CR = GGlobal.BatchFile.WriteLine_Renamed(ReportLine)
                MBatch.BatchLineNumber = MBatch.BatchLineNumber + 1
                MTableExp.RunningTableExp_LineNum = MTableExp.RunningTableExp_LineNum + 1
                MExport.RunningExport_LineNum = MExport.RunningExport_LineNum + 1
NextRecord:
            If CR Then Result.MoveNext() Else Exit Do
        Loop

            If Not CR Then
                Export.Trace(GGlobal.ErrMessage())
            End If
        End If
        If Result IsNot Nothing Then
            Result.Close()
        End If

        WriteFileFromSort = CR

    End Function

    ''' <summary>
    ''' Rebuilds the Tmp table with one nullable column ColI per column expression, typed by its
    ''' data type: 0 is text, 1 and 4 are floats, 2 is a date and 5 is a bit. Any other data type
    ''' gets a column with no type.
    ''' </summary>
    Public Function CreateTmpTable(ByRef Line As GLine) As Boolean

        Dim I As Int16
        Dim CR As Boolean
        Dim SQLQuery As String

        SQLQuery = "DROP TABLE Tmp"
        ' The DROP outcome is overwritten by the CREATE, so a missing Tmp table does not stop
        ' creation.
        CR = WMDB.ExecuteQuery(SQLQuery)

        SQLQuery = "CREATE TABLE Tmp("
        For I = 1 To Line.ColExpList.Count
            If I > 1 Then SQLQuery = SQLQuery & ","
            SQLQuery = SQLQuery & "Col" & I
            Select Case Line.ColExpList(I).RefInfo.DataType
                Case 0 'GDeclaration.EColumn.ECText
                    SQLQuery = SQLQuery & " Varchar(255) null"
                Case 1, 4 'GDeclaration.EColumn.ECAmount And GDeclaration.EColumn.ECDouble
                    SQLQuery = SQLQuery & " Float null"
                Case 2 'GDeclaration.EColumn.ECDate
                    SQLQuery = SQLQuery & " Datetime null"
                Case 5 'GDeclaration.EColumn.ECBoolean
                    SQLQuery = SQLQuery & " Bit null"
            End Select
        Next
        SQLQuery = SQLQuery & ")"
        CR = WMDB.ExecuteQuery(SQLQuery)
        If Not CR Then
            GGlobal.GGEXPI.Error.Level = 0
        End If

        CreateTmpTable = CR

    End Function

    ''' <summary>
    ''' Rebuilds Sort with the key and table export columns first, then one column per visible
    ''' column (all columns when grouping). A balancing column also gets ColISigned and ColIDiff
    ''' float columns. This layout must match the VALUES order built in Run.
    ''' </summary>
    Public Function CreateSortTable(ByRef Line As GLine) As Boolean

        Dim I As Int16
        Dim CR As Boolean
        Dim SQLQuery As String

        SQLQuery = "DROP TABLE Sort"
        CR = WMDB.ExecuteQuery(SQLQuery)

        SQLQuery = "CREATE TABLE Sort(InternalRef Int not null,LineCode Char(5) not null, TableExpCode Char(5) not null"
        SQLQuery = SQLQuery & ", TableExpNum Smallint not null"
        For I = 1 To Line.ColExpList.Count
            If Line.ColExpList(I).Visible.Value Or MExport.GroupTableExp Then
                SQLQuery = SQLQuery & ", Col" & I
                ' Text columns and Sign columns are stored as strings, matching how Run writes
                ' them in grouped mode.
                If (Line.ColExpList(I).RefInfo.DataType = 0) _
                    Or (Line.ColExpList(I).LateFunction = GDeclaration.ELateFunction.ELFSign) Then
                    SQLQuery = SQLQuery & " Varchar(255) null"
                ElseIf Line.ColExpList(I).RefInfo.IsNumeric() Then
                    SQLQuery = SQLQuery & " Float null"
                ElseIf Line.ColExpList(I).RefInfo.DataType = 2 Then
                    SQLQuery = SQLQuery & " Datetime null"
                End If
                If (MExport.BalancingLine IsNot Nothing) AndAlso MColExp.IsBalancingColExp(MExport.BalancingLine.ColExpList(I)) Then
                    SQLQuery = SQLQuery & ", Col" & I & "Signed Float null"
                    SQLQuery = SQLQuery & ", Col" & I & "Diff Float null"
                End If
            End If
        Next
        SQLQuery = SQLQuery & ")"
        CR = WMDB.ExecuteQuery(SQLQuery)
        If Not CR Then
            GGlobal.GGEXPI.Error.Level = 0
        End If

        CreateSortTable = CR

    End Function

    ''' <summary>
    ''' True as soon as any column uses a reference info that IsDBRefInfo reports as coming from the
    ''' database; it scans in order and stops at the first match.
    ''' </summary>
    Public Function UseDBRefInfo(ByRef Line As GLine) As Boolean

        Dim I As Int16
        Dim Found As Boolean

        For I = 1 To Line.ColExpList.Count
            If GGlobal.MRefInfo.IsDBRefInfo(Line.ColExpList(I).RefInfo_Code) Then
                Found = True
                Exit For
            End If
        Next
        UseDBRefInfo = Found

    End Function

    ''' <summary>
    ''' Builds a file path by evaluating the columns without any database query. Only fixed text,
    ''' separators, dates, season and running-batch details, and the version are allowed. Any other
    ''' reference info records EFieldNotValid, traces it, and returns False with an empty path.
    ''' </summary>
    Public Function RunToFilePath(ByRef Line As GLine, ByRef FilePath As String) As Boolean

        Dim I As Int16
        Dim CR As Boolean
        Dim ReportLine As String

        ReportLine = ""
        CR = True

        For I = 1 To Line.ColExpList.Count
            Select Case Line.ColExpList(I).RefInfo_Code
                Case GDeclaration.ERefInfoCode.ERIFixedText, GDeclaration.ERefInfoCode.ERISeparator, _
                    GDeclaration.ERefInfoCode.ERIStartDate, GDeclaration.ERefInfoCode.ERIEndDate, _
                    GDeclaration.ERefInfoCode.ERIStartRunDate, _
                    GDeclaration.ERefInfoCode.ERI_Season_Code, GDeclaration.ERefInfoCode.ERI_Season_Label, _
                    GDeclaration.ERefInfoCode.ERI_Season_StartDate, GDeclaration.ERefInfoCode.ERI_Season_EndDate, _
                    GDeclaration.ERefInfoCode.ERI_RunningBatch_Code, GDeclaration.ERefInfoCode.ERI_RunningBatch_UserCode, _
                    GDeclaration.ERefInfoCode.ERI_RunningBatch_Label, GDeclaration.ERefInfoCode.ERI_VersionG7
                    ' SetNoDBVal fills the value itself, and then each column is translated,
                    ' formatted and appended in column order.
                    Line.ColExpList(I).SetNoDBVal()
                Case Else
                    GGlobal.GGEXPI.Error.Init(MMessage, 1, EGMLine.EFieldNotValid, 0, "GMLine", "RunToFilePath", MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDRefInfo, Line.ColExpList(I).RefInfo_Code), "", 0, "")
                    Line.Trace(GGlobal.ErrMessage())
                    ReportLine = ""
                    CR = False
                    Exit For
            End Select
            CR = Line.ColExpList(I).Translate()
            If Not CR Then Exit For
            CR = Line.ColExpList(I).FormatVal()
            If Not CR Then Exit For
            ReportLine = ReportLine & Line.ColExpList(I).Val.Value
        Next

        ' FilePath is assigned even on failure. After a Translate or FormatVal error it holds the
        ' columns built so far.
        FilePath = ReportLine

        RunToFilePath = CR

    End Function

    ''' <summary>
    ''' Prints a line's definition. It refills the ReportLine table with one row per column
    ''' expression, with enum codes turned into message labels, then sets up the report document:
    ''' header formulas, title, report file from the configuration and connection. The result is
    ''' False if clearing, an insert, or the configuration read fails.
    ''' </summary>
    Public Function PrintReport(ByRef LineExp As GLine) As Boolean

        Dim ReportDoc As GUI.GReportDoc
        Dim Val As GBasic.GBString
        Dim I As Short
        Dim CR As Boolean
        Dim SQLQuery As String
        Dim ColumnName As GBasic.GBString = New GBasic.GBString
        Dim Operation As GBasic.GBString = New GBasic.GBString
        Dim LateFunction As GBasic.GBString = New GBasic.GBString
        Dim EarlyFunction As GBasic.GBString = New GBasic.GBString
        Dim Sort As GBasic.GBString = New GBasic.GBString
        Dim FilePath As String
        Dim Company As GData.GCompany

        Company = New GData.GCompany
        FilePath = ""
        Val = New GBasic.GBString
        ReportDoc = New GUI.GReportDoc

        SQLQuery = "DELETE FROM ReportLine"
        CR = GGlobal.WMDB.ExecuteQuery(SQLQuery)

        If CR Then
            For I = 1 To LineExp.ColExpList.Count
                ColumnName.Value = MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDRefInfo, LineExp.ColExpList(I).RefInfo_Code)
                Operation.Value = MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDOperation, LineExp.ColExpList(I).Operation)
                LateFunction.Value = MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDLateFunction, LineExp.ColExpList(I).LateFunction)
                EarlyFunction.Value = MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDEarlyFunction, LineExp.ColExpList(I).EarlyFunction)
                Sort.Value = MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDSort, LineExp.ColExpList(I).Sort)
                ' CrlfToVB is applied to Val before it is stored in ReportLine.
                Val.Value = CrlfToVB(LineExp.ColExpList(I).Val.Value)
                SQLQuery = "INSERT INTO ReportLine (NumOrder,RefInfo_Code,RefInfo_Label" _
                    & ", Translation_Code, Operation_Label, LateFunction_Label, EarlyFunction_Label" _
                    & ", Sort_Label, Val, FormatCol, SizeMin, SizeMax" _
                    & ", Visible, AllowZero, AllowEmpty, BalancingGroup, Comment" _
                    & ") VALUES (" _
                    & LineExp.ColExpList(I).NumOrder _
                    & "," & LineExp.ColExpList(I).RefInfo_Code _
                    & "," & ColumnName.VBtoSQL() _
                    & "," & LineExp.ColExpList(I).Translation_Code.VBtoSQL() _
                    & "," & Operation.VBtoSQL() _
                    & "," & LateFunction.VBtoSQL() _
                    & "," & EarlyFunction.VBtoSQL() _
                    & "," & Sort.VBtoSQL() _
                    & "," & Val.VBtoSQL() _
                    & "," & LineExp.ColExpList(I).FormatCol.VBtoSQL() _
                    & "," & LineExp.ColExpList(I).SizeMin _
                    & "," & LineExp.ColExpList(I).SizeMax _
                    & "," & LineExp.ColExpList(I).Visible.VBtoSQL(GGlobal.WMDB.BaseType) _
                    & "," & LineExp.ColExpList(I).AllowZero.VBtoSQL(GGlobal.WMDB.BaseType) _
                    & "," & LineExp.ColExpList(I).AllowEmpty.VBtoSQL(GGlobal.WMDB.BaseType) _
                    & "," & LineExp.ColExpList(I).BalancingGroup.VBtoSQL(GGlobal.WMDB.BaseType) _
                    & "," & LineExp.ColExpList(I).Comment.VBtoSQL() _
                    & ")"
                CR = GGlobal.WMDB.ExecuteQuery(SQLQuery)
                ' The first failed insert stops the loop and skips the report setup below.
                If Not CR Then Exit For
            Next
            ' There is a 500 ms pause after the inserts, before the report is set up.
            GB.FSystem.Sleep(500)
        End If

        If CR Then

            ReportDoc.Reset()

            GD.FindCompany(GGEXPI.Company.Code, Company)

            ' Formula slots 0 to 10 hold the header texts. Each is a name='text' pair, and the
            ' message texts pass through VBtoCR first.
            ReportDoc.FFormulas(0) = "FRHNow='" _
                & GB.VBtoCR(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDReportLine, GExport.EReportLine.ERLNow)) _
                & " " _
                & Now() _
                & " - " & GB.ActiveSeasonLabel _
                & "'"
            ReportDoc.FFormulas(1) = "FRHEditComp='" _
                & Company.Name.VBtoCR() _
                & " (" _
                & Company.Code.VBtoCR() _
                & ")'"
            ReportDoc.ReportTitle = MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDObjectNames, GDeclaration.EObjectName.EONLine) & " " _
                & LineExp.Code.Value & " - " _
                & LineExp.Label.Value

            ReportDoc.WindowTitle = ReportDoc.ReportTitle

            ReportDoc.WindowState = System.Windows.Forms.FormWindowState.Maximized
            ReportDoc.Destination = GUI.GReportViewer.DestinationEnum.Window
            ReportDoc.FFormulas(2) = "FRHRefInfoLabel='" & GB.VBtoCR(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDReportLine, GExport.EReportLine.ERLRefInfo)) & "'"
            ReportDoc.FFormulas(3) = "FRHTranslation='" & GB.VBtoCR(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDReportLine, GExport.EReportLine.ERLTranslation)) & "'"
            ReportDoc.FFormulas(4) = "FRHOperation='" & GB.VBtoCR(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDReportLine, GExport.EReportLine.ERLOperation)) & "'"
            ReportDoc.FFormulas(5) = "FRHSort='" & GB.VBtoCR(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDReportLine, GExport.EReportLine.ERLSort)) & "'"
            ReportDoc.FFormulas(6) = "FRHValue='" & GB.VBtoCR(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDReportLine, GExport.EReportLine.ERLValue)) & "'"
            ReportDoc.FFormulas(7) = "FRHFormatCol='" & GB.VBtoCR(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDReportLine, GExport.EReportLine.ERLFormatCol)) & "'"
            ReportDoc.FFormulas(8) = "FRHSizeMin='" & GB.VBtoCR(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDReportLine, GExport.EReportLine.ERLSizeMin)) & "'"
            ReportDoc.FFormulas(9) = "FRHSizeMax='" & GB.VBtoCR(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDReportLine, GExport.EReportLine.ERLSizeMax)) & "'"
            ReportDoc.FFormulas(10) = "FRHComment='" & GB.VBtoCR(MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDReportLine, GExport.EReportLine.ERLComment)) & "'"

            ' The report file name comes from the Report/Line configuration entry and is relative
            ' to G7Path. Its read result becomes the method's return value.
            CR = Config.ReadString("Report", "Line", "", FilePath, False)
            ReportDoc.ReportFileName = GB.G7Path & "\" & FilePath
            ReportDoc.Connect = "DSN=" & GGlobal.GGEXPI.WDSN _
                & ";UID=" & GB.UserName _
                & ";PWD=" & GB.Password _
                & ";"
            ' Action is set last, once every property it may rely on is in place.
            ReportDoc.Action = 1

        End If

        PrintReport = CR

    End Function

End Class
