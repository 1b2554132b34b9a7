' Reads and writes rows of the Translation table and uses their items to translate values. Find
' loads one row by company and code, while the shared Result cursor walks all rows for a
' reference-info code: FindFirstTranslationFromRefInfo opens it, FindNextTranslationFromRefInfo
' advances it and closes it at the end, and CloseResult closes it early. AddNew, Update and Delete
' take a GCommit flag. True wraps the work in its own MDB transaction, and False leaves it to the
' caller. Translate maps a value through the translation's item list, and PrintReport fills and
' runs a report for one translation.
Imports Microsoft.VisualBasic.Compatibility

Friend Class GMTranslation
	Private Enum EGMTranslation
		''' <summary>
		''' Error number that Translate records when neither the value nor a &lt;DEFAULT&gt; item is
		''' found.
		''' </summary>
		EValTransNotFound = 0
	End Enum
	
	''' <summary>
	''' Cursor shared by FindFirstTranslationFromRefInfo and FindNextTranslationFromRefInfo, so only
	''' one such walk can be in progress per instance. Find declares its own local Result and does
	''' not disturb it.
	''' </summary>
	Private Result As GBasic.GMDBResultSet
	
	''' <summary>
	''' Returns True at once when no column expression uses the translation. Otherwise it builds a
	''' list of each column expression that uses it and shows the delete-list dialog. It returns
	''' True only if that dialog answers OK.
	''' </summary>
	Public Function IsDeleteValid(ByVal Translation As GTranslation) As Boolean
		Dim ColExp As GColExp
		Dim DeleteList As GUI.GDeleteList
		Dim MsgList As Collection
		Dim Found As Boolean
		
		MsgList = New Collection
		DeleteList = New GUI.GDeleteList
		
		ColExp = New GColExp
		
		IsDeleteValid = True
		
		Found = GGlobal.MColExp.FindFirstColExpUsingTranslation(Translation, ColExp)
		While Found
			' One message per column expression, made of two looked-up texts, the expression's
			' line code and its order padded to two digits. For example, NumOrder 3 gives "03" and
			' 12 stays "12".
			MsgList.Add(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDObjectNames, 3) & " " & ColExp.Line_Code.Value & " - " & GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDObjectNames, 4) & " " & VB6.Format(ColExp.NumOrder, "00"))
			Found = GGlobal.MColExp.FindNextColExpUsingTranslation(ColExp)
		End While
		
		If MsgList.Count > 0 Then
			DeleteList.EnableDelete = True
			DeleteList.ObjectCode = Translation.Code.Value
			IsDeleteValid = (GUIGUIGlobal_definst.GU.ShowDeleteList(DeleteList, MsgList) = System.Windows.Forms.DialogResult.OK)
		End If
		
	End Function
	
	''' <summary>
	''' Needed only when a caller stops walking before FindNextTranslationFromRefInfo reaches EOF,
	''' since that method closes the cursor itself.
	''' </summary>
	Public Sub CloseResult()
		Result.Close()
	End Sub
	
	''' <summary>
	''' Limited to the company in GGlobal.GGEXPI, not the company of the passed object, with rows in
	''' Code order. On success the first row fills Translation and Result stays open for
	''' FindNextTranslationFromRefInfo. With no rows it closes Result and returns False.
	''' </summary>
	Public Function FindFirstTranslationFromRefInfo(ByVal RefInfo_Code As GDeclaration.ERefInfoCode, ByRef Translation As GTranslation) As Boolean
		Dim SQLQuery As String
		Dim NumRows As Integer
		
		FindFirstTranslationFromRefInfo = True
		
		SQLQuery = "SELECT CompanyCode, Code, Label, RefInfo_Code"
		SQLQuery = SQLQuery & " FROM Translation WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal
		SQLQuery = SQLQuery & " AND RefInfo_Code=" & RefInfo_Code
		SQLQuery = SQLQuery & " ORDER BY Code"
		
		FindFirstTranslationFromRefInfo = MDB.ExecuteQueryWithResult(SQLQuery, Result, NumRows)
		If FindFirstTranslationFromRefInfo Then
			If NumRows <> 0 Then
				InitWithResult(Result, Translation)
			Else
				Result.Close()
				FindFirstTranslationFromRefInfo = False
			End If
		End If
		
	End Function
	
	''' <summary>
	''' Call only after FindFirstTranslationFromRefInfo returned True and while Result is still
	''' open. At EOF it closes Result and returns False, leaving Translation as it was.
	''' </summary>
	Public Function FindNextTranslationFromRefInfo(ByRef Translation As GTranslation) As Boolean
		FindNextTranslationFromRefInfo = True
		
		Result.MoveNext()
		If Result.EOF Then
			Result.Close()
			FindNextTranslationFromRefInfo = False
		End If
		If FindNextTranslationFromRefInfo Then
			InitWithResult(Result, Translation)
		End If
		
	End Function
	
	''' <summary>
	''' Succeeds only when exactly one row matches, so zero or several rows return False without
	''' filling Translation. The local Result is closed whenever the query itself ran.
	''' </summary>
	Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Translation As GTranslation) As Boolean
		Dim SQLQuery As String
		Dim NumRows As Integer
		Dim Result As GBasic.GMDBResultSet
		
		SQLQuery = "SELECT CompanyCode, Code, Label, RefInfo_Code"
		SQLQuery = SQLQuery & " FROM Translation WHERE Code" & Code.VBtoSQLEgal
		SQLQuery = SQLQuery & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
		Find = MDB.ExecuteQueryWithResult(SQLQuery, Result, NumRows)
		If Find Then
			Find = (NumRows = 1)
			If Find Then
				InitWithResult(Result, Translation)
			End If
			Result.Close()
		End If
		
	End Function
	
	''' <summary>
	''' With GCommit True the insert runs in its own transaction, and EndTransaction receives the
	''' final success flag. With False no transaction call is made here, so the caller's transaction
	''' covers the insert.
	''' </summary>
	Public Function AddNew(ByVal Translation As GTranslation, ByVal GCommit As Boolean) As Boolean
		Dim SQLQuery As String
		
		AddNew = True
		
		If GCommit Then
			AddNew = MDB.BeginTransaction()
		End If
		
		If AddNew Then
			SQLQuery = "INSERT INTO Translation (CompanyCode,Code,Label,RefInfo_Code)"
			SQLQuery = SQLQuery & "VALUES (" & Translation.CompanyCode.VBtoSQL
			SQLQuery = SQLQuery & "," & Translation.Code.VBtoSQL
			SQLQuery = SQLQuery & "," & Translation.Label.VBtoSQL
			SQLQuery = SQLQuery & "," & Translation.RefInfo_Code
			SQLQuery = SQLQuery & ")"
			
			AddNew = MDB.ExecuteQuery(SQLQuery)
		End If
		
		If GCommit Then
			MDB.EndTransaction(AddNew)
		End If
	End Function
	
	''' <summary>
	''' Only Label is written. Code and CompanyCode select the row, and RefInfo_Code is not changed
	''' by this method.
	''' </summary>
	Public Function Update(ByVal Translation As GTranslation, ByVal GCommit As Boolean) As Boolean
		Dim SQLQuery As String
		
		Update = True
		
		If GCommit Then
			Update = MDB.BeginTransaction()
		End If
		
		If Update Then
			SQLQuery = "UPDATE Translation SET Label=" & Translation.Label.VBtoSQL
			SQLQuery = SQLQuery & " WHERE Code" & Translation.Code.VBtoSQLEgal
			SQLQuery = SQLQuery & " AND CompanyCode" & Translation.CompanyCode.VBtoSQLEgal
			
			Update = MDB.ExecuteQuery(SQLQuery)
		End If
		
		If GCommit Then
			MDB.EndTransaction(Update)
		End If
	End Function
	
	Public Function Delete(ByVal Translation As GTranslation, ByVal GCommit As Boolean) As Boolean
		Dim SQLQuery As String
		
		Delete = True
		If GCommit Then
			Delete = MDB.BeginTransaction()
		End If
		
		If Delete Then
			' Dependent column expressions and items are handled before the Translation row
			' itself, and each step runs only if the previous one succeeded. Both are called with
			' GCommit False so they share this method's transaction.
			Delete = GGlobal.MColExp.UnlinkAllColExpFromTranslation(Translation, False)
		End If
		
		If Delete Then
			Delete = GGlobal.MTranslationItem.DeleteAllItemFromTranslation(Translation, False)
		End If
		
		If Delete Then
			SQLQuery = "DELETE FROM Translation WHERE Code" & Translation.Code.VBtoSQLEgal
			SQLQuery = SQLQuery & " AND CompanyCode" & Translation.CompanyCode.VBtoSQLEgal
			Delete = MDB.ExecuteQuery(SQLQuery)
		End If
		
		If GCommit Then
			MDB.EndTransaction(Delete)
		End If
		
	End Function
	
	''' <summary>
	''' An empty Val returns True and leaves ValTrans untouched. Items are loaded only while
	''' ItemList is Nothing, and the cached list is reused afterwards. A miss falls back to the
	''' &lt;DEFAULT&gt; item when WithDefaultValue is set. Otherwise an error is recorded with
	''' detail such as "T1 X-&gt;?" for code T1 and value X. If loading fails, False is returned
	''' with no error recorded here.
	''' </summary>
	Public Function Translate(ByVal Translation As GTranslation, ByVal Val As String, ByRef ValTrans As String, ByVal WithDefaultValue As Boolean) As Boolean
		Dim TItem As GTranslationItem
		
		TItem = Nothing
		Translate = True
		If Val <> "" Then
			If Translation.ItemList Is Nothing Then
				Translate = Translation.FindAllItem
			End If
			If Translate Then
				TItem = Translation.ItemList.FindItem(Val)
				If TItem Is Nothing Then
					If WithDefaultValue Then
						TItem = Translation.ItemList.FindItem("<DEFAULT>")
					End If
				End If
				Translate = Not (TItem Is Nothing)
				If Not Translate Then
					GGlobal.GGEXPI.Error.Init(GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGMTranslation, EGMTranslation.EValTransNotFound, GBasic.GDeclaration.EErrorLevel.ELError, "GMTranslation", "Translate", Translation.Code.Value & " " & Val & "->?", "", 0, "")
				End If
			End If
			If Translate Then
				ValTrans = TItem.ValTrans.Value
			End If
		End If
	End Function
	
	Private Sub InitWithResult(ByVal Result As GBasic.GMDBResultSet, ByRef Translation As GTranslation)
		Translation.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
		Translation.Code.SQLToVB(Result.rdoColumns("Code").Value)
		Translation.Label.SQLToVB(Result.rdoColumns("Label").Value)
		Translation.RefInfo_Code = Result.rdoColumns("RefInfo_Code").Value
	End Sub
	
	Private Enum EReportTranslation
		EFRHNow = 0
		EFRHValTrans = 1
	End Enum

	''' <summary>
	''' Passes the company and translation codes as report parameters. Header formulas get localized
	''' texts passed through VBtoCR and wrapped in single quotes, and the window takes the report
	''' title.
	''' </summary>
	Public Sub PrintReport(ByVal Translation As GTranslation)
		Dim Report As GUI.GReportDoc
		Dim PathReport As String
		Dim Co As GData.GCompany
		Dim Found As Boolean
		
		PathReport = ""
		
		Co = New GData.GCompany
		
		Report = New GUI.GReportDoc
		Report.ParameterFields(0) = "PCompanyCode;" & GGlobal.GGEXPI.Company.Code.Value & ";TRUE"
		Report.ParameterFields(1) = "PTranslationCode;" & Translation.Code.Value & ";TRUE"
		
		Found = GDataGDGlobal_definst.GD.FindCompany(GGlobal.GGEXPI.Company.Code, Co)
		Report.FFormulas(0) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDReportTranslation, 0)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.ActiveSeasonLabel & "'"
		Report.FFormulas(1) = "FRHEditComp='" & Co.Name.VBtoCR & " (" & Co.Code.VBtoCR & ")'"
		Report.ReportTitle = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDObjectNames, 6) & " " & Translation.Code.Value & " - " & Translation.Label.Value
		Report.WindowTitle = Report.ReportTitle
		Report.FFormulas(2) = "FRHVal='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDRefInfo, Translation.RefInfo_Code)) & "'"
		Report.FFormulas(3) = "FRHValTrans='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDReportTranslation, 1)) & "'"
		Report.FFormulas(4) = "FSTCOMM='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDSpecialTranslation, 0)) & "'"
		Report.FFormulas(5) = "FSTBED='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDSpecialTranslation, 1)) & "'"
		Report.FFormulas(6) = "FSTSepVal='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDSpecialTranslation, 4)) & "'"
		Report.FFormulas(7) = "FSTSignP='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDSpecialTranslation, 2)) & "'"
		Report.FFormulas(8) = "FSTSignN='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDSpecialTranslation, 3)) & "'"
		
		Report.WindowState = System.Windows.Forms.FormWindowState.Maximized
		Report.Destination = 0
		
		' The report file name comes from the Report/Translation config entry and is resolved
		' under G7Path. The connection string combines the DSN from GGEXPI with UserName and
		' Password from GB.
		Found = Config.ReadString("Report", "Translation", "", PathReport, False)
		Report.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & PathReport
		Report.Connect = "DSN=" & GGlobal.GGEXPI.DSN & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
		
		Report.Action = 1
		
	End Sub
	
End Class
