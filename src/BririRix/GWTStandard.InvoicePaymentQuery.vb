' Builds the SQL text that reads invoice payments from the Payment table for one export line. The
' line's column expressions decide the selected columns, the company code and working date decide
' the filter, and the limit criteria then append further conditions. Date bounds come from the
' class's StartDate and EndDate, so these must be set before the call. The query is returned
' through req, and the method returns False after recording an error when a column expression has
' an unsupported reference code.
Partial Friend Class GWTStandard
    Implements GWTInterface

    Private Function MakeQueryInvoicePayment(ByRef Line As GLine, ByRef Limit As GLimit, ByRef WorkingDate As EWorkingDate, ByRef req As String) As Boolean
        Dim ColExp As GColExp
        Dim i As Short
        Dim ColNum As Short

        ' req is overwritten rather than appended to. Company and customer code always come first,
        ' with the customer code aliased as CCCode, ahead of any per-column fields.
        req = "SELECT P.CompanyCode, P.ContractCustomer_Code as CCCode"

        ColNum = 1
        ' The loop is 1-based, and i becomes the column alias, so the third expression in the list
        ' becomes Col3 when it is a database field.
        For i = ColNum To Line.ColExpList.Count
            ColExp = Line.ColExpList.Item(i)
            Select Case ColExp.RefInfo_Code
                Case ERefInfoCode.ERI_IP_InsertDate
                    req = req & ", P.InsertDate"
                Case ERefInfoCode.ERI_IP_Lettering
                    ' Lettering is the first two characters of the payment code.
                    req = req & ", Left(P.Code,2)"
                Case ERefInfoCode.ERICompanyCode
                    req = req & ", P.CompanyCode"
                Case ERefInfoCode.ERI_PaymentType_Code
                    req = req & ", P.PaymentType_Code"
                ' Both amount codes read the same Amount column.
                Case ERefInfoCode.ERIAmount, ERefInfoCode.ERISecondAmount
                    req = req & ", P.Amount"
                Case ERefInfoCode.ERI_IP_ExternalRef
                    req = req & ", P.ExternalRef"
                Case ERefInfoCode.ERI_IP_Comment
                    req = req & ", P.Comment"
                Case ERefInfoCode.ERI_CC_TaxID, ERefInfoCode.ERI_CC_Code, ERefInfoCode.ERI_CC_Name, ERefInfoCode.ERI_CC_Address1, ERefInfoCode.ERI_CC_Address2, ERefInfoCode.ERI_CC_Address3, ERefInfoCode.ERI_CC_PostCode, ERefInfoCode.ERI_CC_Country, ERefInfoCode.ERI_CC_Town, ERefInfoCode.ERI_CC_TelephonNumber, ERefInfoCode.ERI_CC_FaxNumber, ERefInfoCode.ERI_CC_Mail, ERefInfoCode.ERI_CC_Comment, ERefInfoCode.ERI_CC_Contract_Code, ERefInfoCode.ERI_CC_Nationality, ERefInfoCode.ERI_CC_DateOfPayment, ERefInfoCode.ERI_CC_BillingPeriod, ERefInfoCode.ERI_CC_UpdateDate, ERefInfoCode.ERI_CC_DefaultPayment, ERefInfoCode.ERI_CC_DateOfPaymentType, ERefInfoCode.ERI_CC_IBAN_Num, ERefInfoCode.ERI_CC_IBAN_Label, ERefInfoCode.ERI_CC_BAddress1, ERefInfoCode.ERI_CC_BAddress2, ERefInfoCode.ERI_CC_BAddress3, ERefInfoCode.ERI_CC_BPostCode, ERefInfoCode.ERI_CC_BTown, ERefInfoCode.ERI_CC_BCountry, ERefInfoCode.ERI_CC_ContactName, ERefInfoCode.ERI_CC_ContactSurname, ERefInfoCode.ERI_CC_InsertDate, ERefInfoCode.ERI_CC_ExternRef, ERefInfoCode.ERI_CC_ContactJob, ERefInfoCode.ERI_CC_BContactName, ERefInfoCode.ERI_CC_BTelephonNumber, ERefInfoCode.ERI_CC_BFaxNumber, ERefInfoCode.ERI_CC_BMail, ERefInfoCode.ERI_CC_IBAN_BankName, ERefInfoCode.ERI_CC_IBAN_BankBIC, ERefInfoCode.ERI_CC_IBAN_BankAddress1, ERefInfoCode.ERI_CC_IBAN_BankAddress2, ERefInfoCode.ERI_CC_IBAN_BankPostCode, ERefInfoCode.ERI_CC_IBAN_BankTown, ERefInfoCode.ERI_CC_IBAN_BankCountry, ERefInfoCode.ERI_CC_ActivityCode, ERefInfoCode.ERI_CC_LegalStatus, ERefInfoCode.ERI_CC_Contract_Type
                    req = req & ", P.ContractCustomer_Code"
                    ' The payment row holds only the customer code, so every other customer field
                    ' is flagged with NeedExpandCC. The code field itself is already available in
                    ' the select.
                    If (ColExp.RefInfo_Code <> ERefInfoCode.ERI_CC_Code) Then
                        ColExp.NeedExpandCC = True
                    End If
                Case ERefInfoCode.ERI_IP_Code
                    req = req & ", P.Code"
                Case ERefInfoCode.ERI_IP_PaymentDate
                    req = req & ", P.PaymentDate"

                    'Information concerning the running
                Case ERefInfoCode.ERI_VersionG7

                    'Action in the running
                Case ERefInfoCode.ERIFixedDate, ERefInfoCode.ERIFixedNumber, ERefInfoCode.ERIFixedText, ERefInfoCode.ERISeparator, ERefInfoCode.ERINumCounter

                    'Date information
                Case ERefInfoCode.ERIStartDate, ERefInfoCode.ERIEndDate, ERefInfoCode.ERIStartRunDate

                    'Season information
                Case ERefInfoCode.ERI_Season_Code, ERefInfoCode.ERI_Season_Label, ERefInfoCode.ERI_Season_StartDate, ERefInfoCode.ERI_Season_EndDate

                    'Information concerning the runnings
                Case ERefInfoCode.ERI_RunningBatch_Code, ERefInfoCode.ERI_RunningBatch_Label, ERefInfoCode.ERI_RunningBatch_UserCode, ERefInfoCode.ERI_RunningExport_Code, ERefInfoCode.ERI_RunningExport_Label, ERefInfoCode.ERI_RunningTableExp_Code, ERefInfoCode.ERI_RunningTableExp_Label

                    'Information concerning the main currency
                Case ERefInfoCode.ERI_MainCurrency_Code, ERefInfoCode.ERI_MainCurrency_CodeAlpha, ERefInfoCode.ERI_MainCurrency_Label

                ' These codes and the groups above add no column. They are listed only so they are
                ' accepted rather than reaching Case Else.
                Case ERefInfoCode.ERI_RunningExportNumOrder, ERefInfoCode.ERI_RunningTableExpNumOrder

                Case Else
                    ' Any unlisted code records an error naming that code and stops at once,
                    ' leaving req partly built.
                    Call GGEXPI.Error.InitWithString(MMsg.GetGlobalErrMessage(ERunGlobalErrMsg.ERGEMFieldNotValid, True), GBasic.GDeclaration.EErrorLevel.ELError, "GWTStandard", "MakeQueryInvoicePayment", MMessage.FindMessage(0, ColExp.RefInfo_Code), "", 0, "")
                    Return False
            End Select
            ' Only database codes get an alias. Aliases follow the position in ColExpList, not the
            ' position in the SELECT, so non-database codes leave gaps in the numbering.
            If MRefInfo.IsDBRefInfo(ColExp.RefInfo_Code) Then
                req = req & " as Col" & i
            End If

        Next

        req = req & " FROM Payment as P"

        ' The SQL text produced by VBtoSQLEgal from the company code is appended directly after
        ' the column name.
        req = req & " WHERE P.CompanyCode" & Line.CompanyCode.VBtoSQLEgal()

        ' Both bounds are inclusive. Any other working date value adds no date filter, and the
        ' dates are formatted for the database type in GI.BaseType.
        Select Case WorkingDate
            Case EWorkingDate.EWDInvoicePaymentDate
                req = req & " AND P.PaymentDate>=" & StartDate.DateTimeVBtoSQL(UpgradeSupport.GInvoicingGIGlobal_definst.GI.BaseType)
                req = req & " AND P.PaymentDate<=" & EndDate.DateTimeVBtoSQL(UpgradeSupport.GInvoicingGIGlobal_definst.GI.BaseType)
            Case EWorkingDate.EWDInsertDate
                req = req & " AND P.InsertDate>=" & StartDate.DateTimeVBtoSQL(UpgradeSupport.GInvoicingGIGlobal_definst.GI.BaseType)
                req = req & " AND P.InsertDate<=" & EndDate.DateTimeVBtoSQL(UpgradeSupport.GInvoicingGIGlobal_definst.GI.BaseType)
        End Select

        ' Each call appends whatever condition text Limit builds for that criterion against the
        ' named column, so the order only affects the text.
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCIPCode, "P.Code")
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCIPPType, "P.PType")
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCContractCustomerCode, "P.ContractCustomer_Code")
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCPaymentType, "P.PaymentType_Code")

        ' True means req holds the full query with every condition appended.
        Return True

    End Function

End Class
