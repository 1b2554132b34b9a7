' Builds the SQL text that reads client sale operations for one export line. Client is joined to
' ClientSaleOperation, and Member or ClientSaleMoreInfo are joined only when a selected column or
' a criterion needs them. The select list gets one expression per column expression of the line,
' in list order, after five fixed leading columns. Some columns return composite keys and mark
' their column expression with a NeedExpand flag. The WHERE clause filters on company, the chosen
' working-date range and the limit criteria, and an unsupported column code stops the build with
' an error.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports DallaBex.GGCGlobal
Imports GBasic.GBGlobal
Imports GData.GDataGlobal
Imports DallaBex.DALLABEX_Declaration
Imports BririRix.BririRixGlobal
Imports GAccount.GACCOUNTGlobal
Imports DallaBex.CDPhysicalPrinting
Imports GDeclaration.ERefCriteria

Partial Friend Class GWTStandard
Implements GWTInterface

	''' <summary>
	''' Writes the finished statement into req and returns True. On an unsupported RefInfo code it
	''' records an error and returns False, leaving req partly built. Line and Limit are read, and
	''' their column expressions are changed through the NeedExpand flags.
	''' </summary>
	Private Function MakeQueryClientSale( _
		ByRef Line As GLine, _
		ByRef Limit As GLimit, _
		ByRef WorkingDate As GDeclaration.EWorkingDate, _
		ByRef req As String) As Boolean

		Dim ColExp As GColExp
		Dim i As Short
		' Set when ClientSaleMoreInfo must be joined (alias CSMI), either from the criteria or
		' from a MoreInfo column.
		Dim TableMoreInfo As Boolean
		' Set when Member must be joined (alias M), either from the family criterion or from the
		' family column.
		Dim TableFamily As Boolean
		Dim ColVar, FormatDate As String

		' Read once so every day-level date column in this query uses the same format string.
		FormatDate = GBasic.GBDate.StringFormatOfDate
        ' The joins are switched on by the criteria too, not only by columns, because the limit
        ' clauses added at the end refer to CSMI.MoreInfoCode, CSMI.Info and M.Family_Code.
        TableMoreInfo = Limit.UseCriteria(GDeclaration.ERefCriteria.ERCMoreInfoCode) Or Limit.UseCriteria(GDeclaration.ERefCriteria.ERCMoreInfoValue)
        TableFamily = Limit.UseCriteria(GDeclaration.ERefCriteria.ERCFamilyCode)

        ' These five fixed columns always come first, so the column for list item 1 is the sixth
        ' field of each row.
        req = "SELECT C.CompanyCode, SO.TicketCompanyCode, SO.TicketCode, SO.TicketMinUnit, SO.ContractCustomerCode as CCCode"
        ' The loop is 1-based because the item index is also used as the ColN alias suffix.
        For i = 1 To Line.ColExpList.Count

            ColExp = Line.ColExpList.Item(i)
            Select Case ColExp.RefInfo_Code
                Case GDeclaration.ERefInfoCode.ERI_Client_Family_Code
                    req = req & ", M.Family_Code"
                    TableFamily = True
                Case GDeclaration.ERefInfoCode.ERI_CashState_InternalRef
                    req = req & ", SO.CashState_InternalRef"
                Case GDeclaration.ERefInfoCode.ERI_NbRefUnit, GDeclaration.ERefInfoCode.ERI_NbTicketRefUnit
                    ' Returns one delimited string: quantity;ticket company;ticket code;usage. For
                    ' example, quantity 3, company C1, code SKI and usage 2 give "3;C1;SKI;2". The
                    ' flag marks this column as a key to be expanded, not a final value.
                    req = req & ", " & GB.SQLConverter.GCStr(GGC.BaseType, "SO.TicketQuantity") & " + ';' + SO.TicketCompanyCode +';' + SO.TicketCode + ';' +" & GB.SQLConverter.GCStr(GGC.BaseType, "SO.TicketUsage")
                    ColExp.NeedExpandNbRefUnit = True
                Case GDeclaration.ERefInfoCode.ERITicketAccGroup_Code
                    ' Trimmed ticket code followed by the trimmed min unit as text. For example,
                    ' "SKI " and 3 give "SKI3". The accounting group and ticket type group cases
                    ' build the same key and differ only in which flag they set.
                    req = req & "," & GB.SQLConverter.GTrim(GGC.BaseType, "SO.TicketCode")
                    req = req & "+" & GB.SQLConverter.GTrim(GGC.BaseType, GB.SQLConverter.GCStr(GGC.BaseType, "SO.TicketMinUnit"))
                    ColExp.NeedExpandAccs = True
                Case GDeclaration.ERefInfoCode.ERITicketTypeGroup_Code
                    req = req & "," & GB.SQLConverter.GTrim(GGC.BaseType, "SO.TicketCode")
                    req = req & "+" & GB.SQLConverter.GTrim(GGC.BaseType, GB.SQLConverter.GCStr(GGC.BaseType, "SO.TicketMinUnit"))
                    ColExp.NeedExpandTTypes = True

                Case GDeclaration.ERefInfoCode.ERI_Client_SaleID
                    ' Sale ID is the trimmed cash state reference glued to the trimmed internal
                    ' reference as text. For example, "CS01" and 42 give "CS0142".
                    ColVar = GB.SQLConverter.GCStr(GGC.BaseType, "SO.InternalRef")
                    ColVar = GB.SQLConverter.GTrim(GGC.BaseType, "SO.CashState_InternalRef") & "+" & GB.SQLConverter.GTrim(GGC.BaseType, ColVar)
                    req = req & ", " & ColVar
                Case GDeclaration.ERefInfoCode.ERITransactionCode
                    req = req & ", SO.TransactionCode"
                Case GDeclaration.ERefInfoCode.ERI_Order_Code
                    req = req & ", SO.OrderCode"
                Case GDeclaration.ERefInfoCode.ERICashDesk_Code
                    ColVar = GB.SQLConverter.GTrim(GGC.BaseType, "SO.CashState_InternalRef")
                    ' Takes two characters starting at position length−15 of the trimmed cash
                    ' state reference, so the 16th and 15th characters from the end. For example,
                    ' a 20-character reference gives start 5 and returns characters 5 and 6.
                    req = req & ", " & GB.SQLConverter.GMid(GGC.BaseType, ColVar, GB.SQLConverter.GLen(GGC.BaseType, ColVar) & "- 15", 2)

                Case GDeclaration.ERefInfoCode.ERIOperationDate
                    req = req & ", SO.OperationDate"
                Case GDeclaration.ERefInfoCode.ERIOperationDateDay
                    ' Formats the operation date as text with FormatDate, so rows compare by that
                    ' text rather than by the full date and time.
                    req = req & ", " & GB.SQLConverter.GFormatDate(GGC.BaseType, "SO.OperationDate", FormatDate)


                Case GDeclaration.ERefInfoCode.ERI_OperationType
                    req = req & ", SO.OperationType"

                Case GDeclaration.ERefInfoCode.ERI_Ticket_StartValidityDate
                    req = req & ", SO.StartValidityDate"
                Case GDeclaration.ERefInfoCode.ERI_Ticket_EndValidityDate
                    req = req & ", SO.EndValidityDate"
                Case GDeclaration.ERefInfoCode.ERI_MainInternalRef
                    req = req & ", SO.MSaleOperation_InternalRef"
                Case GDeclaration.ERefInfoCode.ERI_InternalRef
                    req = req & ", SO.InternalRef"
                Case GDeclaration.ERefInfoCode.ERI_Ticket_MinUnit
                    req = req & ", SO.TicketMinUnit"
                Case GDeclaration.ERefInfoCode.ERI_Ticket_ShortCode
                    req = req & ", SO.TicketCode"
                Case GDeclaration.ERefInfoCode.ERI_Ticket_Usage
                    req = req & ", SO.TicketUsage"
                Case GDeclaration.ERefInfoCode.ERIProductType, GDeclaration.ERefInfoCode.ERICustomerType, GDeclaration.ERefInfoCode.ERIUnit, GDeclaration.ERefInfoCode.ERIDuration
                    ' Product type, customer type, unit and duration all share the key
                    ' company;code;usage. For example, "C1;SKI;2". NeedExpandCategory marks it for
                    ' later resolution into the requested attribute.
                    req = req & ", SO.TicketCompanyCode + ';' + SO.TicketCode + ';' +"
                    req = req & GB.SQLConverter.GCStr(GGC.BaseType, "SO.TicketUsage")

                    ColExp.NeedExpandCategory = True


                Case GDeclaration.ERefInfoCode.ERI_MoreInfo_Quantity
                    ' Each MoreInfo column forces the CSMI join even when no MoreInfo criterion is
                    ' set.
                    req = req & ", CSMI.Quantity"
                    TableMoreInfo = True
                Case GDeclaration.ERefInfoCode.ERI_MoreInfo_NumOrder
                    req = req & ", CSMI.NumOrder"
                    TableMoreInfo = True
                Case GDeclaration.ERefInfoCode.ERI_MoreInfo_Code
                    req = req & ", CSMI.MoreInfoCode"
                    TableMoreInfo = True
                Case GDeclaration.ERefInfoCode.ERI_MoreInfo_Info
                    req = req & ", CSMI.Info"
                    TableMoreInfo = True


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
                ' Sale rows have no line number, so the constant 1 is selected for all three
                ' line-number codes.
                Case GDeclaration.ERefInfoCode.ERI_RunningTableExp_LineNum, GDeclaration.ERefInfoCode.ERI_RunningExport_LineNum, GDeclaration.ERefInfoCode.ERI_RunningBatch_LineNum 'No LineNum
                    req = req & ", 1"
                Case GDeclaration.ERefInfoCode.ERI_Ticket_UsageCode
                    ' Builds ticket code plus the usage padded to two digits. For example, code
                    ' "SKI" and usage 3 give "SKI" + Right('003',2) = "SKI03". Usage 12 gives
                    ' "SKI12".
                    req = req & "," & GB.SQLConverter.GTrim(GGC.BaseType, "SO.TicketCode")
                    req = req & "+ Right('00'+"
                    req = req & GB.SQLConverter.GTrim(GGC.BaseType, GB.SQLConverter.GCStr(GGC.BaseType, "SO.TicketUsage"))
                    req = req & ",2)"
                Case GDeclaration.ERefInfoCode.ERI_Ticket_Label
                    req = req & ", SO.TicketLabel"
                Case GDeclaration.ERefInfoCode.ERIQuantity
                    req = req & ", SO.TicketQuantity"
                ' The accounting date and the accounting day number both read the raw
                ' AccountingDate.
                Case GDeclaration.ERefInfoCode.ERIAccountingDate, GDeclaration.ERefInfoCode.ERIAccountingDayNumber
                    req = req & ", SO.AccountingDate"
                ' Both the first and the second amount read the same Amount column.
                Case GDeclaration.ERefInfoCode.ERIAmount, GDeclaration.ERefInfoCode.ERISecondAmount
                    req = req & ", SO.Amount"
                Case GDeclaration.ERefInfoCode.ERIPriceGroupCode
                    req = req & ", SO.PriceGroupCode"
                Case GDeclaration.ERefInfoCode.ERITaxRate
                    req = req & ", SO.RateTax"
                Case GDeclaration.ERefInfoCode.ERI_Ticket_Price
                    req = req & ", SO.TicketPrice"
                Case GDeclaration.ERefInfoCode.ERIAmountHT
                    ' Amount excluding tax, taken as the stored amount minus the stored tax
                    ' amount.
                    req = req & ", SO.Amount-SO.TaxAmount"
                Case GDeclaration.ERefInfoCode.ERITaxAmount
                    ' Tax is worked back from the tax-inclusive amount and the rate, not read from
                    ' TaxAmount. For example, rate 20 and amount 120 give 20*120/120 = 20.
                    req = req & ", (SO.RateTax*SO.Amount/(100+SO.RateTax))"
                Case GDeclaration.ERefInfoCode.ERIVoucher
                    req = req & ", SO.Voucher"

                Case GDeclaration.ERefInfoCode.ERI_CC_TaxID, GDeclaration.ERefInfoCode.ERI_CC_Code, GDeclaration.ERefInfoCode.ERI_CC_Name, GDeclaration.ERefInfoCode.ERI_CC_Address1,  _
                    GDeclaration.ERefInfoCode.ERI_CC_Address2, GDeclaration.ERefInfoCode.ERI_CC_Address3, GDeclaration.ERefInfoCode.ERI_CC_PostCode,  _
                    GDeclaration.ERefInfoCode.ERI_CC_Country, GDeclaration.ERefInfoCode.ERI_CC_Town, GDeclaration.ERefInfoCode.ERI_CC_TelephonNumber, GDeclaration.ERefInfoCode.ERI_CC_FaxNumber,  _
                    GDeclaration.ERefInfoCode.ERI_CC_Mail, GDeclaration.ERefInfoCode.ERI_CC_Comment, GDeclaration.ERefInfoCode.ERI_CC_Contract_Code, GDeclaration.ERefInfoCode.ERI_CC_Nationality,  _
                    GDeclaration.ERefInfoCode.ERI_CC_DateOfPayment, GDeclaration.ERefInfoCode.ERI_CC_BillingPeriod, GDeclaration.ERefInfoCode.ERI_CC_UpdateDate, GDeclaration.ERefInfoCode.ERI_CC_DefaultPayment,  _
                    GDeclaration.ERefInfoCode.ERI_CC_DateOfPaymentType, GDeclaration.ERefInfoCode.ERI_CC_IBAN_Num, GDeclaration.ERefInfoCode.ERI_CC_IBAN_Label, GDeclaration.ERefInfoCode.ERI_CC_BAddress1,  _
                    GDeclaration.ERefInfoCode.ERI_CC_BAddress2, GDeclaration.ERefInfoCode.ERI_CC_BAddress3, GDeclaration.ERefInfoCode.ERI_CC_BPostCode, GDeclaration.ERefInfoCode.ERI_CC_BTown,  _
                    GDeclaration.ERefInfoCode.ERI_CC_BCountry, GDeclaration.ERefInfoCode.ERI_CC_ContactName, GDeclaration.ERefInfoCode.ERI_CC_ContactSurname, GDeclaration.ERefInfoCode.ERI_CC_InsertDate,  _
                    GDeclaration.ERefInfoCode.ERI_CC_ExternRef, GDeclaration.ERefInfoCode.ERI_CC_ContactJob, GDeclaration.ERefInfoCode.ERI_CC_BContactName, GDeclaration.ERefInfoCode.ERI_CC_BTelephonNumber,  _
                    GDeclaration.ERefInfoCode.ERI_CC_BFaxNumber, GDeclaration.ERefInfoCode.ERI_CC_BMail, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankName, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankBIC,  _
                    GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress1, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress2, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankPostCode, GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankTown,  _
                    GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankCountry, GDeclaration.ERefInfoCode.ERI_CC_ActivityCode, GDeclaration.ERefInfoCode.ERI_CC_LegalStatus, GDeclaration.ERefInfoCode.ERI_CC_Contract_Type 'No aplica al caso
                    ' Every contract customer code selects only the customer's contract code. The
                    ' other attributes are looked up from it after the query.
                    req = req & ", C.ContractCustomer_Code"
                    ' The code itself is the final value, so only the other CC attributes are
                    ' flagged for expansion.
                    If ColExp.RefInfo_Code <> GDeclaration.ERefInfoCode.ERI_CC_Code Then
                        ColExp.NeedExpandCC = True
                    End If

                ' The cases from here to Case Else add no select expression for these codes.
                ' Whether an alias is still written depends only on IsDBRefInfo below.
                Case GDeclaration.ERefInfoCode.ERI_VersionG7 'No aplica al caso
                Case GDeclaration.ERefInfoCode.ERIFixedDate, GDeclaration.ERefInfoCode.ERIFixedNumber, GDeclaration.ERefInfoCode.ERIFixedText, GDeclaration.ERefInfoCode.ERISeparator, GDeclaration.ERefInfoCode.ERIStartRunDate, GDeclaration.ERefInfoCode.ERINumCounter 'No aplica al caso
                Case GDeclaration.ERefInfoCode.ERI_Season_Code, GDeclaration.ERefInfoCode.ERI_Season_Label, GDeclaration.ERefInfoCode.ERI_Season_StartDate, GDeclaration.ERefInfoCode.ERI_Season_EndDate 'No aplica al caso
                Case GDeclaration.ERefInfoCode.ERI_RunningBatch_Code, GDeclaration.ERefInfoCode.ERI_RunningBatch_Label, GDeclaration.ERefInfoCode.ERI_RunningBatch_UserCode, GDeclaration.ERefInfoCode.ERI_RunningExport_Code, GDeclaration.ERefInfoCode.ERI_RunningExport_Label, GDeclaration.ERefInfoCode.ERI_RunningTableExp_Code, GDeclaration.ERefInfoCode.ERI_RunningTableExp_Label 'No aplica al caso
                Case GDeclaration.ERefInfoCode.ERI_RunningExportNumOrder, GDeclaration.ERefInfoCode.ERI_RunningTableExpNumOrder 'No aplica al caso
                Case Else
                    ' Any code not listed above is rejected: the error names the offending RefInfo
                    ' code and the build stops with False.
                    GGlobal.GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.ERunGlobalErrMsg.ERGEMFieldNotValid, True), GBasic.GDeclaration.EErrorLevel.ELError, "GWTStandard", "MakeQueryClientSale", GGlobal.MMessage.FindMessage(0, ColExp.RefInfo_Code), "", 0, "")
                    MakeQueryClientSale = False
                    Exit Function
            End Select
            ' The alias suffix is the list index, not the select position. For example, item 3 is
            ' always Col3, even when earlier items added no column.
            If GGlobal.MRefInfo.IsDBRefInfo(ColExp.RefInfo_Code) Then
                req = req & " as Col" & i
            End If
        Next

        req = req & " FROM ((Client as C"
        req = req & " INNER JOIN ClientSaleOperation AS SO"
        req = req & " ON (SO.ClientCompanyCode = C.CompanyCode"
        req = req & " AND SO.ClientCode = C.Code)"

        ' The ON condition for Member is left open here and is closed by the ")" that follows the
        ' If block.
        If TableFamily Then
            req = req & ") "
            req = req & " LEFT JOIN Member AS M"
            req = req & " ON (C.CompanyCode = M.CompanyCode"
            req = req & " AND C.Code=M.Client_Code"
        End If
        req = req & ")"

        ' Joined to the sale row by company, cash state reference and internal reference. The ON
        ' condition is closed by the final ")" below.
        If TableMoreInfo Then
            req = req & ") "
            req = req & " LEFT JOIN ClientSaleMoreInfo AS CSMI"
            req = req & " ON (SO.CompanyCode = CSMI.ClientSaleOperation_CompanyCode"
            req = req & " AND SO.CashState_InternalRef = CSMI.ClientSaleOperation_CashStateRef"
            req = req & " AND SO.InternalRef = CSMI.ClientSaleOperation_InternalRef"

        End If

        req = req & ")"

        ' The company filter always applies and uses the line's company code.
        req = req & " WHERE C.CompanyCode" & Line.CompanyCode.VBtoSQLEgal

        ' StartDate and EndDate come from the class, not from the parameters. Both bounds are
        ' inclusive. A WorkingDate value other than these three adds no date filter.
        Select Case WorkingDate
            Case GDeclaration.EWorkingDate.EWDAccountingDate
                req = req & " AND SO.AccountingDate>=" & StartDate.DateTimeVBtoSQL(GGC.BaseType)
                req = req & " AND SO.AccountingDate<=" & EndDate.DateTimeVBtoSQL(GGC.BaseType)
            Case GDeclaration.EWorkingDate.EWDOperationDate
                req = req & " AND SO.OperationDate>=" & StartDate.DateTimeVBtoSQL(GGC.BaseType)
                req = req & " AND SO.OperationDate<=" & EndDate.DateTimeVBtoSQL(GGC.BaseType)
            Case GDeclaration.EWorkingDate.EWDStartValidityDate
                req = req & " AND SO.StartValidityDate>=" & StartDate.DateTimeVBtoSQL(GGC.BaseType)
                req = req & " AND SO.StartValidityDate<=" & EndDate.DateTimeVBtoSQL(GGC.BaseType)
        End Select


        ' Each limit call appends a condition for one criterion on the column given. CSMI and M
        ' columns can only resolve because the joins above were forced when these criteria are in
        ' use.
        req = req & Limit.MakeQueryLimitWithNull(GDeclaration.ERefCriteria.ERCClientType, "C.ClientType")

        req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCPriceGroup, "SO.PriceGroupCode")
        req = req & Limit.MakeQueryLimitWithNull(GDeclaration.ERefCriteria.ERCMoreInfoCode, "CSMI.MoreInfoCode")
        req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCMoreInfoValue, "CSMI.Info")
        req = req & Limit.MakeQueryLimitWithNull(GDeclaration.ERefCriteria.ERCClientExternalRef, "C.CExternalRef")
        req = req & Limit.MakeQueryLimitWithNull(GDeclaration.ERefCriteria.ERCContractCustomerCode, "SO.ContractCustomerCode")
        req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCFamilyCode, "M.Family_Code")
        ' The ticket limit is built by Limit itself for the database type, with no column named
        ' here.
        req = req & Limit.MakeQueryTicketLimit(GGC.BaseType)
        ' True is set only after every clause has been appended. The early exit in Case Else is
        ' the only other way out.
        MakeQueryClientSale = True



    End Function
End Class
