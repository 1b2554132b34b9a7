' Builds the SQL text of a mile-history export query in req, adding only the tables and join
' conditions that the chosen columns and limit criteria refer to. A first pass over
' Limit.CriteriaList and a second over Line.ColExpList set flags for the Client, Member, Family
' and two BadgeHisto aliases, while the select list grows one column at a time. The flags then
' decide the FROM list and the matching WHERE joins, all keyed on company code and client code.
' The operation-date range and the conditions produced by Limit are appended last. Any column code
' outside the handled set records an error and returns False, leaving req only partly built.
Imports GBasic
Imports GData
Imports GFreeTime
Imports DallaBex
Imports GInvoicing
Imports GCard
Imports GSale

Partial Friend Class GWTStandard
	Implements GWTInterface
	
    ' ------------------------------------------------------------------------------
    ' Fonction      : GWTStandard.MakeQueryMileHisto
    '
    ' Description   :
    ' But               : Export des miles parcoeurs
    '
    ' Parametres    : ByRef Line As GLine: une ligne du fichier d export
    '                 ByRef Limit As GLimit: les limites
    '                 ByRef WorkingDate As EWorkingDate: type de date de travail
    '                 ByRef req As String: la requete a construire
    ' Valeur retour : True si tout se passe bien, False sinon
    '
    ' Remarque      : -
    ' ------------------------------------------------------------------------------
    Private Function MakeQueryMileHisto(ByRef Line As GLine, ByRef Limit As GLimit, ByRef WorkingDate As EWorkingDate, ByRef req As String) As Boolean
        '---Ajout d'une colonne---
        Dim Col As GColExp
        ' Loop index for both passes; both collections are walked from 1 up to Count.
        Dim currentline As Short
        ' Date format used only when a column asks for the operation date reduced to its day.
        Dim FormatDate As String
        ' Each with* flag means an alias is referenced somewhere in the query, so its table and
        ' its join conditions must be added.
        Dim withBadgeHisto As Boolean
        ' BH2 is reached through BH, so whenever this flag is set BH is also set.
        Dim withWithBadgeHisto2 As Boolean
        ' Family is joined through Member's Family_Code, so this flag is always set together with
        ' withMember.
        Dim withWithFamily As Boolean
        ' Member is needed both for family columns and for the family-code limit appended at the
        ' end.
        Dim withMember As Boolean
        ' Client is needed for client columns and for the client-type and external-reference
        ' limits.
        Dim withClient As Boolean

        ' Flags start false and are only ever switched to true, so the order of columns and
        ' criteria does not affect which tables are joined.
        withClient = False
        ' The family-code limit at the end filters on M.Family_Code, so Member must be joined
        ' whenever that criterion is used, even if no member column is selected.
        withMember = Limit.UseCriteria(ERefCriteria.ERCFamilyCode)
        withWithFamily = False
        withWithBadgeHisto2 = False
        withBadgeHisto = False
        '----Formatage de la date----
        FormatDate = GBDate.StringFormatOfDate
        '----Gestion de toutes les informations choisies----
        For currentline = 1 To Limit.CriteriaList.Count
            ' The limit conditions appended at the end refer to C and BH columns. A table
            ' referenced by a criterion must therefore be in FROM even when none of its columns is
            ' exported.
            Select Case Limit.CriteriaList(currentline).Criteria
                ' These two criteria are later turned into conditions on C.ClientType and
                ' C.CExternalRef.
                Case ERefCriteria.ERCClientType, ERefCriteria.ERCClientExternalRef
                    withClient = True
                ' These two criteria are later turned into conditions on BH.CardType and
                ' BH.ContractCode.
                Case ERefCriteria.ERCClientCardType, ERefCriteria.ERCLoyaltyContract
                    withBadgeHisto = True
            End Select
        Next

        '----Requete----
        req = "SELECT MH.CompanyCode"

        '----Gestion de toutes les informations selectionnees----
        For currentline = 1 To Line.ColExpList.Count
            ' Each selected column adds at most one select expression, in list order, after the
            ' leading MH.CompanyCode.
            Col = Line.ColExpList.Item(currentline)

            ' Every handled case appends its expression with a leading comma, because the select
            ' list already starts with MH.CompanyCode.
            Select Case Col.RefInfo_Code
                Case ERefInfoCode.ERI_Client_Code
                    req = req & ", C.Code"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Type
                    req = req & ", C.ClientType"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Country
                    req = req & ", C.Country_ListCode"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Mobile
                    req = req & ", C.MobilNumber"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Mailing
                    req = req & ", C.Mailing"
                    withClient = True
                Case ERefInfoCode.ERI_Client_CommercialMailing
                    req = req & ", C.CommercialMailing"
                    withClient = True
                Case ERefInfoCode.ERI_Client_ThirdPartMailing
                    req = req & ", C.ThirdPartMailing"
                    withClient = True
                ' Family columns need the whole chain Client, Member and Family, because Family is
                ' reached only through Member.
                Case ERefInfoCode.ERI_Client_Family_Ref
                    req = req & ", F.FExternalRef"
                    withClient = True
                    withWithFamily = True
                    withMember = True
                Case ERefInfoCode.ERI_Client_Family_Code
                    req = req & ", F.Code"
                    withClient = True
                    withWithFamily = True
                    withMember = True
                ' The family-head flag lives on Member, so Client and Member are joined but not
                ' Family.
                Case ERefInfoCode.ERI_Client_Family_Chef
                    req = req & ", M.FamilyChef"
                    withClient = True
                    withMember = True
                Case ERefInfoCode.ERI_Client_Ref
                    req = req & ", C.CExternalRef"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Name
                    req = req & ", C.Name"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Surname
                    req = req & ", C.Surname"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Sex
                    req = req & ", C.Sex"
                    withClient = True
                Case ERefInfoCode.ERI_Client_BirthDate
                    req = req & ", C.BirthDate"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Address1
                    req = req & ", C.Address1"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Address2
                    req = req & ", C.Address2"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Address3
                    req = req & ", C.Address3"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Address4
                    req = req & ", C.Address4"
                    withClient = True
                Case ERefInfoCode.ERI_Client_PostCode
                    req = req & ", C.PostCode"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Town
                    req = req & ", C.Town"
                    withClient = True
                Case ERefInfoCode.ERI_Client_TelephonNumber
                    req = req & ", C.TelephonNumber"
                    withClient = True
                Case ERefInfoCode.ERI_Client_FaxNumber
                    req = req & ", C.FaxNumber"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Mail
                    req = req & ", C.Mail"
                    withClient = True
                Case ERefInfoCode.ERI_Client_Comment
                    req = req & ", C.Comment"
                    withClient = True
                Case ERefInfoCode.ERI_Client_InsertDate
                    req = req & ", C.InsertDate"
                    withClient = True
                ' Badge columns come from BadgeHisto joined on the client. Every mile row is
                ' repeated once for each badge-history row of its client.
                Case ERefInfoCode.ERI_BH_NumBadge
                    req = req & ", BH.Numbadge"
                    'Done(limit)
                    withBadgeHisto = True
                Case ERefInfoCode.ERI_BH_ContractType
                    req = req & ", BH.CardType"
                    'Done(limit)
                    withBadgeHisto = True
                Case ERefInfoCode.ERI_BH_ContractCode
                    'Done(general info)
                    req = req & ", BH.ContractCode"
                    withBadgeHisto = True
                    ' Operation Info

                Case ERefInfoCode.ERIOperationDate
                    req = req & ", MH.OperationDate"
                Case ERefInfoCode.ERIOperationDateDay
                    ' GFormatDate builds a database-specific expression for GGC.BaseType that
                    ' renders the operation date with the format read above, giving the day
                    ' without its time.
                    req = req & ", " & GB.SQLConverter.GFormatDate(GGC.BaseType, "MH.OperationDate", FormatDate)

                Case ERefInfoCode.ERI_MH_Quantity
                    req = req & ", MH.Quantity"
                ' The linked card is the badge of a second BadgeHisto row whose miles owner is the
                ' client of BH. Both aliases must therefore be present.
                Case ERefInfoCode.ERI_MH_LinkedCard
                    req = req & ", BH2.Numbadge"
                    withBadgeHisto = True
                    withWithBadgeHisto2 = True
                    ' Running information
                Case ERefInfoCode.ERI_RunningTableExp_LineNum, ERefInfoCode.ERI_RunningExport_LineNum, ERefInfoCode.ERI_RunningBatch_LineNum
                    ' Running line numbers select the constant 1, so the column still takes its
                    ' own place in each result row.
                    req = req & ", 1"

                    '------------- Corrective -----------------
                Case ERefInfoCode.ERI_VersionG7
                ' Version, fixed values and separators add nothing to the SQL; they are accepted
                ' without error.
                Case ERefInfoCode.ERIFixedDate, ERefInfoCode.ERIFixedNumber, ERefInfoCode.ERIFixedText, ERefInfoCode.ERISeparator
                    '----------- Fin Corrective ----------------

                    ' Applications public references
                Case ERefInfoCode.ERI_Season_Code, ERefInfoCode.ERI_Season_Label, ERefInfoCode.ERI_Season_StartDate, ERefInfoCode.ERI_Season_EndDate
                    ' Running information   /   Not in version 4

                Case ERefInfoCode.ERI_RunningBatch_Code, ERefInfoCode.ERI_RunningBatch_Label, ERefInfoCode.ERI_RunningBatch_UserCode, ERefInfoCode.ERI_RunningExport_Code, ERefInfoCode.ERI_RunningExport_Label, ERefInfoCode.ERI_RunningTableExp_Code, ERefInfoCode.ERI_RunningTableExp_Label
                    ' Running itself
                Case ERefInfoCode.ERI_RunningExportNumOrder, ERefInfoCode.ERI_RunningTableExpNumOrder

                    ' Print control   /   Not in version 4

                Case ERefInfoCode.ERI_PaymentType_Code, ERefInfoCode.ERIAmount, ERefInfoCode.ERI_Client_PaymentID, ERefInfoCode.ERI_CC_TaxID, ERefInfoCode.ERI_CC_Code, ERefInfoCode.ERI_CC_Name, ERefInfoCode.ERI_Ticket_UsageCode, ERefInfoCode.ERI_Ticket_Label, ERefInfoCode.ERIAccountingDayNumber, ERefInfoCode.ERI_I_Code, ERefInfoCode.ERITaxAmount, ERefInfoCode.ERI_CC_Type, ERefInfoCode.ERI_PaymentType_Label, ERefInfoCode.ERI_BH_CardSystemCode, ERefInfoCode.ERICashDeskModel_Code, ERefInfoCode.ERICashDesk_Code, ERefInfoCode.ERI_CC_Address1, ERefInfoCode.ERI_CC_Address2, ERefInfoCode.ERI_CC_Address3, ERefInfoCode.ERI_CC_PostCode, ERefInfoCode.ERI_CC_Country, ERefInfoCode.ERITicketAccGroup_Code, ERefInfoCode.ERI_I_InvoiceDate, ERefInfoCode.ERI_I_PaymentDate, ERefInfoCode.ERI_I_AmountHT, ERefInfoCode.ERITaxRate, ERefInfoCode.ERIUserCode, ERefInfoCode.ERIPositionNumber, ERefInfoCode.ERI_PO_Difference, ERefInfoCode.ERI_Ticket_FullCode, ERefInfoCode.ERI_CC_Town, ERefInfoCode.ERI_CC_FaxNumber, ERefInfoCode.ERI_CC_Mail, ERefInfoCode.ERI_CC_Comment, ERefInfoCode.ERI_CC_Contract_Code, ERefInfoCode.ERI_CC_Nationality, ERefInfoCode.ERI_CC_DateOfPayment, ERefInfoCode.ERI_I_InvoiceAmount, ERefInfoCode.ERI_I_TermPayDetailAmount, ERefInfoCode.ERI_I_PartialPayment, ERefInfoCode.ERI_I_ExtraDiscount, ERefInfoCode.ERI_I_DetailAmount, ERefInfoCode.ERI_ID_TaxAmount, ERefInfoCode.ERI_ID_AmountHT, ERefInfoCode.ERI_ID_Amount, ERefInfoCode.ERI_ID_TaxRate, ERefInfoCode.ERI_PO_CurrencyCode, ERefInfoCode.ERI_CC_BillingPeriod, ERefInfoCode.ERI_SPD_Amount, ERefInfoCode.ERI_SPD_OperationDate, ERefInfoCode.ERI_ID_OperationDate, ERefInfoCode.ERI_Currency_Code, ERefInfoCode.ERI_Currency_CodeAlpha, ERefInfoCode.ERI_Currency_Label, ERefInfoCode.ERI_BH_DeliveryDate, ERefInfoCode.ERI_BH_Valid, ERefInfoCode.ERI_BH_CauseDate, ERefInfoCode.ERI_BH_CauseListCode, ERefInfoCode.ERI_BH_EndValidityDate, ERefInfoCode.ERI_I_TaxAmount, ERefInfoCode.ERI_Ticket_MaxUnit, ERefInfoCode.ERI_SPD_AccountingDate, ERefInfoCode.ERI_Contract_Code, ERefInfoCode.ERI_Contract_Label, ERefInfoCode.ERI_CC_UpdateDate, ERefInfoCode.ERI_CC_DefaultPayment, ERefInfoCode.ERI_IP_PaymentDate, ERefInfoCode.ERI_IP_Code, ERefInfoCode.ERI_IP_Comment, ERefInfoCode.ERI_IP_ExternalRef, ERefInfoCode.ERI_CC_DateOfPaymentType, ERefInfoCode.ERICompanyCode, ERefInfoCode.ERI_PO_AmountWithDiff, ERefInfoCode.ERI_Ticket_SD_CustomerType, ERefInfoCode.ERI_Ticket_SD_Validity, ERefInfoCode.ERIAmountHT, ERefInfoCode.ERINumControlTicket, ERefInfoCode.ERI_IP_Lettering, ERefInfoCode.ERIStartDate, ERefInfoCode.ERIEndDate, ERefInfoCode.ERIQuantity, ERefInfoCode.ERISecondAmount, ERefInfoCode.ERI_PORD_Comment, ERefInfoCode.ERI_CC_IBAN_Num, ERefInfoCode.ERI_CC_IBAN_Label, ERefInfoCode.ERI_PO_CurrencyAmount, ERefInfoCode.ERIProductType, ERefInfoCode.ERICustomerType, ERefInfoCode.ERIUnit, ERefInfoCode.ERIDuration, ERefInfoCode.ERIStartRunDate, ERefInfoCode.ERIPriceGroupCode, ERefInfoCode.ERIVoucher, ERefInfoCode.ERI_Ticket_StartValidityDate, ERefInfoCode.ERI_Ticket_EndValidityDate, ERefInfoCode.ERINumCounter, ERefInfoCode.ERIInvoicingGroup_Code, ERefInfoCode.ERI_CC_BAddress1, ERefInfoCode.ERI_CC_BAddress3, ERefInfoCode.ERI_CC_BPostCode, ERefInfoCode.ERI_CC_BTown, ERefInfoCode.ERI_CC_BCountry, ERefInfoCode.ERI_ID_Quantity, ERefInfoCode.ERI_ID_UnitPrice, ERefInfoCode.ERI_ID_Voucher, ERefInfoCode.ERI_SPD_Voucher, ERefInfoCode.ERI_ID_Label, ERefInfoCode.ERI_SPD_Label, ERefInfoCode.ERI_CC_ContactName, ERefInfoCode.ERI_CC_ContactSurname, ERefInfoCode.ERI_PORD_Code, ERefInfoCode.ERI_InternalRef, ERefInfoCode.ERI_OperationType, ERefInfoCode.ERI_MainInternalRef, ERefInfoCode.ERI_Ticket_ShortCode, ERefInfoCode.ERI_Ticket_MinUnit, ERefInfoCode.ERI_Ticket_DiscountRate, ERefInfoCode.ERI_Order_Code, ERefInfoCode.ERI_Ticket_NumFirstTicket, ERefInfoCode.ERI_MoreInfo_Code, ERefInfoCode.ERI_MoreInfo_Info, ERefInfoCode.ERI_MainCurrency_Code, ERefInfoCode.ERI_MainCurrency_CodeAlpha, ERefInfoCode.ERI_MainCurrency_Label, ERefInfoCode.ERI_Ticket_Usage, ERefInfoCode.ERI_MoreInfo_NumOrder, ERefInfoCode.ERI_MoreInfo_Quantity, ERefInfoCode.ERI_I_Lettering, ERefInfoCode.ERISign, ERefInfoCode.ERI_I_CreationDate, ERefInfoCode.ERI_IP_InsertDate, ERefInfoCode.ERITransactionCode, ERefInfoCode.ERI_NbRefUnit, ERefInfoCode.ERI_PORD_ExternalRef, ERefInfoCode.ERI_PORD_EncashDate, ERefInfoCode.ERI_PORD_InsertDate, ERefInfoCode.ERI_CC_ExternRef, ERefInfoCode.ERI_CC_ContactJob, ERefInfoCode.ERI_CC_BContactName, ERefInfoCode.ERI_CC_BTelephonNumber, ERefInfoCode.ERI_CC_BFaxNumber, ERefInfoCode.ERI_CC_BMail, ERefInfoCode.ERI_CC_IBAN_BankName, ERefInfoCode.ERI_CC_IBAN_BankBIC, ERefInfoCode.ERI_CC_IBAN_BankAddress1, ERefInfoCode.ERI_CC_IBAN_BankAddress2, ERefInfoCode.ERI_CC_IBAN_BankPostCode, ERefInfoCode.ERI_CC_IBAN_BankTown, ERefInfoCode.ERI_CC_IBAN_BankCountry, ERefInfoCode.ERI_CC_ActivityCode, ERefInfoCode.ERI_CC_LegalStatus, ERefInfoCode.ERI_CC_Contract_Type, ERefInfoCode.ERI_ID_Reference, ERefInfoCode.ERI_Ticket_NumControl, ERefInfoCode.ERI_Ticket_CTNUM, ERefInfoCode.ERI_NbTicketRefUnit, ERefInfoCode.ERI_Ticket_UPID, ERefInfoCode.ERI_Ticket_CTNUM_LuhnKey, ERefInfoCode.ERI_BH_NumBadge_LuhnKey, ERefInfoCode.ERI_I_StartDate, ERefInfoCode.ERI_I_EndDate, ERefInfoCode.ERI_I_DetailLine
                    'Field not exported!
                Case Else
                    ' A column code not listed above is rejected. The error names the field
                    ' through its message and is recorded on the global export error object.
                    GGlobal.GGEXPI.Error.InitWithString(GGlobal.MMsg.GetGlobalErrMessage(ERunGlobalErrMsg.ERGEMFieldNotValid, True), GBasic.GDeclaration.EErrorLevel.ENone, "GWTStandard", "MakeQueryMileHisto", GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDRefInfo, Col.RefInfo_Code))
                    ' The caller gets False and must not use req, which stops at the column that
                    ' failed.
                    MakeQueryMileHisto = False
                    Exit Function
            End Select

            ' The alias number is the column's position in ColExpList, not its position in the
            ' select. For example, a fixed text first and a client name second give ", C.Name as
            ' Col2".
            If GGlobal.MRefInfo.IsDBRefInfo(Col.RefInfo_Code) Then
                req = req & " as Col" & CStr(currentline)
            End If
        Next

        '----Tables----
        req = req & " FROM MileHisto as MH"
        'condition
        If withClient = True Then
            ' Tables are listed comma-separated, so each is an implicit join whose link conditions
            ' are added in the WHERE clause below.
            req = req & ", Client as C"
        End If

        ' Member is added independently of Client; its join only uses MH columns.
        If withMember = True Then
            req = req & ", Member as M"
        End If

        ' Family's join condition uses M.Family_Code, so it relies on Member being in the FROM
        ' list too, as the flag pairing ensures.
        If withWithFamily = True Then
            req = req & ", Family as F"
        End If

        ' The same BadgeHisto table appears under two aliases when a linked card is selected.
        If withBadgeHisto = True Then
            req = req & ", BadgeHisto as BH"
        End If
        ' Added only for the linked-card column.
        If withWithBadgeHisto2 Then
            req = req & ", BadgeHisto as BH2"
        End If

        '----Conditions---- 
        req = req & " WHERE MH.CompanyCode" & Line.CompanyCode.VBtoSQLEgal()

        ' Client rows are matched on both company code and client code of the mile row. Without
        ' these conditions every mile row would pair with every client.
        If withClient = True Then
            req = req & " AND C.CompanyCode=MH.CompanyCode"
            req = req & " AND C.Code=MH.ClientCode"
        End If


        ' Member is matched to the mile row's client, so the family head and family code come from
        ' that client's membership.
        If withMember = True Then
            req = req & " AND M.CompanyCode=MH.CompanyCode"
            req = req & " AND M.Client_Code=MH.ClientCode"
        End If

        ' Family is keyed by company and by the code held on the member row, not by anything on
        ' MileHisto directly.
        If withWithFamily = True Then
            req = req & " AND F.CompanyCode=MH.CompanyCode"
            req = req & " AND F.Code=M.Family_Code"
        End If

        ' Each mile row is joined to every badge-history row of its client; a client with two
        ' badges yields two output rows per mile row.
        If withBadgeHisto = True Then
            req = req & " AND BH.CompanyCode=MH.CompanyCode"
            req = req & " AND BH.Client_Code=MH.ClientCode"
        End If

        ' BH2 rows are those whose miles owner is the company and client of the BH row, so BH's
        ' conditions above must already be in the WHERE clause.
        If withWithBadgeHisto2 = True Then
            req = req & " AND BH2.MilesOwner_CompanyCode=BH.CompanyCode"
            req = req & " AND BH2.MilesOwner_Code=BH.Client_Code"
        End If

        ' Date Selection
        Select Case WorkingDate

            ' Both bounds are inclusive, and StartDate and EndDate are not parameters of this
            ' method. They are converted to SQL date literals for GGC.BaseType.
            Case EWorkingDate.EWDOperationDate
                req = req & " AND MH.OperationDate>=" & StartDate.DateTimeVBtoSQL(GGC.BaseType)
                req = req & " AND MH.OperationDate<=" & EndDate.DateTimeVBtoSQL(GGC.BaseType)
            ' Any other working-date type adds no date filter, so the query covers every operation
            ' date.
            Case Else
        End Select

        ' Client Limit
        req = req & Limit.MakeQueryLimitWithNull(ERefCriteria.ERCClientType, "C.ClientType")    'ERCClientType
        ' Each Limit call returns the condition text for one criterion against the given column,
        ' which is then appended to the WHERE clause. The client conditions use the WithNull
        ' variant, while the card, contract and family conditions do not.
        req = req & Limit.MakeQueryLimitWithNull(ERefCriteria.ERCClientExternalRef, "C.CExternalRef")    'ERCClientExternalRef
        ' Refers to BH, which the first loop joined whenever this criterion is present.
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCClientCardType, "BH.CardType")    'ERCClientCardType
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCLoyaltyContract, "BH.ContractCode")    'ERCLoyaltyContract

        'Family Limit (change CClient_FamilyCode for Family_Code))
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCFamilyCode, "M.Family_Code")    'ERCFamilyCode
        ' Success is reported only after the date range and all limits have been appended to req.
        MakeQueryMileHisto = True
    End Function


End Class
