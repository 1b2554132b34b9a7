Imports System.Data.Odbc
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' A connection to one database through its ODBC DSN. The databases run on PostgreSQL, which
''' takes the SQL Server dialect of the callers with the functions of db/tsql.sql; BaseType
''' therefore reports SQL Server, and only [name] quoting, TOP n, Bit columns and &lt;&gt; NULL are
''' rewritten here, and a UNION that PostgreSQL refuses for a column of two kinds of type is run
''' again with that column as text.
''' </summary>
Public Class GMDB
    Implements IDisposable

    Private mConnection As OdbcConnection
    Private mTransaction As OdbcTransaction
    ' SQL Server counts nested BEGIN TRAN: only the outermost end commits, and any failed level
    ' rolls the whole transaction back.
    Private mTransactionLevel As Integer
    Private mTransactionFailed As Boolean
    Private mDSN As String

    Public ReadOnly Property BaseType() As GDeclaration.EDBDriverType
        Get
            Return GDeclaration.EDBDriverType.GDBOSQLServer
        End Get
    End Property

    Public ReadOnly Property DSN() As String
        Get
            Return mDSN
        End Get
    End Property

    ''' <summary>
    ''' Opens the database of the DSN; False (and GB.Error) when it can't be reached.
    ''' </summary>
    Public Function Init(ByVal DSN As String, Optional ByVal Job As GDeclaration.EDBJob = GDeclaration.EDBJob.EDBJobRW, Optional ByVal WithMessage As Boolean = True, Optional ByVal Exclusive As Boolean = False) As Boolean
        Dispose()
        mDSN = DSN
        Dim cs As String = "DSN=" & DSN
        ' The password of an old version (SelraLia.GG7.OverridePassword) replaces the login's.
        Dim pwd As String = GBGlobal.Instance.Password
        If Not String.IsNullOrEmpty(SelraLia.GG7.Password) Then pwd = SelraLia.GG7.Password
        If GBGlobal.Instance.UserName <> "" Then cs &= ";UID=" & GBGlobal.Instance.UserName
        If pwd <> "" Then cs &= ";PWD=" & pwd
        Try
            mConnection = New OdbcConnection(cs)
            mConnection.Open()
            Return True
        Catch ex As OdbcException
            mConnection = Nothing
            SetError(ex, "Init", DSN)
            Return False
        End Try
    End Function

    Public Function TestConnection() As Boolean
        Dim rs As GMDBResultSet = Nothing
        Return mConnection IsNot Nothing AndAlso ExecuteQueryWithResultNoNbr("SELECT 1", rs)
    End Function

    ''' <summary>
    ''' Starts a transaction, or one more level of the open one; False when it can't be begun.
    ''' </summary>
    Public Function BeginTransaction() As Boolean
        If mTransactionLevel = 0 Then
            Try
                mTransaction = mConnection.BeginTransaction()
            Catch ex As OdbcException
                SetError(ex, "BeginTransaction", mDSN)
                Return False
            End Try
            mTransactionFailed = False
        End If
        mTransactionLevel += 1
        Return True
    End Function

    ''' <summary>
    ''' Ends a BeginTransaction: commits when Success and this is the outermost level and no
    ''' level failed, rolls back otherwise. False when nothing was begun or the commit fails.
    ''' </summary>
    Public Function EndTransaction(ByVal Success As Boolean) As Boolean
        If mTransactionLevel = 0 Then Return False
        If Not Success Then mTransactionFailed = True
        mTransactionLevel -= 1
        If mTransactionLevel > 0 Then Return True
        Try
            If mTransactionFailed Then
                mTransaction.Rollback()
            Else
                mTransaction.Commit()
            End If
            Return True
        Catch ex As OdbcException
            SetError(ex, "EndTransaction", mDSN)
            Return False
        Finally
            mTransaction.Dispose()
            mTransaction = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs a statement that returns no rows. Values, when given, fill the ? of the statement in
    ''' order (Nothing is NULL).
    ''' </summary>
    Public Function ExecuteQuery(ByVal Query As String, ByVal ParamArray Values() As Object) As Boolean
        Try
            Using cmd As OdbcCommand = NewCommand(Query, Values)
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As OdbcException
            SetError(ex, "ExecuteQuery", Query)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs a query; Result holds its rows and Nbr their number. Values fill the ? in order.
    ''' False when it fails, or when there is no query to run (an empty text).
    ''' </summary>
    Public Function ExecuteQueryWithResult(ByVal Query As String, ByRef Result As GMDBResultSet, ByRef Nbr As Integer, ByVal ParamArray Values() As Object) As Boolean
        Try
            Using cmd As OdbcCommand = NewCommand(Query, Values)
                Using reader As OdbcDataReader = cmd.ExecuteReader()
                    Result = New GMDBResultSet(reader)
                End Using
            End Using
            Nbr = Result.RowCount
            Return True
        Catch ex As Exception When TypeOf ex Is OdbcException OrElse TypeOf ex Is InvalidOperationException
            If TypeOf ex Is OdbcException AndAlso UnionAsText(ex, Query, Values) Then Return ExecuteQueryWithResult(Query, Result, Nbr, Values)
            Result = Nothing
            Nbr = 0
            SetError(ex, "ExecuteQueryWithResult", Query)
            Return False
        End Try
    End Function

    Public Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef Result As GMDBResultSet) As Boolean
        Return ExecuteQueryWithResult(Query, Result, 0)
    End Function

    ''' <summary>
    ''' The rows of a query in a DataTable.
    ''' </summary>
    Public Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef Table As DataTable) As Boolean
        Try
            Using cmd As OdbcCommand = NewCommand(Query)
                Using adapter As New OdbcDataAdapter(cmd)
                    Table = New DataTable
                    adapter.Fill(Table)
                End Using
                ' A column is named as the query writes it, as SQL Server names it (PostgreSQL folds
                ' the unquoted names to lower case).
                For Each c As DataColumn In Table.Columns
                    Dim written As Match = Regex.Match(MaskStrings(Query), "\b" & Regex.Escape(c.ColumnName) & "\b", RegexOptions.IgnoreCase)
                    If written.Success Then c.ColumnName = written.Value
                Next
            End Using
            Return True
        Catch ex As OdbcException
            If UnionAsText(ex, Query, Nothing) Then Return ExecuteQueryWithResultNoNbr(Query, Table)
            Table = Nothing
            SetError(ex, "ExecuteQueryWithResultNoNbr", Query)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The rows of a query as an open reader, which the caller closes.
    ''' </summary>
    Public Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef Reader As IDataReader) As Boolean
        Try
            Reader = NewCommand(Query).ExecuteReader()
            Return True
        Catch ex As OdbcException
            If UnionAsText(ex, Query, Nothing) Then Return ExecuteQueryWithResultNoNbr(Query, Reader)
            Reader = Nothing
            SetError(ex, "ExecuteQueryWithResultNoNbr", Query)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes Value (a picture, a file's content) into the binary column Field of the rows of
    ''' Table that Where (" WHERE ...") selects.
    ''' </summary>
    Public Function UpdateBlob(ByVal Table As String, ByVal Field As String, ByVal Where As String, ByVal Value As Byte()) As Boolean
        Return ExecuteQuery("UPDATE " & Table & " SET " & Field & "=? " & Where, New Object() {Value})
    End Function

    ''' <summary>
    ''' The same with the content of the file FileName.
    ''' </summary>
    Public Function UpdateBlob(ByVal Table As String, ByVal Field As String, ByVal Where As String, ByVal FileName As String) As Boolean
        Dim content As Byte()
        Try
            content = File.ReadAllBytes(FileName)
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            SetError(ex, "UpdateBlob", FileName)
            Return False
        End Try
        Return UpdateBlob(Table, Field, Where, content)
    End Function

    ''' <summary>
    ''' Inserts every row of Rows into TableName, column by column of the same name.
    ''' </summary>
    Public Function InsertDataTable(ByVal Rows As DataTable, ByVal TableName As String) As Boolean
        Dim names As New List(Of String)
        Dim marks As New List(Of String)
        For Each c As DataColumn In Rows.Columns
            names.Add(c.ColumnName)
            marks.Add("?")
        Next
        Dim sql As String = "INSERT INTO " & TableName & " (" & String.Join(", ", names.ToArray()) & ") VALUES (" & String.Join(", ", marks.ToArray()) & ")"
        For Each r As DataRow In Rows.Rows
            If Not ExecuteQuery(sql, r.ItemArray) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' The database keeps its text in UTF-8: no column or literal needs a national (N) form, so
    ''' queries stay as they are and the SQL Server Unicode types are never used.
    ''' </summary>
    Public Function MakeQueryUnicode(ByVal Query As String) As String
        Return Query
    End Function

    Public Function IsSQLServerUnicode() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Keeps other connections out of the database (an advisory lock of this connection) until
    ''' UnLockDatabase.
    ''' </summary>
    Public Function LockDatabase() As Boolean
        Return ExecuteQuery("SELECT pg_advisory_lock(hashtext(current_database()))")
    End Function

    Public Function UnLockDatabase() As Boolean
        Return ExecuteQuery("SELECT pg_advisory_unlock(hashtext(current_database()))")
    End Function

    ''' <summary>
    ''' Locks Table for this connection until UnLockTable: a transaction is begun and ends there.
    ''' </summary>
    Public Function LockTable(ByVal Table As String) As Boolean
        If Not BeginTransaction() Then Return False
        If ExecuteQuery("LOCK TABLE " & Table & " IN EXCLUSIVE MODE") Then Return True
        EndTransaction(False)
        Return False
    End Function

    Public Function UnLockTable(ByVal Table As String) As Boolean
        Return EndTransaction(True)
    End Function

    Private Function NewCommand(ByVal Query As String, Optional ByVal Values() As Object = Nothing) As OdbcCommand
        Dim cmd As New OdbcCommand(ConvertSQL(Query), mConnection)
        cmd.Transaction = mTransaction
        If Values IsNot Nothing Then
            For Each v As Object In Values
                cmd.Parameters.AddWithValue("?", If(v Is Nothing, DBNull.Value, v))
            Next
        End If
        Return cmd
    End Function

    Private Sub SetError(ByVal ex As Exception, ByVal Method As String, ByVal Info As String)
        GBGlobal.Instance.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GMDB", Method, Info, ex.Message, 0, mDSN)
    End Sub

    ''' <summary>
    ''' The rewrites that PostgreSQL can't be taught: [name] becomes "name" (in lower case, as
    ''' PostgreSQL folds the unquoted names of the schema), SELECT TOP n becomes LIMIT n at the
    ''' end of that SELECT, a Bit column of CREATE TABLE becomes smallint, CREATE VIEW becomes
    ''' CREATE OR REPLACE VIEW, and x &lt;&gt; NULL becomes x IS NOT NULL. Text in quotes is left alone.
    ''' </summary>
    Public Shared Function ConvertSQL(ByVal Query As String) As String
        Dim sb As New StringBuilder(Query.Length)
        Dim i As Integer = 0
        While i < Query.Length
            Dim c As Char = Query(i)
            If c = "'"c Then
                Dim j As Integer = Query.IndexOf("'"c, i + 1)
                If j < 0 Then j = Query.Length - 1
                sb.Append(Query, i, j - i + 1)
                i = j + 1
            ElseIf c = "#"c AndAlso AccessDatePattern.Match(Query, i).Success Then
                ' An Access date literal #MM/dd/yyyy[ HH:mm:ss]# becomes a timestamp literal.
                Dim d As Match = AccessDatePattern.Match(Query, i)
                sb.Append("'").Append(d.Groups("y").Value).Append("-").Append(d.Groups("m").Value).Append("-").Append(d.Groups("d").Value)
                If d.Groups("t").Success Then sb.Append(" ").Append(d.Groups("t").Value)
                sb.Append("'")
                i += d.Length
            ElseIf c = "["c AndAlso Query.IndexOf("]"c, i) > i Then
                Dim j As Integer = Query.IndexOf("]"c, i)
                sb.Append(""""c).Append(Query.Substring(i + 1, j - i - 1).ToLowerInvariant()).Append(""""c)
                i = j + 1
            Else
                sb.Append(c)
                i += 1
            End If
        End While
        Dim sql As String = sb.ToString()
        Do
            Dim masked As String = MaskStrings(sql)
            Dim found As Match = Nothing
            For Each m As Match In TopPattern.Matches(masked)
                found = m
            Next
            If found Is Nothing Then Exit Do
            Dim topGroup As Group = found.Groups("top")
            ' The SELECT ends at the parenthesis that closes around it, or at the end.
            Dim depth As Integer = 0
            Dim scopeEnd As Integer = masked.Length
            For k As Integer = topGroup.Index To masked.Length - 1
                If masked(k) = "("c Then
                    depth += 1
                ElseIf masked(k) = ")"c Then
                    If depth = 0 Then
                        scopeEnd = k
                        Exit For
                    End If
                    depth -= 1
                ElseIf masked(k) = ";"c AndAlso depth = 0 Then
                    scopeEnd = k
                    Exit For
                End If
            Next
            Dim limit As String = ""
            If Not found.Groups("percent").Success Then limit = " LIMIT " & found.Groups("n").Value
            sql = sql.Substring(0, topGroup.Index) & sql.Substring(topGroup.Index + topGroup.Length, scopeEnd - topGroup.Index - topGroup.Length).TrimEnd() & limit & sql.Substring(scopeEnd)
        Loop
        ' DELETE * FROM (Access) deletes the rows as DELETE FROM does.
        Dim deleteAll As Match = DeleteAllPattern.Match(MaskStrings(sql))
        If deleteAll.Success Then sql = sql.Substring(0, deleteAll.Index) & "DELETE FROM" & sql.Substring(deleteAll.Index + deleteAll.Length)
        ' CREATE TABLE: SQL Server's Bit column takes 1/0, so it is a smallint as the booleans of the
        ' schema are (PostgreSQL's bit is a bit string, and the pinned cast from integer is explicit).
        If CreateTablePattern.IsMatch(sql) Then
            Dim bits As MatchCollection = BitTypePattern.Matches(MaskStrings(sql))
            For k As Integer = bits.Count - 1 To 0 Step -1
                sql = sql.Substring(0, bits(k).Index) & "smallint" & sql.Substring(bits(k).Index + bits(k).Length)
            Next
        End If
        ' CREATE VIEW replaces a view of that name (the DROP TABLE that SQL Server code sends first drops no view).
        Dim createView As Match = CreateViewPattern.Match(sql)
        If createView.Success Then sql = sql.Substring(0, createView.Index) & "CREATE OR REPLACE VIEW" & sql.Substring(createView.Index + createView.Length)
        ' x <> NULL: true where x has a value, as SQL Server reads it without ANSI nulls.
        Dim notNull As Match = NotNullPattern.Match(MaskStrings(sql))
        While notNull.Success
            sql = sql.Substring(0, notNull.Index) & " IS NOT NULL" & sql.Substring(notNull.Index + notNull.Length)
            notNull = NotNullPattern.Match(MaskStrings(sql))
        End While
        Return sql
    End Function

    ''' <summary>
    ''' PostgreSQL refuses a UNION whose SELECTs give one column in types of two kinds (a date in
    ''' one, a text in another: SQLSTATE 42804), where SQL Server and Access convert them. Query
    ''' then becomes the same UNION with such columns as text in each SELECT (named as the first
    ''' SELECT names them), and True is returned; False leaves the error as it is.
    ''' </summary>
    Private Function UnionAsText(ByVal ex As OdbcException, ByRef Query As String, ByVal Values() As Object) As Boolean
        If ex.Errors.Count = 0 OrElse ex.Errors(0).SQLState <> "42804" Then Return False
        Dim sql As String = ConvertSQL(Query)
        Dim masked As String = MaskStrings(sql)
        ' The SELECTs that UNION joins outside any parenthesis, and the ORDER BY after the last.
        Dim parts As New List(Of String)
        Dim joins As New List(Of String)
        Dim start As Integer = 0
        For Each m As Match In UnionPattern.Matches(masked)
            If Depth(masked, m.Index) = 0 Then
                parts.Add(sql.Substring(start, m.Index - start))
                joins.Add(m.Value)
                start = m.Index + m.Length
            End If
        Next
        If parts.Count = 0 Then Return False
        Dim last As String = masked.Substring(start)
        Dim lastEnd As Integer = last.Length
        If last.TrimStart().StartsWith("(") Then
            Dim k As Integer = last.IndexOf("("c)
            While k < last.Length AndAlso (last(k) <> ")"c OrElse Depth(last, k) <> 1)
                k += 1
            End While
            lastEnd = Math.Min(k + 1, last.Length)
        Else
            For Each m As Match In OrderByPattern.Matches(last)
                If Depth(last, m.Index) = 0 Then lastEnd = m.Index : Exit For
            Next
        End If
        parts.Add(sql.Substring(start, lastEnd))
        Dim tail As String = sql.Substring(start + lastEnd)
        ' The columns of each SELECT, read without rows; its parameters are its own ? in order.
        Dim names As New List(Of String)
        Dim kinds As New List(Of String())
        Dim used As Integer = 0
        Try
            For Each part As String In parts
                Dim count As Integer = MaskStrings(part).Split("?"c).Length - 1
                Dim partValues() As Object = Nothing
                If Values IsNot Nothing AndAlso Values.Length > 0 Then
                    ReDim partValues(count - 1)
                    Array.Copy(Values, used, partValues, 0, count)
                End If
                used += count
                Using cmd As OdbcCommand = NewCommand("SELECT * FROM (" & part & ") AS q LIMIT 0", partValues)
                    Using reader As OdbcDataReader = cmd.ExecuteReader()
                        Dim partKinds(reader.FieldCount - 1) As String
                        For i As Integer = 0 To reader.FieldCount - 1
                            partKinds(i) = TypeKind(reader.GetFieldType(i))
                            If names.Count < reader.FieldCount Then names.Add(reader.GetName(i))
                        Next
                        kinds.Add(partKinds)
                    End Using
                End Using
            Next
        Catch e As OdbcException
            Return False
        End Try
        Dim asText(names.Count - 1) As Boolean
        Dim anyText As Boolean = False
        For Each partKinds As String() In kinds
            If partKinds.Length <> names.Count Then Return False
            For i As Integer = 0 To names.Count - 1
                If partKinds(i) <> kinds(0)(i) Then asText(i) = True : anyText = True
            Next
        Next
        If Not anyText Then Return False
        Dim aliases As New List(Of String)
        For i As Integer = 1 To names.Count
            aliases.Add("c" & i)
        Next
        Dim result As New StringBuilder
        For p As Integer = 0 To parts.Count - 1
            Dim columns As New List(Of String)
            For i As Integer = 0 To names.Count - 1
                Dim column As String = If(asText(i), "CAST(q.c" & (i + 1) & " AS varchar)", "q.c" & (i + 1))
                If p = 0 Then column &= " AS """ & names(i).Replace("""", """""") & """"
                columns.Add(column)
            Next
            If p > 0 Then result.Append(" ").Append(joins(p - 1)).Append(" ")
            result.Append("(SELECT ").Append(String.Join(",", columns)).Append(" FROM (").Append(parts(p)).Append(") AS q(").Append(String.Join(",", aliases)).Append("))")
        Next
        Query = result.Append(tail).ToString()
        Return True
    End Function

    ' The depth of parentheses at position Index of a masked query.
    Private Shared Function Depth(ByVal masked As String, ByVal Index As Integer) As Integer
        Dim d As Integer = 0
        For k As Integer = 0 To Index - 1
            If masked(k) = "("c Then d += 1 Else If masked(k) = ")"c Then d -= 1
        Next
        Return d
    End Function

    ' The kind of a column's type, as PostgreSQL matches the types of a UNION.
    Private Shared Function TypeKind(ByVal t As Type) As String
        Select Case Type.GetTypeCode(t)
            Case TypeCode.String, TypeCode.Char
                Return "text"
            Case TypeCode.DateTime
                Return "date"
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                Return "number"
        End Select
        Return t.FullName
    End Function

    Private Shared ReadOnly UnionPattern As New Regex("\bUNION(\s+ALL)?\b", RegexOptions.IgnoreCase)

    Private Shared ReadOnly OrderByPattern As New Regex("\bORDER\s+BY\b", RegexOptions.IgnoreCase)

    Private Shared ReadOnly AccessDatePattern As New Regex("\G#(?<m>\d{2})/(?<d>\d{2})/(?<y>\d{4})( (?<t>\d{2}:\d{2}:\d{2}))?#")

    Private Shared ReadOnly DeleteAllPattern As New Regex("\bDELETE\s+\*\s+FROM\b", RegexOptions.IgnoreCase)

    Private Shared ReadOnly CreateTablePattern As New Regex("^\s*CREATE\s+TABLE\b", RegexOptions.IgnoreCase)

    Private Shared ReadOnly CreateViewPattern As New Regex("^\s*CREATE\s+VIEW\b", RegexOptions.IgnoreCase)

    Private Shared ReadOnly BitTypePattern As New Regex("\bBit\b", RegexOptions.IgnoreCase)

    Private Shared ReadOnly NotNullPattern As New Regex("\s*(<>|!=)\s*NULL\b", RegexOptions.IgnoreCase)

    Private Shared ReadOnly TopPattern As New Regex("\bSELECT\s+(DISTINCT\s+)?(?<top>TOP\s+(?<n>\d+)(?<percent>\s+PERCENT)?\s+)", RegexOptions.IgnoreCase)

    Private Shared Function MaskStrings(ByVal sql As String) As String
        Dim chars As Char() = sql.ToCharArray()
        Dim inString As Boolean = False
        For k As Integer = 0 To chars.Length - 1
            If chars(k) = "'"c Then
                inString = Not inString
            ElseIf inString Then
                chars(k) = " "c
            End If
        Next
        Return New String(chars)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If mTransaction IsNot Nothing Then
            mTransaction.Dispose()
            mTransaction = Nothing
        End If
        mTransactionLevel = 0
        If mConnection IsNot Nothing Then
            mConnection.Dispose()
            mConnection = Nothing
        End If
    End Sub

End Class

''' <summary>
''' The rows of a query, walked as an RDO result set: rdoColumns("Name").Value on the current
''' row, MoveNext, EOF. Column names are matched without case (PostgreSQL returns them in lower
''' case); a NULL is DBNull.Value.
''' </summary>
Public Class GMDBResultSet

    Private ReadOnly mRows As New List(Of Object())
    Private ReadOnly mColumns As New GMDBColumns(Me)
    Private mPosition As Integer

    Friend Sub New(ByVal reader As IDataReader)
        For k As Integer = 0 To reader.FieldCount - 1
            mColumns.AddName(reader.GetName(k))
        Next
        While reader.Read()
            Dim values(reader.FieldCount - 1) As Object
            reader.GetValues(values)
            mRows.Add(values)
        End While
    End Sub

    Public ReadOnly Property rdoColumns() As GMDBColumns
        Get
            Return mColumns
        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean
        Get
            Return mPosition >= mRows.Count
        End Get
    End Property

    Public ReadOnly Property RowCount() As Integer
        Get
            Return mRows.Count
        End Get
    End Property

    Public Sub MoveNext()
        If mPosition < mRows.Count Then mPosition += 1
    End Sub

    Public Sub MoveFirst()
        mPosition = 0
    End Sub

    Public Sub Close()
        mRows.Clear()
        mPosition = 0
    End Sub

    Friend Function CurrentValue(ByVal index As Integer) As Object
        Return mRows(mPosition)(index)
    End Function

End Class

Public Class GMDBColumns

    Private ReadOnly mResultSet As GMDBResultSet
    Private ReadOnly mNames As New List(Of String)
    Private ReadOnly mIndex As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New(ByVal ResultSet As GMDBResultSet)
        mResultSet = ResultSet
    End Sub

    Friend Sub AddName(ByVal Name As String)
        If Not mIndex.ContainsKey(Name) Then mIndex.Add(Name, mNames.Count)
        mNames.Add(Name)
    End Sub

    ''' <summary>
    ''' A column by name or by position (from 0).
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As Object) As GMDBColumn
        Get
            Dim index As Integer
            If TypeOf Key Is String Then
                If Not mIndex.TryGetValue(CStr(Key), index) Then Throw New IndexOutOfRangeException("Column not found: " & CStr(Key))
            Else
                index = CInt(Key)
            End If
            Return New GMDBColumn(mResultSet, mNames(index), index)
        End Get
    End Property

End Class

Public Class GMDBColumn

    Private ReadOnly mResultSet As GMDBResultSet
    Private ReadOnly mIndex As Integer

    Friend Sub New(ByVal ResultSet As GMDBResultSet, ByVal Name As String, ByVal Index As Integer)
        mResultSet = ResultSet
        mIndex = Index
    End Sub

    Public ReadOnly Property Value() As Object
        Get
            Return mResultSet.CurrentValue(mIndex)
        End Get
    End Property

    ''' <summary>
    ''' A column given where its value is meant (RDO's default property) stands for its value.
    ''' </summary>
    Friend Shared Function Unwrap(ByVal SQLValue As Object) As Object
        If TypeOf SQLValue Is GMDBColumn Then Return CType(SQLValue, GMDBColumn).Value
        Return SQLValue
    End Function

End Class

''' <summary>
''' The database of a local Access file, once opened through DAO. The file's data lives in the
''' PostgreSQL database named after it, which GMDB opens by its data source (GDsn.InitAccess).
''' </summary>
Public Class GMDBDAO
    Inherits GMDB

    ''' <summary>
    ''' An Access file (…\Name.mdb) is the database of its base name here; a DSN stays as it is.
    ''' </summary>
    Public Shadows Function Init(ByVal DSN As String, Optional ByVal Job As GDeclaration.EDBJob = GDeclaration.EDBJob.EDBJobRW, Optional ByVal WithMessage As Boolean = True, Optional ByVal Exclusive As Boolean = False) As Boolean
        If DSN.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) Then DSN = Path.GetFileNameWithoutExtension(DSN.Replace("\"c, "/"c))
        Return MyBase.Init(DSN, Job, WithMessage, Exclusive)
    End Function
End Class
