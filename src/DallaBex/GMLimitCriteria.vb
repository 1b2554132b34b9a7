' Loads and saves the criteria rows that belong to a limit in the LimitCriteria table. SQL text is
' built by string concatenation and run through GGCI. The delete and insert methods open and end
' their own transaction when GCommit is true; otherwise they run inside the caller's transaction.
' Loading joins LimitCriteria with RefCriteria and CriteriaType and rebuilds the limit's criteria
' list. Each row is read twice: once into the limit criterion and once into its attached reference
' criterion.
Imports GBasic
Imports GSaleLimitDeclaration
Imports GDataFunction
Imports System.Windows.Forms
Imports GComboItem
Public Class GMLimitCriteria

    ''' <summary>
    ''' Removes only the rows for this limit's company and code whose Criteria matches a reference
    ''' criterion of the limit's criteria type. Rows with other criteria values stay.
    ''' </summary>
    Public Function DeleteAllCriteriaFromLimit(ByVal Limit As GLimit, ByVal GCommit As Boolean) As Boolean
        Dim MyOk As Boolean = True
        Dim strSQL As String

        If GCommit Then MyOk = GGCI.BeginTransaction
        If MyOk Then
            strSQL = "DELETE FROM LimitCriteria "
            strSQL = strSQL & " WHERE LimitCriteria.Criteria IN (SELECT RefCriteriaCode"
            strSQL = strSQL & " FROM LimitCriteria,CriteriaType "
            strSQL = strSQL & " WHERE CriteriaType.RefCriteriaCode=LimitCriteria.Criteria"
            strSQL = strSQL & " AND CriteriaType.Code=" & Limit.CriteriaTypeCode & ")"
            strSQL = strSQL & " AND CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
            strSQL = strSQL & " AND Limit_Code" & Limit.Code.VBtoSQLEgal
            MyOk = GGCI.ExecuteQuery(strSQL)
        End If
        ' The outcome is passed in, so a failed begin or a failed delete ends the transaction in
        ' its failed state.
        If GCommit Then GGCI.EndTransaction(MyOk)
        Return MyOk
    End Function


    Public Function AddNew(ByVal LimitCriteria As GLimitCriteria, ByVal GCommit As Boolean) As Boolean
        Dim MyOk As Boolean = True

        If GCommit Then MyOk = GGCI.BeginTransaction
        If MyOk Then
            Dim strSQL As String

            ' Keep the column order here in step with the value order appended below.
            strSQL = "INSERT INTO LimitCriteria (CompanyCode,Limit_Code,Criteria,Comparison,Val,LCType)"
            strSQL = strSQL & "VALUES (" & LimitCriteria.CompanyCode.VBtoSQL
            strSQL = strSQL & "," & LimitCriteria.Limit_Code.VBtoSQL
            strSQL = strSQL & "," & LimitCriteria.Criteria
            strSQL = strSQL & "," & LimitCriteria.Comparison
            strSQL = strSQL & "," & LimitCriteria.Val.VBtoSQL
            strSQL = strSQL & "," & LimitCriteria.LCType
            strSQL = strSQL & ")"
            MyOk = GGCI.ExecuteQuery(strSQL)
        End If
        If GCommit Then GGCI.EndTransaction(MyOk)
        ' Error details are set on any failure, including a failed BeginTransaction.
        If Not MyOk Then
            GGCI.Error.Class = "GMLimitCriteria"
            GGCI.Error.Method = "AddNew"
            GGCI.Error.Info = LimitCriteria.Limit_Code.Value & "-" & LimitCriteria.Criteria
        End If
        Return MyOk
    End Function


    Public Function GetAllCriteriaFromLimit(ByRef Limit As GLimit) As Boolean
        Dim MyOk As Boolean

        Dim result As GBasic.GMDBResultSet
        result = Nothing
        Dim strSQL As String

        strSQL = "SELECT LC.CompanyCode,LC.Limit_Code,LC.Criteria,LC.Comparison,LC.Val,LC.LCType"
        strSQL = strSQL & "," & MRefCriteria.GetFieldList
        strSQL = strSQL & " FROM LimitCriteria AS LC, RefCriteria AS RC, CriteriaType AS CT"
        strSQL = strSQL & " WHERE LC.CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
        strSQL = strSQL & " AND LC.Limit_Code" & Limit.Code.VBtoSQLEgal
        strSQL = strSQL & " AND CT.Code=" & Limit.CriteriaTypeCode
        strSQL = strSQL & " AND RC.Code=CT.RefCriteriaCode"
        strSQL = strSQL & " AND LC.Criteria=RC.Code"
        ' Rows are grouped by criterion, with Comparison descending within each criterion.
        strSQL = strSQL & " ORDER BY LC.Criteria, LC.Comparison DESC"
        MyOk = GGCI.ExecuteQueryWithResultNoNbr(strSQL, result)

        If MyOk Then
            Dim mLimitCriteria As GLimitCriteria
            Dim refCriteria As GRefCriteria

            ' The list is replaced only after a successful query, so a query with no rows leaves
            ' an empty list. A failed query keeps the old list.
            Limit.CriteriaList = New GCollectionGLimitCriteria
            While Not result.EOF
                mLimitCriteria = New GLimitCriteria
                refCriteria = New GRefCriteria
                ' The reference object is attached before it is filled. The fill at the next step
                ' therefore shows through the criterion's RefCriteria.
                mLimitCriteria.RefCriteria = refCriteria
                InitWithResult(result, mLimitCriteria)

                MRefCriteria.InitWithResult(result, refCriteria)
                Limit.CriteriaList.Add(mLimitCriteria, Nothing, Nothing, Nothing)
                result.MoveNext()
            End While
        End If
        ' The result can still be Nothing if the query failed before creating it.
        If Not result Is Nothing Then result.Close()
        Return MyOk
    End Function

    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef LimitCriteria As GLimitCriteria)
        LimitCriteria.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode"))
        LimitCriteria.Limit_Code.SQLToVB(result.rdoColumns("Limit_Code"))
        LimitCriteria.Criteria = result.rdoColumns("Criteria").Value
        LimitCriteria.Comparison = result.rdoColumns("Comparison").Value
        LimitCriteria.Val.SQLToVB(result.rdoColumns("Val"))
        ' A null LCType leaves the criterion's existing LCType value unchanged.
        If Not IsDBNull(result.rdoColumns("LCType").Value) Then
            LimitCriteria.LCType = result.rdoColumns("LCType").Value
        End If
    End Sub
End Class
