' Builds the SQL statement that reads payment operations for one export line and returns it
' through req. Each column expression of the line adds one select item, and the CashState and
' PaymentMoreInfo tables are added only when a chosen column, the working date or the limit needs
' them. The rows are then filtered by the line's company, by the working date range and by the
' limit criteria. For code-only columns the method also sets expansion flags on the column
' expressions for the caller. It returns False after recording a field-not-valid error when a
' column cannot be read from payment operations. StartDate and EndDate are class members used here
' but not set here, so they must hold the range before the call.
Option Strict Off
Option Explicit On

Imports BririRix.GDeclaration

Partial Friend Class GWTStandard
	Implements GWTInterface

    'Build the Request for making the dataset for Payement Operation
    '***************************************************************
    Private Function MakeQueryPayment(ByRef Line As GLine, ByRef Limit As GLimit, ByRef WorkingDate As EWorkingDate, ByRef req As String) As Boolean
        Dim ColExp As GColExp
        ' Col is the 1-based index into Line.ColExpList and also the number used in each "ColN"
        ' alias.
        Dim Col As Short
        Dim Format As String
        Dim SqlWorkingDate As Boolean
        Dim NeedMoreInfo As Boolean
        ' NeedCashState decides whether CashState is added to FROM and joined in WHERE, and
        ' NeedMoreInfo does the same for PaymentMoreInfo. Both start False and are only ever set
        ' to True.
        Dim NeedCashState As Boolean

        '   Get the Stringformat for operations
        Format = GBasic.GBDate.StringFormatOfDate()

        If WorkingDate = EWorkingDate.EWDAccountingDate Then
            SqlWorkingDate = True
            NeedCashState = True
        End If
        With Limit
            If .UseCriteria(ERefCriteria.ERCUser) _
                Or .UseCriteria(ERefCriteria.ERCCashDeskModel) _
                Or .UseCriteria(ERefCriteria.ERCCashDesk) Then
                SqlWorkingDate = True
                NeedCashState = True
            End If
        End With

        ' Company code and contract customer code always come first, ahead of any numbered column.
        ' An empty ColExpList gives just these two items.
        req = "SELECT PO.CompanyCode, PO.ContractCustomerCode as CCCode"
        For Col = 1 To Line.ColExpList.Count
            ColExp = Line.ColExpList(Col)
            Select Case ColExp.RefInfo_Code
                Case ERefInfoCode.ERITransactionCode
                    req = req & ", PO.TransactionCode"
                Case ERefInfoCode.ERI_Client_Code
                    req = req & ", PO.ClientCode"
                Case ERefInfoCode.ERI_CashState_InternalRef
                    req = req & ", PO.CashState_InternalRef"
                Case ERefInfoCode.ERI_PaymentType_Code, ERefInfoCode.ERI_PaymentType_Label
                    req = req & ", PO.PaymentTypeCode"
                    ' The query fetches only the payment type code. The flag is False when the
                    ' code itself was asked for and True when the label was asked for.
                    ColExp.NeedExpandPaymentType = (ColExp.RefInfo_Code <> ERefInfoCode.ERI_PaymentType_Code)
                Case ERefInfoCode.ERI_OperationType
                    req = req & ", PO.OperationType"
                Case ERefInfoCode.ERI_InternalRef
                    req = req & ", PO.InternalRef"
                Case ERefInfoCode.ERI_Currency_Code, ERefInfoCode.ERI_Currency_CodeAlpha, ERefInfoCode.ERI_Currency_Label
                    req = req & ", PO.CurrencyCode"
                    ' All three currency variants read the same code. Only the alpha code and the
                    ' label set NeedExpandCurrency.
                    ColExp.NeedExpandCurrency = (ColExp.RefInfo_Code <> ERefInfoCode.ERI_Currency_Code)
                Case ERefInfoCode.ERI_MoreInfo_Code
                    ' Both MoreInfo columns read from PMI, so either one adds the PaymentMoreInfo
                    ' join.
                    req = req & ", PMI.MoreInfoCode"
                    NeedMoreInfo = True
                Case ERefInfoCode.ERI_MoreInfo_Info
                    req = req & ", PMI.Info"
                    NeedMoreInfo = True
                Case ERefInfoCode.ERIOperationDate
                    req = req & ", PO.OperationDate"
                Case ERefInfoCode.ERIOperationDateDay
                    ' The day column is a database-specific expression built by the SQL converter
                    ' for GA.BaseType, using the date string format read at the start.
                    req = req & "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "PO.OperationDate", Format)
                Case ERefInfoCode.ERIVoucher
                    req = req & ", PO.Voucher"
                Case ERefInfoCode.ERI_PO_AmountWithDiff
                    ' The amount including the difference is summed in SQL rather than after the
                    ' read.
                    req = req & ", PO.Amount+PO.Difference"
                Case ERefInfoCode.ERICompanyCode
                    req = req & ", CS.CompanyCode"
                    NeedCashState = True
                Case ERefInfoCode.ERI_PO_CurrencyAmount
                    req = req & ", PO.CurrencyAmount"
                Case ERefInfoCode.ERI_PO_CurrencyCode
                    req = req & ", PO.CurrencyCode"
                Case ERefInfoCode.ERI_PO_Difference
                    req = req & ", PO.Difference"
                Case ERefInfoCode.ERIPositionNumber
                    req = req & ", CS.PositionNumber"
                    NeedCashState = True
                Case ERefInfoCode.ERIUserCode
                    req = req & ", CS.UserCode"
                    NeedCashState = True
                Case ERefInfoCode.ERICashDeskModel_Code
                    req = req & ", CS.CashDeskModelCode"
                    NeedCashState = True
                Case ERefInfoCode.ERICashDesk_Code
                    req = req & ", CS.CashDeskCode"
                    NeedCashState = True
                Case ERefInfoCode.ERI_RunningTableExp_LineNum, ERefInfoCode.ERI_RunningExport_LineNum, ERefInfoCode.ERI_RunningBatch_LineNum
                    ' The three line-number codes select the constant 1 so that the column still
                    ' has a select item and keeps its position.
                    req = req & ", 1"
                ' Amount and second amount both read PO.Amount.
                Case ERefInfoCode.ERIAmount, ERefInfoCode.ERISecondAmount
                    req = req & ", PO.Amount"
                Case ERefInfoCode.ERIAccountingDate, ERefInfoCode.ERIAccountingDayNumber
                    ' Accounting date and accounting day number both read CS.AccountingDate, which
                    ' needs the CashState join.
                    req = req & ", CS.AccountingDate"
                    NeedCashState = True
                Case ERefInfoCode.ERI_CC_TaxID, ERefInfoCode.ERI_CC_Code, ERefInfoCode.ERI_CC_Name, ERefInfoCode.ERI_CC_Address1 _
                    , ERefInfoCode.ERI_CC_Address2, ERefInfoCode.ERI_CC_Address3, ERefInfoCode.ERI_CC_PostCode, ERefInfoCode.ERI_CC_Country _
                    , ERefInfoCode.ERI_CC_Town, ERefInfoCode.ERI_CC_TelephonNumber, ERefInfoCode.ERI_CC_FaxNumber, ERefInfoCode.ERI_CC_Mail _
                    , ERefInfoCode.ERI_CC_Comment, ERefInfoCode.ERI_CC_Contract_Code, ERefInfoCode.ERI_CC_Nationality, ERefInfoCode.ERI_CC_DateOfPayment _
                    , ERefInfoCode.ERI_CC_BillingPeriod, ERefInfoCode.ERI_CC_UpdateDate, ERefInfoCode.ERI_CC_DefaultPayment _
                    , ERefInfoCode.ERI_CC_DateOfPaymentType, ERefInfoCode.ERI_CC_IBAN_Num, ERefInfoCode.ERI_CC_IBAN_Label, ERefInfoCode.ERI_CC_BAddress1 _
                    , ERefInfoCode.ERI_CC_BAddress2, ERefInfoCode.ERI_CC_BAddress3, ERefInfoCode.ERI_CC_BPostCode, ERefInfoCode.ERI_CC_BTown _
                    , ERefInfoCode.ERI_CC_BCountry, ERefInfoCode.ERI_CC_ContactName, ERefInfoCode.ERI_CC_ContactSurname, ERefInfoCode.ERI_CC_InsertDate _
                    , ERefInfoCode.ERI_CC_ExternRef, ERefInfoCode.ERI_CC_ContactJob, ERefInfoCode.ERI_CC_BContactName, ERefInfoCode.ERI_CC_BTelephonNumber _
                    , ERefInfoCode.ERI_CC_BFaxNumber, ERefInfoCode.ERI_CC_BMail, ERefInfoCode.ERI_CC_IBAN_BankName, ERefInfoCode.ERI_CC_IBAN_BankBIC _
                    , ERefInfoCode.ERI_CC_IBAN_BankAddress1, ERefInfoCode.ERI_CC_IBAN_BankAddress2, ERefInfoCode.ERI_CC_IBAN_BankPostCode _
                    , ERefInfoCode.ERI_CC_IBAN_BankTown, ERefInfoCode.ERI_CC_IBAN_BankCountry, ERefInfoCode.ERI_CC_ActivityCode _
                    , ERefInfoCode.ERI_CC_LegalStatus, ERefInfoCode.ERI_CC_Contract_Type
                    ' Every contract-customer field reads only PO.ContractCustomerCode. Any field
                    ' other than the code itself sets NeedExpandCC, because the query returns just
                    ' the code.
                    req = req & ", PO.ContractCustomerCode"
                    If ColExp.RefInfo_Code <> ERefInfoCode.ERI_CC_Code Then
                        ColExp.NeedExpandCC = True
                    End If
                ' The codes in this and the following empty cases add nothing to the SELECT list
                ' and are accepted without error.
                Case ERefInfoCode.ERI_VersionG7
                    'Nothing to do
                Case ERefInfoCode.ERIFixedDate, ERefInfoCode.ERIFixedNumber, ERefInfoCode.ERIFixedText, ERefInfoCode.ERISeparator, ERefInfoCode.ERINumCounter
                    'Nothing to do
                Case ERefInfoCode.ERIStartDate, ERefInfoCode.ERIEndDate, ERefInfoCode.ERIStartRunDate
                    'Nothing to do
                Case ERefInfoCode.ERI_Season_Code, ERefInfoCode.ERI_Season_Label, ERefInfoCode.ERI_Season_StartDate, ERefInfoCode.ERI_Season_EndDate
                    'Nothing to do
                Case ERefInfoCode.ERI_RunningBatch_Code, ERefInfoCode.ERI_RunningBatch_Label, ERefInfoCode.ERI_RunningBatch_UserCode, ERefInfoCode.ERI_RunningExport_Code _
                    , ERefInfoCode.ERI_RunningExport_Label, ERefInfoCode.ERI_RunningTableExp_Code, ERefInfoCode.ERI_RunningTableExp_Label
                    'Nothing to do
                Case ERefInfoCode.ERI_MainCurrency_Code, ERefInfoCode.ERI_MainCurrency_CodeAlpha, ERefInfoCode.ERI_MainCurrency_Label
                    'Nothing to do
                Case ERefInfoCode.ERI_RunningExportNumOrder, ERefInfoCode.ERI_RunningTableExpNumOrder
                    'Nothing to do
                Case ERefInfoCode.ERI_Client_PaymentID, ERefInfoCode.ERI_Ticket_UsageCode, ERefInfoCode.ERI_Ticket_Label, ERefInfoCode.ERI_I_Code _
                    , ERefInfoCode.ERI_CC_Type, ERefInfoCode.ERI_BH_CardSystemCode, ERefInfoCode.ERITicketAccGroup_Code, ERefInfoCode.ERI_I_PaymentDate _
                    , ERefInfoCode.ERI_I_AmountHT, ERefInfoCode.ERITaxRate, ERefInfoCode.ERI_Ticket_FullCode, ERefInfoCode.ERI_BH_ContractType _
                    , ERefInfoCode.ERI_I_InvoiceAmount, ERefInfoCode.ERI_Client_Address4 _
                    , ERefInfoCode.ERI_I_TermPayDetailAmount, ERefInfoCode.ERI_I_SalePayDetailAmount, ERefInfoCode.ERI_I_PartialPayment _
                    , ERefInfoCode.ERI_I_ExtraDiscount, ERefInfoCode.ERI_I_DetailAmount, ERefInfoCode.ERI_ID_TaxAmount _
                    , ERefInfoCode.ERI_ID_AmountHT, ERefInfoCode.ERI_ID_Amount, ERefInfoCode.ERI_ID_TaxRate, ERefInfoCode.ERI_SPD_Amount _
                    , ERefInfoCode.ERI_ID_OperationDate, ERefInfoCode.ERI_BH_DeliveryDate, ERefInfoCode.ERI_BH_CauseDate, ERefInfoCode.ERI_BH_CauseListCode _
                    , ERefInfoCode.ERI_BH_EndValidityDate, ERefInfoCode.ERI_I_TaxAmount, ERefInfoCode.ERI_BH_NumBadge, ERefInfoCode.ERI_Ticket_MaxUnit _
                    , ERefInfoCode.ERI_ID_AccountingDate, ERefInfoCode.ERI_SPD_AccountingDate, ERefInfoCode.ERI_Contract_Code, ERefInfoCode.ERI_Contract_Label _
                    , ERefInfoCode.ERI_IP_PaymentDate, ERefInfoCode.ERI_IP_Comment, ERefInfoCode.ERI_IP_ExternalRef _
                    , ERefInfoCode.ERI_Ticket_SD_CustomerType, ERefInfoCode.ERIAmountHT, ERefInfoCode.ERINumControlTicket, ERefInfoCode.ERI_IP_Lettering _
                    , ERefInfoCode.ERIQuantity, ERefInfoCode.ERI_PORD_Comment, ERefInfoCode.ERIProductType, ERefInfoCode.ERIUnit _
                    , ERefInfoCode.ERIDuration, ERefInfoCode.ERIPriceGroupCode, ERefInfoCode.ERI_Ticket_Price, ERefInfoCode.ERI_Ticket_EndValidityDate _
                    , ERefInfoCode.ERITicketTypeGroup_Code, ERefInfoCode.ERIInvoicingGroup_Code, ERefInfoCode.ERI_Client_Name, ERefInfoCode.ERI_Client_Sex _
                    , ERefInfoCode.ERI_Client_BirthDate, ERefInfoCode.ERI_Client_Address1, ERefInfoCode.ERI_Client_Address2, ERefInfoCode.ERI_Client_Address3 _
                    , ERefInfoCode.ERI_Client_PostCode, ERefInfoCode.ERI_Client_Town, ERefInfoCode.ERI_Client_TelephonNumber, ERefInfoCode.ERI_Client_FaxNumber _
                    , ERefInfoCode.ERI_Client_Mail, ERefInfoCode.ERI_Client_Comment, ERefInfoCode.ERI_Client_InsertDate, ERefInfoCode.ERI_ID_Quantity _
                    , ERefInfoCode.ERI_ID_Voucher, ERefInfoCode.ERI_SPD_Voucher, ERefInfoCode.ERI_ID_Label, ERefInfoCode.ERI_SPD_Label _
                    , ERefInfoCode.ERI_Client_Ref, ERefInfoCode.ERI_Client_Type, ERefInfoCode.ERI_MainInternalRef, ERefInfoCode.ERI_Ticket_MinUnit _
                    , ERefInfoCode.ERI_Ticket_DiscountRate, ERefInfoCode.ERI_Order_Code, ERefInfoCode.ERI_Ticket_NumFirstTicket, ERefInfoCode.ERI_Ticket_Usage _
                    , ERefInfoCode.ERI_MoreInfo_Quantity, ERefInfoCode.ERI_I_Lettering, ERefInfoCode.ERISign, ERefInfoCode.ERI_I_CreationDate _
                    , ERefInfoCode.ERI_IP_InsertDate, ERefInfoCode.ERI_Client_SaleID, ERefInfoCode.ERI_Client_Country, ERefInfoCode.ERI_Client_Mobile _
                    , ERefInfoCode.ERI_Client_Family_Ref, ERefInfoCode.ERI_Client_Family_Code, ERefInfoCode.ERI_Client_Family_Chef _
                    , ERefInfoCode.ERI_Client_Mailing, ERefInfoCode.ERI_PORD_ExternalRef, ERefInfoCode.ERI_PORD_Amount, ERefInfoCode.ERI_PORD_EncashDate _
                    , ERefInfoCode.ERI_PORD_InsertDate
                    ' These codes are known but cannot be read from payment operations. The error
                    ' names the offending field through FindMessage, and the method stops at once,
                    ' leaving req only partly built.
                    GGlobal.GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(ERunGlobalErrMsg.ERGEMFieldNotValid, True), GBasic.GDeclaration.EErrorLevel.ELError, "GWTStandard", "MakeQueryPayment", GGlobal.MMessage.FindMessage(0, ColExp.RefInfo_Code), "", 0, "")
                    MakeQueryPayment = False
                    Exit Function
                Case Else
                    ' Unknown codes get the same field-not-valid error and the same early False.
                    GGlobal.GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(ERunGlobalErrMsg.ERGEMFieldNotValid, True), GBasic.GDeclaration.EErrorLevel.ELError, "GWTStandard", "MakeQueryPayment", GGlobal.MMessage.FindMessage(0, ColExp.RefInfo_Code), "", 0, "")
                    MakeQueryPayment = False
                    Exit Function
            End Select
            ' The alias uses the loop index, not a count of emitted items. For example, with a
            ' fixed text in position 1 and a DB column in position 2, the DB column is aliased
            ' Col2 and no Col1 exists.
            If GGlobal.MRefInfo.IsDBRefInfo(ColExp.RefInfo_Code) Then
                req = req & " as Col" & Col
            End If
        Next Col
        ' The tables are listed with commas, so they are only linked by the join conditions added
        ' to WHERE below.
        req = req & " FROM PaymentOperation AS PO"
        If NeedCashState Then
            req = req & ", CashState as CS"
        End If
        If NeedMoreInfo Then
            req = req & ", PaymentMoreInfo as PMI"
        End If

        ' The company condition is the text from Line.CompanyCode.VBtoSQLEgal, appended directly
        ' after the column name.
        req = req & " WHERE PO.CompanyCode" & Line.CompanyCode.VBtoSQLEgal
        If NeedCashState Then
            ' CashState rows are matched to their payment by company and internal reference.
            ' Without these two conditions every payment would be paired with every cash state.
            req = req & " AND CS.CompanyCode=PO.CompanyCode"
            req = req & " AND CS.InternalRef=PO.CashState_InternalRef"
        End If
        If NeedMoreInfo Then
            ' PaymentMoreInfo rows are matched on the payment's full three-part key: company, cash
            ' state reference and internal reference.
            req = req & " AND PO.CompanyCode = PMI.PaymentOperation_CompanyCode" & " AND PO.CashState_InternalRef = PMI.PaymentOperation_CashStateRef" & " AND PO.InternalRef = PMI.PaymentOperation_InternalRef"
        End If

        ' Both bounds are inclusive. Any WorkingDate value other than these two cases adds no date
        ' filter.
        Select Case WorkingDate
            Case EWorkingDate.EWDAccountingDate
                ' This case relies on the CashState join that was forced when WorkingDate was the
                ' accounting date.
                req = req & " AND CS.AccountingDate>=" & StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                req = req & " AND CS.AccountingDate<=" & EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
            Case EWorkingDate.EWDOperationDate
                req = req & " AND PO.OperationDate>=" & StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                req = req & " AND PO.OperationDate<=" & EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
        End Select

        '   Check limit's settings for Other operation Caracteristic
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCPaymentType, "PO.PaymentTypeCode")
        ' These three limits filter on CS columns. Their use of the criteria is what set
        ' NeedCashState above, so the CS alias is always present when they add a condition.
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCCashDesk, "CS.CashDeskCode")
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCCashDeskModel, "CS.CashDeskModelCode")
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCUser, "CS.UserCode")
        ' The contract customer limit is built with MakeQueryLimitWithNull rather than
        ' MakeQueryLimit.
        req = req & Limit.MakeQueryLimitWithNull(ERefCriteria.ERCContractCustomerCode, "PO.ContractCustomerCode")

        ' True is reached only after every column was accepted, so req then holds the complete
        ' statement.
        MakeQueryPayment = True

    End Function

End Class
