' Builds, as one SQL string, the query that lists sale operations joined to their CTNUM extra-info
' rows, with one output column for each column expression of an export line. MakeQuerySaleCTNum
' walks the line's column expressions in order. For each one it appends a select item, and it sets
' NeedExpand flags on the column expression so the raw key can be turned into labels after the
' query runs. It then adds the FROM and WHERE parts: joins to SaleMoreInfo, and to CashState when
' needed, a date range built from the StartDate and EndDate fields, and the criteria held by
' Limit. StartDate and EndDate must hold the period bounds before the call, since the date filter
' reads them directly.
#If AccountingVersion Then
Imports GlobalExpBase
Imports GlobalExpBaseLevel2
Imports GlobalAccountingVersion
Imports GlobalPureLevel2

Partial Friend Class GWTStandard
    Implements GWTInterface

    ''' <summary>
    ''' Lower bound of the period; it is compared inclusively (&gt;=) with either CS.AccountingDate
    ''' or SO.OperationDate, depending on WorkingDate.
    ''' </summary>
    Private StartDate As GBasic.GBDate
    ''' <summary>
    ''' Upper bound of the period; it is compared inclusively (&lt;=) with the same date column as
    ''' StartDate.
    ''' </summary>
    Private EndDate As GBasic.GBDate
    ''' <summary>
    ''' Line supplies the column expressions and the company code, Limit supplies the filter
    ''' criteria, and WorkingDate chooses which date column is range-filtered. req receives the
    ''' query text through ByRef. The column expressions in Line are changed in place through their
    ''' NeedExpand flags, so callers see those flags after the call.
    ''' </summary>
    Private Function MakeQuerySaleCTNum(ByRef Line As GLine, ByRef Limit As GLimit, ByRef WorkingDate As GDeclaration.EWorkingDate, ByRef req As String) As Boolean
        Dim colExp As GColExp
        Dim BaseStrDate As String
        Dim IndColExp As Short
        Dim IsUPID As Boolean
        Dim NeedCS As Boolean

        ' Failure is the default, so any jump to Error_Label returns False unless the end of the
        ' build is reached.
        MakeQuerySaleCTNum = False

        ' IsUPID becomes True if any column asks for UPID, and it alone decides whether the second
        ' SaleMoreInfo alias SMI2 is joined.
        IsUPID = False
        ' BaseStrDate is only used to format SO.OperationDate for the OperationDateDay column.
        BaseStrDate = GBasic.GBDate.StringFormatOfDate

        'Pour savoir si nous devons joindre avec la table CashState
        NeedCS = WorkingDate = GDeclaration.EWorkingDate.EWDAccountingDate Or Limit.UseCriteria(GDeclaration.ERefCriteria.ERCUser) Or Limit.UseCriteria(GDeclaration.ERefCriteria.ERCCashDeskModel) Or Limit.UseCriteria(GDeclaration.ERefCriteria.ERCCashDesk)

        ' These four key columns always come first, ahead of the line's own columns. NeedCS is
        ' already True at this point when the accounting date is the working date or when user,
        ' cash desk model or cash desk criteria are used, because the WHERE clause later refers to
        ' CS for each of those.
        req = "SELECT SO.TicketCompanyCode, SO.TicketCode, SO.TicketMinUnit, SO.ContractCustomerCode as CCCode"

        ' The loop is 1-based because the index also names the alias Col1, Col2 and so on; an
        ' empty list leaves only the four key columns.
        For IndColExp = 1 To Line.ColExpList.Count

            colExp = Line.ColExpList(IndColExp)

            ' Each database-backed case appends exactly one select item that starts with a comma;
            ' the cases marked as needing nothing add no item at all.
            Select Case colExp.RefInfo_Code

                Case GDeclaration.ERefInfoCode.ERINumControlTicket
                    req = req & ", SO.NumControlTicket"

                Case GDeclaration.ERefInfoCode.ERI_Ticket_SD_CUSTOMERTYPE 'Defect id 2225 on 01 04 09
                    ' Selects a composite key made of company, code and usage, for example
                    ' "C1;T7;3". The usage is converted to text by GCStr for the database type in
                    ' GA.BaseType, and the flag asks for this key to be expanded into the customer
                    ' type later.
                    req = req & ", SO.TicketCompanyCode + ';' + SO.TicketCode + ';' +"
                    req = req & GBasic.GB.SQLConverter.GCStr(GAccount.GA.BaseType, "SO.TicketUsage")
                    colExp.NeedExpandSDCustomerType = True

                Case GDeclaration.ERefInfoCode.ERI_Ticket_SD_VALIDITY
                    req = req & ", SO.TicketCompanyCode + ';' + SO.TicketCode + ';' +"
                    req = req & GBasic.GB.SQLConverter.GCStr(GAccount.GA.BaseType, "SO.TicketUsage")
                    colExp.NeedExpandSDValidity = True

                Case GDeclaration.ERefInfoCode.ERI_Currency_Code, _
                GDeclaration.ERefInfoCode.ERI_Currency_CodeAlpha, _
                GDeclaration.ERefInfoCode.ERI_Currency_Label
                    req = req & ", SO.CurrencyCode"
                    ' The numeric currency code is used as is; only the alpha code and the label
                    ' set the flag so that SO.CurrencyCode is translated later.
                    colExp.NeedExpandCurrency = _
                    colExp.RefInfo_Code <> GDeclaration.ERefInfoCode.ERI_Currency_Code

                    'Identification d'un ticket
                Case GDeclaration.ERefInfoCode.ERI_NbRefUnit, _
                        GDeclaration.ERefInfoCode.ERI_NbTicketRefUnit
                    ' Quantity is placed in front of the same ticket key, for example "2;C1;T7;3",
                    ' so the later NbRefUnit expansion has both the count and the ticket.
                    req = req & ", " & GBasic.GB.SQLConverter.GCStr(GAccount.GA.BaseType, "SO.TicketQuantity") & " + ';' + SO.TicketCompanyCode +';' + SO.TicketCode + ';' +" & GBasic.GB.SQLConverter.GCStr(GAccount.GA.BaseType, "SO.TicketUsage")
                    colExp.NeedExpandNbRefUnit = True


                Case GDeclaration.ERefInfoCode.ERI_Ticket_CTNUM  'Pour les cartes et les certifs
                    ' SMI1 is the SaleMoreInfo row restricted to MoreInfoCode CTNUM further down,
                    ' so this column is the card or certificate number itself.
                    req = req & ", SMI1.Info"

                Case GDeclaration.ERefInfoCode.ERI_Ticket_CTNUM_LuhnKey  'Pour les cartes et les certifs
                    req = req & ", SMI1.Info"
                    ' Same raw CTNUM value as the previous case; the Luhn key is added afterwards
                    ' because of the flag, not in SQL.
                    colExp.NeedExpandLuhnKey = True

                Case GDeclaration.ERefInfoCode.ERI_Ticket_UPID  'Pour les cartes et les certifs
                    ' UPID comes from a second SaleMoreInfo row (SMI2), which is joined below on
                    ' the same sale operation and the same NumOrder as SMI1.
                    IsUPID = True
                    req = req & ", SMI2.Info"

                Case GDeclaration.ERefInfoCode.ERIQuantity, _
                     GDeclaration.ERefInfoCode.ERI_MoreInfo_Quantity
                    req = req & ", SMI1.Quantity"

                Case GDeclaration.ERefInfoCode.ERI_Ticket_NumControl
                    ' Gives each ticket of the operation its own control number: the first number
                    ' plus the ticket's position minus one. For example, NumControlTicket 1000
                    ' with NumOrder 3 gives 1002.
                    req = req & ", SO.NumControlTicket+SMI1.NumOrder-1"

                Case GDeclaration.ERefInfoCode.ERI_Ticket_NumFirstTicket
                    req = req & ", SO.NumFirstTicket"

                Case GDeclaration.ERefInfoCode.ERI_Order_Code
                    req = req & ", SO.OrderCode"

                Case GDeclaration.ERefInfoCode.ERI_Client_Code
                    req = req & ", SO.ClientCode"

                Case GDeclaration.ERefInfoCode.ERI_Ticket_DiscountRate
                    req = req & ", SO.DiscountRate"

                Case GDeclaration.ERefInfoCode.ERI_Ticket_Usage
                    req = req & ", SO.TicketUsage"

                Case GDeclaration.ERefInfoCode.ERI_Ticket_UsageCode
                    ' Trimmed ticket code followed by the usage padded to two characters with
                    ' Right('00'+usage,2). For example, code "T7" with usage 5 gives "T705"; a
                    ' usage with more than two digits keeps only its last two.
                    req = req & "," & GBasic.GB.SQLConverter.GTrim(GAccount.GA.BaseType, "SO.TicketCode")
                    req = req & "+ Right('00'+"
                    req = req & GBasic.GB.SQLConverter.GTrim(GAccount.GA.BaseType, GBasic.GB.SQLConverter.GCStr(GAccount.GA.BaseType, "SO.TicketUsage"))
                    req = req & ",2)"

                Case GDeclaration.ERefInfoCode.ERI_Ticket_MinUnit
                    req = req & ", SO.TicketMinUnit"

                Case GDeclaration.ERefInfoCode.ERI_Ticket_ShortCode
                    req = req & ", SO.TicketCode"

                Case GDeclaration.ERefInfoCode.ERI_Ticket_FullCode
                    req = req & "," & GBasic.GB.SQLConverter.GTrim(GAccount.GA.BaseType, "SO.TicketCode")
                    ' Full code is the trimmed ticket code joined directly to the trimmed min
                    ' unit, with no separator.
                    req = req & "+" & GBasic.GB.SQLConverter.GTrim(GAccount.GA.BaseType, GBasic.GB.SQLConverter.GCStr(GAccount.GA.BaseType, "SO.TicketMinUnit"))

                Case GDeclaration.ERefInfoCode.ERI_MainInternalRef
                    req = req & ", SO.MSaleOperation_InternalRef"

                Case GDeclaration.ERefInfoCode.ERI_OperationType
                    req = req & ", SO.OperationType"

                Case GDeclaration.ERefInfoCode.ERI_CashState_InternalRef
                    req = req & ", SO.CashState_InternalRef"

                Case GDeclaration.ERefInfoCode.ERI_InternalRef
                    req = req & ", SO.InternalRef"

                Case GDeclaration.ERefInfoCode.ERIOperationDate
                    req = req & ", SO.OperationDate"

                Case GDeclaration.ERefInfoCode.ERIOperationDateDay
                    ' The date is formatted in SQL with the format string taken from
                    ' GBDate.StringFormatOfDate.
                    req = req & ", " & GBasic.GB.SQLConverter.GFormatDate(GAccount.GA.BaseType, "SO.OperationDate", BaseStrDate)

                Case GDeclaration.ERefInfoCode.ERI_Ticket_StartValidityDate
                    req = req & ", SO.StartValidityDate"

                Case GDeclaration.ERefInfoCode.ERI_Ticket_EndValidityDate
                    req = req & ", SO.EndValidityDate"

                Case GDeclaration.ERefInfoCode.ERI_Ticket_Price
                    req = req & ", SO.TicketPrice"

                Case GDeclaration.ERefInfoCode.ERIVoucher
                    req = req & ", SO.Voucher"

                Case GDeclaration.ERefInfoCode.ERIPriceGroupCode
                    req = req & ", SO.PriceGroupCode"

                Case GDeclaration.ERefInfoCode.ERIProductType, _
                GDeclaration.ERefInfoCode.ERICustomerType, _
                GDeclaration.ERefInfoCode.ERIUnit, _
                GDeclaration.ERefInfoCode.ERIDuration
                    req = req & ", SO.TicketCompanyCode + ';' + SO.TicketCode + ';' +"
                    req = req & GBasic.GB.SQLConverter.GCStr(GAccount.GA.BaseType, "SO.TicketUsage")
                    colExp.NeedExpandCategory = True

                Case GDeclaration.ERefInfoCode.ERICompanyCode
                    ' Any CS column forces NeedCS so that CashState is joined; without it the
                    ' select would name an alias that is absent from FROM.
                    req = req & ", CS.CompanyCode"
                    NeedCS = True

                Case GDeclaration.ERefInfoCode.ERIPositionNumber
                    req = req & ", CS.PositionNumber"
                    NeedCS = True

                Case GDeclaration.ERefInfoCode.ERIUserCode
                    req = req & ", CS.UserCode"
                    NeedCS = True

                Case GDeclaration.ERefInfoCode.ERICashDeskModel_Code
                    req = req & ", CS.CashDeskModelCode"
                    NeedCS = True

                Case GDeclaration.ERefInfoCode.ERICashDesk_Code
                    req = req & ", CS.CashDeskCode"
                    NeedCS = True

                    'Identifiant de ticket b123
                Case GDeclaration.ERefInfoCode.ERI_Ticket_Label
                    ' The label key is company, code and min unit, each trimmed and joined with no
                    ' separator; NeedExpandTs tells later processing to turn it into the ticket
                    ' label.
                    req = req & ", " & GBasic.GB.SQLConverter.GTrim(GAccount.GA.BaseType, "SO.TicketCompanyCode")
                    req = req & "+" & GBasic.GB.SQLConverter.GTrim(GAccount.GA.BaseType, "SO.TicketCode")
                    req = req & "+" & GBasic.GB.SQLConverter.GTrim(GAccount.GA.BaseType, GBasic.GB.SQLConverter.GCStr(GAccount.GA.BaseType, "SO.TicketMinUnit"))
                    colExp.NeedExpandTs = True

                Case GDeclaration.ERefInfoCode.ERITicketAccGroup_Code
                    ' The same code and min unit key as the full code; the flag requests expansion
                    ' into the accounting group.
                    req = req & "," & GBasic.GB.SQLConverter.GTrim(GAccount.GA.BaseType, "SO.TicketCode")
                    req = req & "+" & GBasic.GB.SQLConverter.GTrim(GAccount.GA.BaseType, GBasic.GB.SQLConverter.GCStr(GAccount.GA.BaseType, "SO.TicketMinUnit"))
                    colExp.NeedExpandAccs = True

                Case GDeclaration.ERefInfoCode.ERITicketTypeGroup_Code
                    ' The same key again; here the flag requests expansion into the ticket type
                    ' group.
                    req = req & "," & GBasic.GB.SQLConverter.GTrim(GAccount.GA.BaseType, "SO.TicketCode")
                    req = req & "+" & GBasic.GB.SQLConverter.GTrim(GAccount.GA.BaseType, GBasic.GB.SQLConverter.GCStr(GAccount.GA.BaseType, "SO.TicketMinUnit"))
                    colExp.NeedExpandTTypes = True

                Case GDeclaration.ERefInfoCode.ERITaxRate
                    req = req & ", SO.RateTax"

                Case GDeclaration.ERefInfoCode.ERI_RunningTableExp_LineNum, _
                GDeclaration.ERefInfoCode.ERI_RunningExport_LineNum, _
                GDeclaration.ERefInfoCode.ERI_RunningBatch_LineNum
                    ' Constant 1 per row, which fills the running line number column so the real
                    ' numbering can be applied outside the query.
                    req = req & ", 1"

                Case GDeclaration.ERefInfoCode.ERIAmountHT
                    ' Per-unit net amount, found by dividing the tax-inclusive total minus its tax
                    ' by the absolute quantity. For example, Amount 30, TaxAmount 5 and quantity
                    ' -2 give 12.5; ABS keeps the sign of the amount for refunds.
                    req = req & ", (SO.Amount-SO.TaxAmount) / ABS(SO.TicketQuantity)"

                Case GDeclaration.ERefInfoCode.ERITaxAmount
                    ' Tax is taken back out of a tax-inclusive amount as Rate*Amount/(100+Rate).
                    ' For example, rate 20 and amount 120 give 20, and with quantity 2 that is 10
                    ' per ticket.
                    req = req & ", (SO.RateTax*SO.Amount/(100+SO.RateTax)) / ABS(SO.TicketQuantity)"

                Case GDeclaration.ERefInfoCode.ERIAmount, _
                GDeclaration.ERefInfoCode.ERISecondAmount
                    ' Both amount codes share the same per-unit expression, the tax-inclusive
                    ' total divided by the absolute quantity.
                    req = req & ", SO.Amount / ABS(SO.TicketQuantity)"

                Case GDeclaration.ERefInfoCode.ERIAccountingDate, _
                GDeclaration.ERefInfoCode.ERIAccountingDayNumber
                    ' The accounting day number is derived from the same CS.AccountingDate, which
                    ' is why both codes select it and need the CashState join.
                    req = req & ", CS.AccountingDate"
                    NeedCS = True

                Case GDeclaration.ERefInfoCode.ERI_CC_TaxID, _
                GDeclaration.ERefInfoCode.ERI_CC_Code, _
                GDeclaration.ERefInfoCode.ERI_CC_Name, _
                GDeclaration.ERefInfoCode.ERI_CC_Address1, _
                GDeclaration.ERefInfoCode.ERI_CC_Address2, _
                GDeclaration.ERefInfoCode.ERI_CC_Address3, _
                GDeclaration.ERefInfoCode.ERI_CC_PostCode, _
                GDeclaration.ERefInfoCode.ERI_CC_Country, _
                GDeclaration.ERefInfoCode.ERI_CC_Town, _
                GDeclaration.ERefInfoCode.ERI_CC_TelephonNumber, _
                GDeclaration.ERefInfoCode.ERI_CC_FaxNumber, _
                GDeclaration.ERefInfoCode.ERI_CC_Mail, _
                GDeclaration.ERefInfoCode.ERI_CC_Comment, _
                GDeclaration.ERefInfoCode.ERI_CC_Contract_Code, _
                GDeclaration.ERefInfoCode.ERI_CC_Nationality, _
                GDeclaration.ERefInfoCode.ERI_CC_DateOfPayment, _
                GDeclaration.ERefInfoCode.ERI_CC_BillingPeriod, _
                GDeclaration.ERefInfoCode.ERI_CC_UpdateDate, _
                GDeclaration.ERefInfoCode.ERI_CC_DefaultPayment, _
                GDeclaration.ERefInfoCode.ERI_CC_DateOfPaymentType, _
                GDeclaration.ERefInfoCode.ERI_CC_IBAN_Num, _
                GDeclaration.ERefInfoCode.ERI_CC_IBAN_Label, _
                GDeclaration.ERefInfoCode.ERI_CC_BAddress1, _
                GDeclaration.ERefInfoCode.ERI_CC_BAddress2, _
                GDeclaration.ERefInfoCode.ERI_CC_BAddress3, _
                GDeclaration.ERefInfoCode.ERI_CC_BPostCode, _
                GDeclaration.ERefInfoCode.ERI_CC_BTown, _
                GDeclaration.ERefInfoCode.ERI_CC_BCountry, _
                GDeclaration.ERefInfoCode.ERI_CC_ContactName, _
                GDeclaration.ERefInfoCode.ERI_CC_ContactSurname, _
                GDeclaration.ERefInfoCode.ERI_CC_InsertDate, _
                GDeclaration.ERefInfoCode.ERI_CC_ExternRef, _
                GDeclaration.ERefInfoCode.ERI_CC_ContactJob, _
                GDeclaration.ERefInfoCode.ERI_CC_BContactName, _
                GDeclaration.ERefInfoCode.ERI_CC_BTelephonNumber, _
                GDeclaration.ERefInfoCode.ERI_CC_BFaxNumber, _
                GDeclaration.ERefInfoCode.ERI_CC_BMail, _
                GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankName, _
                GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankBIC, _
                GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress1, _
                GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankAddress2, _
                GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankPostCode, _
                GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankTown, _
                GDeclaration.ERefInfoCode.ERI_CC_IBAN_BankCountry, _
                GDeclaration.ERefInfoCode.ERI_CC_ActivityCode, _
                GDeclaration.ERefInfoCode.ERI_CC_LegalStatus, _
                GDeclaration.ERefInfoCode.ERI_CC_Contract_Type
                    ' Every contract customer field reads only the customer code; only ERI_CC_Code
                    ' keeps it raw, while all the other fields flag it for lookup of the customer
                    ' data.
                    req = req & ", SO.ContractCustomerCode"
                    If colExp.RefInfo_Code <> GDeclaration.ERefInfoCode.ERI_CC_Code Then
                        colExp.NeedExpandCC = True
                    End If

                ' Adds no select item, since this value is filled in automatically outside the
                ' query.
                Case GDeclaration.ERefInfoCode.ERI_VersionG7 : 'Rien a faire cette info sera traiter automatiquement

                Case GDeclaration.ERefInfoCode.ERIFixedDate, _
                    GDeclaration.ERefInfoCode.ERIFixedNumber, _
                    GDeclaration.ERefInfoCode.ERIFixedText, _
                    GDeclaration.ERefInfoCode.ERISeparator, _
                    GDeclaration.ERefInfoCode.ERINumCounter
                    'rien a faire

                Case GDeclaration.ERefInfoCode.ERIStartDate, _
                    GDeclaration.ERefInfoCode.ERIEndDate, _
                    GDeclaration.ERefInfoCode.ERIStartRunDate
                    'Automatique seront remplaceé apres

                Case GDeclaration.ERefInfoCode.ERI_Season_Code, _
                    GDeclaration.ERefInfoCode.ERI_Season_Label, _
                    GDeclaration.ERefInfoCode.ERI_Season_StartDate, _
                    GDeclaration.ERefInfoCode.ERI_Season_EndDate
                    'rien a faire

                Case GDeclaration.ERefInfoCode.ERI_RunningBatch_Code, _
                    GDeclaration.ERefInfoCode.ERI_RunningBatch_Label, _
                    GDeclaration.ERefInfoCode.ERI_RunningBatch_UserCode, _
                    GDeclaration.ERefInfoCode.ERI_RunningExport_Code, _
                    GDeclaration.ERefInfoCode.ERI_RunningExport_Label, _
                    GDeclaration.ERefInfoCode.ERI_RunningTableExp_Code, _
                    GDeclaration.ERefInfoCode.ERI_RunningTableExp_Label
                    'rien a faire
                Case GDeclaration.ERefInfoCode.ERI_MainCurrency_Code, _
                    GDeclaration.ERefInfoCode.ERI_MainCurrency_CodeAlpha, _
                    GDeclaration.ERefInfoCode.ERI_MainCurrency_Label
                    'rien à faire

                Case GDeclaration.ERefInfoCode.ERI_RunningExportNumOrder, _
                    GDeclaration.ERefInfoCode.ERI_RunningTableExpNumOrder

                    'Rien à faire, traité automatiquement

                Case Else
                    ' An unknown code records a field-not-valid error naming the field. The jump
                    ' then leaves req partly built and the function returning False.
                    GGlobal.GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(GDeclaration.ERunGlobalErrMsg.ERGEMFieldNotValid, True), GBasic.GDeclaration.EErrorLevel.ENone, "GWTStandard", "MakeQuerySale", GGlobal.MMessage.FindMessage(GDeclaration.ERefType.ERTField, CInt(colExp.RefInfo_Code)), "", 0, "")
                    GoTo Error_Label

            End Select

            ' The alias uses the loop index, so Col n always matches the n-th column expression;
            ' codes that MRefInfo does not report as database infos receive no alias.
            If GGlobal.MRefInfo.IsDBRefInfo(colExp.RefInfo_Code) Then
                req = req & " as Col" & CStr(IndColExp)
            End If

        Next IndColExp

        ' The tables are comma-joined; all join conditions are added in WHERE below.
        req = req & " FROM SaleOperation AS SO"
        req = req & ", SaleMoreInfo as SMI1"
        ' SMI2 is added only when a UPID column was requested.
        If IsUPID Then
            req = req & ", SaleMoreInfo as SMI2"
        End If

        ' CashState is added only if a CS column or a CS-based filter needs it.
        If NeedCS Then
            req = req & ", CashState as CS"
        End If
        ' VBtoSQLEgal supplies the comparison with the line's company code, which is the first
        ' WHERE condition, so each condition after it can begin with AND.
        req = req & " WHERE SO.CompanyCode" & Line.CompanyCode.VBtoSQLEgal

        If NeedCS Then
            ' Links each sale to its cash state through company and internal reference.
            req = req & " AND CS.CompanyCode=SO.CompanyCode"
            req = req & " AND CS.InternalRef=SO.CashState_InternalRef"
        End If
        ' SMI1 is tied to the sale through all three key parts: company, cash state reference and
        ' internal reference.
        req = req & " AND SO.CompanyCode = SMI1.SaleOperation_CompanyCode"
        req = req & " AND SO.CashState_InternalRef = SMI1.SaleOperation_CashStateRef"
        req = req & " AND SO.InternalRef = SMI1.SaleOperation_InternalRef"
        If IsUPID Then
            req = req & " AND SO.CompanyCode = SMI2.SaleOperation_CompanyCode"
            req = req & " AND SO.CashState_InternalRef = SMI2.SaleOperation_CashStateRef"
            req = req & " AND SO.InternalRef = SMI2.SaleOperation_InternalRef"
            ' Matching NumOrder pairs each UPID row with the CTNUM row at the same position, so
            ' one sale with several cards yields one row per card, not a cross product.
            req = req & " AND SMI1.NumOrder=SMI2.NumOrder"
        End If
        'End of Jointure

        Select Case WorkingDate
            ' The accounting date range relies on CS being joined, which NeedCS guaranteed from
            ' the start. Any other WorkingDate value adds no date filter.
            Case GDeclaration.EWorkingDate.EWDAccountingDate            'WorkingDate depend du type de date 
                req = req & " AND CS.AccountingDate>=" & StartDate.DateTimeVBtoSQL(GAccount.GA.BaseType)
                req = req & " AND CS.AccountingDate<=" & EndDate.DateTimeVBtoSQL(GAccount.GA.BaseType)
            Case GDeclaration.EWorkingDate.EWDOperationDate
                ' The operation date range needs no CashState join.
                req = req & " AND SO.OperationDate>=" & StartDate.DateTimeVBtoSQL(GAccount.GA.BaseType)
                req = req & " AND SO.OperationDate<=" & EndDate.DateTimeVBtoSQL(GAccount.GA.BaseType)
        End Select

        ' Only CTNUM rows are kept, so the result has one row per CTNUM entry rather than one per
        ' sale operation.
        req = req & " AND SMI1.MoreInfoCode" & New GBasic.GBString("CTNUM").VBtoSQLEgal

        If IsUPID Then
            ' SMI2 is restricted to UPID rows only when it was joined.
            req = req & " AND SMI2.MoreInfoCode" & New GBasic.GBString("UPID").VBtoSQLEgal
        End If

        ' Each Limit helper returns a fragment that is appended after the existing conditions; the
        ' numeric variant is given the database type to write the values.
        req = req & Limit.MakeQueryLimitNumeric(GDeclaration.ERefCriteria.ERCStartValidityDate, "SO.StartValidityDate", GAccount.GA.BaseType)
        req = req & Limit.MakeQueryLimitNumeric(GDeclaration.ERefCriteria.ERCEndValidityDate, "SO.EndValidityDate", GAccount.GA.BaseType)
        req = req & Limit.MakeQueryLimitNumeric(GDeclaration.ERefCriteria.ERCTicketPrice, "SO.TicketPrice", GAccount.GA.BaseType)
        req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCSaleOperationType, "SO.OperationType")

        ' These filters refer to CS, which is joined because the same criteria set NeedCS at the
        ' start.
        req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCCashDesk, "CS.CashDeskCode")
        req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCCashDeskModel, "CS.CashDeskModelCode")
        req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCUser, "CS.UserCode")

        req = req & Limit.MakeQueryLimit(GDeclaration.ERefCriteria.ERCPriceGroup, "SO.PriceGroupCode")
        ' The contract customer criterion uses the variant that also accounts for a NULL customer
        ' code.
        req = req & Limit.MakeQueryLimitWithNull(GDeclaration.ERefCriteria.ERCContractCustomerCode, "SO.ContractCustomerCode")

        'Limite portant sur les ticket (type, usage etc.)
        req = req & Limit.MakeQueryTicketLimit(GAccount.GA.BaseType)

        'Limite sur le champ Deposit
        req = req & Limit.MakeQueryLimitBoolean(GDeclaration.ERefCriteria.ERCSaleDeposit, "SO.Deposit", GAccount.GA.BaseType)

        ' Success is reported only once the whole query has been assembled.
        MakeQuerySaleCTNum = True

' Both the success path and the error path end here; the caller tells them apart by the return
' value.
Error_Label:
    End Function

End Class
#End If
