' Builds, in the ByRef req argument, a SQL SELECT on the ContractCustomer table for one export
' line. Each column expression of the line becomes one selected column, in list order. The query
' is then filtered by company code, an optional insert or update date window, and the line's limit
' criteria. The Boolean result is False when an expression's reference code is not supported here;
' in that case req is left part-built and an error is recorded on the global error object.
Option Strict Off
Option Explicit On

Partial Friend Class GWTStandard
	Implements GWTInterface
	
	
	Private Function MakeQueryCC(ByRef Line As GLine, ByRef Limit As GLimit, ByRef WorkingDate As GDeclaration.EWorkingDate, ByRef req As String) As Boolean
		Dim i As Short
		Dim ColExp As GColExp
		Dim CCInfo_Code As GDeclaration.ERefInfoCode
		
		' CompanyCode is always the first column, so the query stays valid even when the line has
		' no expressions or none of them adds a column.
		req = "SELECT CompanyCode"
		' The list is walked from 1, and i is reused below as the alias suffix, so column aliases
		' follow the expressions' positions in the list.
		For i = 1 To Line.ColExpList.Count
			ColExp = Line.ColExpList.Item(i)
			CCInfo_Code = ColExp.RefInfo_Code
			Select Case CCInfo_Code
				Case GDeclaration.ERefInfoCode.ERI_CC_Contract_Type
					req = req & ", ContractType"
				Case GDeclaration.ERefInfoCode.ERI_CC_LegalStatus
					req = req & ", LegalStatus"
				Case GDeclaration.ERefInfoCode.ERI_CC_ActivityCode
					req = req & ", ActivityCode"
				Case GDeclaration.ERefInfoCode.ERI_CC_ExternRef
					req = req & ", ExternRef"
				Case GDeclaration.ERefInfoCode.ERI_CC_ContactJob
					req = req & ", ContactJob"
				Case GDeclaration.ERefInfoCode.ERI_CC_BContactName
					req = req & ", BContactName"
				Case GDeclaration.ERefInfoCode.ERI_CC_BTelephonNumber
					req = req & ", BTelephonNumber"
				Case GDeclaration.ERefInfoCode.ERI_CC_BFaxNumber
					req = req & ", BFaxNumber"
				Case GDeclaration.ERefInfoCode.ERI_CC_BMail
					req = req & ", BMail"
				Case GDeclaration.ERefInfoCode.ERI_CC_TaxID
					req = req & ", TaxID"
				Case GDeclaration.ERefInfoCode.ERI_CC_InsertDate
					req = req & ", InsertDate"
				Case GDeclaration.ERefInfoCode.ERI_CC_BillingPeriod
					req = req & ", BillingPeriod"
				Case GDeclaration.ERefInfoCode.ERICompanyCode
					req = req & ", CompanyCode"
				Case GDeclaration.ERefInfoCode.ERI_CC_DateOfPaymentType
					req = req & ", DateOfPaymentType"
				Case GDeclaration.ERefInfoCode.ERI_CC_DefaultPayment
					req = req & ", DefaultPayment"
				Case GDeclaration.ERefInfoCode.ERI_CC_UpdateDate
					req = req & ", UpdateDate"
				Case GDeclaration.ERefInfoCode.ERI_CC_DateOfPayment
					req = req & ", DateOfPayment"
				Case GDeclaration.ERefInfoCode.ERI_CC_Nationality
					req = req & ", Nationality"
				Case GDeclaration.ERefInfoCode.ERI_CC_Contract_Code
					req = req & ", Contract_Code"
				Case GDeclaration.ERefInfoCode.ERI_CC_Comment
					req = req & ", Comment"
				Case GDeclaration.ERefInfoCode.ERI_CC_Mail
					req = req & ", Mail"
				Case GDeclaration.ERefInfoCode.ERI_CC_FaxNumber
					req = req & ", FaxNumber"
				Case GDeclaration.ERefInfoCode.ERI_CC_TelephonNumber
					req = req & ", TelephonNumber"
				Case GDeclaration.ERefInfoCode.ERI_CC_Country
					req = req & ", Country"
				Case GDeclaration.ERefInfoCode.ERI_CC_PostCode
					req = req & ", PostCode"
				Case GDeclaration.ERefInfoCode.ERI_CC_Address3
					req = req & ", Address3"
				Case GDeclaration.ERefInfoCode.ERI_CC_Address2
					req = req & ", Address2"
				Case GDeclaration.ERefInfoCode.ERI_CC_Address1
					req = req & ", Address1"
				Case GDeclaration.ERefInfoCode.ERI_CC_Type
					req = req & ", CustomerType"
				' Running line-number codes select the constant 1, which gives the row a
				' placeholder column at this position.
				Case GDeclaration.ERefInfoCode.ERI_RunningTableExp_LineNum, GDeclaration.ERefInfoCode.ERI_RunningExport_LineNum, GDeclaration.ERefInfoCode.ERI_RunningBatch_LineNum
					req = req & ", 1"
				Case GDeclaration.ERefInfoCode.ERI_CC_Town
					req = req & ", Town"
				Case GDeclaration.ERefInfoCode.ERI_CC_Code
					req = req & ", Code"
				Case GDeclaration.ERefInfoCode.ERI_CC_Name
					req = req & ", Name"
				Case GDeclaration.ERefInfoCode.ERI_CC_BAddress1
					req = req & ", BAddress1"
				Case GDeclaration.ERefInfoCode.ERI_CC_BAddress2
					req = req & ", BAddress2"
				Case GDeclaration.ERefInfoCode.ERI_CC_BAddress3
					req = req & ", BAddress3"
				Case GDeclaration.ERefInfoCode.ERI_CC_BPostCode
					req = req & ", BPostCode"
				Case GDeclaration.ERefInfoCode.ERI_CC_BTown
					req = req & ", BTown"
				Case GDeclaration.ERefInfoCode.ERI_CC_BCountry
					req = req & ", BCountry"
				Case GDeclaration.ERefInfoCode.ERI_CC_ContactName
					req = req & ", ContactName"
				Case GDeclaration.ERefInfoCode.ERI_CC_ContactSurname
					req = req & ", ContactSurname"
				' Every IBAN-related code selects the customer Code instead of a bank field and
				' flags the expression with NeedExpandCC, so the IBAN detail is looked up from
				' that code later.
				Case GDeclaration.ERefInfoCode.ERI_CC_IBAN_Num, GDeclaration.ERefInfoCode.ERI_CC_IBAN_Label, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankName, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankBIC, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress1, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress2, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankPostCode, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankTown, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankCountry
					req = req & " , Code"
					ColExp.NeedExpandCC = True
				' The empty cases below are accepted codes that add no column to this query, so
				' they must not fall through to the error branch.
				Case GDeclaration.ERefInfoCode.ERI_VersionG7
					
				Case GDeclaration.ERefInfoCode.ERIFixedDate, GDeclaration.ERefInfoCode.ERIFixedNumber, GDeclaration.ERefInfoCode.ERIFixedText, GDeclaration.ERefInfoCode.ERISeparator, GDeclaration.ERefInfoCode.ERIStartRunDate, GDeclaration.ERefInfoCode.ERINumCounter
					
				Case GDeclaration.ERefInfoCode.ERI_Season_Code, GDeclaration.ERefInfoCode.ERI_Season_Label, GDeclaration.ERefInfoCode.ERI_Season_StartDate, GDeclaration.ERefInfoCode.ERI_Season_EndDate
					
				Case GDeclaration.ERefInfoCode.ERI_RunningBatch_Code, GDeclaration.ERefInfoCode.ERI_RunningBatch_Label, GDeclaration.ERefInfoCode.ERI_RunningBatch_UserCode, GDeclaration.ERefInfoCode.ERI_RunningExport_Code, GDeclaration.ERefInfoCode.ERI_RunningExport_Label, GDeclaration.ERefInfoCode.ERI_RunningTableExp_Code, GDeclaration.ERefInfoCode.ERI_RunningTableExp_Label
					
				Case GDeclaration.ERefInfoCode.ERI_RunningExportNumOrder, GDeclaration.ERefInfoCode.ERI_RunningTableExpNumOrder
					
				' Any code not listed above is rejected: an error naming the code is recorded, and
				' the function returns False without finishing the query.
				Case Else
					Call GGlobal.GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.ERunGlobalErrMsg.ERGEMFieldNotValid, True), GBasic.GDeclaration.EErrorLevel.ELError, "GWTStandard", "MakeQueryCC", GGlobal.MMessage.FindMessage(0, CCInfo_Code), "", 0, "")
					MakeQueryCC = False
					Exit Function
			End Select
			' The alias binds the column to its expression index; for example, Town as the third
			' expression yields ", Town as Col3".
			If GGlobal.MRefInfo.IsDBRefInfo(CCInfo_Code) = True Then
				req = req & " as Col" & i
			End If
		Next 
		req = req & " FROM ContractCustomer"
		' No operator is written before the company code, so the text returned by VBtoSQLEgal must
		' carry both the comparison and the value.
		req = req & " WHERE CompanyCode" & Line.CompanyCode.VBtoSQLEgal
		' WorkingDate picks which column bounds the StartDate/EndDate window, and both ends are
		' inclusive; any other WorkingDate value adds no date filter at all.
		Select Case WorkingDate
			Case GDeclaration.EWorkingDate.EWDInsertDate
				' The dates are formatted for the current database type held in GD.BaseType, so
				' the same code works across database types.
				req = req & " AND InsertDate>=" & StartDate.DateTimeVBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
				req = req & " AND InsertDate<=" & EndDate.DateTimeVBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
			Case GDeclaration.EWorkingDate.EWDUpdateDate
				req = req & " AND UpdateDate>=" & StartDate.DateTimeVBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
				req = req & " AND UpdateDate<=" & EndDate.DateTimeVBtoSQL(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
		End Select
		' Each Limit call appends its own filter text for one criterion, applied to the named
		' column; the order-entry criterion is a Boolean one and is formatted for the database
		' type.
		req = req & Limit.MakeQueryLimitBoolean(GDeclaration.ERefCriteria.ERCCCOrderEntry, "OrderEntry", UpgradeSupport.GDataGDGlobal_definst.GD.BaseType)
		req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCContractCustomerCode, "Code")
		req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCContractCustomerType, "CustomerType")
		req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCContractType, "ContractType")
		' True is reached only after every expression has been accepted and all filters have been
		' appended.
		MakeQueryCC = True
	End Function
End Class
