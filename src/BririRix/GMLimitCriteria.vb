' Stores and loads the criteria rows of a limit in the LimitCriteria table, keyed by CompanyCode
' and Limit_Code, each holding a criteria reference, a comparison and a text value.
' GetAllCriteriaFromLimit rebuilds Limit.CriteriaList, which the GMLimit query builders and
' Describe read. The write methods follow the same GCommit transaction pattern as GMLimit, so
' GMLimit.Delete can run DeleteAllCriteriaFromLimit inside its own transaction by passing False.
Option Strict Off
Option Explicit On
Friend Class GMLimitCriteria
	
	Private Enum EGMLimitCriteria
		Efile
	End Enum
	
	''' <summary>
	''' Deletes every criteria row of the limit in one statement. When no row exists, the outcome
	''' depends only on ExecuteQuery.
	''' </summary>
	Public Function DeleteAllCriteriaFromLimit(ByRef Limit As GLimit, ByRef GCommit As Boolean) As Boolean
		Dim SQL As String
		Dim ReturnValue As Boolean
		
		ReturnValue = True
		
		'Begin the transaction
		If GCommit Then ReturnValue = GGlobal.MDB.BeginTransaction
		
		If ReturnValue Then
			SQL = "DELETE *"
			SQL = SQL & " FROM LimitCriteria"
			SQL = SQL & " WHERE CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
			SQL = SQL & " AND Limit_Code" & Limit.Code.VBtoSQLEgal
			ReturnValue = GGlobal.MDB.ExecuteQuery(SQL)
		End If
		
		'End of the transaction
		If GCommit Then GGlobal.MDB.EndTransaction(ReturnValue)
		DeleteAllCriteriaFromLimit = ReturnValue
	End Function
	
	Public Function AddNew(ByRef LimitCriteria As GLimitCriteria, ByRef GCommit As Boolean) As Boolean
		Dim SQL As String
		Dim ReturnValue As Boolean
		
		ReturnValue = True
		'Begin the transaction
		If GCommit Then ReturnValue = GGlobal.MDB.BeginTransaction
		
		If ReturnValue Then
			SQL = "INSERT INTO LimitCriteria (CompanyCode,Limit_Code,Criteria,Comparison,Val)"
			SQL = SQL & "VALUES (" & LimitCriteria.CompanyCode.VBtoSQL
			SQL = SQL & "," & LimitCriteria.Limit_Code.VBtoSQL
			' Criteria and Comparison are stored as their numeric enum values, which
			' InitWithResult assigns back directly.
			SQL = SQL & "," & CStr(LimitCriteria.Criteria)
			SQL = SQL & "," & CStr(LimitCriteria.Comparison)
			SQL = SQL & "," & LimitCriteria.Val.VBtoSQL
			SQL = SQL & ")"
			
			ReturnValue = GGlobal.MDB.ExecuteQuery(SQL)
		End If
		'End of the transaction
		If GCommit Then GGlobal.MDB.EndTransaction(ReturnValue)
		AddNew = ReturnValue
	End Function
	
	''' <summary>
	''' Builds a fresh CriteriaList only when the query succeeds; on failure the existing list is
	''' left as it was. Rows arrive ordered by Criteria and then by Comparison descending, and that
	''' is the order the GMLimit builders walk.
	''' </summary>
	Public Function GetAllCriteriaFromLimit(ByRef Limit As GLimit) As Boolean
		Dim SQL As String
		Dim result As GBasic.GMDBResultSet = Nothing
		Dim LimitCriteria As GLimitCriteria
		Dim ReturnValue As Boolean
		Dim RefCriteria As GRefCriteria
		
		SQL = "SELECT LC.CompanyCode,LC.Limit_Code,LC.Criteria,LC.Comparison,LC.Val"
		SQL = SQL & " FROM LimitCriteria as LC"
		SQL = SQL & " WHERE LC.CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
		SQL = SQL & " AND LC.Limit_Code" & Limit.Code.VBtoSQLEgal
		SQL = SQL & " ORDER BY LC.Criteria, LC.Comparison DESC"
		
		ReturnValue = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQL, result)
		
		If ReturnValue Then
			Limit.CriteriaList = New GCollectionGLimitCriteria
			Do While Not result.EOF
				LimitCriteria = New GLimitCriteria
				' Each entry gets its own GRefCriteria, filled from the stored criteria reference
				' after the row is read.
				RefCriteria = New GRefCriteria
				LimitCriteria.RefCriteria = RefCriteria
				Call InitWithResult(result, LimitCriteria)
				Call RefCriteria.Find(LimitCriteria.Criteria)
				Limit.CriteriaList.Add(LimitCriteria)
				result.MoveNext()
			Loop 
		End If
		
		GetAllCriteriaFromLimit = ReturnValue
	End Function
	
	Private Sub InitWithResult(ByRef result As GBasic.GMDBResultSet, ByRef LimitCriteria As GLimitCriteria)
        LimitCriteria.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        LimitCriteria.Limit_Code.SQLToVB(result.rdoColumns("Limit_Code").Value)
        ' Assigns the raw column values to the enum properties, relying on the implicit conversion
        ' that Option Strict Off allows.
        LimitCriteria.Criteria = result.rdoColumns("Criteria").Value
        LimitCriteria.Comparison = result.rdoColumns("Comparison").Value
        LimitCriteria.Val.SQLToVB(result.rdoColumns("Val").Value)
	End Sub
	
	Public Sub Describe(ByRef LimitCriteria As GLimitCriteria)
		With GGlobal.SummaryFile
			' Writes the criteria label from message group 3 and the comparison label from group
			' 4, passed through Tabul with 33 and 15, followed by the raw value.
			.WriteLine_Renamed("     " & UpgradeSupport.GBasicGBGlobal_definst.GB.Tabul(GGlobal.MMessage.FindMessage(3, CInt(LimitCriteria.Criteria)), 33) & UpgradeSupport.GBasicGBGlobal_definst.GB.Tabul(GGlobal.MMessage.FindMessage(4, CInt(LimitCriteria.Comparison)), 15) & LimitCriteria.Val.Value)
		End With
	End Sub
End Class
