Option Explicit On

Imports GBasic
Imports GData.GDeclaration
Imports GUI.GDeclarationGUI
Imports DallaBex.GDeclaration

Partial Friend Class GWTStandard
	Implements GWTInterface
	
	'-- Dates over the export
	
	'-----------------------------------------------------------------------------------------
	' Make the list of Accounting terminals
	'-----------------------------------------------------------------------------------------
	Private Function BuildAccs(ByRef Line As GLine, ByRef Limit As GLimit, ByRef Accs As GCollectionGBString) As Boolean
		
		' If neither the criteria nor the column needs ticket accounts, the function returns True
		' and Accs stays Nothing. Callers must read Nothing as "no list needed".
		BuildAccs = True
		Accs = Nothing
		
		'-- No need
		If Limit.UseCriteria(ERefCriteria.ERCTicketAcc) OrElse Line.UseRefInfo(ERefInfoCode.ERITicketAccGroup_Code) Then
			BuildAccs = BuildGroupList(Limit, ERefCriteria.ERCTicketAcc, GDataGDGlobal_definst.GD.GetGroupTypeCode(EGroupTypeCode.EGTCCOMPT), Accs)
		End If
		
		'-- End of the function
	End Function
	
	
	'-----------------------------------------------------------------------------------------
	' Make the list of Ticket types
	'-----------------------------------------------------------------------------------------
	Private Function BuildTTypes(ByRef Line As GLine, ByRef Limit As GLimit, ByRef TTypes As GCollectionGBString) As Boolean
		
		' As in BuildAccs, TTypes stays Nothing when no ticket type criteria or column uses it.
		BuildTTypes = True
		TTypes = Nothing
		
		'-- No need
		If Limit.UseCriteria(ERefCriteria.ERCTicketType) OrElse Line.UseRefInfo(ERefInfoCode.ERITicketTypeGroup_Code) Then
			BuildTTypes = BuildGroupList(Limit, ERefCriteria.ERCTicketType, GDataGDGlobal_definst.GD.GetGroupTypeCode(EGroupTypeCode.EGTCTYPE), TTypes)
		End If '-- End of Ticket type
		
		'-- End of the function
	End Function
	
	'-----------------------------------------------------------------------------------------
	' Make the list of ticket
	'-----------------------------------------------------------------------------------------
	Private Function BuildTs(ByRef Line As GLine, ByRef Limit As GLimit, ByRef Ts As GCollectionGBString) As Boolean
		
		'-- Counters ----------------------------------------------------------------------------------
		Dim Index As Short
		
		'-- Record managment -------------------------------------------------------------------------
		Dim RS As GMDBResultSet = Nothing
		Dim req As String
		Dim LabelItem As GBString
		
		'-- First, we assume everything is OK --------------------------------------------------------
		BuildTs = True
		
		'-- No need to run a query if a Ticket ref info is not used ----------------------------------
		Ts = Nothing
		' Ts is created only if at least one column needs ticket expansion. Otherwise it stays
		' Nothing and no query runs.
		For Index = 1 To Line.ColExpList.Count()
			If Line.ColExpList(Index).NeedExpandTs Then
				Ts = New GCollectionGBString
				Exit For
			End If '-- End of the state "Something is usefull"
		Next Index
		' Once created, Ts is returned even if the query returns no rows. An empty collection then
		' means there are no matching tickets, not that no list was needed.
		If Ts Is Nothing = False Then
			'-- Make the request
			req = "SELECT CompanyCode,Code,MinUnit,Label" & " FROM Ticket"
			' The company comes from GGEXPI here, while MakeQueryPaymentOrder filters on
			' Line.CompanyCode.
			req = req & " WHERE CompanyCode" & GGEXPI.Company.Code.VBtoSQLEgal
			req = req & Limit.MakeQueryTs
			
			'-- Run the request
			BuildTs = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(req, RS)
			
			'-- Make the list
			If BuildTs Then
				Do While RS.EOF = False
					LabelItem = New GBasic.GBString
					LabelItem.SQLToVB(RS.rdoColumns("Label"))
					' The key joins the trimmed CompanyCode, Code and MinUnit with no separator,
					' so CompanyCode "01", Code "T5" and MinUnit "2" give "01T52". Lookups in Ts
					' must build the key the same way.
					Ts.Add(LabelItem, Trim(RS.rdoColumns("CompanyCode").Value) & Trim(RS.rdoColumns("Code").Value) & Trim(RS.rdoColumns("MinUnit").Value))
					RS.MoveNext()
				Loop 
				RS.Close()
			End If '-- End of the state "The query is a success"
		End If '-- End of the state "Something is usefull"
		
		'-- End of the function -----------------------------------------------------------------------
	End Function
	
	'-----------------------------------------------------------------------------------------
	' Make the list of Contract customers
	'-----------------------------------------------------------------------------------------
	Private Function BuildCCs(ByRef Line As GLine, ByRef Limit As GLimit, ByRef BaseType As EDBDriverType, ByRef CCs As GCollectionGBString) As Boolean
		
		'-- Record managment -------------------------------------------------------------------------
		Dim RS As GMDBResultSet = Nothing
		Dim req As String
		Dim Code As GBString
		
		'-- First, we assume everything is OK --------------------------------------------------------
		BuildCCs = True
		
		'-- No need to run a query if Client or Contract customer are not mentionned -----------------
		CCs = Nothing
		If (Limit.UseCriteria(ERefCriteria.ERCContractCustomerType) Or Limit.UseCriteria(ERefCriteria.ERCCCOrderEntry)) Then
			' CCs is created before the query runs, so a query with no rows still returns an empty
			' collection rather than Nothing.
			CCs = New GCollectionGBString
			'-- Make the request
			req = "SELECT Code,CustomerType"
			req = req & " FROM ContractCustomer"
			req = req & " WHERE CompanyCode" & GGEXPI.Company.Code.VBtoSQLEgal
			req = req & Limit.MakeQueryLimit(ERefCriteria.ERCContractCustomerType, "CustomerType")
			req = req & Limit.MakeQueryLimitBoolean(ERefCriteria.ERCCCOrderEntry, "OrderEntry", BaseType)
			
			'-- Run the request
			BuildCCs = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(req, RS)
			
			'-- Make the list
			If BuildCCs Then
				Do While RS.EOF = False
					Code = New GBasic.GBString
					Code.SQLToVB(RS.rdoColumns("Code"))
					' The key is the trimmed customer code, and the item is the code read through
					' SQLToVB.
					CCs.Add(Code, Trim(RS.rdoColumns("Code").Value))
					RS.MoveNext()
				Loop 
				RS.Close()
			End If '-- End of the state "The query is a success"
		End If '-- End of the state "Something is usefull"
		
		'-- End of the function -----------------------------------------------------------------------
	End Function
	
	'-----------------------------------------------------------------------------------------
	' Make a request
	'-----------------------------------------------------------------------------------------
	Private Function MakeQueryPaymentOrder(ByRef Line As GLine, ByRef Limit As GLimit, ByRef WorkingDate As EWorkingDate, ByRef WorkTable As EPaymentOrderWorkTable, ByRef req As String) As Boolean
		
		'-- Fields in the request ---------------------------------------------------------------------
		'-- Basic infos for the lines -----------------------------------------------------------------
		req = "SELECT " & "PORD.CompanyCode"
		Dim ColExp As GColExp
		Dim ColIndex As Short
		For ColIndex = 1 To Line.ColExpList.Count()
			'-- Take the ColExp --------------------------------------------------------------------
			ColExp = Line.ColExpList(ColIndex)
			
			'-- Some processing are necessary according to the RefInfo ----------------------------
			Select Case ColExp.RefInfo_Code
				Case ERefInfoCode.ERI_PORD_InsertDate
					req = req & ", PORD.InsertDate"

				Case ERefInfoCode.ERI_PORD_EncashDate
					req = req & ", PORD.EncashDate"

				Case ERefInfoCode.ERI_PORD_Amount
					req = req & ", PORD.Amount"

				Case ERefInfoCode.ERI_PORD_ExternalRef
					req = req & ", PORD.ExternalRef"

				Case ERefInfoCode.ERI_PaymentType_Code
					req = req & ", PORD.PaymentTypeCode"

				Case ERefInfoCode.ERI_PORD_Code
					req = req & ", PORD.Code"

				Case ERefInfoCode.ERI_PORD_Comment
					req = req & ", PORD.Comment"

				Case ERefInfoCode.ERI_Client_Code
					req = req & ", PORD.Client_Code"

				Case ERefInfoCode.ERI_RunningTableExp_LineNum, ERefInfoCode.ERI_RunningExport_LineNum, ERefInfoCode.ERI_RunningBatch_LineNum
					' Running line numbers still get a constant column, so the column is present
					' in the result set.
					req = req & ", 1"

				Case ERefInfoCode.ERI_CC_TaxID, ERefInfoCode.ERI_CC_Code, ERefInfoCode.ERI_CC_Name, ERefInfoCode.ERI_CC_Address1, ERefInfoCode.ERI_CC_Address2, ERefInfoCode.ERI_CC_Address3, ERefInfoCode.ERI_CC_PostCode, ERefInfoCode.ERI_CC_Country, ERefInfoCode.ERI_CC_Town, ERefInfoCode.ERI_CC_TelephonNumber, ERefInfoCode.ERI_CC_FaxNumber, ERefInfoCode.ERI_CC_Mail, ERefInfoCode.ERI_CC_Comment, ERefInfoCode.ERI_CC_Contract_Code, ERefInfoCode.ERI_CC_Nationality, ERefInfoCode.ERI_CC_DateOfPayment, ERefInfoCode.ERI_CC_BillingPeriod, ERefInfoCode.ERI_CC_UpdateDate, ERefInfoCode.ERI_CC_DefaultPayment, ERefInfoCode.ERI_CC_DateOfPaymentType, ERefInfoCode.ERI_CC_IBAN_Num, ERefInfoCode.ERI_CC_IBAN_Label, ERefInfoCode.ERI_CC_BAddress1, ERefInfoCode.ERI_CC_BAddress2, ERefInfoCode.ERI_CC_BAddress3, ERefInfoCode.ERI_CC_BPostCode, ERefInfoCode.ERI_CC_BTown, ERefInfoCode.ERI_CC_BCountry, ERefInfoCode.ERI_CC_ContactName, ERefInfoCode.ERI_CC_ContactSurname, ERefInfoCode.ERI_CC_InsertDate, ERefInfoCode.ERI_CC_ExternRef, ERefInfoCode.ERI_CC_ContactJob, ERefInfoCode.ERI_CC_BContactName, ERefInfoCode.ERI_CC_BTelephonNumber, ERefInfoCode.ERI_CC_BFaxNumber, ERefInfoCode.ERI_CC_BMail, ERefInfoCode.ERI_CC_IBAN_BankName, ERefInfoCode.ERI_CC_IBAN_BankBIC, ERefInfoCode.ERI_CC_IBAN_BankAddress1, ERefInfoCode.ERI_CC_IBAN_BankAddress2, ERefInfoCode.ERI_CC_IBAN_BankPostCode, ERefInfoCode.ERI_CC_IBAN_BankTown, ERefInfoCode.ERI_CC_IBAN_BankCountry, ERefInfoCode.ERI_CC_ActivityCode, ERefInfoCode.ERI_CC_LegalStatus, ERefInfoCode.ERI_CC_Contract_Type
					' Every contract customer info selects the same ContractCustomer_Code column.
					' Only ERI_CC_Code uses it as it stands; the other infos need the customer
					' record expanded later.
					req = req & ", PORD.ContractCustomer_Code"
					If ColExp.RefInfo_Code <> ERefInfoCode.ERI_CC_Code Then
						' This sets the flag on the object held in Line.ColExpList, so it is still
						' set after this call returns. This method never sets it back to False.
						ColExp.NeedExpandCC = True
					End If '-- End of the state "We work with the CC Code"

				' The cases below add no column. They are listed so they do not fall into the Case
				' Else error.
				Case ERefInfoCode.ERI_VersionG7

				Case ERefInfoCode.ERIFixedDate, ERefInfoCode.ERIFixedNumber, ERefInfoCode.ERIFixedText, ERefInfoCode.ERISeparator, ERefInfoCode.ERIStartRunDate, ERefInfoCode.ERINumCounter

				Case ERefInfoCode.ERI_Season_Code, ERefInfoCode.ERI_Season_Label, ERefInfoCode.ERI_Season_StartDate, ERefInfoCode.ERI_Season_EndDate
					'-- Do nothing (already dealed)

				Case ERefInfoCode.ERI_RunningBatch_Code, ERefInfoCode.ERI_RunningBatch_Label, ERefInfoCode.ERI_RunningBatch_UserCode, ERefInfoCode.ERI_RunningExport_Code, ERefInfoCode.ERI_RunningExport_Label, ERefInfoCode.ERI_RunningTableExp_Code, ERefInfoCode.ERI_RunningTableExp_Label

				Case ERefInfoCode.ERI_RunningExportNumOrder, ERefInfoCode.ERI_RunningTableExpNumOrder
					'-- Needs a group by and a count

				Case Else
					'-- !!!BUG!!!
					GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(ERunGlobalErrMsg.ERGEMFieldNotValid, True), EErrorLevel.Fatal, "GWTStandard", "MakeQueryPaymentOrder", MMessage.FindMessage(0, ColExp.RefInfo_Code))
					' Any unknown info stops the whole query. req is left partly built, and the
					' caller must ignore it.
					MakeQueryPaymentOrder = False
					Exit Function
			End Select
			'-- Rename the column ------------------------------------------------------------------
			If MRefInfo.IsDBRefInfo(ColExp.RefInfo_Code) Then
				' The alias uses the position in ColExpList, not the position in the SELECT. A
				' non-database info adds no alias, so the Col numbers can have gaps. For example,
				' if Amount is the third column it comes out as "PORD.Amount as Col3". The leading
				' PORD.CompanyCode has no alias.
				req = req & " as Col" & ColIndex
			End If
		Next ColIndex
		'-- Tables used -------------------------------------------------------------------------------
		req = req & " FROM " & DallaBexGGCGlobal_definst.GGC.GetPaymentTableName(WorkTable) & " as PORD"
		'-- Make the query ----------------------------------------------------------------------------
		'-- The Company
		req = req & " WHERE PORD.CompanyCode" & Line.CompanyCode.VBtoSQLEgal
		
		'-- The dates selection (Interval)
		Select Case WorkingDate
			' Both bounds are inclusive, and StartDate and EndDate must already be set. Any other
			' WorkingDate value adds no date filter.
			Case EWorkingDate.EWDInsertDate
				req = req & " AND PORD.InsertDate>=" & StartDate.DateTimeVBtoSQL(DallaBexGGCGlobal_definst.GGC.BaseType)
				req = req & " AND PORD.InsertDate<=" & EndDate.DateTimeVBtoSQL(DallaBexGGCGlobal_definst.GGC.BaseType)

			Case EWorkingDate.EWDEncashDate
				req = req & " AND PORD.EncashDate>=" & StartDate.DateTimeVBtoSQL(DallaBexGGCGlobal_definst.GGC.BaseType)
				req = req & " AND PORD.EncashDate<=" & EndDate.DateTimeVBtoSQL(DallaBexGGCGlobal_definst.GGC.BaseType)
		End Select
		'-- Add the Payment type list
		req = req & Limit.MakeQueryLimit(ERefCriteria.ERCPaymentType, "PORD.PaymentTypeCode")
		'-- Add all the other limitation
		req = req & Limit.MakeQueryLimitWithNull(ERefCriteria.ERCContractCustomerCode, "PORD.ContractCustomer_Code")
		
		'-- End of the function ----------------------------------------------------------------------
		MakeQueryPaymentOrder = True
	End Function
	
End Class
