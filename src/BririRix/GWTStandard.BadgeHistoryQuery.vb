' Builds the SQL SELECT text that reads badge history rows for one export line and returns it
' through req. It first decides, from the criteria in Limit and the chosen working date, which
' extra tables are needed. It then walks the line's column expressions, appending one select
' expression per supported code and raising those flags further. Last, it writes the FROM list and
' join conditions from the flags, then the company filter, an inclusive date window and the
' criteria clauses. An unsupported column code logs a fatal error and returns False, leaving req
' incomplete.
Option Strict Off
Option Explicit On

Imports GBasic.VBtoSQL

Partial Friend Class GWTStandard
	Implements GWTInterface
	
	''' <summary>
	''' Returns True with the finished query in req, or False after setting a fatal error on the
	''' first column code it cannot map. Line and Limit are only read, except that a
	''' badge-number-with-key column gets its NeedExpandLuhnKey flag set.
	''' </summary>
	Private Function MakeQueryBadgeHisto(ByRef Line As GLine, ByRef Limit As GLimit, ByRef WorkingDate As GDeclaration.EWorkingDate, ByRef req As String) As Boolean
		
		Dim ColExp As GColExp
		' True when the Member table (alias M) must be joined.
		Dim MainInfo As Boolean
		' True when the Family table (alias F) must be joined; F is reached through M.Family_Code,
		' so every place that sets this also sets MainInfo.
		Dim TickInfo As Boolean
		Dim ColNum As Short
		' True when the Client table (alias C) must be joined, either for selected client columns
		' or for filters on C.
		Dim WithVoucher As Boolean = False
		
		With Limit
			' A family code criterion later filters on M.Family_Code, so Member has to be in the
			' FROM list even if no Member column is selected.
			MainInfo = .UseCriteria(GDeclaration.ERefCriteria.ERCFamilyCode)
			TickInfo = False
			
			' The update-date window filters on C.UpdateDate, so that working date forces the
			' Client join.
			Select Case WorkingDate
				Case GDeclaration.EWorkingDate.EWDUpdateDate
					WithVoucher = True
			End Select
			
			' Criteria on client type or client external reference filter on C.ClientType and
			' C.CExternalRef further down, so either one also forces the Client join. The list is
			' walked from 1 to Count.
			For ColNum = 1 To Limit.CriteriaList.Count
				Select Case Limit.CriteriaList.Item(ColNum).Criteria
					Case GDeclaration.ERefCriteria.ERCClientType, GDeclaration.ERefCriteria.ERCClientExternalRef
						WithVoucher = True
				End Select
			Next 
		End With
		
		' BH.CompanyCode is always the first select column, so each mapped column below starts
		' with ", ".
		req = "SELECT BH.CompanyCode"
		
		' Each column is mapped by its RefInfo_Code. A code read from C, M or F also raises the
		' flag for that table's join.
		For ColNum = 1 To Line.ColExpList.Count
			ColExp = Line.ColExpList.Item(ColNum)
			Select Case ColExp.RefInfo_Code
				Case GDeclaration.ERefInfoCode.ERI_BH_ContractType
					req = req & ", BH.CardType"
				Case GDeclaration.ERefInfoCode.ERI_BH_ContractCode
					req = req & ", BH.ContractCode"
				Case GDeclaration.ERefInfoCode.ERI_BH_CardSystemCode
					req = req & ", BH.CardSystemCode"
				Case GDeclaration.ERefInfoCode.ERI_Client_Type
					req = req & ", C.ClientType"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Country
					req = req & ", C.Country_ListCode"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Mobile
					req = req & ", C.MobilNumber"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Mailing
					req = req & ", C.Mailing"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_CommercialMailing
					req = req & ", C.CommercialMailing"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_ThirdPartMailing
					req = req & ", C.ThirdPartMailing"
					WithVoucher = True
				' The family reference comes from Family, which joins through Member, so all three
				' join flags are raised.
				Case GDeclaration.ERefInfoCode.ERI_Client_Family_Ref
					req = req & ", F.FExternalRef"
					WithVoucher = True
					MainInfo = True
					TickInfo = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Family_Code
					req = req & ", F.Code"
					WithVoucher = True
					MainInfo = True
					TickInfo = True
				' The family chef column is on Member alone, so Family is not joined for it.
				Case GDeclaration.ERefInfoCode.ERI_Client_Family_Chef
					req = req & ", M.FamilyChef"
					WithVoucher = True
					MainInfo = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Ref
					req = req & ", C.CExternalRef"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Name
					req = req & ", C.Name"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Surname
					req = req & ", C.Surname"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Sex
					req = req & ", C.Sex"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_BirthDate
					req = req & ", C.BirthDate"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Address1
					req = req & ", C.Address1"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Address2
					req = req & ", C.Address2"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Address3
					req = req & ", C.Address3"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Address4
					req = req & ", C.Address4"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_PostCode
					req = req & ", C.PostCode"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Town
					req = req & ", C.Town"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_TelephonNumber
					req = req & ", C.TelephonNumber"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_FaxNumber
					req = req & ", C.FaxNumber"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Mail
					req = req & ", C.Mail"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_Comment
					req = req & ", C.Comment"
					WithVoucher = True
				Case GDeclaration.ERefInfoCode.ERI_Client_InsertDate
					req = req & ", C.InsertDate"
					WithVoucher = True
				' The client code is read from BH directly, so no Client join is needed for it.
				Case GDeclaration.ERefInfoCode.ERI_Client_Code
					req = req & ", BH.Client_Code"
				Case GDeclaration.ERefInfoCode.ERI_BH_NumBadge
					req = req & ", BH.NumBadge"
				' The raw badge number is selected, the same as for the plain badge column. The
				' flag on the column expression marks that a check key still has to be added to
				' the value, which is not done in SQL.
				Case GDeclaration.ERefInfoCode.ERI_BH_NumBadge_LuhnKey
					req = req & ", BH.NumBadge"
					ColExp.NeedExpandLuhnKey = True
				Case GDeclaration.ERefInfoCode.ERI_BH_DeliveryDate
					req = req & ", BH.DeliveryDate"
				Case GDeclaration.ERefInfoCode.ERI_BH_Valid
					req = req & ", BH.Valid"
				Case GDeclaration.ERefInfoCode.ERI_BH_CauseDate
					req = req & ", BH.CauseDate"
				Case GDeclaration.ERefInfoCode.ERI_BH_CauseListCode
					req = req & ", BH.Cause_ListCode"
				Case GDeclaration.ERefInfoCode.ERI_BH_EndValidityDate
					req = req & ", BH.EndValidityDate"
					
				' Running line numbers select the constant 1, so these columns still hold a place
				' in each row.
				Case GDeclaration.ERefInfoCode.ERI_RunningTableExp_LineNum, GDeclaration.ERefInfoCode.ERI_RunningExport_LineNum, GDeclaration.ERefInfoCode.ERI_RunningBatch_LineNum
					req = req & ", 1"
					
				' This case and the empty cases after it add nothing to the select list.
				Case GDeclaration.ERefInfoCode.ERI_VersionG7
					
				Case GDeclaration.ERefInfoCode.ERIFixedDate, GDeclaration.ERefInfoCode.ERIFixedNumber, GDeclaration.ERefInfoCode.ERIFixedText, GDeclaration.ERefInfoCode.ERISeparator, GDeclaration.ERefInfoCode.ERINumCounter
					
				Case GDeclaration.ERefInfoCode.ERI_Season_Code, GDeclaration.ERefInfoCode.ERI_Season_Label, GDeclaration.ERefInfoCode.ERI_Season_StartDate, GDeclaration.ERefInfoCode.ERI_Season_EndDate

				Case GDeclaration.ERefInfoCode.ERI_RunningBatch_Code, GDeclaration.ERefInfoCode.ERI_RunningBatch_Label, GDeclaration.ERefInfoCode.ERI_RunningBatch_UserCode, GDeclaration.ERefInfoCode.ERI_RunningExport_Code, GDeclaration.ERefInfoCode.ERI_RunningExport_Label, GDeclaration.ERefInfoCode.ERI_RunningTableExp_Code, GDeclaration.ERefInfoCode.ERI_RunningTableExp_Label
					
				Case GDeclaration.ERefInfoCode.ERI_RunningExportNumOrder, GDeclaration.ERefInfoCode.ERI_RunningTableExpNumOrder
					
				' These codes get the same fatal "field not valid" error as the Case Else branch.
				' The error detail carries the message text found for the code, and the function
				' stops at the first such column.
				Case GDeclaration.ERefInfoCode.ERI_PaymentType_Code, GDeclaration.ERefInfoCode.ERIAmount, GDeclaration.ERefInfoCode.ERI_Client_PaymentID, GDeclaration.ERefInfoCode.ERI_CC_TaxID, GDeclaration.ERefInfoCode.ERI_CC_Code, GDeclaration.ERefInfoCode.ERI_CC_Name, GDeclaration.ERefInfoCode.ERI_Ticket_UsageCode, GDeclaration.ERefInfoCode.ERI_Ticket_Label, GDeclaration.ERefInfoCode.ERIAccountingDayNumber, GDeclaration.ERefInfoCode.ERI_I_Code, GDeclaration.ERefInfoCode.ERITaxAmount, GDeclaration.ERefInfoCode.ERI_CC_Type, GDeclaration.ERefInfoCode.ERI_PaymentType_Label, GDeclaration.ERefInfoCode.ERICashDeskModel_Code, GDeclaration.ERefInfoCode.ERI_CC_Address1, GDeclaration.ERefInfoCode.ERI_CC_Address2, GDeclaration.ERefInfoCode.ERI_CC_Address3, GDeclaration.ERefInfoCode.ERI_CC_PostCode, GDeclaration.ERefInfoCode.ERI_CC_Country, GDeclaration.ERefInfoCode.ERITicketAccGroup_Code, GDeclaration.ERefInfoCode.ERI_I_InvoiceDate, GDeclaration.ERefInfoCode.ERI_I_PaymentDate, GDeclaration.ERefInfoCode.ERI_I_AmountHT, GDeclaration.ERefInfoCode.ERITaxRate, GDeclaration.ERefInfoCode.ERIUserCode, GDeclaration.ERefInfoCode.ERIPositionNumber, GDeclaration.ERefInfoCode.ERI_PO_Difference, GDeclaration.ERefInfoCode.ERI_Ticket_FullCode, GDeclaration.ERefInfoCode.ERI_CC_Town, GDeclaration.ERefInfoCode.ERI_CC_FaxNumber, GDeclaration.ERefInfoCode.ERI_CC_Mail, GDeclaration.ERefInfoCode.ERI_CC_Comment, GDeclaration.ERefInfoCode.ERI_CC_Contract_Code, GDeclaration.ERefInfoCode.ERI_CC_Nationality, GDeclaration.ERefInfoCode.ERI_CC_DateOfPayment, GDeclaration.ERefInfoCode.ERI_I_InvoiceAmount, GDeclaration.ERefInfoCode.ERI_I_TermPayDetailAmount, GDeclaration.ERefInfoCode.ERI_I_PartialPayment, GDeclaration.ERefInfoCode.ERI_I_ExtraDiscount, GDeclaration.ERefInfoCode.ERI_I_DetailAmount, GDeclaration.ERefInfoCode.ERI_ID_TaxAmount, GDeclaration.ERefInfoCode.ERI_ID_AmountHT, GDeclaration.ERefInfoCode.ERI_ID_Amount, GDeclaration.ERefInfoCode.ERI_ID_TaxRate, GDeclaration.ERefInfoCode.ERI_PO_CurrencyCode, GDeclaration.ERefInfoCode.ERI_CC_BillingPeriod, GDeclaration.ERefInfoCode.ERI_SPD_Amount, GDeclaration.ERefInfoCode.ERI_SPD_OperationDate, GDeclaration.ERefInfoCode.ERI_ID_OperationDate, GDeclaration.ERefInfoCode.ERI_Currency_Code, GDeclaration.ERefInfoCode.ERI_Currency_CodeAlpha, GDeclaration.ERefInfoCode.ERI_Currency_Label, GDeclaration.ERefInfoCode.ERI_I_TaxAmount, GDeclaration.ERefInfoCode.ERI_Ticket_MaxUnit, GDeclaration.ERefInfoCode.ERI_SPD_AccountingDate, GDeclaration.ERefInfoCode.ERI_Contract_Code, GDeclaration.ERefInfoCode.ERI_Contract_Label, GDeclaration.ERefInfoCode.ERI_CC_UpdateDate, GDeclaration.ERefInfoCode.ERI_CC_DefaultPayment, GDeclaration.ERefInfoCode.ERI_IP_PaymentDate, GDeclaration.ERefInfoCode.ERI_IP_Code, GDeclaration.ERefInfoCode.ERI_IP_Comment, GDeclaration.ERefInfoCode.ERI_IP_ExternalRef, GDeclaration.ERefInfoCode.ERI_CC_DateOfPaymentType, GDeclaration.ERefInfoCode.ERICompanyCode, GDeclaration.ERefInfoCode.ERI_PO_AmountWithDiff, GDeclaration.ERefInfoCode.ERI_Ticket_SD_CustomerType, GDeclaration.ERefInfoCode.ERI_Ticket_SD_Validity, GDeclaration.ERefInfoCode.ERIAmountHT, GDeclaration.ERefInfoCode.ERINumControlTicket, GDeclaration.ERefInfoCode.ERI_IP_Lettering, GDeclaration.ERefInfoCode.ERIStartDate, GDeclaration.ERefInfoCode.ERIEndDate, GDeclaration.ERefInfoCode.ERIQuantity, GDeclaration.ERefInfoCode.ERISecondAmount, GDeclaration.ERefInfoCode.ERI_PORD_Comment, GDeclaration.ERefInfoCode.ERI_CC_IBAN_Num, GDeclaration.ERefInfoCode.ERI_CC_IBAN_Label, GDeclaration.ERefInfoCode.ERI_PO_CurrencyAmount, GDeclaration.ERefInfoCode.ERIProductType, GDeclaration.ERefInfoCode.ERICustomerType, GDeclaration.ERefInfoCode.ERIUnit, GDeclaration.ERefInfoCode.ERIDuration, GDeclaration.ERefInfoCode.ERIStartRunDate, GDeclaration.ERefInfoCode.ERIPriceGroupCode, GDeclaration.ERefInfoCode.ERIVoucher, GDeclaration.ERefInfoCode.ERI_Ticket_StartValidityDate, GDeclaration.ERefInfoCode.ERI_Ticket_EndValidityDate, GDeclaration.ERefInfoCode.ERIOperationDate, GDeclaration.ERefInfoCode.ERITicketTypeGroup_Code, GDeclaration.ERefInfoCode.ERIInvoicingGroup_Code, GDeclaration.ERefInfoCode.ERIOperationDateDay, GDeclaration.ERefInfoCode.ERI_CC_BAddress1, GDeclaration.ERefInfoCode.ERI_CC_BAddress3, GDeclaration.ERefInfoCode.ERI_CC_BPostCode, GDeclaration.ERefInfoCode.ERI_CC_BTown, GDeclaration.ERefInfoCode.ERI_CC_BCountry, GDeclaration.ERefInfoCode.ERI_ID_Quantity, GDeclaration.ERefInfoCode.ERI_ID_UnitPrice, GDeclaration.ERefInfoCode.ERI_ID_Voucher, GDeclaration.ERefInfoCode.ERI_SPD_Voucher, GDeclaration.ERefInfoCode.ERI_ID_Label, GDeclaration.ERefInfoCode.ERI_SPD_Label, GDeclaration.ERefInfoCode.ERI_CC_ContactName, GDeclaration.ERefInfoCode.ERI_CC_ContactSurname, GDeclaration.ERefInfoCode.ERI_PORD_Code, GDeclaration.ERefInfoCode.ERI_InternalRef, GDeclaration.ERefInfoCode.ERI_OperationType, GDeclaration.ERefInfoCode.ERI_MainInternalRef, GDeclaration.ERefInfoCode.ERI_Ticket_ShortCode, GDeclaration.ERefInfoCode.ERI_Ticket_MinUnit, GDeclaration.ERefInfoCode.ERI_Ticket_DiscountRate, GDeclaration.ERefInfoCode.ERI_Order_Code, GDeclaration.ERefInfoCode.ERI_Ticket_NumFirstTicket, GDeclaration.ERefInfoCode.ERI_MoreInfo_Code, GDeclaration.ERefInfoCode.ERI_MoreInfo_Info, GDeclaration.ERefInfoCode.ERI_MainCurrency_Code, GDeclaration.ERefInfoCode.ERI_MainCurrency_CodeAlpha, GDeclaration.ERefInfoCode.ERI_MainCurrency_Label, GDeclaration.ERefInfoCode.ERI_Ticket_Usage, GDeclaration.ERefInfoCode.ERI_MoreInfo_NumOrder, GDeclaration.ERefInfoCode.ERI_MoreInfo_Quantity, GDeclaration.ERefInfoCode.ERI_I_Lettering, GDeclaration.ERefInfoCode.ERISign, GDeclaration.ERefInfoCode.ERI_I_CreationDate, GDeclaration.ERefInfoCode.ERI_IP_InsertDate, GDeclaration.ERefInfoCode.ERITransactionCode, GDeclaration.ERefInfoCode.ERI_NbRefUnit, GDeclaration.ERefInfoCode.ERI_PORD_ExternalRef, GDeclaration.ERefInfoCode.ERI_PORD_EncashDate, GDeclaration.ERefInfoCode.ERI_PORD_InsertDate, GDeclaration.ERefInfoCode.ERI_CC_ExternRef, GDeclaration.ERefInfoCode.ERI_CC_ContactJob, GDeclaration.ERefInfoCode.ERI_CC_BContactName, GDeclaration.ERefInfoCode.ERI_CC_BTelephonNumber, GDeclaration.ERefInfoCode.ERI_CC_BFaxNumber, GDeclaration.ERefInfoCode.ERI_CC_BMail, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankName, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankBIC, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress1, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress2, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankPostCode, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankTown, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankCountry, GDeclaration.ERefInfoCode.ERI_CC_ActivityCode, GDeclaration.ERefInfoCode.ERI_CC_LegalStatus, GDeclaration.ERefInfoCode.ERI_CC_Contract_Type, GDeclaration.ERefInfoCode.ERI_ID_Reference, GDeclaration.ERefInfoCode.ERI_Ticket_NumControl, GDeclaration.ERefInfoCode.ERI_Ticket_CTNUM, GDeclaration.ERefInfoCode.ERI_NbTicketRefUnit, GDeclaration.ERefInfoCode.ERI_Ticket_UPID, GDeclaration.ERefInfoCode.ERI_Ticket_CTNUM_LuhnKey, GDeclaration.ERefInfoCode.ERI_I_StartDate, GDeclaration.ERefInfoCode.ERI_MH_Quantity, GDeclaration.ERefInfoCode.ERI_MH_LinkedCard, GDeclaration.ERefInfoCode.ERI_I_DetailLine
					GGlobal.GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.ERunGlobalErrMsg.ERGEMFieldNotValid, True), GBasic.GDeclaration.EErrorLevel.Fatal, "GWTStandard", "MakeQueryBadgeHisto", GGlobal.MMessage.FindMessage(0, ColExp.RefInfo_Code), "", 0, "")
					MakeQueryBadgeHisto = False
					Exit Function
				' Any code not listed above is rejected the same way.
				Case Else
					GGlobal.GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.ERunGlobalErrMsg.ERGEMFieldNotValid, True), GBasic.GDeclaration.EErrorLevel.Fatal, "GWTStandard", "MakeQueryBadgeHisto", GGlobal.MMessage.FindMessage(0, ColExp.RefInfo_Code), "", 0, "")
					MakeQueryBadgeHisto = False
					Exit Function
			End Select
			
			' Database-backed columns get a positional alias from their 1-based index in the line.
			' For example, a second column BH.NumBadge becomes ", BH.NumBadge as Col2".
			If GGlobal.MRefInfo.IsDBRefInfo(ColExp.RefInfo_Code) Then
				req = req & " as Col" & ColNum
			End If
		Next ColNum
		' Tables are listed with commas, and their join conditions are written in the WHERE clause
		' below.
		req = req & " FROM BadgeHisto as BH"
		If WithVoucher Then
			req = req & ", Client as C"
		End If
		If MainInfo Then
			req = req & ", Member as M"
		End If
		If TickInfo Then
			req = req & ", Family as F"
		End If
		' The text from VBtoSQLEgal is appended right after the column name, so it supplies the
		' comparison with the line's company code.
		req = req & " WHERE BH.CompanyCode" & Line.CompanyCode.VBtoSQLEgal
		' Each joined table is tied to the badge row by company code and client code.
		If WithVoucher Then
			req = req & " AND C.CompanyCode=BH.CompanyCode"
			req = req & " AND C.Code=BH.Client_Code"
		End If
		If MainInfo Then
			req = req & " AND M.CompanyCode=BH.CompanyCode"
			req = req & " AND M.Client_Code=BH.Client_Code"
		End If
		' Family is matched on M.Family_Code, which works because Member is joined whenever
		' TickInfo is true.
		If TickInfo Then
			req = req & " AND F.CompanyCode=BH.CompanyCode"
			req = req & " AND F.Code=M.Family_Code"
		End If
		' Both bounds are inclusive, and the class's StartDate and EndDate are formatted for the
		' database type held in GGC. Working dates other than these two add no date filter.
		Select Case WorkingDate
			Case GDeclaration.EWorkingDate.EWDInsertDate
				req = req & " AND BH.CreationDate>=" & StartDate.DateTimeVBtoSQL(DallaBexGGCGlobal_definst.GGC.BaseType)
				req = req & " AND BH.CreationDate<=" & EndDate.DateTimeVBtoSQL(DallaBexGGCGlobal_definst.GGC.BaseType)
				
			' C is always joined here, because this working date set WithVoucher at the start.
			Case GDeclaration.EWorkingDate.EWDUpdateDate
				req = req & " AND C.UpdateDate>=" & StartDate.DateTimeVBtoSQL(DallaBexGGCGlobal_definst.GGC.BaseType)
				req = req & " AND C.UpdateDate<=" & EndDate.DateTimeVBtoSQL(DallaBexGGCGlobal_definst.GGC.BaseType)
		End Select
		' Each Limit helper takes a criterion and the column it applies to, and its returned text
		' is appended directly after the previous condition. The client type and external
		' reference filters can only refer to C because those criteria forced the Client join
		' earlier.
		req = req & Limit.MakeQueryLimitNumeric(GDeclaration.ERefCriteria.ERCClientCardType, "BH.CardType", DallaBexGGCGlobal_definst.GGC.BaseType)
		req = req & Limit.MakeQueryLimitBoolean(GDeclaration.ERefCriteria.ERCBadgeHistoValid, "BH.Valid", DallaBexGGCGlobal_definst.GGC.BaseType)
		req = req & Limit.MakeQueryLimitWithNull(GDeclaration.ERefCriteria.ERCClientType, "C.ClientType")
		req = req & Limit.MakeQueryLimitWithNull(GDeclaration.ERefCriteria.ERCClientExternalRef, "C.CExternalRef")
		req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCClientCard, "BH.NumBadge")
		' The family code filter uses M.Family_Code, which is joined because MainInfo was set from
		' this same criterion at the start.
		req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCFamilyCode, "M.Family_Code")
		
		' The function reaches this point only when every column code was mapped.
		MakeQueryBadgeHisto = True
		
	End Function
	
End Class
