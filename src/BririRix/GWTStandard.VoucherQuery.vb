' Builds the SQL SELECT text that reads order operations for one export line and returns it
' through the ByRef req argument. Four fixed ticket and customer columns come first, then one
' expression for each column of Line.ColExpList, and those items are flagged so their raw keys can
' be expanded later. CashState is joined only when a column or a criterion needs it. A WHERE
' clause follows, built from the line's company, a date range from the instance's StartDate and
' EndDate, and the Limit criteria. An unsupported column code records an error and ends the method
' with False.
Option Strict Off
Option Explicit On

Imports GCor.GLog
Imports GCorFct.GFct
Imports GCorFct.GErr

Imports GCOR.GAccount
Partial Class GWTStandard
	Implements GWTInterface
	
	
	''' <summary>
	''' Returns True when req holds a complete query. On False, req holds a partial query and the
	''' error has been stored in GGlobal.GGEXPI.Error, so callers must not run req.
	''' </summary>
	Private Function MakeQueryVoucher(ByRef Line As GLine, ByRef Limit As GLimit, ByRef WorkingDate As GDeclaration.EWorkingDate, ByRef req As String) As Boolean
		Dim ColExp As GColExp
		Dim i As Short
		Dim strDtFormat As String
		Dim hasCriteriaCashDeskState As Boolean
		Dim needJoinCashDeskState As Boolean
		
		strDtFormat = GBasic.GBDate.StringFormatOfDate
		
		' The accounting date and the user, cash desk model and cash desk criteria all filter on
		' CS columns, so any of them makes the CashState join necessary before any column is
		' examined.
		hasCriteriaCashDeskState = (WorkingDate = GDeclaration.EWorkingDate.EWDAccountingDate) Or Limit.UseCriteria(GDeclaration.ERefCriteria.ERCUser) Or Limit.UseCriteria(GDeclaration.ERefCriteria.ERCCashDeskModel) Or Limit.UseCriteria(GDeclaration.ERefCriteria.ERCCashDesk)
		' This starts from the criteria need, and column codes that read CS fields can only raise
		' it further.
		needJoinCashDeskState = hasCriteriaCashDeskState
		
		' These four columns always lead the result. Numbered columns are named by their list
		' position, so a code that adds no expression leaves a gap in the Col numbering, not a
		' shift.
		req = "SELECT OO.TicketCompanyCode, OO.TicketCode, OO.TicketMinUnit, OO.ContractCustomerCode as CCCode"
		
		' The collection is indexed from 1, and the same index i becomes the Col alias below.
		For i = 1 To Line.ColExpList.Count
			ColExp = Line.ColExpList.Item(i)
			
			Select Case ColExp.RefInfo_Code
				Case GDeclaration.ERefInfoCode.ERI_OperationType
					req = req & ", OO.OperationType"
				Case GDeclaration.ERefInfoCode.ERI_InternalRef
					req = req & ", OO.InternalRef"
					
				Case GDeclaration.ERefInfoCode.ERI_Currency_Code, GDeclaration.ERefInfoCode.ERI_Currency_CodeAlpha, GDeclaration.ERefInfoCode.ERI_Currency_Label
					req = req & ", OO.CurrencyCode"
					
					' A plain currency code is returned as stored. Only the alphabetic code and
					' the label need a lookup, so only they set the expansion flag.
					ColExp.NeedExpandCurrency = (ColExp.RefInfo_Code <> GDeclaration.ERefInfoCode.ERI_Currency_Code)
					
				Case GDeclaration.ERefInfoCode.ERI_NbRefUnit, GDeclaration.ERefInfoCode.ERI_NbTicketRefUnit
					' Builds one string, quantity;company;ticket;usage, for example 3;A;T1;2,
					' which the NbRefUnit expansion is flagged to split later.
					req = req & ", " & GB.SQLConverter.GCStr(GA.BaseType, "OO.TicketQuantity") & " + ';' + OO.TicketCompanyCode +';' + OO.TicketCode + ';' +" & GB.SQLConverter.GCStr(GA.BaseType, "OO.TicketUsage")
					
					ColExp.NeedExpandNbRefUnit = True
					
					
				Case GDeclaration.ERefInfoCode.ERIOperationDate
					req = req & ", OO.OperationDate"
				Case GDeclaration.ERefInfoCode.ERIOperationDateDay
					req = req & ", " & GB.SQLConverter.GFormatDate(GA.BaseType, "OO.OperationDate", strDtFormat)
					
				Case GDeclaration.ERefInfoCode.ERI_Ticket_StartValidityDate
					req = req & ", OO.StartValidityDate"
				Case GDeclaration.ERefInfoCode.ERI_Ticket_EndValidityDate
					req = req & ", OO.EndValidityDate"
				Case GDeclaration.ERefInfoCode.ERI_Ticket_Price
					req = req & ", OO.TicketPrice"
					
					
				Case GDeclaration.ERefInfoCode.ERIVoucher
					req = req & ", OO.Voucher"
					
				Case GDeclaration.ERefInfoCode.ERIPriceGroupCode
					req = req & ", OO.PriceGroupCode"
					
				Case GDeclaration.ERefInfoCode.ERIProductType, GDeclaration.ERefInfoCode.ERICustomerType, GDeclaration.ERefInfoCode.ERIUnit, GDeclaration.ERefInfoCode.ERIDuration
					' The company;ticket;usage key lets one selected value serve product type,
					' customer type, unit and duration after category expansion.
					req = req & ", OO.TicketCompanyCode + ';' + OO.TicketCode + ';' +"
					req = req & GB.SQLConverter.GCStr(GA.BaseType, "OO.TicketUsage") 
					
					ColExp.NeedExpandCategory = True
					
				Case GDeclaration.ERefInfoCode.ERIQuantity
					req = req & ", OO.TicketQuantity"
					
				Case GDeclaration.ERefInfoCode.ERICompanyCode
					' Each CS column makes the CashState join mandatory, even when no criterion
					' would have required it.
					req = req & ", CS.CompanyCode"
					needJoinCashDeskState = True
				Case GDeclaration.ERefInfoCode.ERIPositionNumber
					req = req & ", CS.PositionNumber"
					needJoinCashDeskState = True
				Case GDeclaration.ERefInfoCode.ERIUserCode
					req = req & ", CS.UserCode"
					needJoinCashDeskState = True
				Case GDeclaration.ERefInfoCode.ERICashDeskModel_Code
					req = req & ", CS.CashDeskModelCode"
					needJoinCashDeskState = True
				Case GDeclaration.ERefInfoCode.ERICashDesk_Code
					req = req & ", CS.CashDeskCode"
					needJoinCashDeskState = True
					
				Case GDeclaration.ERefInfoCode.ERI_Ticket_Label
					' Trimmed company code, ticket code and minimum unit are concatenated into a
					' key, which the Ts expansion uses to resolve the ticket label.
					req = req & ", " & GB.SQLConverter.GTrim(GA.BaseType, "OO.TicketCompanyCode") 
					req = req & "+" & GB.SQLConverter.GTrim(GA.BaseType, "OO.TicketCode") 
					req = req & "+" & GB.SQLConverter.GTrim(GA.BaseType, GB.SQLConverter.GCStr(GA.BaseType, "OO.TicketMinUnit"))
					
					ColExp.NeedExpandTs = True
					
				Case GDeclaration.ERefInfoCode.ERITicketAccGroup_Code
					' Ticket code plus minimum unit is the key for the accounting group expansion.
					' The type group and full code cases below build the same expression.
					req = req & "," & GB.SQLConverter.GTrim(GA.BaseType, "OO.TicketCode")
					req = req & "+" & GB.SQLConverter.GTrim(GA.BaseType, GB.SQLConverter.GCStr(GA.BaseType, "OO.TicketMinUnit")) 
					ColExp.NeedExpandAccs = True
					
				Case GDeclaration.ERefInfoCode.ERITicketTypeGroup_Code, GDeclaration.ERefInfoCode.ERITicketTypeGroup_Code2, GDeclaration.ERefInfoCode.ERITicketTypeGroup_Code3
					req = req & "," & GB.SQLConverter.GTrim(GA.BaseType, "OO.TicketCode")
					req = req & "+" & GB.SQLConverter.GTrim(GA.BaseType, GB.SQLConverter.GCStr(GA.BaseType, "OO.TicketMinUnit")) 
					ColExp.NeedExpandTTypes = True
					
				Case GDeclaration.ERefInfoCode.ERI_Ticket_UsageCode
					req = req & "," & GB.SQLConverter.GTrim(GA.BaseType, "OO.TicketCode")
					' The usage is left-padded to two characters, so ticket T1 with usage 5 gives
					' T105 and usage 12 gives T112.
					req = req & "+ Right('00'+" & GB.SQLConverter.GTrim(GA.BaseType, GB.SQLConverter.GCStr(GA.BaseType, "OO.TicketUsage"))
					req = req & ",2)"
				Case GDeclaration.ERefInfoCode.ERI_Ticket_ShortCode
					req = req & ", OO.TicketCode"
				Case GDeclaration.ERefInfoCode.ERI_Ticket_FullCode
					req = req & "," & GB.SQLConverter.GTrim(GA.BaseType, "OO.TicketCode")
					req = req & "+" & GB.SQLConverter.GTrim(GA.BaseType, GB.SQLConverter.GCStr(GA.BaseType, "OO.TicketMinUnit")) 
					
				Case GDeclaration.ERefInfoCode.ERITaxRate
					req = req & ", OO.RateTax"
					
				Case GDeclaration.ERefInfoCode.ERI_RunningTableExp_LineNum, GDeclaration.ERefInfoCode.ERI_RunningExport_LineNum, GDeclaration.ERefInfoCode.ERI_RunningBatch_LineNum
					' All three line-number codes select the constant 1 as a per-row placeholder.
					req = req & ", 1"
					
					
				Case GDeclaration.ERefInfoCode.ERIAmountHT
					' The net amount subtracts the stored TaxAmount column, while the tax amount
					' case below computes tax from the rate.
					req = req & ", OO.Amount-OO.TaxAmount"
				Case GDeclaration.ERefInfoCode.ERITaxAmount
					' Extracts tax from a tax-inclusive amount: with RateTax 20 and Amount 120,
					' the result is 20*120/120 = 20.
					req = req & ", (OO.RateTax*OO.Amount/(100+OO.RateTax))"
				Case GDeclaration.ERefInfoCode.ERIAmount, GDeclaration.ERefInfoCode.ERISecondAmount
					req = req & ", OO.Amount"
					
				Case GDeclaration.ERefInfoCode.ERIAccountingDate, GDeclaration.ERefInfoCode.ERIAccountingDayNumber
					req = req & ", CS.AccountingDate"
					needJoinCashDeskState = True
				Case GDeclaration.ERefInfoCode.ERI_CC_TaxID, GDeclaration.ERefInfoCode.ERI_CC_Code, GDeclaration.ERefInfoCode.ERI_CC_Name, GDeclaration.ERefInfoCode.ERI_CC_Address1, GDeclaration.ERefInfoCode.ERI_CC_Address2, GDeclaration.ERefInfoCode.ERI_CC_Address3, GDeclaration.ERefInfoCode.ERI_CC_PostCode, GDeclaration.ERefInfoCode.ERI_CC_Country, GDeclaration.ERefInfoCode.ERI_CC_Town, GDeclaration.ERefInfoCode.ERI_CC_TelephonNumber, GDeclaration.ERefInfoCode.ERI_CC_FaxNumber, GDeclaration.ERefInfoCode.ERI_CC_Mail, GDeclaration.ERefInfoCode.ERI_CC_Comment, GDeclaration.ERefInfoCode.ERI_CC_Contract_Code, GDeclaration.ERefInfoCode.ERI_CC_Nationality, GDeclaration.ERefInfoCode.ERI_CC_DateOfPayment, GDeclaration.ERefInfoCode.ERI_CC_BillingPeriod, GDeclaration.ERefInfoCode.ERI_CC_UpdateDate, GDeclaration.ERefInfoCode.ERI_CC_DefaultPayment, GDeclaration.ERefInfoCode.ERI_CC_DateOfPaymentType, GDeclaration.ERefInfoCode.ERI_CC_IBAN_Num, GDeclaration.ERefInfoCode.ERI_CC_IBAN_Label, GDeclaration.ERefInfoCode.ERI_CC_BAddress1, GDeclaration.ERefInfoCode.ERI_CC_BAddress2, GDeclaration.ERefInfoCode.ERI_CC_BAddress3, GDeclaration.ERefInfoCode.ERI_CC_BPostCode, GDeclaration.ERefInfoCode.ERI_CC_BTown, GDeclaration.ERefInfoCode.ERI_CC_BCountry, GDeclaration.ERefInfoCode.ERI_CC_ContactName, GDeclaration.ERefInfoCode.ERI_CC_ContactSurname, GDeclaration.ERefInfoCode.ERI_CC_InsertDate, GDeclaration.ERefInfoCode.ERI_CC_ExternRef, GDeclaration.ERefInfoCode.ERI_CC_ContactJob, GDeclaration.ERefInfoCode.ERI_CC_BContactName, GDeclaration.ERefInfoCode.ERI_CC_BTelephonNumber, GDeclaration.ERefInfoCode.ERI_CC_BFaxNumber, GDeclaration.ERefInfoCode.ERI_CC_BMail, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankName, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankBIC, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress1, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress2, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankPostCode, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankTown, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankCountry, GDeclaration.ERefInfoCode.ERI_CC_ActivityCode, GDeclaration.ERefInfoCode.ERI_CC_LegalStatus, GDeclaration.ERefInfoCode.ERI_CC_Contract_Type
					
					req = req & ", OO.ContractCustomerCode"
					' The customer code itself is the selected value. Every other customer field
					' needs the customer record to be looked up from that code.
					If ColExp.RefInfo_Code <> GDeclaration.ERefInfoCode.ERI_CC_Code Then
						ColExp.NeedExpandCC = True
					End If
					
				' These codes are accepted but add no expression to the SELECT, and the alias step
				' below is expected to skip them.
				Case GDeclaration.ERefInfoCode.ERI_VersionG7
					
				Case GDeclaration.ERefInfoCode.ERIFixedDate, GDeclaration.ERefInfoCode.ERIFixedNumber, GDeclaration.ERefInfoCode.ERIFixedText, GDeclaration.ERefInfoCode.ERISeparator, GDeclaration.ERefInfoCode.ERINumCounter
					
				Case GDeclaration.ERefInfoCode.ERIStartDate, GDeclaration.ERefInfoCode.ERIEndDate, GDeclaration.ERefInfoCode.ERIStartRunDate
					
				Case GDeclaration.ERefInfoCode.ERI_Season_Code, GDeclaration.ERefInfoCode.ERI_Season_Label, GDeclaration.ERefInfoCode.ERI_Season_StartDate, GDeclaration.ERefInfoCode.ERI_Season_EndDate
					
				Case GDeclaration.ERefInfoCode.ERI_RunningBatch_Code, GDeclaration.ERefInfoCode.ERI_RunningBatch_Label, GDeclaration.ERefInfoCode.ERI_RunningBatch_UserCode, GDeclaration.ERefInfoCode.ERI_RunningExport_Code, GDeclaration.ERefInfoCode.ERI_RunningExport_Label, GDeclaration.ERefInfoCode.ERI_RunningTableExp_Code, GDeclaration.ERefInfoCode.ERI_RunningTableExp_Label
					
				Case GDeclaration.ERefInfoCode.ERI_MainCurrency_Code, GDeclaration.ERefInfoCode.ERI_MainCurrency_CodeAlpha, GDeclaration.ERefInfoCode.ERI_MainCurrency_Label
					
				Case GDeclaration.ERefInfoCode.ERI_RunningExportNumOrder, GDeclaration.ERefInfoCode.ERI_RunningTableExpNumOrder
					
				Case Else
					' Any code not listed is rejected. The error message names the offending code,
					' and the method stops without finishing req.
					GGlobal.GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.ERunGlobalErrMsg.ERGEMFieldNotValid, True), GBasic.GDeclaration.EErrorLevel.ELError, "GWTStandard", "MakeQueryVoucher", GGlobal.MMessage.FindMessage(0, ColExp.RefInfo_Code), "", 0, "")
					
					MakeQueryVoucher = False
					Exit Function
			End Select
			' Only codes that IsDBRefInfo reports as database-backed get an alias. If an accepted
			' empty case were reported as database-backed, a stray alias would be appended to the
			' previous expression.
			If GGlobal.MRefInfo.IsDBRefInfo(ColExp.RefInfo_Code) Then
				req = req & " as Col" & i
			End If
		Next 
		
		' The join is written with a comma, so the matching conditions must be added in the WHERE
		' clause below.
		req = req & " FROM OrderOperation AS OO"
		If needJoinCashDeskState Then
			req = req & ", CashState as CS"
		End If
		
		' VBtoSQLEgal is appended directly after the column name, so the comparison operator must
		' come from its result.
		req = req & " WHERE OO.CompanyCode" & Line.CompanyCode.VBtoSQLEgal
		
		' CashState rows are matched by company and by the operation's CashState_InternalRef.
		' Without these conditions the comma join would pair every operation with every cash
		' state.
		If needJoinCashDeskState Then
			req = req & " AND CS.CompanyCode=OO.CompanyCode"
			req = req & " AND CS.InternalRef=OO.CashState_InternalRef"
		End If
		
		Select Case WorkingDate
			Case GDeclaration.EWorkingDate.EWDAccountingDate
				req = req & " AND CS.AccountingDate>=" & StartDate.DateTimeVBtoSQL(GA.BaseType)
				req = req & " AND CS.AccountingDate<=" & EndDate.DateTimeVBtoSQL(GA.BaseType)
			Case GDeclaration.EWorkingDate.EWDOperationDate
				req = req & " AND OO.OperationDate>=" & StartDate.DateTimeVBtoSQL(GA.BaseType)
				req = req & " AND OO.OperationDate<=" & EndDate.DateTimeVBtoSQL(GA.BaseType)
			Case GDeclaration.EWorkingDate.EWDStartValidityDate
				req = req & " AND OO.StartValidityDate>=" & StartDate.DateTimeVBtoSQL(GA.BaseType)
				req = req & " AND OO.StartValidityDate<=" & EndDate.DateTimeVBtoSQL(GA.BaseType)
		End Select
		
		' Each Limit method returns a fragment that is appended as is, so a fragment must bring
		' its own leading AND, or nothing when its criterion is unused.
		req = req & Limit.MakeQueryLimitNumeric(GDeclaration.ERefCriteria.ERCStartValidityDate, "OO.StartValidityDate", GA.BaseType)
		req = req & Limit.MakeQueryLimitNumeric(GDeclaration.ERefCriteria.ERCEndValidityDate, "OO.EndValidityDate", GA.BaseType)
		req = req & Limit.MakeQueryLimitNumeric(GDeclaration.ERefCriteria.ERCTicketPrice, "OO.TicketPrice", GA.BaseType)
		req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCSaleOperationType, "OO.OperationType")
		' These three CS filters are only valid because their criteria already forced the
		' CashState join.
		req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCCashDesk, "CS.CashDeskCode")
		req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCCashDeskModel, "CS.CashDeskModelCode")
		req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCUser, "CS.UserCode")
		req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCPriceGroup, "OO.PriceGroupCode")
		' The WithNull variant is used for the contract customer, a column the fixed SELECT list
		' always reads.
		req = req & Limit.MakeQueryLimitWithNull(GDeclaration.ERefCriteria.ERCContractCustomerCode, "OO.ContractCustomerCode")
		' The ticket limit receives the database type, presumably to build type-specific SQL, and
		' is the last clause, so req ends here.
		req = req & Limit.MakeQueryTicketLimit(GA.BaseType)
		
		' True is set only after every column and clause has been appended.
		MakeQueryVoucher = True
	End Function
End Class
