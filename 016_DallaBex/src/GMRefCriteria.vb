<System.Runtime.InteropServices.ProgId("GMRefCriteria_NET.GMRefCriteria")>
Public Class GMRefCriteria
    Public Function InitRefCriteria() As Boolean

        ' The seeding runs only if both tables were emptied. Otherwise the inserts would fail or
        ' duplicate existing codes.
        InitRefCriteria = DeleteAllRefCriteria(True)
        If InitRefCriteria Then
            ' Each code from 0 to 62 appears exactly once across the three groups below. Find
            ' requires exactly one RefCriteria row and one CriteriaType row per code, so a
            ' repeated code would make Find return False.
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 0, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 1, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 2, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 3, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 4, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 5, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 6, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 7, 6, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 8, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 9, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 10, 5, 2)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 11, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 12, 5, 2)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 13, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 14, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 15, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 16, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 17, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 18, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 19, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 20, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 21, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 22, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 23, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 24, 1, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 25, 1, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 26, 1, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 27, 1, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 28, 5, 2)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 61, 5, 2)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 62, 5, 2)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 29, 5, 2)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 58, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 59, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_Promotion, 60, 1, 63)

            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 30, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 31, 5, 2)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 32, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 33, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 34, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 35, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 36, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 37, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 38, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 39, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 40, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 41, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 42, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 43, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecItem, 44, 1, 63)

            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecSupp, 45, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecSupp, 46, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecSupp, 47, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecSupp, 48, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecSupp, 49, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecSupp, 50, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecSupp, 51, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecSupp, 52, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecSupp, 53, 2, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecSupp, 54, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecSupp, 55, 1, 63)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecSupp, 56, 0, 3)
            AddNewRefCriteria(ERefCriteriaType.RCType_PromoSpecSupp, 57, 1, 63)

        End If
    End Function

    Private Function DeleteAllRefCriteria(ByVal GCommit As Boolean) As Boolean
        Dim strSql As String
        With GGlobal.GGCI
            If GCommit Then
                DeleteAllRefCriteria = .BeginTransaction
            End If
            If DeleteAllRefCriteria Then
                strSql = "DELETE FROM RefCriteria"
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
            strSql = strSql & "," & Code
            strSql = strSql & ")"
            AddNewRefCriteria = GGlobal.GGCI.ExecuteQuery(strSql)
        End If
    End Function

    Public Function Find(ByVal Code As ERefCriteriaAdvanced, ByRef RefCriteria As GRefCriteria) As Boolean
        Dim strSql As String
        Dim lngRecordCount As Integer
        Dim rdoResult As GBasic.GMDBResultSet = Nothing

        Find = True
        strSql = "SELECT " & Me.GetFieldList()
        strSql = strSql & " FROM RefCriteria AS RC"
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
            Find = GGlobal.GGCI.ExecuteQueryWithResult(strSql, rdoResult, lngRecordCount)
            ' If this fails, Find returns False even though Code, DataType and ComparisonFlag have
            ' already been copied into RefCriteria.
            Find = Find And (lngRecordCount = 1)
            If Find Then
                RefCriteria.CriteriaType = rdoResult.rdoColumns("Code").Value
            End If
        End If

        If Not rdoResult Is Nothing Then
            rdoResult.Close()
        End If
    End Function

    ''' <summary>
    ''' The RC alias matches the FROM clause in Find. The column names must match those read in
    ''' InitWithResult.
    ''' </summary>
    Public Function GetFieldList() As String
        GetFieldList = "RC.Code, RC.DataType, RC.ComparisonFlag"
    End Function

    ''' <summary>
    ''' Reads the current row of result into RefCriteria. The result must contain the columns from
    ''' GetFieldList.
    ''' </summary>
    Public Function InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef RefCriteria As GRefCriteria) As Object
        RefCriteria.Code = result.rdoColumns("Code").Value
        RefCriteria.DataType = result.rdoColumns("DataType").Value
        RefCriteria.ComparisonFlag = result.rdoColumns("ComparisonFlag").Value
    End Function
End Class
