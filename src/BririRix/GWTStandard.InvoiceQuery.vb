' Builds, as text, the SQL SELECT that pulls validated invoices for one export line, with one
' output column per configured column entry. The column loop both appends select expressions and
' records whether invoice detail or sale payment rows are needed. Those two flags then decide
' which tables are added and joined. The date window, the company and the criteria limits are
' appended last. On an unsupported column code it records an error and returns False, leaving the
' query text incomplete.
Partial Class GWTStandard
  Implements GWTInterface

  ''' <summary>
  ''' Returns the query through req, which is overwritten, not appended to. It also sets expansion
  ''' flags on the column objects as a side effect. Callers should use req only when the result is
  ''' True.
  ''' </summary>
  Private Function MakeQueryInvoice(ByRef Line As GLine, ByRef Limit As GLimit, ByRef WorkingDate As EWorkingDate, ByRef req As String) As Boolean
    Dim ColExp As GColExp
    ' Set by any column or criterion that reads ID.* fields. It controls whether InvoiceDetail is
    ' added to FROM and joined in WHERE.
    Dim InvoiceDetail As Boolean
    ' Same role as InvoiceDetail, but for SPD.* fields and the SalePaymentDetail table. It is also
    ' forced on by the payment type criterion.
    Dim SalePayDetail As Boolean
    ' Fetched once and reused for the three formatted date columns below.
    Dim StringFormatOfDate As String = GBasic.GBDate.StringFormatOfDate()
    ' Champs Facture.
    req = "SELECT I.CompanyCode, I.ContractCustomer_Code as CCCode"
    ' type doc
    req = req & ", I.IType"
    ' Libellé de reference
    If Limit.UseCriteria(ERefCriteria.ERCTicketAcc) Then
      ' Using the reference criterion selects the detail reference even when no column asks for
      ' it, and this forces the detail join.
      req = req & ", ID.Reference as Reference"
      InvoiceDetail = True
    End If

    Dim i As Short
    ' The index starts at 1 and also numbers the ColN aliases below, so alias numbers match
    ' positions in ColExpList.
    For i = 1 To Line.ColExpList.Count
      ColExp = Line.ColExpList.Item(i)
      Select Case ColExp.RefInfo_Code
        Case ERefInfoCode.ERICompanyCode
          req = req & ", I.CompanyCode"
        Case ERefInfoCode.ERIInvoicingGroup_Code
          req = req & ", I.Group_Code"
        Case ERefInfoCode.ERI_SPD_Voucher
          req = req & ", SPD.Voucher"
          SalePayDetail = True
        Case ERefInfoCode.ERI_SPD_Label
          req = req & ", SPD.Label"
          SalePayDetail = True
        Case ERefInfoCode.ERI_SPD_AccountingDate
          req = req & ", SPD.AccountingDate"
          SalePayDetail = True
        Case ERefInfoCode.ERI_ID_AccountingDate
          req = req & ", ID.AccountingDate"
          InvoiceDetail = True
        Case ERefInfoCode.ERI_ID_OperationDate
          req = req & ", ID.OperationDate"
          InvoiceDetail = True
        Case ERefInfoCode.ERI_SPD_OperationDate
          req = req & ", SPD.OperationDate"
          SalePayDetail = True
        Case ERefInfoCode.ERI_SPD_Amount
          req = req & ", SPD.Amount"
          SalePayDetail = True
        Case ERefInfoCode.ERI_PaymentType_Code
          req = req & ", SPD.PaymentTypeCode"
          SalePayDetail = True
        Case ERefInfoCode.ERI_ID_Reference
          req = req & ", ID.Reference"
          InvoiceDetail = True
        Case ERefInfoCode.ERITicketAccGroup_Code
          req = req & ", ID.Reference"
          ' The three reference-based codes all select the same ID.Reference. Only the expansion
          ' flag set on the column tells them apart.
          ColExp.NeedExpandAccs = True
          InvoiceDetail = True
        Case ERefInfoCode.ERITicketTypeGroup_Code
          req = req & ", ID.Reference"
          ColExp.NeedExpandTTypes = True
          InvoiceDetail = True
        Case ERefInfoCode.ERI_ID_TaxRate
          req = req & ", ID.TaxRate"
          InvoiceDetail = True
        Case ERefInfoCode.ERI_ID_Quantity
          req = req & ", ID.Quantity"
          InvoiceDetail = True
        Case ERefInfoCode.ERI_ID_UnitPrice
          req = req & ", ID.UnitPrice"
          InvoiceDetail = True
        Case ERefInfoCode.ERI_ID_Voucher
          req = req & ", ID.Voucher"
          InvoiceDetail = True
        Case ERefInfoCode.ERI_ID_Label
          req = req & ", ID.Label"
          InvoiceDetail = True
        Case ERefInfoCode.ERI_ID_Amount
          req = req & ", ID.Amount"
          InvoiceDetail = True
        Case ERefInfoCode.ERI_ID_AmountHT
          'Attention !!! le montant détail saisie à exporter, n est pas forcément toujours le même...
          req = req & ", ID.Amount - (ID.TaxRate*ID.Amount/(100+ID.TaxRate))"
          InvoiceDetail = True
        Case ERefInfoCode.ERI_ID_TaxAmount
          'Attention !!! le montant de la taxe détail saisie à exporter, n est pas forcément toujours le même...
          req = req & ", (ID.TaxRate*ID.Amount/(100+ID.TaxRate))"
          InvoiceDetail = True

        Case ERefInfoCode.ERI_I_ExtraDiscount
          req = req & ", I.ExtraDiscount"
        Case ERefInfoCode.ERI_I_PartialPayment
          req = req & ", I.PartialPayment"
        Case ERefInfoCode.ERI_I_SalePayDetailAmount
          req = req & ", I.SalePayDetailAmount"
        Case ERefInfoCode.ERI_I_TermPayDetailAmount
          req = req & ", I.TermPayDetailAmount"
        Case ERefInfoCode.ERI_I_InvoiceAmount
          req = req & ", I.InvoiceAmount"
        Case ERefInfoCode.ERI_I_StartDate
          req = req & ", I.StartDate"
        Case ERefInfoCode.ERI_I_EndDate
          req = req & ", I.EndDate"
        Case ERefInfoCode.ERI_I_DetailLine
          ' Selecting the detail line number joins InvoiceDetail, so the result has one row per
          ' detail line instead of one per invoice.
          req = req & ", ID.Num"
          InvoiceDetail = True
        Case ERefInfoCode.ERI_I_TaxAmount
          req = req & ", I.TaxAmount"

        Case ERefInfoCode.ERI_CC_TaxID _
           , ERefInfoCode.ERI_CC_Code _
           , ERefInfoCode.ERI_CC_Name _
           , ERefInfoCode.ERI_CC_Address1 _
           , ERefInfoCode.ERI_CC_Address2 _
           , ERefInfoCode.ERI_CC_Address3 _
           , ERefInfoCode.ERI_CC_PostCode _
           , ERefInfoCode.ERI_CC_Country _
           , ERefInfoCode.ERI_CC_Town _
           , ERefInfoCode.ERI_CC_TelephonNumber _
           , ERefInfoCode.ERI_CC_FaxNumber _
           , ERefInfoCode.ERI_CC_Mail _
           , ERefInfoCode.ERI_CC_Comment _
           , ERefInfoCode.ERI_CC_Contract_Code _
           , ERefInfoCode.ERI_CC_Nationality _
           , ERefInfoCode.ERI_CC_DateOfPayment _
           , ERefInfoCode.ERI_CC_BillingPeriod _
           , ERefInfoCode.ERI_CC_UpdateDate _
           , ERefInfoCode.ERI_CC_DefaultPayment _
           , ERefInfoCode.ERI_CC_DateOfPaymentType _
           , ERefInfoCode.ERI_CC_IBAN_Num _
           , ERefInfoCode.ERI_CC_IBAN_Label _
           , ERefInfoCode.ERI_CC_BAddress1 _
           , ERefInfoCode.ERI_CC_BAddress2 _
           , ERefInfoCode.ERI_CC_BAddress3 _
           , ERefInfoCode.ERI_CC_BPostCode _
           , ERefInfoCode.ERI_CC_BTown _
           , ERefInfoCode.ERI_CC_BCountry _
           , ERefInfoCode.ERI_CC_ContactName _
           , ERefInfoCode.ERI_CC_ContactSurname _
           , ERefInfoCode.ERI_CC_InsertDate _
           , ERefInfoCode.ERI_CC_ExternRef _
           , ERefInfoCode.ERI_CC_ContactJob _
           , ERefInfoCode.ERI_CC_BContactName _
           , ERefInfoCode.ERI_CC_BTelephonNumber _
           , ERefInfoCode.ERI_CC_BFaxNumber _
           , ERefInfoCode.ERI_CC_BMail _
           , ERefInfoCode.ERI_CC_IBAN_BankName _
           , ERefInfoCode.ERI_CC_IBAN_BankBIC _
           , ERefInfoCode.ERI_CC_IBAN_BankAddress1 _
           , ERefInfoCode.ERI_CC_IBAN_BankAddress2 _
           , ERefInfoCode.ERI_CC_IBAN_BankPostCode _
           , ERefInfoCode.ERI_CC_IBAN_BankTown _
           , ERefInfoCode.ERI_CC_IBAN_BankCountry _
           , ERefInfoCode.ERI_CC_ActivityCode _
           , ERefInfoCode.ERI_CC_LegalStatus _
           , ERefInfoCode.ERI_CC_Contract_Type
          ' Every customer field selects only the customer code here. Any field other than the
          ' code itself is marked NeedExpandCC on its column object instead of being joined in
          ' SQL.
          req = req & ", I.ContractCustomer_Code"
          If ColExp.RefInfo_Code = ERefInfoCode.ERI_CC_Code Then
            'DBContractCustomer client fait partie obligatoirement de la requete
          Else
            ColExp.NeedExpandCC = True
          End If

        Case ERefInfoCode.ERI_RunningTableExp_LineNum, ERefInfoCode.ERI_RunningExport_LineNum, ERefInfoCode.ERI_RunningBatch_LineNum
          ' A constant 1 fills the slot for running line numbers, so every later column keeps its
          ' position.
          req = req & ", 1"

        'Rajouté pour avoir le montant taxe inclue
        Case ERefInfoCode.ERI_I_DetailAmount
          req = req & ", I.DetailAmount"

        Case ERefInfoCode.ERI_I_AmountHT
          ' Net invoice amount taken as the total detail amount minus the invoice tax.
          req = req & ", I.DetailAmount-I.TaxAmount"

        Case ERefInfoCode.ERI_I_Lettering
          ' The first two characters of the invoice code. The lettering limit below filters on the
          ' same expression.
          req = req & ", Left(I.Code,2)"

        Case ERefInfoCode.ERI_I_Code
          req = req & ", I.Code"

        Case ERefInfoCode.ERI_I_InvoiceDate
          ' The SQL converter formats the date for the current database type, using the shared
          ' format read at the top.
          req = req & ", " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GInvoicingGIGlobal_definst.GI.BaseType, "I.InvoiceDate", StringFormatOfDate)

        Case ERefInfoCode.ERI_I_CreationDate
          req = req & ", " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GInvoicingGIGlobal_definst.GI.BaseType, "I.CreationDate", StringFormatOfDate)

        Case ERefInfoCode.ERI_I_PaymentDate
          req = req & ", " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GInvoicingGIGlobal_definst.GI.BaseType, "I.PaymentDate", StringFormatOfDate)

        ' These codes append no select expression. They are listed so they do not reach Case Else
        ' and fail the build.
        Case ERefInfoCode.ERI_VersionG7

        Case ERefInfoCode.ERIFixedDate, ERefInfoCode.ERIFixedNumber, ERefInfoCode.ERIFixedText, ERefInfoCode.ERISeparator, ERefInfoCode.ERINumCounter
        Case ERefInfoCode.ERIStartDate, ERefInfoCode.ERIEndDate, ERefInfoCode.ERIStartRunDate
        Case ERefInfoCode.ERI_Season_Code, ERefInfoCode.ERI_Season_Label, ERefInfoCode.ERI_Season_StartDate, ERefInfoCode.ERI_Season_EndDate
        Case ERefInfoCode.ERI_RunningBatch_Code, ERefInfoCode.ERI_RunningBatch_Label, ERefInfoCode.ERI_RunningBatch_UserCode _
           , ERefInfoCode.ERI_RunningExport_Code, ERefInfoCode.ERI_RunningExport_Label _
           , ERefInfoCode.ERI_RunningTableExp_Code, ERefInfoCode.ERI_RunningTableExp_Label
        Case ERefInfoCode.ERI_MainCurrency_Code, ERefInfoCode.ERI_MainCurrency_CodeAlpha, ERefInfoCode.ERI_MainCurrency_Label
        Case ERefInfoCode.ERI_RunningExportNumOrder, ERefInfoCode.ERI_RunningTableExpNumOrder

        Case Else
          ' Any code not listed here is reported as an invalid field, naming its message, and the
          ' function stops with req only partly built.
          GGlobal.GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(ERunGlobalErrMsg.ERGEMFieldNotValid, True), _
          GBasic.GDeclaration.EErrorLevel.ELError, "GWTStandard", "MakeQueryInvoice", _
          GGlobal.MMessage.FindMessage(0, ColExp.RefInfo_Code), "", 0, "")
          MakeQueryInvoice = False
          Exit Function
      End Select
      ' Only codes that IsDBRefInfo accepts get a "ColN" alias. For example, the third column
      ' becomes "as Col3".
      If GGlobal.MRefInfo.IsDBRefInfo(ColExp.RefInfo_Code) Then
        'Pas de label pour les champs de la table temporaire
        req = req & " as Col" & i
      End If
    Next i
    ' The payment type limit needs the SPD alias, so this criterion forces the payment join even
    ' with no payment column.
    If Limit.UseCriteria(ERefCriteria.ERCPaymentType) Then
      SalePayDetail = True
    End If

    ' Tables are listed comma-separated, and their join conditions come in WHERE below. With both
    ' ID and SPD joined, each detail line is paired with each payment of its invoice.
    req = req & " FROM Invoice as I"
    If InvoiceDetail Then
      req = req & ", InvoiceDetail as ID"
    End If
    If SalePayDetail Then
      req = req & ", SalePaymentDetail as SPD"
    End If

    req = req & " WHERE I.CompanyCode" & Line.CompanyCode.VBtoSQLEgal()
    ' Only invoices whose Status equals 2 are selected, in every case.
    req = req & " AND I.Status=" & 2
    If InvoiceDetail Then
      'Jointure
      req = req & " AND I.CompanyCode=ID.CompanyCode"
      req = req & " AND I.Code=ID.Invoice_Code"
    End If
    If SalePayDetail Then
      'Jointure
      req = req & " AND I.CompanyCode=SPD.CompanyCode"
      req = req & " AND I.Code=SPD.Invoice_Code"
    End If

    ' The working date picks which invoice date column the window applies to. Both bounds are
    ' inclusive. A value not listed here adds no date filter.
    Select Case WorkingDate
      Case EWorkingDate.EWDInvoiceValidationDate
        req = req & " AND I.ValidationDate>=" & StartDate.DateTimeVBtoSQL(GInvoicingGIGlobal_definst.GI.BaseType)
        req = req & " AND I.ValidationDate<=" & EndDate.DateTimeVBtoSQL(GInvoicingGIGlobal_definst.GI.BaseType)
      Case EWorkingDate.EWDInvoiceDate
        req = req & " AND I.InvoiceDate>=" & StartDate.DateTimeVBtoSQL(GInvoicingGIGlobal_definst.GI.BaseType)
        req = req & " AND I.InvoiceDate<=" & EndDate.DateTimeVBtoSQL(GInvoicingGIGlobal_definst.GI.BaseType)
      Case EWorkingDate.EWDInsertDate
        req = req & " AND I.CreationDate>=" & StartDate.DateTimeVBtoSQL(GInvoicingGIGlobal_definst.GI.BaseType)
        req = req & " AND I.CreationDate<=" & EndDate.DateTimeVBtoSQL(GInvoicingGIGlobal_definst.GI.BaseType)
    End Select
    'Critère habituels
    req = req & Limit.MakeQueryLimit(ERefCriteria.ERCContractCustomerCode, "I.ContractCustomer_Code")
    ' Unlike the other limits, the invoicing group limit is built by the WithNull variant of the
    ' limit builder.
    req = req & Limit.MakeQueryLimitWithNull(ERefCriteria.ERCInvoicingGroup, "I.Group_Code")
    req = req & Limit.MakeQueryLimit(ERefCriteria.ERCILettering, "Left(I.Code,2)")
    ' The payment type limit needs the SPD alias. When this criterion is used it forces the
    ' payment join, even if no payment column was chosen.
    If SalePayDetail Then
      ' Added only when SPD is in FROM, because the condition refers to the SPD alias.
      req = req & Limit.MakeQueryLimit(ERefCriteria.ERCPaymentType, "SPD.PaymentTypeCode")
    End If

    ' Reached only after every column code was accepted and the whole query was built.
    MakeQueryInvoice = True
  End Function

End Class
