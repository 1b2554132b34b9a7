''' <summary>
''' Seeds and reads a fixed set of reference criteria held in two tables through the shared
''' connection GGlobal.GGCI. RefCriteria stores each criterion's code, data type and comparison
''' flag, and CriteriaType links each criterion code to a category code taken from ERefCriteriaType.
''' InitRefCriteria clears both tables through DeleteAllRefCriteria, then writes every criterion
''' through AddNewRefCriteria, handing the combined Boolean to EndTransaction. Find reads one
''' criterion back: it builds its SELECT from GetFieldList, fills the caller's GRefCriteria through
''' InitWithResult, then looks up the category with a second query. The seeding and lookup methods
''' report failure through a Boolean result.
''' </summary>
<System.Runtime.InteropServices.ProgId("GMRefCriteria_NET.GMRefCriteria")>
Public Class GMRefCriteria
    Public Function InitRefCriteria() As Boolean

        ' The seeding runs only if both tables were emptied. Otherwise the inserts would fail or
        ' duplicate existing codes. The deletes and the inserts are one transaction, so a failed
        ' insert leaves both tables as they were.
        InitRefCriteria = GGlobal.GGCI.BeginTransaction
        ' BeginTransaction's result gates everything, so if it fails no delete or insert runs and
        ' EndTransaction is not called.
        If InitRefCriteria Then
            ' DeleteAllRefCriteria is told to open and end a transaction of its own inside the one
            ' opened above, and its Boolean decides whether any insert is attempted.
            InitRefCriteria = DeleteAllRefCriteria(True)
            If InitRefCriteria Then
                ' Each code from 0 to 62 appears exactly once across the three groups below. Find
                ' requires exactly one RefCriteria row and one CriteriaType row per code, so a
                ' repeated code would make Find return False.
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 0, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 1, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 2, 0, 3)
                ' For example, code 3 with 2 and 63 builds INSERT INTO RefCriteria
                ' (Code,DataType,ComparisonFlag) VALUES(3,2,63), then a CriteriaType row pairing
                ' the numeric value of ERCTClient with 3.
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 3, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 4, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 5, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 6, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 7, 6, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 8, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 9, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 10, 5, 2)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 11, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 12, 5, 2)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 13, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 14, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 15, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 16, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 17, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 18, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 19, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 20, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 21, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 22, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 23, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 24, 1, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 25, 1, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 26, 1, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 27, 1, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 28, 5, 2)
                ' Codes 61 and 62, and 58 to 60 below, join the client group out of numeric order.
                ' Find looks rows up by code, so their position here only decides the order in
                ' which the inserts are attempted.
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 61, 5, 2)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 62, 5, 2)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 29, 5, 2)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 58, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 59, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTClient, 60, 1, 63)

                ' Order criteria take codes 30 to 44, each linked to the numeric value of
                ' ERCTOrder.
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 30, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 31, 5, 2)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 32, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 33, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 34, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 35, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 36, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 37, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 38, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 39, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 40, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 41, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 42, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 43, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTOrder, 44, 1, 63)

                ' Payment-order criteria take codes 45 to 57, which closes the range from 0 to 62
                ' with no gaps.
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 45, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 46, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 47, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 48, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 49, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 50, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 51, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 52, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 53, 2, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 54, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 55, 1, 63)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 56, 0, 3)
                InitRefCriteria = InitRefCriteria AndAlso AddNewRefCriteria(ERefCriteriaType.ERCTPaymentOrder, 57, 1, 63)

            End If
            ' Reached whether seeding succeeded or not once the transaction began, so that
            ' transaction is ended; the function's own Boolean is passed as the outcome and is
            ' also what the function returns.
            GGlobal.GGCI.EndTransaction(InitRefCriteria)
        End If
    End Function

    ''' <summary>
    ''' The result starts as False and only BeginTransaction can set it, so the deletes run only
    ''' when GCommit is True and that transaction opens. With GCommit False the function returns
    ''' False without touching either table.
    ''' </summary>
    Private Function DeleteAllRefCriteria(ByVal GCommit As Boolean) As Boolean
        Dim strSql As String
        With GGlobal.GGCI
            If GCommit Then
                DeleteAllRefCriteria = .BeginTransaction
            End If
            If DeleteAllRefCriteria Then
                strSql = "DELETE FROM RefCriteria"
                ' RefCriteria is emptied first; if this delete fails, the CriteriaType delete is
                ' skipped.
                DeleteAllRefCriteria = .ExecuteQuery(strSql)
            End If
            If DeleteAllRefCriteria Then
                ' Both tables are cleared inside the same transaction, so a failed second delete
                ' is handed to EndTransaction together with the first.
                strSql = "DELETE FROM CriteriaType"
                DeleteAllRefCriteria = .ExecuteQuery(strSql)
            End If
            If GCommit Then
                ' Receives True only when the transaction began and both deletes succeeded.
                .EndTransaction(DeleteAllRefCriteria)
            End If
        End With
    End Function

    ''' <summary>
    ''' Writes one criterion row and then its category link, building each statement by
    ''' concatenating the numbers into the SQL text. Returns True only if both inserts succeed. It
    ''' opens no transaction itself, so the caller's transaction decides whether a half-written pair
    ''' is kept, as in InitRefCriteria.
    ''' </summary>
    Private Function AddNewRefCriteria(ByVal RCType As ERefCriteriaType, ByVal Code As Short, ByRef DataType As Byte, ByVal ComparisonFlag As Short) As Boolean
        Dim strSql As String
        strSql = "INSERT INTO RefCriteria (Code,DataType,ComparisonFlag)"
        strSql = strSql & " VALUES(" & Code
        strSql = strSql & "," & DataType
        strSql = strSql & "," & ComparisonFlag
        strSql = strSql & ")"
        AddNewRefCriteria = GGlobal.GGCI.ExecuteQuery(strSql)
        ' The category link is written only after its criterion row exists, so a failed first
        ' insert never leaves an orphan link.
        If AddNewRefCriteria Then
            strSql = "INSERT INTO CriteriaType (Code,RefCriteriaCode)"
            ' The enum is concatenated as its numeric value, which becomes the category code.
            strSql = strSql & " VALUES(" & RCType
            ' Code ties this link to the RefCriteria row just inserted, and Find later looks the
            ' link up through RefCriteriaCode.
            strSql = strSql & "," & Code
            strSql = strSql & ")"
            AddNewRefCriteria = GGlobal.GGCI.ExecuteQuery(strSql)
        End If
    End Function

    ''' <summary>
    ''' Loads the criterion whose code matches Code into RefCriteria, then sets its CriteriaType
    ''' from the link table. Returns True only when each of the two queries succeeds and returns
    ''' exactly one row.
    ''' </summary>
    Public Function Find(ByVal Code As ERefCriteriaAdvanced, ByRef RefCriteria As GRefCriteria) As Boolean
        Dim strSql As String
        Dim lngRecordCount As Integer
        Dim rdoResult As GBasic.GMDBResultSet = Nothing

        Find = True
        strSql = "SELECT " & Me.GetFieldList()
        strSql = strSql & " FROM RefCriteria AS RC"
        ' Code is an enum, so it is concatenated as its number; a value of 45 gives WHERE Code=45.
        strSql = strSql & " WHERE Code=" & Code
        Find = GGlobal.GGCI.ExecuteQueryWithResult(strSql, rdoResult, lngRecordCount)
        ' Zero rows or duplicate rows both yield False.
        Find = Find And (lngRecordCount = 1)
        If Find Then
            Me.InitWithResult(rdoResult, RefCriteria)
            ' The first result set is closed and cleared here, so the close at the end applies
            ' only to the second query's result.
            rdoResult.Close()
            rdoResult = Nothing

            '查找引用标准所属的分类
            strSql = "SELECT Code FROM CriteriaType WHERE RefCriteriaCode=" & Code
            ' This second query reuses rdoResult and lngRecordCount and overwrites both.
            Find = GGlobal.GGCI.ExecuteQueryWithResult(strSql, rdoResult, lngRecordCount)
            ' If this fails, Find returns False even though Code, DataType and ComparisonFlag have
            ' already been copied into RefCriteria.
            Find = Find And (lngRecordCount = 1)
            If Find Then
                ' The value read here is the category code that AddNewRefCriteria stored from the
                ' enum; for code 45 it is the numeric value of ERCTPaymentOrder.
                RefCriteria.CriteriaType = rdoResult.rdoColumns("Code").Value
            End If
        End If

        ' Closes whichever result set is still held: the second one after the category lookup, or
        ' the first one when that query did not return exactly one row.
        If Not rdoResult Is Nothing Then
            rdoResult.Close()
        End If
    End Function

    ''' <summary>
    ''' The RC alias matches the FROM clause in Find. The column names must match those read in
    ''' InitWithResult.
    ''' </summary>
    Public Function GetFieldList() As String
        ' InitWithResult reads these columns by name, so their order in this list can change
        ' without affecting it.
        GetFieldList = "RC.Code, RC.DataType, RC.ComparisonFlag"
    End Function

    ''' <summary>
    ''' Reads the current row of result into RefCriteria. The result must contain the columns from
    ''' GetFieldList.
    ''' </summary>
    Public Function InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef RefCriteria As GRefCriteria) As Object
        ' Each column is read by name and assigned from Value, so each assignment depends on the
        ' stored value converting to the type of the matching GRefCriteria member.
        RefCriteria.Code = result.rdoColumns("Code").Value
        RefCriteria.DataType = result.rdoColumns("DataType").Value
        RefCriteria.ComparisonFlag = result.rdoColumns("ComparisonFlag").Value
    End Function
End Class
