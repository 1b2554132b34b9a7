' Builds the SQL SELECT text for sale operations as one private method of the partial GWTStandard
' class. It returns the text through the ByRef req argument and reports success as a Boolean. Each
' entry of Line.ColExpList adds an expression to the select list, and some entries set expansion
' flags on their ColExp. The loop also decides whether CashState and SaleMoreInfo must be joined.
' After the loop it adds the FROM list, the join conditions, the date window from the StartDate
' and EndDate members, and the filter fragments produced by Limit. The method returns False and
' stops on the first column code it does not recognise.
Partial Friend Class GWTStandard
    Implements GWTInterface

    Private Function MakeQuerySale(ByRef Line As GLine, ByRef Limit As GLimit, ByRef WorkingDate As GDeclaration.EWorkingDate, ByRef req As String) As Boolean
        Dim ColExp As GColExp
        Dim I As Short
        Dim NeedExpandCashState As Boolean
        Dim NeedExpandMoreInfo As Boolean
        Dim s As String
        ' Reads the date format string once, before the loop, so the OperationDateDay case can
        ' format SO.OperationDate with it.
        s = GBasic.GBDate.StringFormatOfDate()
        NeedExpandCashState = (WorkingDate = EWorkingDate.EWDAccountingDate) Or Limit.UseCriteria(ERefCriteria.ERCUser) Or Limit.UseCriteria(ERefCriteria.ERCCashDeskModel) Or Limit.UseCriteria(ERefCriteria.ERCCashDesk)
        NeedExpandMoreInfo = Limit.UseCriteria(ERefCriteria.ERCMoreInfoCode) Or Limit.UseCriteria(ERefCriteria.ERCMoreInfoValue)
        ' These four columns always come first, ahead of the numbered ColN expressions. A reader
        ' of the result can rely on them at fixed positions whatever the column list holds.
        req = "SELECT SO.TicketCompanyCode, SO.TicketCode, SO.TicketMinUnit, SO.ContractCustomerCode as CCCode"
        For I = 1 To Line.ColExpList.Count
            ColExp = Line.ColExpList.Item(I)
            Select Case ColExp.RefInfo_Code
                Case ERefInfoCode.ERINumControlTicket
                    req = req & ", SO.NumControlTicket"
                Case ERefInfoCode.ERI_Ticket_SD_CustomerType
                    ' This yields a single text value 'company;ticket;usage', e.g. company C1,
                    ' ticket T1 and usage 2 give 'C1;T1;2'. The flag set on ColExp marks the
                    ' column as holding this composite rather than a final value.
                    req = req & ", SO.TicketCompanyCode + ';' + SO.TicketCode + ';' +"
                    ' TicketUsage is converted to text through SQLConverter for the current base
                    ' type, so that + concatenates strings instead of adding numbers.
                    req = req & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketUsage")
                    ColExp.NeedExpandSDCustomerType = True
                Case ERefInfoCode.ERI_Ticket_SD_Validity
                    req = req & ", SO.TicketCompanyCode + ';' + SO.TicketCode + ';' +"
                    req = req & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketUsage")
                    ColExp.NeedExpandSDValidity = True

                    ' Devise
                Case ERefInfoCode.ERI_Currency_Code, ERefInfoCode.ERI_Currency_CodeAlpha, ERefInfoCode.ERI_Currency_Label
                    req = req & ", SO.CurrencyCode"
                    ' Only the alpha code and the label set the currency flag. The plain currency
                    ' code is used as the raw SO.CurrencyCode value.
                    ColExp.NeedExpandCurrency = (ColExp.RefInfo_Code <> ERefInfoCode.ERI_Currency_Code)

                    ' Nb unitédeRéférence Ticket
                Case ERefInfoCode.ERI_NbRefUnit, ERefInfoCode.ERI_NbTicketRefUnit
                    ' Puts the quantity in front of the same company;ticket;usage key. For
                    ' example, quantity 3 with C1, T1 and usage 2 gives '3;C1;T1;2'.
                    req = req & ", " & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketQuantity") & " + ';' + SO.TicketCompanyCode +';' + SO.TicketCode + ';' +"
                    req = req & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketUsage")
                    ColExp.NeedExpandNbRefUnit = True

                    ' Les SaleMoreInfo
                Case ERefInfoCode.ERI_MoreInfo_Quantity
                    req = req & ", SMI.Quantity"
                    ' Every MoreInfo column sets NeedExpandMoreInfo, because SMI exists only if
                    ' the join is added after the loop.
                    NeedExpandMoreInfo = True

                Case ERefInfoCode.ERI_MoreInfo_NumOrder
                    req = req & ", SMI.NumOrder"
                    NeedExpandMoreInfo = True

                Case ERefInfoCode.ERI_MoreInfo_Code
                    req = req & ", SMI.MoreInfoCode"
                    NeedExpandMoreInfo = True

                Case ERefInfoCode.ERI_MoreInfo_Info
                    req = req & ", SMI.Info"
                    NeedExpandMoreInfo = True


                Case ERefInfoCode.ERI_Ticket_NumFirstTicket
                    req = req & ", SO.NumFirstTicket"
                Case ERefInfoCode.ERI_Order_Code
                    req = req & ", SO.OrderCode"
                Case ERefInfoCode.ERITransactionCode
                    req = req & ", SO.TransactionCode"
                Case ERefInfoCode.ERI_Client_Code
                    req = req & ", SO.ClientCode"
                Case ERefInfoCode.ERI_Ticket_DiscountRate
                    req = req & ", SO.DiscountRate"
                Case ERefInfoCode.ERI_Ticket_Usage
                    req = req & ", SO.TicketUsage"
                Case ERefInfoCode.ERI_Ticket_UsageCode
                    ' No space follows the comma here, which still gives valid SQL. The value is
                    ' the trimmed ticket code followed by a two-digit usage.
                    req = req & "," & GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketCode")
                    ' Right('00'+usage,2) pads the usage to two digits, so TicketCode ABC with
                    ' usage 5 gives ABC05 and usage 12 gives ABC12.
                    req = req & "+ Right('00'+" & GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GAccountGAGlobal_definst.GA.BaseType, GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketUsage")) & ",2)"
                Case ERefInfoCode.ERI_Ticket_MinUnit
                    req = req & ", SO.TicketMinUnit"
                Case ERefInfoCode.ERI_Ticket_ShortCode
                    req = req & ", SO.TicketCode"
                Case ERefInfoCode.ERI_Ticket_FullCode
                    req = req & "," & GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketCode")
                    ' The full code is the trimmed ticket code directly followed by the trimmed
                    ' text of the minimum unit, with no separator.
                    req = req & "+" & GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GAccountGAGlobal_definst.GA.BaseType, GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketMinUnit"))

                Case ERefInfoCode.ERI_MainInternalRef
                    req = req & ", SO.MSaleOperation_InternalRef"
                Case ERefInfoCode.ERI_OperationType
                    req = req & ", SO.OperationType"
                Case ERefInfoCode.ERI_CashState_InternalRef
                    req = req & ", SO.CashState_InternalRef"
                Case ERefInfoCode.ERI_InternalRef
                    req = req & ", SO.InternalRef"
                Case ERefInfoCode.ERIOperationDate
                    req = req & ", SO.OperationDate"
                Case ERefInfoCode.ERIOperationDateDay
                    req = req & ", " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "SO.OperationDate", s)
                Case ERefInfoCode.ERI_Ticket_StartValidityDate
                    req = req & ", SO.StartValidityDate"
                Case ERefInfoCode.ERI_Ticket_EndValidityDate
                    req = req & ", SO.EndValidityDate"
                Case ERefInfoCode.ERI_Ticket_Price
                    req = req & ", SO.TicketPrice"
                Case ERefInfoCode.ERIVoucher
                    req = req & ", SO.Voucher"
                Case ERefInfoCode.ERIPriceGroupCode
                    req = req & ", SO.PriceGroupCode"


                    ' CategoryCriteria
                Case ERefInfoCode.ERIProductType, ERefInfoCode.ERICustomerType, ERefInfoCode.ERIUnit, ERefInfoCode.ERIDuration
                    ' All four category codes share the same composite key expression and differ
                    ' only in the ColExp they flag.
                    req = req & ", SO.TicketCompanyCode + ';' + SO.TicketCode + ';' +"
                    req = req & GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketUsage")
                    ColExp.NeedExpandCategory = True

                Case ERefInfoCode.ERIQuantity
                    req = req & ", SO.TicketQuantity"

                    ' CashState
                Case ERefInfoCode.ERICompanyCode
                    req = req & ", CS.CompanyCode"
                    NeedExpandCashState = True
                Case ERefInfoCode.ERIPositionNumber
                    req = req & ", CS.PositionNumber"
                    NeedExpandCashState = True
                Case ERefInfoCode.ERIUserCode
                    req = req & ", CS.UserCode"
                    NeedExpandCashState = True
                Case ERefInfoCode.ERICashDeskModel_Code
                    req = req & ", CS.CashDeskModelCode"
                    NeedExpandCashState = True
                Case ERefInfoCode.ERICashDesk_Code
                    req = req & ", CS.CashDeskCode"
                    NeedExpandCashState = True
                Case ERefInfoCode.ERI_Ticket_Label
                    ' Concatenates the trimmed company code, ticket code and minimum unit with no
                    ' separators.
                    req = req & ", " & GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketCompanyCode")
                    req = req & "+" & GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketCode")
                    req = req & "+" & GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GAccountGAGlobal_definst.GA.BaseType, GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketMinUnit"))
                    ColExp.NeedExpandTs = True

                Case ERefInfoCode.ERITicketAccGroup_Code
                    ' The account group and type group cases select the same ticket code plus
                    ' minimum unit text. Only the flag set on the ColExp differs.
                    req = req & "," & GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketCode")
                    req = req & "+" & GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GAccountGAGlobal_definst.GA.BaseType, GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketMinUnit"))
                    ColExp.NeedExpandAccs = True

                Case ERefInfoCode.ERITicketTypeGroup_Code
                    req = req & "," & GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketCode")
                    req = req & "+" & GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GAccountGAGlobal_definst.GA.BaseType, GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GAccountGAGlobal_definst.GA.BaseType, "SO.TicketMinUnit"))
                    ColExp.NeedExpandTTypes = True

                Case ERefInfoCode.ERITaxRate
                    req = req & ", SO.RateTax"
                Case ERefInfoCode.ERI_RunningTableExp_LineNum, ERefInfoCode.ERI_RunningExport_LineNum, ERefInfoCode.ERI_RunningBatch_LineNum
                    req = req & ", 1" 'Les running j'ai fixé la ligne à 1 à défaut de pouvoir gérer nodeInfo.

                Case ERefInfoCode.ERIAmountHT
                    ' The net amount is the gross Amount minus the stored TaxAmount column, and it
                    ' is computed in SQL.
                    req = req & ", SO.Amount-SO.TaxAmount"
                Case ERefInfoCode.ERITaxAmount
                    ' Derives the tax from a tax-inclusive amount. For example, Amount 120 with
                    ' RateTax 20 gives 20*120/(100+20) = 20.
                    req = req & ", (SO.RateTax*SO.Amount/(100+SO.RateTax))"
                Case ERefInfoCode.ERIAmount, ERefInfoCode.ERISecondAmount
                    req = req & ", SO.Amount"
                Case ERefInfoCode.ERIAccountingDate, ERefInfoCode.ERIAccountingDayNumber
                    ' The accounting date and the day-number code both read CS.AccountingDate, so
                    ' either one forces the CashState join.
                    req = req & ", CS.AccountingDate"
                    NeedExpandCashState = True
                    ' Contract Customer
                Case ERefInfoCode.ERI_CC_TaxID, ERefInfoCode.ERI_CC_Code, ERefInfoCode.ERI_CC_Name, ERefInfoCode.ERI_CC_Address1, ERefInfoCode.ERI_CC_Address2, ERefInfoCode.ERI_CC_Address3, _
        ERefInfoCode.ERI_CC_PostCode, ERefInfoCode.ERI_CC_Country, ERefInfoCode.ERI_CC_Town, ERefInfoCode.ERI_CC_TelephonNumber, ERefInfoCode.ERI_CC_FaxNumber, ERefInfoCode.ERI_CC_Mail, _
        ERefInfoCode.ERI_CC_Comment, ERefInfoCode.ERI_CC_Contract_Code, ERefInfoCode.ERI_CC_Nationality, ERefInfoCode.ERI_CC_DateOfPayment, ERefInfoCode.ERI_CC_BillingPeriod, _
        ERefInfoCode.ERI_CC_UpdateDate, ERefInfoCode.ERI_CC_DefaultPayment, ERefInfoCode.ERI_CC_DateOfPaymentType, ERefInfoCode.ERI_CC_IBAN_Num, ERefInfoCode.ERI_CC_IBAN_Label, _
        ERefInfoCode.ERI_CC_BAddress1, ERefInfoCode.ERI_CC_BAddress2, ERefInfoCode.ERI_CC_BAddress3, ERefInfoCode.ERI_CC_BPostCode, ERefInfoCode.ERI_CC_BTown, _
        ERefInfoCode.ERI_CC_BCountry, ERefInfoCode.ERI_CC_ContactName, ERefInfoCode.ERI_CC_ContactSurname, ERefInfoCode.ERI_CC_InsertDate, ERefInfoCode.ERI_CC_ExternRef, _
        ERefInfoCode.ERI_CC_ContactJob, ERefInfoCode.ERI_CC_BContactName, ERefInfoCode.ERI_CC_BTelephonNumber, ERefInfoCode.ERI_CC_BFaxNumber, ERefInfoCode.ERI_CC_BMail, _
        ERefInfoCode.ERI_CC_IBAN_BankName, ERefInfoCode.ERI_CC_IBAN_BankBIC, ERefInfoCode.ERI_CC_IBAN_BankAddress1, ERefInfoCode.ERI_CC_IBAN_BankAddress2, ERefInfoCode.ERI_CC_IBAN_BankPostCode, _
        ERefInfoCode.ERI_CC_IBAN_BankTown, ERefInfoCode.ERI_CC_IBAN_BankCountry, ERefInfoCode.ERI_CC_ActivityCode, ERefInfoCode.ERI_CC_LegalStatus, ERefInfoCode.ERI_CC_Contract_Type
                    ' Every contract customer code selects only SO.ContractCustomerCode. Every
                    ' code except ERI_CC_Code also flags the column, since only the code itself is
                    ' the stored value.
                    req = req & ", SO.ContractCustomerCode"
                    If (ColExp.RefInfo_Code <> ERefInfoCode.ERI_CC_Code) Then
                        ColExp.NeedExpandCC = True
                    End If

                ' The cases from here to Case Else append no select expression. They exist so
                ' these codes are accepted instead of falling through to the error branch.
                Case ERefInfoCode.ERI_VersionG7
                    'Rien à faire

                Case ERefInfoCode.ERIFixedDate, ERefInfoCode.ERIFixedNumber, ERefInfoCode.ERIFixedText, ERefInfoCode.ERISeparator, ERefInfoCode.ERINumCounter
                    'Rien à faire

                Case ERefInfoCode.ERIStartDate, ERefInfoCode.ERIEndDate, ERefInfoCode.ERIStartRunDate
                    'Rien à faire

                    ' Season
                Case ERefInfoCode.ERI_Season_Code, ERefInfoCode.ERI_Season_Label, ERefInfoCode.ERI_Season_StartDate, ERefInfoCode.ERI_Season_EndDate
                    'Rien à faire



                Case ERefInfoCode.ERI_RunningBatch_Code, ERefInfoCode.ERI_RunningBatch_Label, ERefInfoCode.ERI_RunningBatch_UserCode, ERefInfoCode.ERI_RunningExport_Code, _
                ERefInfoCode.ERI_RunningExport_Label, ERefInfoCode.ERI_RunningTableExp_Code, ERefInfoCode.ERI_RunningTableExp_Label
                    'Rien à faire


                Case ERefInfoCode.ERI_MainCurrency_Code, ERefInfoCode.ERI_MainCurrency_CodeAlpha, ERefInfoCode.ERI_MainCurrency_Label
                    'Rien à faire
                Case ERefInfoCode.ERI_RunningExportNumOrder, ERefInfoCode.ERI_RunningTableExpNumOrder
                    'Rien à faire
                Case Else
                    ' An unrecognised code records a field-not-valid error, naming the code
                    ' through MMessage. The method then exits at once, leaving req as a partial
                    ' query.
                    GGEXPI.Error.InitWithString(MMsg.GetGlobalErrMessage(ERunGlobalErrMsg.ERGEMFieldNotValid, True), GBasic.GDeclaration.EErrorLevel.ELError, "GWTStandard", "MakeQuerySale", MMessage.FindMessage(0, ColExp.RefInfo_Code), "", 0, "")
                    MakeQuerySale = False
                    Exit Function
            End Select
            ' The alias is added only for codes that MRefInfo treats as database values, so ColN
            ' numbers can skip positions in the list.
            If MRefInfo.IsDBRefInfo(ColExp.RefInfo_Code) Then
                req = req & " as Col" & I
            End If
        Next
        ' Joins are written as a comma list of tables. The link conditions go into the WHERE
        ' clause below, and they must stay in step with the tables added here.
        req = req & " FROM SaleOperation AS SO"
        If NeedExpandCashState Then
            req = req & ", CashState as CS"
        End If
        If NeedExpandMoreInfo Then
            req = req & ", SaleMoreInfo as SMI"
        End If
        ' Every query is restricted to the line's company. The comparison text comes from
        ' VBtoSQLEgal.
        req = req & " WHERE SO.CompanyCode" & Line.CompanyCode.VBtoSQLEgal
        If NeedExpandCashState Then
            ' Ties each sale to its CashState row by company and by the cash state reference
            ' stored on the sale.
            req = req & " AND CS.CompanyCode=SO.CompanyCode"
            req = req & " AND CS.InternalRef=SO.CashState_InternalRef"
        End If
        If NeedExpandMoreInfo Then
            ' A SaleMoreInfo row belongs to a sale through a three-part key: company, cash state
            ' reference and sale reference.
            req = req & " AND SO.CompanyCode = SMI.SaleOperation_CompanyCode"
            req = req & " AND SO.CashState_InternalRef = SMI.SaleOperation_CashStateRef"
            req = req & " AND SO.InternalRef = SMI.SaleOperation_InternalRef"
        End If
        Select Case WorkingDate
            Case EWorkingDate.EWDAccountingDate
                req = req & " AND CS.AccountingDate>=" & StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                req = req & " AND CS.AccountingDate<=" & EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
            Case EWorkingDate.EWDOperationDate
                req = req & " AND SO.OperationDate>=" & StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                req = req & " AND SO.OperationDate<=" & EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
            Case EWorkingDate.EWDStartValidityDate
                req = req & " AND SO.StartValidityDate>=" & StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                req = req & " AND SO.StartValidityDate<=" & EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
            Case EWorkingDate.EWDEndValidityDate
                req = req & " AND SO.EndValidityDate>=" & StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                req = req & " AND SO.EndValidityDate<=" & EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
        End Select
        ' The validity date and ticket price filters use the numeric form, which also takes the
        ' base type. Each returned fragment is appended exactly as returned.
        req = req & Limit.MakeQueryLimitNumeric(ERefCriteria.ERCStartValidityDate, "SO.StartValidityDate", GAccountGAGlobal_definst.GA.BaseType)
        req = req & Limit.MakeQueryLimitNumeric(ERefCriteria.ERCEndValidityDate, "SO.EndValidityDate", GAccountGAGlobal_definst.GA.BaseType)
        req = req & Limit.MakeQueryLimitNumeric(ERefCriteria.ERCTicketPrice, "SO.TicketPrice", GAccountGAGlobal_definst.GA.BaseType)

        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCSaleOperationType, "SO.OperationType")
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCCashDesk, "CS.CashDeskCode")
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCCashDeskModel, "CS.CashDeskModelCode")
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCUser, "CS.UserCode")
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCPriceGroup, "SO.PriceGroupCode")
        ' The WithNull variant is used for columns such as ContractCustomerCode, which the query
        ' treats as nullable.
        req = req & Limit.MakeQueryLimitWithNull(ERefCriteria.ERCContractCustomerCode, "SO.ContractCustomerCode")
        req = req & Limit.MakeQueryTicketLimit(GAccountGAGlobal_definst.GA.BaseType)
        ' The deposit filter is passed the base type so the boolean can be written for that
        ' database.
        req = req & Limit.MakeQueryLimitBoolean(ERefCriteria.ERCSaleDeposit, "SO.Deposit", GAccountGAGlobal_definst.GA.BaseType)
        If NeedExpandMoreInfo = True Then
            req = req & Limit.MakeQueryLimitWithNull(ERefCriteria.ERCMoreInfoCode, "SMI.MoreInfoCode")
            req = req & Limit.MakeQueryLimitWithNull(ERefCriteria.ERCMoreInfoValue, "SMI.Info")
        End If
        MakeQuerySale = True
    End Function
End Class
