''' <summary>
''' Writes and reads TranslationItem rows, each linked to a translation by company code and
''' Translation_Code. GetAllItemFromTranslation fills a collection keyed by Val through
''' InitWithResult. The ValTrans column is written with VBToSQLWithPipe and read back with
''' SQLToVBWithoutTrim, unlike the conversions used for the other columns. The write methods take
''' GCommit to run either in their own transaction or inside the caller's.
''' </summary>
Friend Class GMTranslationItem
	
	''' <summary>
	''' Removes every item of the translation in one statement. GMTranslation.Delete calls it with
	''' GCommit False so it runs inside that method's transaction.
	''' </summary>
	Public Function DeleteAllItemFromTranslation(ByVal Translation As GTranslation, ByVal GCommit As Boolean) As Boolean
		Dim SQLQuery As String
		
		DeleteAllItemFromTranslation = True
		
		If GCommit Then
			DeleteAllItemFromTranslation = MDB.BeginTransaction()
		End If
		
		If DeleteAllItemFromTranslation Then
			SQLQuery = "DELETE FROM TranslationItem WHERE CompanyCode" & Translation.CompanyCode.VBtoSQLEgal
			SQLQuery = SQLQuery & " AND Translation_Code" & Translation.Code.VBtoSQLEgal
			DeleteAllItemFromTranslation = MDB.ExecuteQuery(SQLQuery)
		End If
		
		If GCommit Then
			MDB.EndTransaction(DeleteAllItemFromTranslation)
		End If
		
	End Function
	
	Public Function AddNew(ByVal TranslationItem As GTranslationItem, ByVal GCommit As Boolean) As Boolean
		Dim SQLQuery As String
		
		AddNew = True
		
		If GCommit Then
			AddNew = MDB.BeginTransaction()
		End If
		
		If AddNew Then
			SQLQuery = "INSERT INTO TranslationItem (CompanyCode,Translation_Code,Val,ValTrans)"
			SQLQuery = SQLQuery & "VALUES (" & TranslationItem.CompanyCode.VBtoSQL
			SQLQuery = SQLQuery & "," & TranslationItem.Translation_Code.VBtoSQL
			SQLQuery = SQLQuery & "," & TranslationItem.Val.VBtoSQL
			SQLQuery = SQLQuery & "," & VBToSQLWithPipe(TranslationItem.ValTrans)
			SQLQuery = SQLQuery & ")"
			
			AddNew = MDB.ExecuteQuery(SQLQuery)
		End If
		
		If GCommit Then
			MDB.EndTransaction(AddNew)
		End If
	End Function
	
	''' <summary>
	''' Items are appended to the caller's List, keyed by Val. An empty result leaves List unchanged
	''' and still returns True.
	''' </summary>
	Public Function GetAllItemFromTranslation(ByVal Translation As GTranslation, ByRef List As GCollectionGTranslationItem) As Boolean
		Dim TranslationItem As GTranslationItem
		Dim SQLQuery As String
		Dim Result As GBasic.GMDBResultSet
		
		Result = Nothing
		
		SQLQuery = "SELECT CompanyCode, Translation_Code, Val, ValTrans"
		SQLQuery = SQLQuery & " FROM TranslationItem"
		SQLQuery = SQLQuery & " WHERE CompanyCode" & Translation.CompanyCode.VBtoSQLEgal
		SQLQuery = SQLQuery & " AND Translation_Code" & Translation.Code.VBtoSQLEgal
		
		GetAllItemFromTranslation = MDB.ExecuteQueryWithResultNoNbr(SQLQuery, Result)
		If GetAllItemFromTranslation Then
			While Not Result.EOF
				TranslationItem = New GTranslationItem
				InitWithResult(Result, TranslationItem)
				List.Add(TranslationItem, TranslationItem.Val.Value, Nothing, Nothing)
				Result.MoveNext()
			End While
		End If
		
	End Function
	
	''' <summary>
	''' Reads only the current row; the loop in GetAllItemFromTranslation advances the cursor.
	''' </summary>
	Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef TranslationItem As GTranslationItem)
		TranslationItem.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
		TranslationItem.Translation_Code.SQLToVB(result.rdoColumns("Translation_Code").Value)
		TranslationItem.Val.SQLToVB(result.rdoColumns("Val").Value)
		TranslationItem.ValTrans.Value = SQLToVBWithoutTrim(result.rdoColumns("ValTrans").Value)
	End Sub
End Class
