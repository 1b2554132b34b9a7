' Integrates pending DTA orders into the sale system by turning each order into sales on a cash
' desk shift, then stamping the order with the accounting date. Generate loads the configuration,
' gathers order references with one of the two GetInternalRefOfDTASale overloads, and walks them
' in query order. Each time the partner, contract, contact or ticket seller changes, it calls
' GetCashStateCodes and GetContractCustomer again and switches the open shift when the cash desk,
' model or user changes. A failed order is rolled back and the loop moves on. A failed lookup,
' shift call or rollback ends the run with False.
Imports GBasic.GDeclaration
Imports GData.GDeclaration
Imports GdtaSale.GDeclaration
Imports GSale.GDeclaration
Imports DallaBex.GDeclaration
Imports GSDControl.GDeclaration
Imports GDta.GDeclaration
Imports SelraLia
Imports DallaBex
Imports GData
Imports GDta
Imports GSDControl
Imports GCard

Partial Public Class GSaleGenerator

    ''' <summary>
    ''' Returns True only if every step succeeded and no order needed a rollback. With no
    ''' PartnerContract, every pending order of CompanyCode is taken; with one, only that partner
    ''' and contract. Errors are reported through [Error], the history log, trace and ErrorEvent
    ''' before returning False.
    ''' </summary>
    Public Function Generate(ByVal AccountingDate As GBasic.GBDate, Optional ByVal PartnerContract As GPartnerContract = Nothing) As Boolean
        ' Filled by GetInternalRefOfDTASale with the InternalRef of each order to integrate, in
        ' the order they will be processed.
        Dim IRCol As New GBasic.GCollectionGBString ' Col des Ref Internes
        Dim ret As Boolean
        Dim number As Integer
        ' Reloaded from the database for each reference; the same instance is later updated or
        ' rolled back.
        Dim CashState As IntegrationOrder
        ' The State* codes, LastContact* and BufferWalletSellerID hold the keys of the previous
        ' order, so cash desk codes and customer data are only looked up again when one of those
        ' keys changes.
        Dim StateCompanyCode As New GBasic.GBString
        Dim StatePartnerCode As New GBasic.GBString
        Dim StateContractCode As New GBasic.GBString
        Dim CashDeskCode As New GBasic.GBString
        Dim CashDeskModelCode As New GBasic.GBString
        Dim UserCode As New GBasic.GBString
        ' False until the first shift has been opened or attached. It decides whether a shift must
        ' be stopped before switching desks and again after the loop.
        Dim CashStateExistAtStart As Boolean
        Dim CurrentCashDeskCode As New GBasic.GBString
        Dim CurrentCashDeskModelCode As New GBasic.GBString
        Dim CurrentUserCode As New GBasic.GBString
        Dim ContractCustomerCode As GBasic.GBString
        Dim B2BCompany As GBasic.GBString
        Dim OnCredit As Boolean
        ' Running counters handed to AddSalesOfDTAOrder. The Previous* copies let an order's
        ' effect on them be undone when that order fails.
        Dim NextSOptionsR As Integer
        Dim NextSOptionsF As Integer
        Dim NextSCardNbr As Integer
        Dim PreviousSCardNbr As Integer
        Dim PreviousSOptionsR As Integer
        Dim PreviousSOptionsF As Integer
        Dim CurrentClient As GClient = Nothing
        Dim WalletComment As GBasic.GBString
        Dim BufferWalletSellerID As New GBasic.GBString
        Dim Counter As Integer = 0
        Dim Message As String = ""
        ' Set to False when an order is rolled back. The loop keeps going, but the final result
        ' becomes False.
        Dim DoNextCashstate As Boolean
        DoNextCashstate = True
        Dim LastContactCompanyCode As String = ""
        Dim LastContactID As String = ""
        ' DTAConfig must be loaded first: the reference queries read SaleTimeLimit from it, and
        ' the B2C payment-type check reads its payment-type codes.
        ret = GGDta.GetConfig(Me.CompanyCode, Me.DTAConfig)
        If Not ret Then
            Call [Error].Init()
            [Error].Class = Me.GetType.Name
            [Error].Method = System.Reflection.MethodBase.GetCurrentMethod.Name
            [Error].Info = Me.CompanyCode.Value
            [Error].message.Message = MMessage.FindMessage(1, 14)
            [Error].Level = GBasic.GDeclaration.EErrorLevel.Fatal
            trace.Print(TraceLevel.Error, [Error].message.Message)
            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 14), True)
            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 26), True)
            RaiseEvent ErrorEvent([Error])
            Generate = False
            Exit Function
        End If
        ' The partner-contract overload sorts only by InsertDate, since partner and contract are
        ' fixed. The company overload sorts by partner and contract first, so orders sharing a
        ' cash desk come one after another.
        If PartnerContract IsNot Nothing Then
            ret = Me.GetInternalRefOfDTASale(IRCol, PartnerContract)
            trace.Print(TraceLevel.Info, "============================================================")
            trace.Print(TraceLevel.Info, "Integration of partner : " & PartnerContract.Partner_Code.Value & ", contract : " & PartnerContract.Contract_Code.Value)
        Else
            ret = Me.GetInternalRefOfDTASale(IRCol, Me.CompanyCode)
        End If
        If Not ret Then
            Return False
        End If
        ' This is re-read on every call. The loop below restores it from this value before each
        ' order.
        Dim CompanyMilesRight As Boolean = TestCompanyRight("SEPLoyaltyMilesCard")
        ' Member flag read by the sale-building code; it may be turned off per order further down.
        MilesLoyaltyAllowed = CompanyMilesRight
        CurrentPartner = New GPartner()
        ' Emptied keys ensure the first order always counts as a change, so codes and the shift
        ' are resolved before any sale is added.
        StateCompanyCode.Value = ""
        StatePartnerCode.Value = ""
        StateContractCode.Value = ""
        CurrentCashDeskCode.Value = ""
        CurrentCashDeskModelCode.Value = ""
        CurrentUserCode.Value = ""
        CashStateExistAtStart = False
        NextSOptionsR = 0
        NextSOptionsF = 0
        NextSCardNbr = 0
        BufferWalletSellerID.Value = ""
        ' With no references, only a message is emitted. ret keeps the True from the query, so the
        ' method returns True.
        If IRCol.Count > 0 Then
            Message = GGLobal.MMessage.FindMessage(1, 9) + " " + CStr(IRCol.Count)
            GGLobal.HistoryLog.Log(Message, True)
            RaiseEvent messageevent(Message)
            trace.Print(TraceLevel.Info, Message)

            For Each oInternalRef As GBasic.GBString In IRCol
                ' Progress is raised before Counter is incremented, so the first event reports 0
                ' of Count.
                RaiseEvent ProgressEvent(IRCol.Count, Counter)
                Counter = Counter + 1
                CashState = New IntegrationOrder()
                ' A reference that can no longer be loaded stops the whole run; earlier orders
                ' stay integrated.
                ret = CashState.Find(oInternalRef)
                If Not ret Then
                    [Error].message.Message = GGLobal.MMessage.FindMessage(1, 1)
                    [Error].Class = Me.GetType.Name
                    [Error].Method = System.Reflection.MethodBase.GetCurrentMethod.Name
                    [Error].Info = CompanyCode.Value & " " & oInternalRef.Value
                    [Error].Level = GBasic.GDeclaration.EErrorLevel.Fatal
                    trace.Print(TraceLevel.Error, [Error].message.Message)
                    GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 1) & " ref: (" & oInternalRef.Value & ")", True)

                    GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 26), True)
                    RaiseEvent ErrorEvent([Error])
                    Return False
                End If
                ' Logs a line whenever the contract differs from the previous order's, which
                ' happens once per contract block given the query ordering.
                If CashState.Contract_Code.Value <> StateContractCode.Value Then
                    GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 29) & " " & CashState.Contract_Code.Value, True)
                End If
                ' Keys are re-resolved when any of the six differ from the previous order.
                ' Example: orders (P1,C1,contact X), (P1,C1,contact X), (P1,C2,contact X) resolve
                ' codes on the first and third only; the second reuses the earlier cash desk codes
                ' and contract customer values.
                If CashState.Partner_Code.Value <> StatePartnerCode.Value Or CashState.Contract_Code.Value <> StateContractCode.Value Or CashState.Partner_CompanyCode.Value <> StateCompanyCode.Value Or BufferWalletSellerID.Value <> CashState.TicketSellerID.Value Or CashState.Contact_CompanyCode.Value <> LastContactCompanyCode Or CashState.Contact_ContactID.Value <> LastContactID Then
                    LastContactCompanyCode = CashState.Contact_CompanyCode.Value
                    LastContactID = CashState.Contact_ContactID.Value
                    StatePartnerCode.Value = CashState.Partner_Code.Value
                    StateContractCode.Value = CashState.Contract_Code.Value
                    StateCompanyCode.Value = CashState.Partner_CompanyCode.Value
                    BufferWalletSellerID.Value = CashState.TicketSellerID.Value
                    ' Cash desk and user codes come from the partner, and the model code from the
                    ' contract. A missing partner or contract aborts the run.
                    ret = Me.GetCashStateCodes(CashState, CashDeskCode, CashDeskModelCode, UserCode)
                    If Not ret Then
                        Return False
                    End If
                    ' ContractCustomerCode, B2BCompany and OnCredit are only reset here, so orders
                    ' that do not trigger a re-resolution reuse the previous order's values.
                    ContractCustomerCode = New GBasic.GBString
                    B2BCompany = New GBasic.GBString
                    OnCredit = False
                    Me.GetContractCustomer(CashState, ContractCustomerCode, B2BCompany, OnCredit)

                    ' A plain B2C sale, with no contract customer and no credit, needs the
                    ' configured B2C payment type to exist. It is only checked for existence here,
                    ' and a missing one aborts the run.
                    If ContractCustomerCode.Value = "" AndAlso OnCredit = False Then
                        Dim PaymentType As GPaymentType
                        PaymentType = GData.GDataProxy.GetPaymentType(New GBasic.GCodeAndCompany(DTAConfig.B2CPaymentTypeCode.Value, DTAConfig.B2CPaymentTypeCompanyCode.Value))

                        If PaymentType Is Nothing Then
                            [Error].message.Message = GGLobal.MMessage.FindMessage(1, 13) & " " & CashState.Contract_Code.Value
                            [Error].Class = Me.GetType.Name
                            [Error].Method = System.Reflection.MethodBase.GetCurrentMethod.Name
                            [Error].Info = CompanyCode.Value & " " & CashState.Contract_Code.Value
                            [Error].Level = GBasic.GDeclaration.EErrorLevel.Fatal
                            trace.Print(TraceLevel.Error, [Error].message.Message)
                            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 13) & " (" & DTAConfig.B2CPaymentTypeCode.Value & ")", True)
                            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 26), True)
                            RaiseEvent ErrorEvent([Error])
                            Return False
                        End If
                    End If
                    ' The shift is switched only when the desk, model or user actually differs.
                    ' Two contracts sharing one desk and user keep the same shift.
                    If CurrentCashDeskCode.Value <> CashDeskCode.Value Or CurrentCashDeskModelCode.Value <> CashDeskModelCode.Value Or CurrentUserCode.Value <> UserCode.Value Then
                        CurrentCashDeskCode.Value = CashDeskCode.Value
                        CurrentCashDeskModelCode.Value = CashDeskModelCode.Value
                        CurrentUserCode.Value = UserCode.Value
                        ' Closes the previously opened shift with the accounting date before
                        ' moving to another desk. On the first switch nothing is stopped.
                        If CashStateExistAtStart Then
                            ret = GSaleGSLGlobal_definst.GSL.StopCashDesk(AccountingDate, True)
                        End If

                        ' When StopCashDesk was not called, ret still holds the True from
                        ' GetCashStateCodes, so this check passes.
                        If Not ret Then
                            GGLobal.HistoryLog.Log([Error].message.Message, True)
                            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 26), True)
                            trace.Print(TraceLevel.Error, [Error].message.Message)
                            RaiseEvent ErrorEvent([Error])
                            Return False

                        End If

                        CashStateExistAtStart = True
                        ' Attaches to an existing open shift for this company, user, model and
                        ' desk if there is one. Otherwise a new shift is created and given its
                        ' first operation.
                        ret = GSaleGSLGlobal_definst.GSL.GetCurrentSCashState(CompanyCode, UserCode, CashDeskModelCode, CashDeskCode)
                        If Not ret Then
                            Message = CompanyCode.Value & "-" & CashDeskCode.Value & "-" & CashDeskModelCode.Value & "-" & UserCode.Value
                            RaiseEvent StartCashStateEvent(Message)
                            trace.Print(TraceLevel.Info, "Shift init : " & Message)
                            GGLobal.HistoryLog.Log("", True)
                            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 27) & " " & Message, True)
                            ret = GSaleGSLGlobal_definst.GSL.CreateCurrentSCashState(CompanyCode, UserCode, CashDeskModelCode, CashDeskCode)
                            If Not ret Then
                                GGLobal.HistoryLog.Log([Error].message.Message, True)
                                trace.Print(TraceLevel.Error, [Error].message.Message)
                                RaiseEvent ErrorEvent([Error])
                                Return False
                            End If

                            ' Opening record of a new shift: InternalRef and TransactionCode 1,
                            ' operation type _1stStartShift, blank codes and a zero amount, linked
                            ' to the shift that was just created.
                            Dim oSOperation As GSale.GSOperation
                            oSOperation = New GSale.GSOperation
                            oSOperation.SCashState_InternalRef.Value = GSaleGSLGlobal_definst.GSL.SCashState.InternalRef.Value
                            oSOperation.InternalRef = 1
                            oSOperation.TransactionCode = 1
                            oSOperation.OperationType = GSale.GDeclaration.EOperation._1stStartShift
                            oSOperation.TicketCompanyCode.Value = ""
                            oSOperation.PaymentTypeCode.Value = ""
                            oSOperation.Label.Value = ""
                            oSOperation.ContractCustomerCode.Value = ""
                            oSOperation.Voucher.Value = ""
                            oSOperation.Amount.Value = 0
                            oSOperation.Amountlabel.Value = ""
                            oSOperation.ClientCompanyCode.Value = ""
                            oSOperation.ClientCode.Value = ""
                            oSOperation.MakeTransactionLabel()
                            ret = GSaleGSLGlobal_definst.GSL.AddNewUpdateSOperation(oSOperation, 1)
                            If Not ret Then
                                GGLobal.HistoryLog.Log([Error].message.Message, True)
                                trace.Print(TraceLevel.Error, [Error].message.Message)
                                RaiseEvent ErrorEvent([Error])
                                Return False
                            End If
                        End If
                    End If
                End If
                ' The contact is loaded for every order, not only on key changes. A missing
                ' contact aborts the run; its ConfirmationNumber goes in [Error].Info and its
                ' contact ID in the log.
                Dim Contact As GContact
                Contact = GContact.GetContact(CashState.Contact_CompanyCode, CashState.Contact_ContactID)
                If Contact IsNot Nothing Then
                    ' Only a B2C contact yields a client, built as of the order date. Any other
                    ' contact type leaves CurrentClient as Nothing, so no stale client from an
                    ' earlier order is passed on.
                    If TypeOf (Contact) Is GB2CContact Then
                        ret = GPersonToClient.person2Client(CType(Contact, GB2CContact), CurrentClient, CashState.OrderDate)
                        If Not ret Then
                            [Error].message.Message = GGLobal.MMessage.FindMessage(1, 16)
                            [Error].Class = Me.GetType.Name
                            [Error].Method = System.Reflection.MethodBase.GetCurrentMethod.Name
                            [Error].Info = "Flexible : " & CType(Contact, GB2CContact).ClientCode.Value & " | DTA: " & Contact.ContactID.Value
                            [Error].Level = GBasic.GDeclaration.EErrorLevel.Fatal
                            trace.Print(TraceLevel.Error, [Error].message.Message)
                            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 16) & " (" & [Error].Info & ")", True)
                            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 26), True)
                            RaiseEvent ErrorEvent([Error])
                            Return False
                        End If
                    Else
                        CurrentClient = Nothing
                    End If
                Else
                    [Error].message.Message = GGLobal.MMessage.FindMessage(1, 15)
                    [Error].Class = Me.GetType.Name
                    [Error].Method = System.Reflection.MethodBase.GetCurrentMethod.Name
                    [Error].Info = CashState.ConfirmationNumber.Value
                    [Error].Level = GBasic.GDeclaration.EErrorLevel.Fatal
                    GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 15) & " (" & CashState.Contact_ContactID.Value & ")", True)
                    GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 26), True)
                    trace.Print(TraceLevel.Error, [Error].message.Message)
                    RaiseEvent ErrorEvent([Error])
                    Return False
                End If

                ' Refreshes the member partner for the sale-building code. The Find result in ret
                ' is overwritten by AddSalesOfDTAOrder before it is read.
                CurrentPartner = New GPartner()
                ret = CurrentPartner.Find(CashState.Partner_CompanyCode, CashState.Partner_Code)

                ' Snapshots the counters before this order changes them, so a failed order can put
                ' them back.
                PreviousSOptionsR = NextSOptionsR
                PreviousSOptionsF = NextSOptionsF
                PreviousSCardNbr = NextSCardNbr
                WalletComment = New GBasic.GBString
                ' The wallet comment is the voucher number when the order has one, otherwise the
                ' confirmation number.
                WalletComment.Value = CashState.ConfirmationNumber.Value
                If CashState.VoucherNumber.Value <> "" Then
                    WalletComment.Value = CashState.VoucherNumber.Value
                End If

                ' Restores the company right for each order, because the check below may have
                ' turned it off for a previous desk.
                MilesLoyaltyAllowed = CompanyMilesRight
                If MilesLoyaltyAllowed Then
                    Dim WebLoginsHasLoyalty As List(Of DallaBex.GWebLogin)
                    ' Miles loyalty is turned off for this order if any web login on its cash desk
                    ' has MilesManagement set. A null or empty list keeps the company setting.
                    WebLoginsHasLoyalty = New DallaBex.GWebLogin().GetWebLoginByCashDesk(CompanyCode.Value, CashDeskCode.Value)

                    If WebLoginsHasLoyalty IsNot Nothing AndAlso WebLoginsHasLoyalty.Count > 0 Then
                        For Each oWebLogin As GWebLogin In WebLoginsHasLoyalty
                            If oWebLogin.MilesManagement.Value Then
                                MilesLoyaltyAllowed = False
                            End If
                        Next
                    End If
                End If

                ' Builds the sales for this order on the current shift, using the customer,
                ' client, counters and comment prepared above.
                ret = Me.AddSalesOfDTAOrder(CashState, ContractCustomerCode, B2BCompany, OnCredit, CurrentClient, NextSOptionsR, NextSOptionsF, WalletComment, _
                CashDeskCode, CashDeskModelCode, UserCode)

                If ret Then
                    ' Setting AccountingDate marks the order as integrated. The reference queries
                    ' only select orders whose AccountingDate is null, so a later run skips it.
                    CashState.AccountingDate.Value = AccountingDate.Value
                    ret = CashState.Update()
                End If
                If ret Then
                    number = number + 1
                Else
                    ' A failed order has its counters restored and its sales rolled back, and the
                    ' loop moves on to the next order. Only a failed rollback stops the run at
                    ' once.
                    DoNextCashstate = False
                    NextSOptionsR = PreviousSOptionsR
                    NextSOptionsF = PreviousSOptionsF
                    NextSCardNbr = PreviousSCardNbr
                    If RollBackSales(CashState) = False Then
                        [Error].Class = Me.GetType.Name
                        [Error].Method = System.Reflection.MethodBase.GetCurrentMethod.Name
                        [Error].Info = CompanyCode.Value & " " & UserCode.Value & " " & CashDeskCode.Value & " " & CashDeskModelCode.Value & " " & _
                    CashState.ConfirmationNumber.Value
                        [Error].message.Message = GGLobal.MMessage.FindMessage(1, 2)
                        [Error].Level = GBasic.GDeclaration.EErrorLevel.Fatal
                        trace.Print(TraceLevel.Error, [Error].message.Message)
                        GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 2) & " (" & CashState.ConfirmationNumber.Value & ")", True)
                        GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 26), True)

                        RaiseEvent errorEvent([Error])
                        Return False
                    End If
                End If
            Next
            ' Closes the last open shift. Its result becomes ret, which feeds the return value.
            If CashStateExistAtStart Then
                ret = GSaleGSLGlobal_definst.GSL.StopCashDesk(AccountingDate, True)
            End If
            ' Releases the current shift whether or not one was stopped above.
            GSaleGSLGlobal_definst.GSL.DisconnectSCashState()

            GGLobal.HistoryLog.Log(" ", True)

            ' Lists in the history log the per-B2B order summaries gathered while sales were
            ' added.
            If Me.B2B_OrdersSummary.Count > 0 Then
                GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 31), True)
                For Each oIntegrationB2B As IntegrationB2B In Me.B2B_OrdersSummary.Values
                    GGLobal.HistoryLog.Log(oIntegrationB2B.ToString(), True)
                Next
                GGLobal.HistoryLog.Log(" ", True)
            End If

            ' Reports the orders integrated, which counts only orders whose sales and update both
            ' succeeded, then the final NextSOptionsR and NextSCardNbr values.
            Message = GGLobal.MMessage.FindMessage(1, 10) & " " & CStr(number)
            GGLobal.HistoryLog.Log(Message, True)
            RaiseEvent MessageEvent(Message)
            trace.Print(TraceLevel.Info, Message)

            Message = GGLobal.MMessage.FindMessage(1, 11) & " " & CStr(NextSOptionsR)
            GGLobal.HistoryLog.Log(Message, True)
            RaiseEvent MessageEvent(Message)
            trace.Print(TraceLevel.Info, Message)

            Message = GGLobal.MMessage.FindMessage(1, 19) & " " & CStr(NextSCardNbr)
            GGLobal.HistoryLog.Log(Message, True)
            RaiseEvent MessageEvent(Message)
            trace.Print(TraceLevel.Info, Message)

            ' Called after the summary messages, once all orders of the run have been processed.
            DallaBexGGCGlobal_definst.GGC.CompactOrderOfDTA(CompanyCode)
        Else
            Message = GGLobal.MMessage.FindMessage(1, 8)
            GGLobal.HistoryLog.Log(Message, True)
            RaiseEvent MessageEvent(Message)
            trace.Print(TraceLevel.Info, Message)
        End If

        ' True only if the last ret is True and no order was rolled back. After the loop, ret
        ' comes from the final StopCashDesk when a shift was open.
        Generate = ret And DoNextCashstate
    End Function

    ' Recherche des InternalRef de toutes les ventes DTA à intégrer
    Private Function GetInternalRefOfDTASale(ByRef IRCol As GBasic.GCollectionGBString, ByVal Company As GBasic.GBString) As Boolean
        ' Company-wide selection: pending orders of Company, ordered by partner, contract and
        ' insertion time so that orders sharing a cash desk are grouped together.
        Dim rs As GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim ret As Boolean
        Dim bKey As GBasic.GBString
        Dim dateActualize As New GBasic.GBDate()
        dateActualize.SetDateNull()
        ' Without TakeAll, a run handles at most 1000 orders. The rest stay pending, since their
        ' AccountingDate remains null.
        If Me.TakeAll Then
            SQLQuery = "SELECT InternalRef FROM [Order] O"
        Else
            SQLQuery = "SELECT TOP 1000 InternalRef FROM [Order] O"

        End If

        ' A null AccountingDate is what marks an order as not yet integrated; Generate sets it on
        ' success.
        SQLQuery = SQLQuery & " WHERE AccountingDate=" & dateActualize.DateVBtoSQL(GGDta.BaseType)
        ' VBtoSQLEgal supplies the comparison and value that follow the column name.
        SQLQuery = SQLQuery & " AND Contract_CompanyCode" & Company.VBtoSQLEgal

        ' With a SaleTimeLimit configured, only orders inserted before the limit computed by
        ' GetSaleTimeLimit are taken; without one, insertion time does not filter.
        If Not Me.DTAConfig.SaleTimeLimit.DateTimeIsNull() Then
            SQLQuery = SQLQuery & " AND InsertDate <" & GetSaleTimeLimit(Me.DTAConfig.SaleTimeLimit).DateTimeVBtoSQL(GGDta.BaseType)
        End If

        ' Orders carrying a WAITING_QUEUE attribute are excluded until that attribute is gone.
        SQLQuery = SQLQuery & " AND NOT EXISTS (SELECT Order_InternalRef FROM  OrderAttribute WHERE OrderAttribute.AKey = 'WAITING_QUEUE'"
        SQLQuery = SQLQuery & " AND O.InternalRef = OrderAttribute.Order_InternalRef)"

        SQLQuery = SQLQuery & " ORDER BY Partner_CompanyCode,Partner_Code,Contract_Code,InsertDate"
        ' On success each InternalRef is appended to IRCol in the order the rows are read. On
        ' failure the full query text is written to the history log.
        ret = GGDta.ExecuteQueryWithResultNoNbr(SQLQuery, rs)
        If ret Then
            While Not rs.EOF
                bKey = New GBasic.GBString
                Call bKey.SQLToVB(rs.rdoColumns("InternalRef").Value)
                Call IRCol.Add(bKey)
                Call rs.MoveNext()
            End While
            rs.Close()
        Else
            [Error].Class = Me.GetType.Name
            [Error].Method = System.Reflection.MethodBase.GetCurrentMethod.Name
            [Error].Info = Company.Value
            [Error].message.Message = GGLobal.MMessage.FindMessage(1, 3)
            [Error].Level = GBasic.GDeclaration.EErrorLevel.Fatal
            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 3) & " [" & SQLQuery & "]", True)
            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 26), True)
            trace.Print(TraceLevel.Error, [Error].message.Message)
            RaiseEvent errorEvent([Error])
        End If
        GetInternalRefOfDTASale = ret
    End Function

    ' Recherche des InternalRef de toutes les ventes DTA à intégrer
    Private Function GetInternalRefOfDTASale(ByRef IRCol As GBasic.GCollectionGBString, ByVal PartnerContract As GPartnerContract) As Boolean
        ' Partner-contract selection: same filters as the company overload, plus equality on the
        ' contract company and code and the partner company and code.
        Dim rs As GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim ret As Boolean
        Dim bKey As GBasic.GBString

        Dim dateActualize As New GBasic.GBDate()
        dateActualize.SetDateNull()

        ' The same 1000-order cap applies when TakeAll is off.
        If Me.TakeAll Then
            SQLQuery = "SELECT InternalRef FROM [Order] O"
        Else
            SQLQuery = "SELECT TOP 1000 InternalRef FROM [Order] O"
        End If

        SQLQuery = SQLQuery & " WHERE AccountingDate=" & dateActualize.DateVBtoSQL(GGDta.BaseType)
        SQLQuery = SQLQuery & " AND Contract_CompanyCode" & PartnerContract.Contract_CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Contract_Code" & PartnerContract.Contract_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Partner_CompanyCode" & PartnerContract.Partner_CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Partner_Code" & PartnerContract.Partner_Code.VBtoSQLEgal

        If Not Me.DTAConfig.SaleTimeLimit.DateTimeIsNull() Then
            SQLQuery = SQLQuery & " AND InsertDate <" & GetSaleTimeLimit(Me.DTAConfig.SaleTimeLimit).DateTimeVBtoSQL(GGDta.BaseType)
        End If

        SQLQuery = SQLQuery & " AND NOT EXISTS (SELECT Order_InternalRef FROM  OrderAttribute WHERE OrderAttribute.AKey = 'WAITING_QUEUE'"
        SQLQuery = SQLQuery & " AND O.InternalRef = OrderAttribute.Order_InternalRef)"

        ' Partner and contract are fixed here, so insertion time alone sets the processing order.
        SQLQuery = SQLQuery & " ORDER BY InsertDate"
        ret = GGDta.ExecuteQueryWithResultNoNbr(SQLQuery, rs)
        ' Rows are appended to IRCol, which Generate passes in empty and then walks in this order.
        If ret Then
            While Not rs.EOF
                bKey = New GBasic.GBString
                Call bKey.SQLToVB(rs.rdoColumns("InternalRef").Value)
                Call IRCol.Add(bKey)
                Call rs.MoveNext()
            End While
            rs.Close()
        Else
            [Error].Class = Me.GetType.Name
            [Error].Method = System.Reflection.MethodBase.GetCurrentMethod.Name
            [Error].Info = PartnerContract.Partner_Code.Value & " " & PartnerContract.Contract_Code.Value
            [Error].message.Message = GGLobal.MMessage.FindMessage(1, 3)
            [Error].Level = GBasic.GDeclaration.EErrorLevel.Fatal
            trace.Print(TraceLevel.Error, [Error].message.Message)
            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 3) & " [" & SQLQuery & "]", True)
            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 26), True)
            RaiseEvent errorEvent([Error])
        End If
        GetInternalRefOfDTASale = ret
    End Function

    ' Récupère un jeu de code pour aller ouvrir une caisse
    Private Function GetCashStateCodes(ByVal ST As IntegrationOrder, ByRef CashDeskCode As GBasic.GBString, ByRef CashDeskModelCode As GBasic.GBString, ByRef UserCode As GBasic.GBString) As Boolean
        Dim ret As Boolean
        ' This local CurrentPartner is separate from the member of the same name that Generate
        ' sets.
        Dim CurrentPartner As GPartner
        Dim CurrentContract As GDta.GContract
        CurrentPartner = New GPartner()
        CurrentContract = New GDta.GContract()
        ' The partner supplies the cash desk code and the user code. If the partner is not found,
        ' neither output is changed and the method returns False.
        ret = CurrentPartner.Find(ST.Partner_CompanyCode, ST.Partner_Code)
        If ret Then
            CashDeskCode.Value = CurrentPartner.CashDeskCode.Value
            UserCode.Value = CurrentPartner.UserCode.Value
        Else
            '	BAL Erreur 4 (00000004)
            [Error].Class = Me.GetType.Name
            [Error].Method = System.Reflection.MethodBase.GetCurrentMethod.Name
            [Error].Info = ST.Partner_CompanyCode.Value & " " & ST.Partner_Code.Value
            [Error].message.Message = GGLobal.MMessage.FindMessage(1, 4)
            [Error].Level = GBasic.GDeclaration.EErrorLevel.Fatal
            trace.Print(TraceLevel.Error, [Error].message.Message)
            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 4) & " (" & ST.Partner_Code.Value & ")", True)
            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 26), True)
            RaiseEvent ErrorEvent([Error])
            GetCashStateCodes = False
            Exit Function
        End If
        ' The contract supplies the cash desk model code. If it is missing, the desk and user
        ' codes are already written but False is returned, and Generate stops.
        ret = CurrentContract.Find(ST.Contract_CompanyCode, ST.Contract_Code)
        If ret Then
            CashDeskModelCode.Value = CurrentContract.CashDeskModelCode.Value
        Else
            [Error].Class = Me.GetType.Name
            [Error].Method = System.Reflection.MethodBase.GetCurrentMethod.Name
            [Error].Info = ST.Contract_CompanyCode.Value & " " & ST.Contract_Code.Value
            [Error].message.Message = GGLobal.MMessage.FindMessage(1, 5)
            [Error].Level = GBasic.GDeclaration.EErrorLevel.Fatal
            trace.Print(TraceLevel.Error, [Error].message.Message)
            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 5) & " (" & ST.Contract_Code.Value & ")", True)
            GGLobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 26), True)
            RaiseEvent ErrorEvent([Error])
            GetCashStateCodes = False
            Exit Function
        End If
        GetCashStateCodes = ret
    End Function

    ''' <summary>
    ''' Fills the contract customer, its company and the on-credit flag for an order. A B2B contact
    ''' decides on its own; every other case falls back to the partner wallet keyed by the ticket
    ''' seller.
    ''' </summary>
    Private Sub GetContractCustomer(ByVal ST As IntegrationOrder, _
                                    ByRef ContractCustomerCode As GBasic.GBString, _
                                    ByRef B2BCompany As GBasic.GBString, _
                                    ByRef OnCredit As Boolean)

        Dim oContact As GContact
        Dim oWallet As GPartnerB2B
        Dim oB2BContact As GB2BContact

        ' The contact may be missing or not B2B; both cases skip to the wallet lookup below.
        oContact = GDta.GContact.GetContact(ST.Contact_CompanyCode, ST.Contact_ContactID)

        oWallet = New GDta.GPartnerB2B

        If oContact IsNot Nothing AndAlso TypeOf (oContact) Is GB2BContact Then
            oB2BContact = CType(oContact, GB2BContact)

            ' When CheckB2B accepts the order, the contact's contract customer is used and
            ' OnCredit is whatever CheckB2B set.
            If Me.CheckB2B(ST, oB2BContact, OnCredit) Then
                ContractCustomerCode.Value = oB2BContact.ContractCustomer_Code.Value
                B2BCompany.Value = oB2BContact.ContractCustomer_CompanyCode.Value
            Else
                ' If CheckB2B refuses, the contact's contract customer is still used when it has
                ' one, with OnCredit taken from that customer's settings. Otherwise all three
                ' outputs are cleared.
                If oB2BContact.ContractCustomer_Code.Value <> "" Then
                    ContractCustomerCode.Value = oB2BContact.ContractCustomer_Code.Value
                    B2BCompany.Value = oB2BContact.ContractCustomer_CompanyCode.Value
                    GetOnCreditSetting(oB2BContact.ContractCustomer_CompanyCode, oB2BContact.ContractCustomer_Code, OnCredit)
                Else
                    ContractCustomerCode.Value = ""
                    B2BCompany.Value = ""
                    OnCredit = False
                End If
            End If
            ' A B2B contact never reaches the wallet lookup, even when it ends up with no contract
            ' customer.
            Return
        End If


        ' The wallet lookup uses the partner company, partner code and TicketSellerID. Generate
        ' also re-resolves when TicketSellerID changes, so each seller gets its own wallet.
        If oWallet.Find(ST.Partner_CompanyCode, ST.Partner_Code, ST.TicketSellerID) Then
            ContractCustomerCode.Value = oWallet.ContractCustomer_Code.Value
            B2BCompany.Value = oWallet.ContractCustomer_CompanyCode.Value
            GetOnCreditSetting(oWallet.ContractCustomer_CompanyCode, oWallet.ContractCustomer_Code, OnCredit)
        Else
            ' With no wallet, the order is treated as B2C, and Generate then checks that the
            ' configured B2C payment type exists.
            ContractCustomerCode.Value = ""
            B2BCompany.Value = ""
            OnCredit = False
        End If
    End Sub
End Class
