' Builds the SQL text that reads client payment operations joined to their client rows, for one
' export line. The method walks the line's column list in order, appending one select expression
' per database-backed column and aliasing it by position. It then adds the join, a company filter,
' an optional date window on either accounting or operation date, and the limit fragments. The
' window uses the class's StartDate and EndDate, so those must be set before the call. The result
' comes back through the req argument, while the Boolean return only reports whether every column
' code was understood.
Option Strict Off
Option Explicit On

Partial Class GWTStandard
	Implements BririRix.GWTInterface
	
	''' <summary>
	''' req is overwritten rather than appended to, and Line, Limit and WorkingDate are only read.
	''' On False, req holds a partial statement and the error object has been initialised.
	''' </summary>
	Private Function MakeQueryClientPayment(ByRef Line As GLine, ByRef Limit As GLimit, ByRef WorkingDate As GDeclaration.EWorkingDate, ByRef req As String) As Boolean
		
		' Début construction de la requete
		req = "SELECT C.CompanyCode"
		
		Dim ColExp As GColExp
		Dim i As Short
		Dim StrTempo As String
		
		' Construction de la requete avec les champs selectionnés
		For i = 1 To Line.ColExpList.Count
			' The collection is walked 1-based, and i becomes the ColN alias, so the alias numbers
			' follow the list order.
			ColExp = Line.ColExpList.Item(i)
			
			' Interpretation de la reference
			Select Case ColExp.RefInfo_Code
				Case GDeclaration.ERefInfoCode.ERI_CashState_InternalRef
					req = req & ", CPO.CashState_InternalRef"
				Case GDeclaration.ERefInfoCode.ERI_Client_PaymentID
					' The internal reference is converted to text through the SQL converter for
					' the current base type. This lets it be trimmed and joined with the cash
					' state reference by "+".
					StrTempo = GB.SQLConverter.GCStr(GGC.BaseType, "CPO.InternalRef")
					StrTempo = GB.SQLConverter.GTrim(GGC.BaseType, "CPO.CashState_InternalRef") & "+" & GB.SQLConverter.GTrim(GGC.BaseType, StrTempo)
					req = req & ", " & StrTempo
				Case GDeclaration.ERefInfoCode.ERIAmount
					req = req & ", CPO.Amount"
				Case GDeclaration.ERefInfoCode.ERI_PaymentType_Code
					req = req & ", CPO.PaymentTypeCode"
				Case GDeclaration.ERefInfoCode.ERI_OperationType
					req = req & ", CPO.OperationType"
				Case GDeclaration.ERefInfoCode.ERITransactionCode
					req = req & ", CPO.TransactionCode"
				' Both the date and the day-number codes read the same column, so any later
				' difference between them has to come from the code that consumes the result.
				Case GDeclaration.ERefInfoCode.ERIAccountingDate, GDeclaration.ERefInfoCode.ERIAccountingDayNumber
					req = req & ", CPO.AccountingDate"
				Case GDeclaration.ERefInfoCode.ERI_Client_Type
					req = req & ", C.ClientType"
				Case GDeclaration.ERefInfoCode.ERI_Client_Country
					req = req & ", C.Country_ListCode"
				Case GDeclaration.ERefInfoCode.ERI_Client_Mobile
					req = req & ", C.MobilNumber"
				Case GDeclaration.ERefInfoCode.ERI_Client_Mailing
					req = req & ", C.Mailing"
				Case GDeclaration.ERefInfoCode.ERI_Client_CommercialMailing
					req = req & ", C.CommercialMailing"
				Case GDeclaration.ERefInfoCode.ERI_Client_ThirdPartMailing
					req = req & ", C.ThirdPartMailing"
				Case GDeclaration.ERefInfoCode.ERI_Client_Ref
					req = req & ", C.CExternalRef"
				Case GDeclaration.ERefInfoCode.ERICompanyCode
					req = req & ", C.CompanyCode"
				Case GDeclaration.ERefInfoCode.ERI_Client_Code
					req = req & ", C.Code"
				Case GDeclaration.ERefInfoCode.ERI_Client_Name
					req = req & ", C.Name"
				Case GDeclaration.ERefInfoCode.ERI_Client_Surname
					req = req & ", C.Surname"
				Case GDeclaration.ERefInfoCode.ERI_Client_Sex
					req = req & ", C.Sex"
				Case GDeclaration.ERefInfoCode.ERI_Client_BirthDate
					req = req & ", C.BirthDate"
				Case GDeclaration.ERefInfoCode.ERI_Client_Address1
					req = req & ", C.Address1"
				Case GDeclaration.ERefInfoCode.ERI_Client_Address2
					req = req & ", C.Address2"
				Case GDeclaration.ERefInfoCode.ERI_Client_Address3
					req = req & ", C.Address3"
				Case GDeclaration.ERefInfoCode.ERI_Client_Address4
					req = req & ", C.Address4"
				Case GDeclaration.ERefInfoCode.ERI_Client_PostCode
					req = req & ", C.PostCode"
				Case GDeclaration.ERefInfoCode.ERI_Client_Town
					req = req & ", C.Town"
				Case GDeclaration.ERefInfoCode.ERI_Client_TelephonNumber
					req = req & ", C.TelephonNumber"
				Case GDeclaration.ERefInfoCode.ERI_Client_FaxNumber
					req = req & ", C.FaxNumber"
				Case GDeclaration.ERefInfoCode.ERI_Client_Mail
					req = req & ", C.Mail"
				Case GDeclaration.ERefInfoCode.ERI_Client_Comment
					req = req & ", C.Comment"
				Case GDeclaration.ERefInfoCode.ERI_Client_InsertDate
					req = req & ", C.InsertDate"
				' Running line numbers are filled in outside the query. Selecting the constant 1
				' keeps a placeholder column at this position.
				Case GDeclaration.ERefInfoCode.ERI_RunningTableExp_LineNum, GDeclaration.ERefInfoCode.ERI_RunningExport_LineNum, GDeclaration.ERefInfoCode.ERI_RunningBatch_LineNum
					req = req & ", 1"
				Case GDeclaration.ERefInfoCode.ERI_CC_TaxID, GDeclaration.ERefInfoCode.ERI_CC_Code, GDeclaration.ERefInfoCode.ERI_CC_Name, GDeclaration.ERefInfoCode.ERI_CC_Address1, GDeclaration.ERefInfoCode.ERI_CC_Address2, GDeclaration.ERefInfoCode.ERI_CC_Address3, GDeclaration.ERefInfoCode.ERI_CC_PostCode, GDeclaration.ERefInfoCode.ERI_CC_Country, GDeclaration.ERefInfoCode.ERI_CC_Town, GDeclaration.ERefInfoCode.ERI_CC_TelephonNumber, GDeclaration.ERefInfoCode.ERI_CC_FaxNumber, GDeclaration.ERefInfoCode.ERI_CC_Mail, GDeclaration.ERefInfoCode.ERI_CC_Comment, GDeclaration.ERefInfoCode.ERI_CC_Contract_Code, GDeclaration.ERefInfoCode.ERI_CC_Nationality, GDeclaration.ERefInfoCode.ERI_CC_DateOfPayment, GDeclaration.ERefInfoCode.ERI_CC_BillingPeriod, GDeclaration.ERefInfoCode.ERI_CC_UpdateDate, GDeclaration.ERefInfoCode.ERI_CC_DefaultPayment, GDeclaration.ERefInfoCode.ERI_CC_DateOfPaymentType, GDeclaration.ERefInfoCode.ERI_CC_IBAN_Num, GDeclaration.ERefInfoCode.ERI_CC_IBAN_Label, GDeclaration.ERefInfoCode.ERI_CC_BAddress1, GDeclaration.ERefInfoCode.ERI_CC_BAddress2, GDeclaration.ERefInfoCode.ERI_CC_BAddress3, GDeclaration.ERefInfoCode.ERI_CC_BPostCode, GDeclaration.ERefInfoCode.ERI_CC_BTown, GDeclaration.ERefInfoCode.ERI_CC_BCountry, GDeclaration.ERefInfoCode.ERI_CC_ContactName, GDeclaration.ERefInfoCode.ERI_CC_ContactSurname, GDeclaration.ERefInfoCode.ERI_CC_InsertDate, GDeclaration.ERefInfoCode.ERI_CC_ExternRef, GDeclaration.ERefInfoCode.ERI_CC_ContactJob, GDeclaration.ERefInfoCode.ERI_CC_BContactName, GDeclaration.ERefInfoCode.ERI_CC_BTelephonNumber, GDeclaration.ERefInfoCode.ERI_CC_BFaxNumber, GDeclaration.ERefInfoCode.ERI_CC_BMail, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankName, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankBIC, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress1, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress2, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankPostCode, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankTown, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankCountry, GDeclaration.ERefInfoCode.ERI_CC_ActivityCode, GDeclaration.ERefInfoCode.ERI_CC_LegalStatus, GDeclaration.ERefInfoCode.ERI_CC_Contract_Type
					' Every contract-customer code selects only the customer code. For all codes
					' except ERI_CC_Code itself, NeedExpandCC is set on the column, because the
					' code alone is not the wanted value.
					req = req & ", C.ContractCustomer_Code"
					If ColExp.RefInfo_Code <> GDeclaration.ERefInfoCode.ERI_CC_Code Then
						ColExp.NeedExpandCC = True
					End If
				' These codes, and the ones in the following cases, add nothing to the select list
				' but are still accepted, so they do not fall into the error branch.
				Case GDeclaration.ERefInfoCode.ERI_VersionG7
					' Rien a faire
				Case GDeclaration.ERefInfoCode.ERIFixedDate, GDeclaration.ERefInfoCode.ERIFixedNumber, GDeclaration.ERefInfoCode.ERIFixedText, GDeclaration.ERefInfoCode.ERISeparator, GDeclaration.ERefInfoCode.ERIStartRunDate, GDeclaration.ERefInfoCode.ERINumCounter
					'Ne rien faire
				Case GDeclaration.ERefInfoCode.ERI_Season_Code, GDeclaration.ERefInfoCode.ERI_Season_Label, GDeclaration.ERefInfoCode.ERI_Season_StartDate, GDeclaration.ERefInfoCode.ERI_Season_EndDate
					'Ne rien faire
				Case GDeclaration.ERefInfoCode.ERI_RunningBatch_Code, GDeclaration.ERefInfoCode.ERI_RunningBatch_Label, GDeclaration.ERefInfoCode.ERI_RunningBatch_UserCode, GDeclaration.ERefInfoCode.ERI_RunningExport_Code, GDeclaration.ERefInfoCode.ERI_RunningExport_Label, GDeclaration.ERefInfoCode.ERI_RunningTableExp_Code, GDeclaration.ERefInfoCode.ERI_RunningTableExp_Label
					'Ne rien faire
				Case GDeclaration.ERefInfoCode.ERI_RunningExportNumOrder, GDeclaration.ERefInfoCode.ERI_RunningTableExpNumOrder
					' Ne rien Faire
					
				Case Else
					' Champs non pris en compte avec le domaine
					GGlobal.GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.ERunGlobalErrMsg.ERGEMFieldNotValid, True), GBasic.GDeclaration.EErrorLevel.ELError, "GWTStandard", "MakeQueryClientPayment", GGlobal.MMessage.FindMessage(0, ColExp.RefInfo_Code), "", 0, "")
					' Any code not listed above stops the whole build, and the message identifies
					' the offending reference code.
					MakeQueryClientPayment = False
					Exit Function
			End Select
			
			' The alias is added only when MRefInfo reports the code as a database field. For
			' example, with Amount first and Client_Name second, both reported as database fields,
			' the start is "SELECT C.CompanyCode, CPO.Amount as Col1, C.Name as Col2".
			If GGlobal.MRefInfo.IsDBRefInfo(ColExp.RefInfo_Code) Then
				req = req & " as Col" & CStr(i)
			End If
		Next 
		
		' Construction du reste de la requete
		req = req & " FROM (Client as C"
		' The inner join keeps only clients that have at least one payment operation and yields
		' one row per operation. Both company code and client code must match.
		req = req & " INNER JOIN ClientPaymentOperation AS CPO"
		req = req & " ON (CPO.ClientCompanyCode = C.CompanyCode"
		req = req & " AND CPO.ClientCode = C.Code)"
		req = req & ")"
		' VBtoSQLEgal supplies the comparison against the line's company code, so the statement is
		' always limited to one company.
		req = req & " WHERE C.CompanyCode" & Line.CompanyCode.VBtoSQLEgal
		
		' Time Limit
		Select Case WorkingDate
			' Both bounds are inclusive (>= and <=). Any WorkingDate value other than these two
			' adds no date condition at all.
			Case GDeclaration.EWorkingDate.EWDAccountingDate
				req = req & " AND CPO.AccountingDate" & ">=" & StartDate.DateTimeVBtoSQL(GGC.BaseType)
				req = req & " AND CPO.AccountingDate" & "<=" & EndDate.DateTimeVBtoSQL(GGC.BaseType)
			Case GDeclaration.EWorkingDate.EWDOperationDate
				req = req & " AND CPO.OperationDate" & ">=" & StartDate.DateTimeVBtoSQL(GGC.BaseType)
				req = req & " AND CPO.OperationDate" & "<=" & EndDate.DateTimeVBtoSQL(GGC.BaseType)
		End Select
		
		' Each limit call returns a fragment for its criterion and the given column, appended
		' directly to the WHERE clause. Client type and external reference use the WithNull
		' variant, while payment type uses the plain one.
		req = req & Limit.MakeQueryLimitWithNull(GDeclaration.ERefCriteria.ERCClientType, "C.ClientType")
		req = req & Limit.MakeQueryLimitWithNull(GDeclaration.ERefCriteria.ERCClientExternalRef, "C.CExternalRef")
		req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCPaymentType, "CPO.PaymentTypeCode")
		
		' True is reached only when every column code matched a case above.
		MakeQueryClientPayment = True
	End Function
End Class
