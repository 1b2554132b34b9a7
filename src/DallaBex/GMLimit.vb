<System.Runtime.InteropServices.ProgId("GMLimit_NET.GMLimit")> _
Public Class GMLimit
	
	Private Enum EGMLimit
		ELimitNotFound = 0
		ELimitAddNew = 1
	End Enum
	
	Public Function AddNew(ByVal Limit As GLimit, ByVal GCommit As Boolean) As Boolean
		Dim sSQL As String
		Dim bExecuted As Boolean = True
		
		If GCommit Then
			bExecuted = GGCI.BeginTransaction()
		End If
		
		If bExecuted Then
			sSQL = "INSERT INTO [Limit] (CompanyCode,Code,CriteriaTypeCode,Label,Comment)"
			
			sSQL = sSQL & "VALUES (" & Limit.CompanyCode.VBtoSQL
			sSQL = sSQL & "," & Limit.Code.VBtoSQL
			sSQL = sSQL & "," & Limit.CriteriaTypeCode
			sSQL = sSQL & "," & Limit.Label.VBtoSQL
			sSQL = sSQL & "," & Limit.Comment.VBtoSQL
			sSQL = sSQL & ")"
			
			bExecuted = GGCI.ExecuteQuery(sSQL)
		End If
		
		If GCommit Then
			GGCI.EndTransaction(bExecuted)
		End If
		
		If Not bExecuted Then
			GGCI.Error.Class = "GMLimit"
			GGCI.Error.Method = "AddNew"
			GGCI.Error.Info = Limit.Code.Value & "-" & Limit.Label.Value
			GGCI.Error.message.Message = GGlobal.MMessage.FindMessage(EGGCDomain.EGGCGMLimit, 1)
		End If
		AddNew = bExecuted
	End Function
	
	Public Function Delete(ByVal Limit As GLimit, ByVal GCommit As Boolean) As Boolean
		Dim bExecuted As Boolean = True
		Dim sSQL As String
		
		If GCommit Then
			bExecuted = GGCI.BeginTransaction()
		End If
		
		If bExecuted Then
			bExecuted = GGlobal.MLimitCriteria.DeleteAllCriteriaFromLimit(Limit, False)
		End If
		
		If bExecuted Then
			sSQL = "DELETE FROM [Limit]"
			sSQL = sSQL & " WHERE Code" & Limit.Code.VBtoSQLEgal
			sSQL = sSQL & " AND CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
			sSQL = sSQL & " AND CriteriaTypeCode=" & Limit.CriteriaTypeCode
			bExecuted = GGCI.ExecuteQuery(sSQL)
		End If
		
		If GCommit Then
			GGCI.EndTransaction(bExecuted)
		End If
		Delete = bExecuted
	End Function
	
	Public Function Update(ByVal Limit As GLimit, ByVal GCommit As Boolean) As Boolean
		Dim bExecuted As Boolean = True
		Dim sSQL As String
		
		If GCommit Then
			bExecuted = GGCI.BeginTransaction()
		End If
		
		If bExecuted Then
			sSQL = "UPDATE [Limit] SET Label=" & Limit.Label.VBtoSQL
			sSQL = sSQL & ", Comment=" & Limit.Comment.VBtoSQL
			sSQL = sSQL & " WHERE Code" & Limit.Code.VBtoSQLEgal
			sSQL = sSQL & " AND CompanyCode" & Limit.CompanyCode.VBtoSQLEgal
			sSQL = sSQL & " AND CriteriaTypeCode=" & Limit.CriteriaTypeCode
			bExecuted = GGCI.ExecuteQuery(sSQL)
		End If
		
		If GCommit Then
			GGCI.EndTransaction(bExecuted)
		End If
		Update = bExecuted
	End Function
	
	Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal CriteriaTypeCode As GDeclaration.ERefCriteriaType, ByRef Limit As GLimit) As Boolean
		Dim bFind As Boolean
		Dim result As GBasic.GMDBResultSet = Nothing
		Dim nbRecord As Integer
		Dim sSQL As String
		
		sSQL = "SELECT CompanyCode,Code,CriteriaTypeCode,Label,Comment"
		sSQL = sSQL & " FROM [Limit]"
		sSQL = sSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
		sSQL = sSQL & " AND Code" & Code.VBtoSQLEgal
		sSQL = sSQL & " AND CriteriaTypeCode=" & CriteriaTypeCode
		bFind = GGCI.ExecuteQueryWithResult(sSQL, result, nbRecord)
		bFind = bFind And (nbRecord = 1)
		
		If bFind Then
			Call InitWithResult(result, Limit)
		Else
			GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMLimit, 0, GBasic.GDeclaration.EErrorLevel.ENone, "GMLimit", "Find", Code.Value, "", 0, "")
		End If
		If Not result Is Nothing Then
			result.Close()
		End If
		Find = bFind
	End Function
	
	Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef Limit As GLimit)
		Limit.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode"))
		Limit.Code.SQLToVB(result.rdoColumns("Code"))
		Limit.CriteriaTypeCode = CType(result.rdoColumns("CriteriaTypeCode").Value, GDeclaration.ERefCriteriaType)
		Limit.Label.SQLToVB(result.rdoColumns("Label"))
		Limit.Comment.SQLToVB(result.rdoColumns("Comment"))
	End Sub
	
	Public Function UseCriteria(ByVal Limit As GLimit, ByVal Criteria As GDeclaration.ERefCriteriaAdvanced) As Boolean
		Dim i As Short
		Dim bIsUse As Boolean = False
		
		For i = 1 To Limit.CriteriaList.Count
			If Limit.CriteriaList.Item(i).Criteria = Criteria Then
				bIsUse = True
				Exit For
			End If
		Next 
		UseCriteria = bIsUse
	End Function
	
	Private Function CreateSQLLimitationNumeric(ByRef Comparison As GDeclaration.EComparison, ByRef Criteria As String, ByRef Value As String, Optional ByRef NumValue As Boolean = False) As String
		Dim sSQL As String = ""
		
		If Comparison = GDeclaration.EComparison.ECEgal Then
			sSQL = Criteria & "=" & Value
		Else
			Select Case Comparison
				Case GDeclaration.EComparison.ECDiff
					sSQL = sSQL & Criteria & "<>" & Value
				Case GDeclaration.EComparison.ECGreater
					sSQL = sSQL & Criteria & ">" & Value
				Case GDeclaration.EComparison.ECLower
					sSQL = sSQL & Criteria & "<" & Value
				Case GDeclaration.EComparison.ECGreaterEgal
					sSQL = sSQL & Criteria & ">=" & Value
				Case GDeclaration.EComparison.ECLowerEgal
					sSQL = sSQL & Criteria & "<=" & Value
			End Select
		End If
		
		CreateSQLLimitationNumeric = sSQL
	End Function
	
	Private Function NumericSQLValue(ByVal Value As String) As String
		Dim dValue As Decimal
		
		If Decimal.TryParse(Trim(Value), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, dValue) Then
			Return dValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
		End If
		Return "NULL"
	End Function
	
	Private Function MakeQuerySystem(ByRef Val_Renamed As String, ByRef BaseType As GBasic.GDeclaration.EDBDriverType) As String
		Dim dtMax As New GBasic.GBDate
		
		If IsDate(Val_Renamed) And InStr(Val_Renamed, ",") <= 0 Then
			dtMax.Value = CDate(Val_Renamed)
			If Len(Val_Renamed) > 10 Then
				MakeQuerySystem = dtMax.DateTimeVBtoSQL(BaseType)
			Else
				MakeQuerySystem = dtMax.DateVBtoSQL(BaseType)
			End If
		Else
			Dim sParts() As String = Split(Val_Renamed, ",")
			Dim i As Integer
			For i = 0 To UBound(sParts)
				sParts(i) = NumericSQLValue(sParts(i))
			Next
			MakeQuerySystem = Join(sParts, ",")
		End If
	End Function
	
	Public Function MakeQueryLimitNumeric(ByRef Limit As GLimit, ByRef Criteria As GDeclaration.ERefCriteriaAdvanced, ByRef Field As String, ByRef BaseType As GBasic.GDeclaration.EDBDriverType) As String
		Dim iCurrent, iCpt As Short
		Dim bExists As Boolean
		Dim sField As String
		Dim sSQL As String = ""
		Dim val1 As New GBasic.GBString
		Dim dtVal As New GBasic.GBDate
		Dim bOr As Boolean
		Dim Refcriteria As New GRefCriteria
		Dim ord As String
		Dim unit As String
		
		dtVal.SetDateNull()
		bExists = Refcriteria.Find(Criteria)
		
		ord = ""
		unit = ""
		If Not Limit.CriteriaList Is Nothing Then
			For iCurrent = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(iCurrent).Criteria = Criteria Then
					iCpt = iCpt + 1
					sField = Field
					val1.Value = MakeQuerySystem(Limit.CriteriaList.Item(iCurrent).Val.Value, BaseType)
					If Limit.CriteriaList.Item(iCurrent).Comparison = GDeclaration.EComparison.ECEgal Then
						bOr = True
						If iCpt = 1 Then
							sSQL = sSQL & " AND ("
						Else
							sSQL = sSQL & " OR "
						End If
					Else
						If bOr Then
							bOr = False
							sSQL = sSQL & ") "
						End If
						sSQL = sSQL & " AND "
					End If
					
					If Limit.queryConcerningTheDate And Not Limit.CriteriaList.Item(iCurrent).LCType = GDeclaration.ELimitCriteriaType.ELCTDate Then
						If Limit.CriteriaList.Item(iCurrent).Comparison = GDeclaration.EComparison.ECDiff Then
							sSQL = sSQL & Field & "<>" & dtVal.DateVBtoSQL(BaseType) & " AND "
						End If
						If InStr(val1.Value, ",") > 0 Then
							Call GGCI.separeVal(val1.Value, ord, unit)
							sField = GBasicGBGlobal_definst.GB.SQLConverter.GDatePart(BaseType, Interval(Limit.CriteriaList.Item(iCurrent).LCType, True), Field)
							sSQL = sSQL & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(iCurrent).Comparison, sField, ord, False) & " AND "
						End If
						sField = GBasicGBGlobal_definst.GB.SQLConverter.GDatePart(BaseType, Interval(Limit.CriteriaList.Item(iCurrent).LCType, False), Field)
					End If
					
					sSQL = sSQL & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(iCurrent).Comparison, sField, CStr(IIf(unit <> "", unit, val1.Value)))
					unit = ""
				End If
				
			Next iCurrent
			
			If bOr Then
				bOr = False
				sSQL = sSQL & ") "
			End If
			
		End If
		
		MakeQueryLimitNumeric = sSQL
	End Function
	
	Public Function MakeQueryLimitMax(ByVal Limit As GLimit, ByRef Criteria As GDeclaration.ERefCriteriaAdvanced, ByVal BaseType As GBasic.GDeclaration.EDBDriverType, ByVal Table As String, ByVal Field As String, ByVal OperatingField As String, Optional ByVal NotExists As Boolean = False) As String
		Dim iCurrent, iCpt As Short
		Dim bExists As Boolean
		Dim sField As String
		Dim sSQL As String = ""
		Dim val1 As New GBasic.GBString
		Dim dtVal As New GBasic.GBDate
		Dim bOr As Boolean
		Dim Refcriteria As New GRefCriteria
		Dim sInterval As String
		Dim ord As String
		Dim unit As String
		
		dtVal.SetDateNull()
		bExists = Refcriteria.Find(Criteria)
		
		sInterval = "azerty"
		ord = ""
		unit = ""
		If Not Limit.CriteriaList Is Nothing Then
			For iCurrent = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(iCurrent).Criteria = Criteria Then
					iCpt = iCpt + 1
					sField = Field
					val1.Value = MakeQuerySystem(Limit.CriteriaList.Item(iCurrent).Val.Value, BaseType)
					If Limit.CriteriaList.Item(iCurrent).Comparison = GDeclaration.EComparison.ECEgal Then
						bOr = True
						If iCpt = 1 Then
							sSQL = sSQL & " AND ("
						Else
							sSQL = sSQL & " OR "
						End If
					Else
						If bOr Then
							bOr = False
							sSQL = sSQL & ") "
						End If
						sSQL = sSQL & " AND "
					End If
					
					If Limit.queryConcerningTheDate() Then
						If Limit.CriteriaList.Item(iCurrent).Comparison = GDeclaration.EComparison.ECDiff Then
							sSQL = sSQL & Field & "<>" & dtVal.DateVBtoSQL(BaseType) & " AND "
						End If
					End If
					
					If NotExists Then
						sSQL = sSQL & " NOT EXISTS (SELECT " & Field & " FROM " & Table & " WHERE "
					End If
					
					sSQL = sSQL & Field & " IN(SELECT DISTINCT " & Field & " FROM " & Table & " GROUP BY " & Field & " HAVING "
					If Limit.queryConcerningTheDate() Then
						sInterval = Interval(Limit.CriteriaList.Item(iCurrent).LCType, False)
						If Not String.IsNullOrEmpty(sInterval) Then
							If InStr(val1.Value, ",") > 0 Then
								Call GGCI.separeVal(val1.Value, ord, unit)
								sField = GBasicGBGlobal_definst.GB.SQLConverter.GDatePart(BaseType, Interval(Limit.CriteriaList.Item(iCurrent).LCType, True), "MAX(" & OperatingField & ")")
								sSQL = sSQL & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(iCurrent).Comparison, sField, ord, False) & " AND "
								val1.Value = unit
							End If
							sField = GBasicGBGlobal_definst.GB.SQLConverter.GDatePart(BaseType, Interval(Limit.CriteriaList.Item(iCurrent).LCType, False), "MAX(" & OperatingField & ")")
						Else
							sField = GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(BaseType, "MAX(" & OperatingField & ")", "dd/mm/yyyy")
						End If
					Else
						sField = "MAX(" & OperatingField & ")"
					End If
					
					If String.IsNullOrEmpty(sInterval) Then
						val1.Value = GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(BaseType, val1.Value, "dd/mm/yyyy")
					End If
					
					sSQL = sSQL & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(iCurrent).Comparison, sField, val1.Value, False)
					sSQL = sSQL & ")"
					If NotExists Then
						sSQL = sSQL & ")"
					End If
					
				End If
				
			Next iCurrent
			
			If bOr Then
				bOr = False
				sSQL = sSQL & ") "
			End If
		End If
		
		MakeQueryLimitMax = sSQL
	End Function
	
	Public Function MakeQueryLimit(ByRef Limit As GLimit, ByRef Criteria As GDeclaration.ERefCriteriaAdvanced, ByRef Field As String) As String
		Dim iCurrent, iCpt As Short
		Dim bExists As Boolean
		Dim sSQL As String = ""
		Dim val1 As New GBasic.GBString
		Dim bOr As Boolean
		Dim Refcriteria As New GRefCriteria
		
		bExists = Refcriteria.Find(Criteria)
		
		If Not Limit.CriteriaList Is Nothing Then
			For iCurrent = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(iCurrent).Criteria = Criteria Then
					iCpt = iCpt + 1
					val1.Value = Limit.CriteriaList.Item(iCurrent).Val.Value
					If InStr(val1.Value, ",") = 0 And Not Refcriteria.DataType = GDeclaration.EDataType.EDTNum Then
						val1.Value = val1.TranslateLikeCriteria(False)
					End If
					If Limit.CriteriaList.Item(iCurrent).Comparison = GDeclaration.EComparison.ECEgal Then
						bOr = True
						If iCpt = 1 Then
							sSQL = sSQL & " AND ("
						Else
							sSQL = sSQL & " OR "
						End If
					Else
						If bOr Then
							bOr = False
							sSQL = sSQL & ") "
						End If
						sSQL = sSQL & " AND "
					End If
					
					sSQL = sSQL & GBasicGBGlobal_definst.GB.CreateSQLLimitation(Limit.CriteriaList.Item(iCurrent).Comparison = GDeclaration.EComparison.ECEgal, Field, val1.Value, False)
				End If
				
			Next iCurrent
			
			If bOr Then
				bOr = False
				sSQL = sSQL & ") "
			End If
			
		End If
		
		MakeQueryLimit = sSQL
	End Function
	
	Public Function MakeQueryLimitWithNull(ByRef Limit As GLimit, ByRef Criteria As GDeclaration.ERefCriteriaAdvanced, ByRef Field As String, Optional ByRef List As Boolean = False) As String
		Dim iCurrent, iCpt As Short
		Dim sSQL As String = ""
		Dim bOr As Boolean
		Dim cond As String
		Dim val1 As New GBasic.GBString
		Dim valEmpty As New GBasic.GBString
		
		valEmpty.Value = "'*'"
		
		If Not Limit.CriteriaList Is Nothing Then
			For iCurrent = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(iCurrent).Criteria = Criteria Then
					iCpt = iCpt + 1
					val1.Value = Limit.CriteriaList.Item(iCurrent).Val.Value
					If InStr(val1.Value, ",") = 0 Then
						val1.Value = val1.TranslateLikeCriteria(False)
					End If
					If Limit.CriteriaList.Item(iCurrent).Comparison = GDeclaration.EComparison.ECEgal Then
						bOr = True
						If iCpt > 1 Then
							sSQL = sSQL & " OR "
						Else
							sSQL = sSQL & " AND ("
						End If
						
						If Trim(UCase(Limit.CriteriaList.Item(iCurrent).Val.Value)) = "NULL" Then
							If Not List Then
								cond = Field & " IS NULL "
							Else
								cond = GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, Field, valEmpty.Value, False)
							End If
							sSQL = sSQL & cond
						Else
							sSQL = sSQL & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, Field, val1.Value, False)
						End If
					Else
						If bOr Then
							bOr = False
							sSQL = sSQL & ")"
						End If
						sSQL = sSQL & " AND "
						If Trim(UCase(Limit.CriteriaList.Item(iCurrent).Val.Value)) = "NULL" Then
							If Not List Then
								cond = Field & " IS NOT NULL "
							Else
								cond = GBasicGBGlobal_definst.GB.CreateSQLLimitation(False, Field, valEmpty.Value, False)
							End If
							sSQL = sSQL & cond
						Else
							sSQL = sSQL & "("
							sSQL = sSQL & GBasicGBGlobal_definst.GB.CreateSQLLimitation(False, Field, val1.Value, False)
							sSQL = sSQL & " OR " & Field & " IS NULL)"
						End If
					End If
				End If
			Next iCurrent
			If bOr Then
				sSQL = sSQL & " ) "
			End If
		End If
		
		MakeQueryLimitWithNull = sSQL
	End Function
	
	Public Function MakeQueryLimitBoolean(ByRef Limit As GLimit, ByRef Criteria As GDeclaration.ERefCriteriaAdvanced, ByRef Field As String) As String
		Dim iCurrent As Short
		Dim sSQL As String = ""
		Dim val1 As New GBasic.GBBoolean
		
		If Not Limit.CriteriaList Is Nothing Then
			For iCurrent = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(iCurrent).Criteria = Criteria Then
					val1.Value = (CBool(Limit.CriteriaList.Item(iCurrent).Val.Value) = (Limit.CriteriaList.Item(iCurrent).Comparison = GDeclaration.EComparison.ECEgal))
					sSQL = " AND " & Field & "=" & val1.VBtoSQL(GGCI.BaseType)
				End If
				
			Next iCurrent
		End If
		
		MakeQueryLimitBoolean = sSQL
	End Function
	
	Public Function MakeQueryTs(ByRef Limit As GLimit) As String
		Dim iCurrent, iCpt As Short
		Dim sSQL As String = ""
		Dim val1 As New GBasic.GBString
		Dim Query As Boolean
		
		If Not Limit.CriteriaList Is Nothing Then
			For iCurrent = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(iCurrent).Criteria = GDeclaration.ERefCriteriaAdvanced.ERCATicket Then
					iCpt = iCpt + 1
					If iCpt = 1 Then
						sSQL = sSQL & " AND ("
					End If
					
					If Limit.CriteriaList.Item(iCurrent).Comparison = GDeclaration.EComparison.ECEgal Then
						If Query Then
							sSQL = sSQL & " OR "
						End If
						val1.Value = Limit.CriteriaList.Item(iCurrent).Val.Value
						If InStr(val1.Value, ",") Then
							sSQL = sSQL & " Code IN ( " & GBasicGBGlobal_definst.GB.PrepareTicketEnumCriteria(val1.Value) & ")"
						Else
							val1.Value = Mid(val1.Value, 1, 3)
							val1.Value = val1.TranslateLikeCriteria(False)
							sSQL = sSQL & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "ClientSaleOperation.TicketCode ", val1.Value, False)
						End If
						Query = True
					End If
				End If
			Next iCurrent
			
			If iCpt > 0 Then
				sSQL = sSQL & ")"
			End If
			
		End If
		
		If Query Then
			MakeQueryTs = sSQL
		Else
			MakeQueryTs = ""
		End If
	End Function
	
	Public Function MakeQueryTicketLimit(ByRef Limit As GLimit, ByRef Table As String) As String
		Dim iCurrent, iCpt As Short
		Dim bOr As Boolean
		Dim sSQL As String = ""
		Dim val1 As New GBasic.GBString
		Dim val2 As New GBasic.GBString
		
		If Not Limit.CriteriaList Is Nothing Then
			For iCurrent = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(iCurrent).Criteria = GDeclaration.ERefCriteriaAdvanced.ERCATicket Or Limit.CriteriaList.Item(iCurrent).Criteria = GDeclaration.ERefCriteriaAdvanced.ERCAOrderTicket Then
					iCpt = iCpt + 1
					val1.Value = Limit.CriteriaList.Item(iCurrent).Val.Value
					If InStr(val1.Value, ",") = 0 Then
						val2.Value = Mid(val1.Value, 4)
						val1.Value = Mid(val1.Value, 1, 3)
						val1.Value = val1.TranslateLikeCriteria(False)
					End If
					If Limit.CriteriaList.Item(iCurrent).Comparison = GDeclaration.EComparison.ECEgal Then
						bOr = True
						If iCpt = 1 Then
							sSQL = sSQL & " AND ( "
						Else
							sSQL = sSQL & " OR "
						End If
						If InStr(val1.Value, ",") = 0 Then
							If Not Trim(val2.Value) = "" And IsNumeric(Trim(val2.Value)) Then
								sSQL = sSQL & " ( "
								sSQL = sSQL & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, Table & ".TicketCode", val1.Value, False)
								sSQL = sSQL & " AND " & Table & ".TicketUsage =" & CInt(CShort(val2.Value)) & " ) "
							Else
								sSQL = sSQL & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, Table & ".TicketCode", val1.Value, False)
							End If
						Else
							sSQL = sSQL & " " & Table & ".TicketCode+Right('0'+Cstr(" & Table & ".TicketUsage),2) IN ( " & GBasicGBGlobal_definst.GB.PrepareEnumCriteria(val1.Value) & ")"
						End If
					Else
						If bOr Then
							sSQL = sSQL & " ) "
							bOr = False
						End If
						If InStr(val1.Value, ",") = 0 Then
							If Not Trim(val2.Value) = "" And IsNumeric(Trim(val2.Value)) Then
								sSQL = sSQL & " AND ( NOT ( "
								sSQL = sSQL & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, Table & ".TicketCode", val1.Value, False)
								sSQL = sSQL & " AND " & Table & ".TicketUsage =" & CInt(CShort(val2.Value)) & " ) ) "
							Else
								sSQL = sSQL & " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(False, Table & ".TicketCode", val1.Value, False)
							End If
						Else
							sSQL = sSQL & " AND " & Table & ".TicketCode+Right('0'+Cstr(" & Table & ".TicketUsage),2) NOT IN ( " & GBasicGBGlobal_definst.GB.PrepareEnumCriteria(val1.Value) & ")"
						End If
					End If
				End If
			Next iCurrent
			
			If bOr Then
				sSQL = sSQL & " ) "
			End If
		End If
		MakeQueryTicketLimit = sSQL
	End Function
	
	Public Function MakeQueryLimitCount(ByRef Limit As GLimit, ByRef Criteria As GDeclaration.ERefCriteriaAdvanced, ByRef Table As String, ByRef Field As String, Optional ByRef NotExists As Boolean = False) As String
		Dim iCurrent, iCpt As Short
		Dim bExists As Boolean
		Dim sSQL As String = ""
		Dim val1 As New GBasic.GBString
		Dim bOr As Boolean
		Dim Refcriteria As New GRefCriteria
		
		bExists = Refcriteria.Find(Criteria)
		
		If Not Limit.CriteriaList Is Nothing Then
			For iCurrent = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(iCurrent).Criteria = Criteria Then
					iCpt = iCpt + 1
					val1.Value = Limit.CriteriaList.Item(iCurrent).Val.Value
					If Limit.CriteriaList.Item(iCurrent).Comparison = GDeclaration.EComparison.ECEgal Then
						bOr = True
						If iCpt = 1 Then
							sSQL = sSQL & " AND ("
						Else
							sSQL = sSQL & " OR "
						End If
					Else
						If bOr Then
							bOr = False
							sSQL = sSQL & ") "
						End If
						sSQL = sSQL & " AND "
					End If
					
					If NotExists Then
						sSQL = sSQL & " NOT EXISTS (SELECT " & Field & " FROM " & Table & " WHERE "
					End If
					
					sSQL = sSQL & Field & " IN(SELECT " & Field & " FROM " & Table & " GROUP BY " & Field & " HAVING "
					sSQL = sSQL & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(iCurrent).Comparison, "COUNT(*)", NumericSQLValue(val1.Value)) & ")"
					
					If NotExists Then
						sSQL = sSQL & ")"
					End If
				End If
			Next iCurrent
			
			If bOr Then
				bOr = False
				sSQL = sSQL & ") "
			End If
			
		End If
		
		MakeQueryLimitCount = sSQL
	End Function
	
	Public Function MakeQueryLimitSum(ByRef Limit As GLimit, ByRef Criteria As GDeclaration.ERefCriteriaAdvanced, ByRef Table As String, ByRef Field As String, Optional ByRef NotExists As Boolean = False) As String
		Dim iCurrent, iCpt As Short
		Dim bExists As Boolean
		Dim sSQL As String = ""
		Dim val1 As New GBasic.GBString
		Dim bOr As Boolean
		Dim Refcriteria As New GRefCriteria
		
		bExists = Refcriteria.Find(Criteria)
		
		If Not Limit.CriteriaList Is Nothing Then
			For iCurrent = 1 To Limit.CriteriaList.Count
				If Limit.CriteriaList.Item(iCurrent).Criteria = Criteria Then
					iCpt = iCpt + 1
					val1.Value = Limit.CriteriaList.Item(iCurrent).Val.Value
					If Limit.CriteriaList.Item(iCurrent).Comparison = GDeclaration.EComparison.ECEgal Then
						bOr = True
						If iCpt = 1 Then
							sSQL = sSQL & " AND ("
						Else
							sSQL = sSQL & " OR "
						End If
					Else
						If bOr Then
							bOr = False
							sSQL = sSQL & ") "
						End If
						sSQL = sSQL & " AND "
					End If
					
					If NotExists Then
						sSQL = sSQL & " NOT EXISTS (SELECT " & Field & " FROM " & Table & " WHERE "
					End If
					
					If Criteria = GDeclaration.ERefCriteriaAdvanced.ERCASummonBoughtTime Then
						'Cas pour la récupération des sommes de points avec un ticket composé de plusieurs secondes
						'Ne pas faire le report pour les tickets composés :
						' - seconde 1 = 2h/jour
						' - seconde 2 = 2h/mois glissant
						sSQL = sSQL & Field & " IN(SELECT DISTINCT " & Field & " FROM " & Table & ",tmpUnitValues"
						sSQL = sSQL & " WHERE " & Table & ".CompanyCode=tmpUnitValues.CompanyCode"
						sSQL = sSQL & " AND " & GBasicGBGlobal_definst.GB.SQLConverter.GMid(GGCI.BaseType, Table & ".TicketCode", CInt(3), CInt(1))
						sSQL = sSQL & "=tmpUnitValues.Code AND tmpUnitValues.RefUnit=" & Limit.CriteriaList.Item(iCurrent).LCType
						sSQL = sSQL & " GROUP BY " & Field & " HAVING "
						sSQL = sSQL & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(iCurrent).Comparison, "SUM(tmpUnitValues.NumberOfRefUnit*" & Table & ".TicketUsage*" & Table & ".TicketQuantity)", NumericSQLValue(val1.Value)) & ")"
					ElseIf Criteria = GDeclaration.ERefCriteriaAdvanced.ERCAEMilesAmount Then 
						sSQL = sSQL & Field & " IN(SELECT DISTINCT " & Field & " FROM " & Table & " GROUP BY " & Field & " HAVING "
						sSQL = sSQL & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(iCurrent).Comparison, "SUM(" & Table & ".Quantity)", NumericSQLValue(val1.Value)) & ")"
					Else
						sSQL = sSQL & Field & " IN(SELECT DISTINCT " & Field & " FROM " & Table & " GROUP BY " & Field & " HAVING "
						sSQL = sSQL & CreateSQLLimitationNumeric(Limit.CriteriaList.Item(iCurrent).Comparison, "SUM(" & Table & ".Amount)", NumericSQLValue(val1.Value)) & ")"
					End If
					
					If NotExists Then
						sSQL = sSQL & ")"
					End If
				End If
			Next iCurrent
			
			If bOr Then
				bOr = False
				sSQL = sSQL & ") "
			End If
		End If
		
		MakeQueryLimitSum = sSQL
	End Function
	
	Private Function Interval(ByRef LCType As GDeclaration.ELimitCriteriaType, Optional ByRef first As Boolean = False) As String
		Interval = ""
		
		If LCType = GDeclaration.ELimitCriteriaType.ELCTYear Then
			Interval = "yyyy"
		End If
		
		If LCType = GDeclaration.ELimitCriteriaType.ELCTMonth Then
			Interval = "m"
		End If
		
		If LCType = GDeclaration.ELimitCriteriaType.ELCTDay Then
			Interval = "d"
		End If
		
		If LCType = GDeclaration.ELimitCriteriaType.ELCTDayMonth Then
			If first Then
				Interval = "d"
			Else
				Interval = "m"
			End If
		End If
		
		If LCType = GDeclaration.ELimitCriteriaType.ELCTDayYear Then
			If first Then
				Interval = "d"
			Else
				Interval = "yyyy"
			End If
		End If
		
		If LCType = GDeclaration.ELimitCriteriaType.ELCTMonthYear Then
			If first Then
				Interval = "m"
			Else
				Interval = "yyyy"
			End If
		End If
		
	End Function
End Class
