' Turns one integrated order and its ticket lines into sale operations, payment lines and
' transaction markers for the current cash state. AddSalesOfDTATransaction first finds or writes
' an opening waiting-service operation. It then walks the ticket lines once or twice, building one
' operation per line, inserting it through InsertAndUpdateGsale and attaching control numbers,
' loyalty credits and attribute more-infos to it. Next it writes the order-payment and payment
' lines, opens the next transaction with a new waiting-service operation, and reloads the opening
' one to store the transaction total and label. The internal reference and transaction code are
' counters kept in locals for the whole call, so each operation written after the opening one
' takes the next reference in turn.
Partial Public Class GSaleGenerator

#Region "Methods"
    ''' <summary>
    ''' Returns True when the order's operations were written and the opening operation was found
    ''' again. Most failing lookups or inserts log, raise ErrorEvent and return False at once, and
    ''' this method undoes none of the operations already written. Compte is raised by the number of
    ''' lines written in the normal pass. A contract customer's on-credit order with a non-zero
    ''' amount and no written line takes a different exit: OrderAmount is added to B2B_OrdersSummary
    ''' and the method returns before any payment is written.
    ''' </summary>
    Private Function AddSalesOfDTATransaction(ByVal ST As IntegrationOrder, _
                                              ByVal SICol As GBasic.GGenericCollection(Of IntegrationTicketOrder), _
                                              ByVal ContractCustomer As GBasic.GBString, ByVal ContractCustCompany As GBasic.GBString, _
                                              ByVal OnCredit As Boolean, _
                                              ByVal client As DallaBex.GClient, _
                                              ByRef Compte As Integer, _
                                              ByVal RefVoucher As GBasic.GBString, ByVal CashDeskCode As GBasic.GBString, ByVal TotalAmount As Double, ByVal OrderAmount As Double) As Boolean

        ' Status of the most recent step; each failure branch below tests it straight after the
        ' call that set it.
        Dim OK As Boolean

        Dim GSO As GSale.GSOperation
        Dim GSErr As GSale.GSError
        Dim SMI As GSale.GSSaleMoreInfo

        Dim Ticket As GData.GTicket
        Dim PG As GData.GPriceGroup
        Dim PublishedTicket As GDta.GPublishedTicket

        ' Receives the line amount converted out of the main currency when the line uses another
        ' currency.
        Dim NewAmount As New GBasic.GBDouble

        Dim Curr As New GData.GCurrency
        ' CurrentInternalRef is raised by one before each operation is written, so references
        ' within one call are consecutive. WaitingServiceInternalREF keeps the opening operation's
        ' reference so that operation can be reloaded and updated at the very end.
        Dim CurrentTransactionCode As Integer
        Dim CurrentInternalRef As Double
        Dim WaitingServiceInternalREF As Double
        ' Internal reference of the cash state; every operation written here carries it in
        ' SCashState_InternalRef.
        Dim CurrentCaissierLogIntRef As String
        Dim MainCurrency As Boolean
        Dim PT As New GData.GPaymentType

        Dim CurrClient As DallaBex.GClient = Nothing
        Dim ClientCode As String = ""

        ' Selects the cancel pass (True) or the normal pass (False) of the line loop; Compt counts
        ' the passes still to run.
        Dim Voucherisable As Boolean
        Dim Compt As Integer
        Dim CustPartner As New GDta.GPartner

        Dim CurrDate As New GBasic.GBDate
        Dim ChangedOrderItem As GBasic.GGenericCollection(Of GDta.GOrderItemAttribute) = Nothing
        Dim CancelItem As Integer
        Dim PConLabel As New GBasic.GBString
        Dim PConAmount As Double

        ' Control object for the current line; its Tickets list drives the control number and
        ' every per-ticket more-info below.
        Dim ValControl As ValControl = Nothing

        ' Counts lines written in the normal pass only; it is added to Compte and compared with
        ' SICol.Count after the loop.
        Dim numGSOtickets As Integer = 0
        Dim SMICol As Dictionary(Of String, String)
        Dim SMITICol As GBasic.GGenericCollection(Of GDta.GTicketItemAttribute)
        Dim MI As GData.GMoreInfo
        Dim OK1 As GBasic.GBBoolean
        Dim Presence As GBasic.GBBoolean
        Dim Modifiable As GBasic.GBBoolean
        Dim InfoClientCorrespondToMI As DallaBex.GDeclaration.EInfoClient
        Dim MilesHisto As DallaBex.GBadgeHisto
        Dim LMBadgeSMI As GSale.GSSaleMoreInfo
        Dim QtyLMBadgeSMI As GSale.GSSaleMoreInfo
        Dim createtickets As Boolean
        Dim oCreateAvoir As Boolean
        ' Maps a main order item ID to the internal reference of its operation, so option lines
        ' can set MainInternalRef to it.
        Dim OrderItemGSOIRCollection As New Dictionary(Of String, Double)

        Dim SMIPayment As GSale.GSPaymentMoreInfo
        Dim PaymentCol As Dictionary(Of String, IntegrationPayment)
        Dim textCash As String

        GSO = New GSale.GSOperation
        ' Cash state file name without folder and without anything from the first dot on, e.g.
        ' "CASH01.dat" becomes "CASH01". It is only passed as the first argument of
        ' CashStateEvent.
        textCash = GGlobal.GSaleGSLGlobal.GSL.SCashState.GetFileNameWithOutPath()
        If textCash.Contains(".") Then
            textCash = textCash.Remove(textCash.IndexOf("."))
        End If

        ' The last operation of the cash state supplies the starting counters. When there is none,
        ' an opening waiting-service operation is written first with reference 1 in transaction 1.
        OK = GGlobal.GSaleGSLGlobal.GSL.FindLastOperation(GSO)
        If Not OK Then

            ' All counters start at 1 and the new operation takes reference 1, so the first ticket
            ' line below gets reference 2.
            CurrentCaissierLogIntRef = GGlobal.GSaleGSLGlobal.GSL.SCashState.InternalRef.Value
            CurrentInternalRef = 1
            WaitingServiceInternalREF = 1
            CurrentTransactionCode = 1

            OK = True

            GSO = New GSale.GSOperation
            GSO.SCashState_InternalRef.Value = CurrentCaissierLogIntRef
            GSO.InternalRef = CurrentInternalRef
            GSO.TransactionCode = CurrentTransactionCode
            ' The opening operation is written blank with a zero amount; its amount, client,
            ' voucher and label are filled in when it is reloaded at the end of this method.
            GSO.OperationType = GSale.GDeclaration.EOperation.OTWaitingService

            GSO.TicketCompanyCode.Value = ""
            GSO.PaymentTypeCode.Value = ""
            GSO.Label.Value = ""
            GSO.ContractCustomerCode.Value = ""
            GSO.Voucher.Value = ""

            GSO.Amount.Value = 0
            GSO.Amountlabel.Value = ""

            ' The order's client, when given, is put on the opening operation straight away.
            If Not (client Is Nothing) Then
                GSO.ClientCompanyCode.Value = client.CompanyCode.Value
                GSO.ClientCode.Value = client.Code.Value
            End If

            GSO.MakeTransactionLabel()

            ' The opening operation is stored with AddNewUpdateSOperation directly, not through
            ' InsertAndUpdateGsale as the lines are.
            OK = GGlobal.GSaleGSLGlobal.GSL.AddNewUpdateSOperation(GSO)
            If Not OK Then
                ' Every failure path here follows the same pattern: trace the current global
                ' error, raise its level to Fatal, raise ErrorEvent, write it to the history log
                ' and return False.
                GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                RaiseEvent ErrorEvent(GGlobal.Error)

                GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                Return False
            End If

        Else

            CurrentInternalRef = GSO.InternalRef
            WaitingServiceInternalREF = GSO.InternalRef
            CurrentTransactionCode = GSO.TransactionCode
            CurrentCaissierLogIntRef = GSO.SCashState_InternalRef.Value

        End If

        If Not OK Then

            GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
            GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

            RaiseEvent ErrorEvent(GGlobal.Error)

            GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")

            Return False
        End If

        OK = CustPartner.Find(ST.Partner_CompanyCode, ST.Partner_Code)

        ' Only a contract customer can make the order voucherisable; without one the flag stays
        ' False and a single pass runs.
        If ContractCustomer.Value <> "" Then

            Voucherisable = Me.Voucherisable(ContractCustomer, ContractCustCompany)
        End If

        ' A voucherisable order runs the line loop twice: the first pass writes cancel-type
        ' operations, the second writes the normal ones.
        If Voucherisable Then
            Compt = 2
        Else
            Compt = 1
        End If

        CancelItem = 0

        ' Trace with Compt 2: pass one sets Voucherisable True and Compt 1; pass two sets
        ' Voucherisable False and Compt 0, which ends the loop. With Compt 1 only the normal pass
        ' runs.
        While Compt > 0

            Voucherisable = Compt > 1
            Compt = Compt - 1

            For Each SI As IntegrationTicketOrder In SICol
                ' Reset for every line and raised once after the line's operation is inserted, so
                ' after the loop it is 1 when SICol had any line and 0 when it was empty.
                CancelItem = 0

                If SI.MainOrderItemID.Value = "0" Then
                    PConAmount = 0
                End If

                Dim sContactKey As String
                Dim GContact As GDta.GContact = Nothing
                ' The ticket contact takes the place of the order item contact only when it is set
                ' and differs from it; sContactKey keeps the id actually used so a not-found log
                ' can name it.
                If Not String.IsNullOrEmpty(SI.TContact_Id.Value) AndAlso SI.TContact_Id.Value <> SI.Contact_ContactID.Value Then
                    sContactKey = SI.TContact_Id.Value
                    GContact = GDta.GContact.GetContact(SI.TContact_CompanyCode, SI.TContact_Id)
                Else
                    sContactKey = SI.Contact_ContactID.Value
                    GContact = GDta.GContact.GetContact(SI.Contact_CompanyCode, SI.Contact_ContactID)
                End If

                ' A contact that is neither B2C nor B2B leaves CurrClient and ClientCode as the
                ' previous line set them.
                If Not GContact Is Nothing Then
                    ' A B2C contact is turned into a client as of the order date; that client goes
                    ' onto the line's operation and drives the loyalty and CRM mapping steps.
                    If TypeOf GContact Is GDta.GB2CContact Then
                        OK = GPersonToClient.person2Client(CType(GContact, GDta.GB2CContact), CurrClient, ST.OrderDate)
                        If Not OK Then

                            GGlobal.Error.message.Message = GGlobal.MMessage.FindMessage(1, 16)
                            GGlobal.Error.Class = Me.GetType.Name
                            GGlobal.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
                            GGlobal.Error.Info = "Flexible : " & CType(GContact, GDta.GB2CContact).ClientCode.Value & " | DTA: " & GContact.ContactID.Value
                            GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                            GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 16) & " (" & GGlobal.Error.Info & ")")
                            GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                            GGlobal.HistoryLog.Log("")

                            GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)

                            RaiseEvent ErrorEvent(GGlobal.Error)
                            Return False
                        Else
                            ClientCode = CurrClient.Code.Value
                        End If
                    ElseIf TypeOf GContact Is GDta.GB2BContact Then
                        CurrClient = Nothing
                        ClientCode = ""
                        If SI.Contact_ContactID.Value <> ST.Contact_ContactID.Value Then

                            GGlobal.Error.message.Message = GGlobal.MMessage.FindMessage(1, 22)
                            GGlobal.Error.Class = Me.GetType.Name
                            GGlobal.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
                            GGlobal.Error.Info = "Order: " & ST.Contact_ContactID.Value & " | OrderItem: " & SI.Contact_ContactID.Value
                            GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                            GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 22) & " (" & GGlobal.Error.Info & ")")
                            GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                            GGlobal.HistoryLog.Log("")

                            GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)

                            RaiseEvent ErrorEvent(GGlobal.Error)
                            Return False
                        End If
                    End If
                Else

                    ' The error info holds the order's internal reference, while the history log
                    ' names the contact id that was not found.
                    GGlobal.Error.message.Message = GGlobal.MMessage.FindMessage(1, 15)
                    GGlobal.Error.Class = Me.GetType.Name
                    GGlobal.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
                    GGlobal.Error.Info = SI.Order_InternalRef.Value
                    GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                    GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 15) & " (" & sContactKey & ")")
                    GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                    GGlobal.HistoryLog.Log("")

                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.Error)
                    Return False
                End If

                ' The line's ISO currency must exist; MainCurrency then decides whether the
                ' operation keeps the main currency or gets a converted amount.
                OK = GGlobal.GDataGDGlobal.GD.FindCurrencyByCodeIso(SI.CurrencyCode, Curr)
                If Not OK Then
                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                    GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                    GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & SI.CurrencyCode.Value & ")")
                    GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                    GGlobal.HistoryLog.Log("")

                    RaiseEvent ErrorEvent(GGlobal.Error)
                    Return False
                End If
                MainCurrency = Curr.Code.Value = GGlobal.GDataGDGlobal.GD.MainCurrency.Code.Value

                PublishedTicket = New GDta.GPublishedTicket

                ' Product, consumer category and price category select the published ticket in the
                ' current partner contract. That ticket names the price group and the ticket
                ' looked up next.
                OK = CurrentPartnerContract.GetPublishedTicket(SI.ProductID, SI.ConsumerCategoryID, SI.PriceCategoryID, PublishedTicket)
                If Not OK Then

                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                    GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                    GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & SI.ProductID.Value & "|" & SI.PriceCategoryID.Value & ")")
                    GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                    GGlobal.HistoryLog.Log("")

                    RaiseEvent ErrorEvent(GGlobal.Error)
                    Return False
                End If
                PG = New GData.GPriceGroup

                OK = PG.Find(PublishedTicket.PriceGroupCompanyCode, PublishedTicket.PriceGroupCode)
                If Not OK Then

                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                    GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                    GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                    GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                    GGlobal.HistoryLog.Log("")

                    RaiseEvent ErrorEvent(GGlobal.Error)
                    Return False
                End If
                Ticket = New GData.GTicket

                ' The ticket must exist in that price group for the published ticket's minimum
                ' unit.
                OK = GGlobal.GDataGDGlobal.GD.FindTicketInPG(PG.CompanyCode, PG.Code, PublishedTicket.TicketCompanyCode, PublishedTicket.TicketCode, PublishedTicket.TicketMinUnit, Ticket)
                If Not OK Then

                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                    GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                    GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                    GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                    GGlobal.HistoryLog.Log("")

                    RaiseEvent ErrorEvent(GGlobal.Error)
                    Return False
                End If

                ' Each line gets a fresh operation; the cash state reference is set before
                ' InitGSaleWithESale fills the rest from the line, including the amount read
                ' below.
                GSO = New GSale.GSOperation

                GSO.SCashState_InternalRef.Value = CurrentCaissierLogIntRef

                InitGSaleWithESale(SI, GSO)

                If Not CurrClient Is Nothing Then
                    GSO.ClientCode.Value = CurrClient.Code.Value
                    GSO.ClientCompanyCode.Value = CurrClient.CompanyCode.Value
                End If

                If Not (ContractCustomer.Value = "") Then
                    GSO.ContractCustomerCode.Value = ContractCustomer.Value
                End If
                ' The voucher reference is copied to every line; the contract customer is set only
                ' when one is given.
                GSO.Voucher.Value = RefVoucher.Value
                ' A line in a foreign currency has the Amount set by InitGSaleWithESale converted
                ' with the main currency's Convert into NewAmount. The result is stored as
                ' CurrencyAmount with the line's currency code, and Amount itself is left as it
                ' was.
                If MainCurrency Then
                    GSO.CurrencyCode.Value = GGlobal.GDataGDGlobal.GD.MainCurrency.Code.Value
                Else
                    OK = GGlobal.GDataGDGlobal.GD.MainCurrency.Convert(GSO.Amount.Value, Curr, NewAmount.Value)
                    If Not OK Then
                        GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                        GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                        GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                        GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                        GGlobal.HistoryLog.Log("")

                        RaiseEvent ErrorEvent(GGlobal.Error)
                        Return False
                    End If

                    GSO.CurrencyAmount.Value = NewAmount.Value
                    GSO.CurrencyCode.Value = Curr.Code.Value
                End If

                ' Every line and payment of the order is dated with the order's insert date;
                ' CurrDate keeps it for the payment operations written after the loop.
                CurrDate.Value = ST.InsertDate.Value
                GSO.OperationDate.Value = CurrDate.Value

                ' The order's confirmation number links each operation back to the order.
                GSO.ExternalRef.Value = ST.ConfirmationNumber.Value

                PConAmount = PConAmount + GSO.Amount.Value

                ' Ticket, published ticket and price group settings are applied after the date and
                ' reference. The transaction code is set afterwards, so all lines share the
                ' current transaction.
                InitGsaleWithPubTick(Ticket, PublishedTicket, PG, GSO)

                GSO.TransactionCode = CurrentTransactionCode

                ' Free or exchanged lines on a controlled ticket use the control type configured
                ' in DTAConfig.ACType. Every other line uses ValContPELVEVO, built from the line
                ' only when the line carries an identification.
                If (SI.OrderType = GDta.GDeclaration.EOrderType.ROEFree Or SI.OrderType = GDta.GDeclaration.EOrderType.ROEExchanged) And PublishedTicket.IsControlled.Value Then

                    Select Case DTAConfig.ACType
                        Case GDta.GDeclaration.EControlType.Dll370
                            ValControl = New ValControl370(SI)
                        Case GDta.GDeclaration.EControlType.HS2
                            ValControl = New ValControlHS2(SI, CashDeskCode.Value)
                    End Select
                    ' The chosen control object is initialised with the order, the published
                    ' ticket and the line before its Tickets list is read below.
                    ValControl.Init(ST, PublishedTicket, SI)
                Else
                    If Not String.IsNullOrEmpty(SI.Identification.Value) Then
                        ValControl = New ValContPELVEVO(SI)
                    Else
                        ValControl = New ValContPELVEVO()
                    End If
                End If

                ' For positive lines the control number is the smallest ControlNumber among the
                ' control tickets; e.g. 12, 7 and 9 give 7. With no tickets the minimum stays
                ' Integer.MaxValue and is stored as 0.
                If SI.OperationType = GDta.GDeclaration.EOperationType.Positive Then
                    Dim MiniMum As Integer = Integer.MaxValue
                    For Each Tic As TicketControl In ValControl.Tickets
                        If Tic.ControlNumber < MiniMum Then
                            MiniMum = Tic.ControlNumber

                        End If
                    Next
                    If MiniMum <> Integer.MaxValue Then
                        GSO.NumControlTicket = MiniMum
                    Else
                        GSO.NumControlTicket = 0
                    End If

                    ' Under the Dll370 control, a controlled ticket that got no number above 0
                    ' raises CashStateEvent with the cash file name and transaction code; the line
                    ' is still written.
                    If DTAConfig.ACType = GDta.GDeclaration.EControlType.Dll370 _
                       And GSO.NumControlTicket < 1 _
                       AndAlso PublishedTicket.IsControlled.Value Then
                        Dim Msg As String = GGlobal.MMessage.FindMessage(1, 21)
                        RaiseEvent CashStateEvent(textCash, GSO.TransactionCode.ToString, Msg)
                        GGlobal.trace.Print(SelraLia.TraceLevel.Warning, Msg)
                    End If
                Else
                    ' Negative lines take their number from FindOriginalNum, using the line and
                    ' the order.
                    GSO.NumControlTicket = FindOriginalNum(SI, ST)
                End If

                ' The first ticket number equals the control number; it is also written back to
                ' the ticket item further down.
                GSO.NumFirstTicket = GSO.NumControlTicket
                GSO.NumberOfPrinted = 1

                ' A failed line is marked " *" and counted as not printed, while a successful one
                ' shows its control number in brackets and counts Quantity printed tickets. Labels
                ' change only when IsNewCashDesk is False.
                If SI.SuccessfulFlag = False Then
                    If GBasic.GGBasic.IsNewCashDesk = False Then
                        GSO.Label.Value = GSO.Label.Value & " *"
                    End If
                    GSO.RealNumberOfPrinted = 0
                Else
                    If GBasic.GGBasic.IsNewCashDesk = False Then
                        GSO.Label.Value = GSO.Label.Value & " (" & GSO.NumControlTicket.ToString & ")"
                    End If
                    GSO.RealNumberOfPrinted = GSO.Quantity
                End If

                ' References run on from the previous operation: after an opening operation at 40,
                ' the lines get 41, 42 and so on, and the payments continue from the last of them.
                CurrentInternalRef = CurrentInternalRef + 1
                GSO.InternalRef = CurrentInternalRef

                ' The operation type comes from three tests: main line (MainOrderItemID "0") or
                ' option, cancel pass or normal pass, positive or negative. Negative lines also
                ' get an amount label showing the formatted negation of Amount, so an amount of
                ' -15 is labelled as 15.
                If SI.MainOrderItemID.Value = "0" Then
                    If Voucherisable Then
                        If SI.OperationType = GDta.GDeclaration.EOperationType.Positive Then
                            GSO.OperationType = GSale.GDeclaration.EOperation.OTBookingCancel
                        Else
                            GSO.OperationType = GSale.GDeclaration.EOperation.OTPrestationCancel
                            GSO.Amountlabel.Value = GGlobal.GDataGDGlobal.GD.MainCurrency.FormatCurr(GSO.Amount.Value * -1)
                        End If
                    Else
                        If SI.OperationType = GDta.GDeclaration.EOperationType.Positive Then
                            GSO.OperationType = GSale.GDeclaration.EOperation.OTBooking

                            ' A photo goes to the control only for positive normal-pass bookings
                            ' whose ticket needs one, according to IsPhotoNeeded.
                            If IsPhotoNeeded(PG, Ticket) Then
                                ValControl.SendPhotoToControl(ClientCode, Ticket, PublishedTicket.TicketUsage, GSO.StartValidityDate.Value, GSO.Deposit.Value)
                            End If
                        Else
                            GSO.OperationType = GSale.GDeclaration.EOperation.OTPrestation
                            GSO.Amountlabel.Value = GGlobal.GDataGDGlobal.GD.MainCurrency.FormatCurr(GSO.Amount.Value * -1)
                        End If
                        ' Only normal-pass lines are counted, one per line whatever their sign.
                        numGSOtickets = numGSOtickets + 1
                    End If
                    ' Recorded on both passes. The normal pass overwrites the cancel pass's
                    ' reference, so options in each pass link to the main line written in that
                    ' same pass.
                    OrderItemGSOIRCollection(SI.OrderItemID.Value) = CurrentInternalRef
                Else
                    If Voucherisable Then
                        If SI.OperationType = GDta.GDeclaration.EOperationType.Positive Then
                            GSO.OperationType = GSale.GDeclaration.EOperation.OTOptionCancel
                        Else
                            GSO.OperationType = GSale.GDeclaration.EOperation.OTExtraCancel
                            GSO.Amountlabel.Value = GGlobal.GDataGDGlobal.GD.MainCurrency.FormatCurr(GSO.Amount.Value * -1)
                        End If
                    Else
                        If SI.OperationType = GDta.GDeclaration.EOperationType.Positive Then
                            GSO.OperationType = GSale.GDeclaration.EOperation.OTOption
                        Else
                            GSO.OperationType = GSale.GDeclaration.EOperation.OTExtra
                            GSO.Amountlabel.Value = GGlobal.GDataGDGlobal.GD.MainCurrency.FormatCurr(GSO.Amount.Value * -1)
                        End If

                        numGSOtickets = numGSOtickets + 1
                    End If

                    ' An option's main line must come earlier in SICol: the dictionary indexer
                    ' throws KeyNotFoundException when that main order item ID has not been
                    ' recorded yet.
                    GSO.LinkQuantity = 1
                    GSO.MainInternalRef = OrderItemGSOIRCollection(SI.MainOrderItemID.Value)
                End If


                ' The operation is written here, before the more-infos, error record and miles
                ' entries below are attached to it.
                OK = InsertAndUpdateGsale(GSO)
                If Not OK Then
                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                    GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                    GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                    GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                    GGlobal.HistoryLog.Log("")

                    RaiseEvent ErrorEvent(GGlobal.Error)
                    Return False
                End If

                CancelItem = CancelItem + 1

                ' IndexCtNum is the control ticket's 1-based position. It advances even for
                ' tickets without CTNUM, so NumOrder stays tied to position: tickets "A", empty
                ' and "C" give NumOrder 1 and 3. PConLabel ends holding the last ticket's CTNUM,
                ' which may be empty.
                Dim IndexCtNum As Short = 1
                PConLabel.Value = String.Empty
                For Each ValCir As TicketControl In ValControl.Tickets
                    If String.IsNullOrEmpty(ValCir.CTNUM) = False Then
                        SMI = New GSale.GSSaleMoreInfo
                        SMI.Code.Value = "CTNUM"
                        SMI.Info.Value = ValCir.CTNUM
                        SMI.NumOrder = IndexCtNum
                        SMI.Quantity = 1
                        SMI.Store.Value = True
                        OK = GSO.AddNewSSaleMoreInfo(SMI)
                        If OK = False Then
                            GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                            GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                            GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                            GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                            GGlobal.HistoryLog.Log("")

                            RaiseEvent ErrorEvent(GGlobal.Error)
                            Return False
                        End If
                    End If
                    IndexCtNum = IndexCtNum + 1S
                    PConLabel.Value = ValCir.CTNUM
                Next

                ' Miles loyalty applies only when a B2C client was found for the line. Each CTNUM
                ' is looked up as a badge serial number, and only miles loyalty cards earn credit.
                If MilesLoyaltyAllowed Then
                    If Not CurrClient Is Nothing Then
                        For Each ValCir As TicketControl In ValControl.Tickets
                            If String.IsNullOrEmpty(ValCir.CTNUM) = False Then
                                MilesHisto = New DallaBex.GBadgeHisto()
                                OK = GGlobal.DallaBexGGCGlobal.GGC.FindBadgeHistoFromSerialNumber(CompanyCode, New GBasic.GBString(ValCir.CTNUM), True, MilesHisto)
                                If OK = True AndAlso MilesHisto.CardType = GData.GDeclaration.ECardType.ELOYALTY_MILES Then
                                    ' Ajout GSM Miles
                                    LMBadgeSMI = Nothing
                                    QtyLMBadgeSMI = Nothing
                                    ' A credit of zero adds nothing. Otherwise the credit (LMAOT),
                                    ' the badge number (LMCRD) and a mile history entry for that
                                    ' quantity are written, the entry pointing to this operation's
                                    ' internal reference and transaction.
                                    Dim AllowedCredit As Short = GetAllowedCreditFromGSOperationAndMilesBadgeNum(GSO, MilesHisto)
                                    If AllowedCredit <> 0 Then
                                        LMBadgeSMI = New GSale.GSSaleMoreInfo()
                                        With LMBadgeSMI
                                            .CompanyCode.Value = GSO.TicketCompanyCode.Value
                                            .Code.Value = "LMAOT"
                                            .Info.Value = AllowedCredit.ToString()
                                            .Quantity = 1
                                            .Store.Value = True
                                        End With
                                        OK = GSO.AddNewSSaleMoreInfo(LMBadgeSMI)
                                        If Not OK Then
                                            GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                                            GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                                            GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                                            GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                                            GGlobal.HistoryLog.Log("")

                                            RaiseEvent ErrorEvent(GGlobal.Error)
                                            Return False
                                        End If

                                        QtyLMBadgeSMI = New GSale.GSSaleMoreInfo()
                                        With QtyLMBadgeSMI
                                            .CompanyCode.Value = GSO.TicketCompanyCode.Value
                                            .Code.Value = "LMCRD"
                                            .Info.Value = MilesHisto.NumBadge.Value
                                            .Quantity = 1
                                            .Store.Value = True
                                        End With
                                        OK = GSO.AddNewSSaleMoreInfo(QtyLMBadgeSMI)
                                        If Not OK Then
                                            GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                                            GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                                            GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                                            GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                                            GGlobal.HistoryLog.Log("")

                                            RaiseEvent ErrorEvent(GGlobal.Error)
                                            Return False
                                        End If

                                        ' The mile history entry takes its cash desk, model and
                                        ' user from the current cash state, the company from
                                        ' CompanyCode, and the current time as insert date.
                                        With New DallaBex.GMileHisto()
                                            .CashDeskCode.Value = GGlobal.GSaleGSLGlobal.GSL.SCashState.CashDeskCode.Value
                                            .CashDeskCompanyCode.Value = CompanyCode.Value
                                            .CashDeskModelCode.Value = GGlobal.GSaleGSLGlobal.GSL.SCashState.CashDeskModelCode.Value
                                            .CashDeskModelCompanyCode.Value = CompanyCode.Value
                                            .CashDeskRef.Value = GSO.SCashState_InternalRef.Value
                                            .ClientCode.Value = MilesHisto.Client_Code.Value
                                            .CompanyCode.Value = CompanyCode.Value
                                            .InsertDate.Value = Now
                                            .Label.Value = GSO.Label.Value
                                            .OperationDate.Value = GSO.OperationDate.Value
                                            .OperationType = DallaBex.GDeclaration.EMileOperationType.EMOTAuto
                                            .Quantity = AllowedCredit
                                            .SaleRef = GSO.InternalRef
                                            .TransactionCode = GSO.TransactionCode
                                            .UserCode.Value = GGlobal.GSaleGSLGlobal.GSL.SCashState.UserCode.Value
                                            .UserCompanyCode.Value = CompanyCode.Value
                                            OK = .Add(False)
                                        End With

                                        If Not OK Then
                                            GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                                            GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                                            GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                                            GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                                            GGlobal.HistoryLog.Log("")

                                            RaiseEvent ErrorEvent(GGlobal.Error)
                                            Return False
                                        End If
                                    End If

                                End If
                            End If
                        Next
                    End If
                End If

                ' UPID more-infos are added only for controlled tickets whose control object has a
                ' cash desk code, one per control ticket. A PSRNM more-info follows when MakePSNR
                ' builds a value from that ticket's UPID and CTNUM.
                If PublishedTicket.IsControlled.Value Then
                    If Not ValControl.CashDeskCode = "" Then
                        ' Ajout GSA
                        IndexCtNum = 1
                        For Each ValCir As TicketControl In ValControl.Tickets
                            SMI = New GSale.GSSaleMoreInfo
                            SMI.Code.Value = "UPID"
                            SMI.Info.Value = ValCir.UPID
                            SMI.NumOrder = IndexCtNum
                            SMI.Quantity = 1
                            SMI.Store.Value = True
                            OK = GSO.AddNewSSaleMoreInfo(SMI)
                            If OK = False Then
                                GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                                GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                                GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                                GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                                GGlobal.HistoryLog.Log("")

                                RaiseEvent ErrorEvent(GGlobal.Error)
                                Return False
                            End If
                            ' Shares NumOrder with the UPID of the same ticket, so both more-infos
                            ' point to the same ticket position.
                            Dim PSNR As String = GGlobal.GSDControlGSDGlobal.GGSDC.MakePSNR(ValCir.UPID, ValCir.CTNUM)
                            If Not String.IsNullOrEmpty(PSNR) Then
                                SMI = New GSale.GSSaleMoreInfo
                                SMI.Code.Value = "PSRNM"
                                SMI.Info.Value = PSNR
                                SMI.NumOrder = IndexCtNum
                                SMI.Quantity = 1
                                SMI.Store.Value = True
                                OK = GSO.AddNewSSaleMoreInfo(SMI)
                                If OK = False Then
                                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                                    GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                                    GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                                    GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                                    GGlobal.HistoryLog.Log("")

                                    RaiseEvent ErrorEvent(GGlobal.Error)
                                    Return False
                                End If
                            End If
                            IndexCtNum = IndexCtNum + 1S
                        Next
                    End If
                End If

                ' The order's payment transaction code is copied onto every control ticket, but
                ' only when both it and the configured more-info code are non-empty.
                If ST.PaymentTransactionCode.Value <> "" And DTAConfig.B2CPaymentMoreInfoCode.Value <> "" Then
                    IndexCtNum = 1
                    For Each ValCir As TicketControl In ValControl.Tickets
                        SMI = New GSale.GSSaleMoreInfo
                        SMI.Code.Value = DTAConfig.B2CPaymentMoreInfoCode.Value
                        SMI.CompanyCode.Value = GSO.CompanyCode.Value
                        SMI.Info.Value = ST.PaymentTransactionCode.Value
                        SMI.NumOrder = IndexCtNum
                        SMI.Quantity = 1
                        SMI.Store.Value = True
                        OK = GSO.AddNewSSaleMoreInfo(SMI)
                        If OK = False Then
                            GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                            GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                            GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                            GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                            GGlobal.HistoryLog.Log("")

                            RaiseEvent ErrorEvent(GGlobal.Error)
                            Return False
                        End If
                        IndexCtNum = IndexCtNum + 1S
                    Next
                End If

                ' Collects the more-info codes taken from this line's attributes, so the CRM
                ' mapping below does not overwrite them.
                SMICol = New Dictionary(Of String, String)

                OK = SI.GetAllAttributes(ChangedOrderItem)
                If OK Then
                    For Each GOIA As GDta.GOrderItemAttribute In ChangedOrderItem
                        ' The code is the part of the attribute key after its last "-": "X-NAME"
                        ' gives "NAME", and a key without "-" is used whole because LastIndexOf
                        ' returns -1. SMICol.Add throws ArgumentException when two accepted
                        ' attributes, from the order item or the ticket item, give the same code.
                        If SaleMoreInfoManager(PublishedTicket, GOIA.AKey.Value) Then
                            SMICol.Add(GOIA.AKey.Value.Substring(GOIA.AKey.Value.LastIndexOf("-"c) + 1), GOIA.AKey.Value)
                            IndexCtNum = 1
                            For Each ValCir As TicketControl In ValControl.Tickets
                                SMI = New GSale.GSSaleMoreInfo
                                SMI.Code.Value = GOIA.AKey.Value.Substring(GOIA.AKey.Value.LastIndexOf("-"c) + 1)

                                ' Photo attributes never become more-infos. The image goes to the
                                ' control, once per control ticket, only when the code equals the
                                ' configured photo code, and IndexCtNum does not advance.
                                If GOIA.Type = GDta.GDeclaration.EAttributeType.Photo Then
                                    If GGlobal.GSDControlGSDGlobal.GGSDC.MoreInfoPhotoControl = SMI.Code.Value Then
                                        ValControl.SendPhotoToControl(GOIA.ImageValue, Ticket, GSO.Usage, GSO.StartValidityDate.Value, GSO.Deposit.Value)
                                    End If
                                Else
                                    SMI.Info.Value = GOIA.StringValue.Value
                                    SMI.NumOrder = IndexCtNum
                                    SMI.Quantity = 1
                                    SMI.Store.Value = True
                                    OK = GSO.AddNewSSaleMoreInfo(SMI)
                                    If OK = False Then
                                        GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                                        GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                                        GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                                        GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                                        GGlobal.HistoryLog.Log("")
                                        RaiseEvent ErrorEvent(GGlobal.Error)
                                        Return False
                                    End If
                                    IndexCtNum = IndexCtNum + 1S
                                End If

                            Next
                        End If
                    Next
                End If

                ' A ticket item holding only the line's order, order item and ticket item ids is
                ' enough to read its attributes, which are handled exactly like the order item
                ' attributes above.
                Dim GOI As New GDta.GTicketItem
                GOI.Order_InternalRef.Value = SI.Order_InternalRef.Value
                GOI.OrderItemID.Value = SI.OrderItemID.Value
                GOI.TicketItemID.Value = SI.TicketItemID.Value

                SMITICol = New GBasic.GGenericCollection(Of GDta.GTicketItemAttribute)

                OK = GOI.GetAllAttributes(SMITICol)
                If OK Then
                    For Each GOIA As GDta.GTicketItemAttribute In SMITICol
                        If SaleMoreInfoManager(PublishedTicket, GOIA.AKey.Value) Then
                            SMICol.Add(GOIA.AKey.Value.Substring(GOIA.AKey.Value.LastIndexOf("-"c) + 1), GOIA.AKey.Value)

                            IndexCtNum = 1
                            For Each ValCir As TicketControl In ValControl.Tickets
                                SMI = New GSale.GSSaleMoreInfo
                                SMI.Code.Value = GOIA.AKey.Value.Substring(GOIA.AKey.Value.LastIndexOf("-"c) + 1)

                                If GOIA.Type = GDta.GDeclaration.EAttributeType.Photo Then
                                    If GGlobal.GSDControlGSDGlobal.GGSDC.MoreInfoPhotoControl = SMI.Code.Value Then
                                        ValControl.SendPhotoToControl(GOIA.ImageValue, Ticket, GSO.Usage, GSO.StartValidityDate.Value, GSO.Deposit.Value)
                                    End If
                                Else
                                    SMI.Info.Value = GOIA.StringValue.Value
                                    SMI.NumOrder = IndexCtNum
                                    SMI.Quantity = 1
                                    SMI.Store.Value = True
                                    OK = GSO.AddNewSSaleMoreInfo(SMI)
                                    If OK = False Then
                                        GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                                        GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                                        GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                                        GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                                        GGlobal.HistoryLog.Log("")

                                        RaiseEvent ErrorEvent(GGlobal.Error)
                                        Return False
                                    End If
                                    IndexCtNum = IndexCtNum + 1S
                                End If
                            Next
                        End If
                    Next
                End If

                ' CRM mapping uses the line's B2C client, or failing that the order's client; with
                ' neither, no mapped more-info is added.
                Dim CorrespondingClient As DallaBex.GClient
                If Not CurrClient Is Nothing Then
                    CorrespondingClient = CurrClient
                ElseIf Not client Is Nothing Then
                    CorrespondingClient = client
                Else
                    CorrespondingClient = Nothing
                End If

                If Not CorrespondingClient Is Nothing Then
                    OK1 = New GBasic.GBBoolean
                    Presence = New GBasic.GBBoolean
                    Modifiable = New GBasic.GBBoolean
                    MI = New GData.GMoreInfo
                    ' Walks the ticket's linked more-infos in the price group, calling FindFirst
                    ' and then FindNext until one returns False. A code already set from
                    ' attributes is skipped, and one marked present is filled from the client
                    ' field mapped to it.
                    OK = Ticket.FindFirstLinkMoreInfoInPG(PG, MI, OK1, Presence, GSO.StartValidityDate, GSO.EndValidityDate, GSO.TicketMinUnit, IndexCtNum, Modifiable)
                    While OK
                        ' ajout dans le cas d'un mapping avec flexible
                        If Not SMICol.ContainsKey(MI.Code.Value) Then
                            If Presence.Value Then
                                If GGlobal.DallaBexGGCGlobal.GGC.FindInfoClientCorrespondToMI(MI.CompanyCode, MI.Code, InfoClientCorrespondToMI) Then

                                    SMI = New GSale.GSSaleMoreInfo
                                    SMI.Code.Value = MI.Code.Value
                                    SMI.CompanyCode.Value = MI.CompanyCode.Value
                                    SMI.Info.Value = GetCRMMapping(CorrespondingClient, InfoClientCorrespondToMI)
                                    SMI.Quantity = 1
                                    SMI.Store.Value = True

                                    IndexCtNum = 1

                                    ' An empty mapped value or "*" adds nothing. Otherwise the
                                    ' same value is added once per control ticket, with NumOrder
                                    ' 1, 2 and so on.
                                    If Not String.IsNullOrEmpty(SMI.Info.Value) AndAlso SMI.Info.Value <> "*" Then
                                        For Each ValCir As TicketControl In ValControl.Tickets
                                            SMI.NumOrder = IndexCtNum
                                            OK = GSO.AddNewSSaleMoreInfo(SMI)
                                            If OK = False Then

                                                GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                                                GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                                                GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                                                GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                                                GGlobal.HistoryLog.Log("")

                                                RaiseEvent ErrorEvent(GGlobal.Error)
                                                Return False
                                            End If
                                            IndexCtNum = IndexCtNum + 1S
                                        Next
                                    End If
                                End If
                            End If
                        End If

                        OK = Ticket.FindNextLinkMoreInfoInPG(MI, OK1, Presence, GSO.StartValidityDate, GSO.EndValidityDate, GSO.TicketMinUnit, IndexCtNum, Modifiable)
                    End While
                End If
                ' fin Ajout Mapping

                If SI.SuccessfulFlag = False Then

                    ' A failed line gets an error record carrying its error code and message and
                    ' the operation date, with DTA integration as the source.
                    GSErr = New GSale.GSError

                    GSErr.ErrorCode = SI.ErrorCode

                    GSErr.ErrorDate.Value = GSO.OperationDate.Value

                    GSErr.ErrorInternalRef = 1

                    GSErr.Label.Value = SI.ErrorMessage.Value

                    GSErr.PrinterCode = 0

                    GSErr.Source = GSale.GSError.SErrorSource.ESDTAIntegration

                    OK = GSO.AddNewSError(GSErr)

                    If OK = False Then

                        GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                        GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                        GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                        GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                        GGlobal.HistoryLog.Log("")

                        RaiseEvent ErrorEvent(GGlobal.Error)
                        Return False

                    End If

                End If

                ' A line with a ticket item stores the first ticket number and marks the ticket
                ' item integrated; otherwise the order item's own status is marked. On a
                ' voucherisable order this runs in both passes, and the normal pass writes last.
                If Not SI.TicketItemID.Value = "" Then
                    SI.TicketNumber = GSO.NumFirstTicket
                    SI.TIntegrationStatus = GDta.GDeclaration.EIntegrationStatus.DTAIntegrated
                    OK = SI.updateTicketItem(True)
                Else
                    SI.IntegrationStatus = GDta.GDeclaration.EIntegrationStatus.DTAIntegrated
                    OK = SI.UpdateIntegrationStatus()
                End If


                If Not OK Then
                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                    GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                    GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                    GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                    GGlobal.HistoryLog.Log("")

                    RaiseEvent ErrorEvent(GGlobal.Error)
                    Return False

                End If
                ' Reset after each successful line so the status carried past the loop is True.
                OK = True
            Next
        End While

        ' numGSOtickets counts one per normal-pass line. When it is below SICol.Count, OK becomes
        ' False and control runs to the end of the function, which then returns False because its
        ' return value is never assigned.
        If numGSOtickets < SICol.Count Then

            OK = False

        Else
            ' Compte accumulates across calls through ByRef, adding this order's normal-pass line
            ' count.
            Compte = Compte + numGSOtickets

            ' By default an order-payment operation is written when OrderAmount is not zero. A
            ' contract customer on credit with a non-zero amount gets no such operation. If that
            ' order also had no line written (CancelItem 0), it skips payments and closing
            ' entirely and goes to B2B_OrdersSummary instead.
            createtickets = OrderAmount <> 0

            oCreateAvoir = True

            If Not String.IsNullOrEmpty(ContractCustomer.Value) Then
                If OnCredit AndAlso OrderAmount <> 0 Then
                    oCreateAvoir = CancelItem > 0
                    createtickets = False

                End If
            End If

            ' Adds OrderAmount to the contract customer's running B2B total. A missing entry is
            ' created with the name "code name" from the contract customer record, or the bare
            ' code when the record is not found. The return skips the payment lines and the new
            ' waiting-service operation.
            If Not oCreateAvoir Then
                If B2B_OrdersSummary.ContainsKey(ContractCustomer.Value) Then
                    B2B_OrdersSummary(ContractCustomer.Value).Amount = B2B_OrdersSummary(ContractCustomer.Value).Amount + OrderAmount
                Else
                    Dim B2B As New IntegrationB2B
                    B2B.Amount = OrderAmount
                    B2B.Code = ContractCustomer.Value
                    B2B.CompanyCode = ContractCustCompany.Value
                    Dim oC As New GData.GContractCustomer
                    If oC.Find(ContractCustCompany, ContractCustomer) Then
                        B2B.Name = oC.Code.Value & " " & oC.Name.Value
                    Else
                        B2B.Name = B2B.Code
                    End If
                    B2B_OrdersSummary.Add(B2B.Code, B2B)

                End If

                Return OK

            End If

            ' The order-payment operation uses the order's date and confirmation number and
            ' continues the same transaction.
            If createtickets Then
                GSO = New GSale.GSOperation

                GSO.MainCurrencyCode.Value = GGlobal.GDataGDGlobal.GD.MainCurrency.Code.Value
                GSO.SCashState_InternalRef.Value = CurrentCaissierLogIntRef
                GSO.OperationDate.Value = CurrDate.Value
                GSO.ExternalRef.Value = ST.ConfirmationNumber.Value

                ' Sign rule: with TotalAmount of 0 or more the operation is an avoir of minus the
                ' absolute OrderAmount, otherwise a payment of plus the absolute OrderAmount. E.g.
                ' OrderAmount 30 with TotalAmount 100 gives OTAvoirPayments -30; OrderAmount -30
                ' with TotalAmount -10 gives OTPayments 30.
                If OrderAmount > 0 Then
                    If TotalAmount >= 0 Then
                        GSO.OperationType = GSale.GDeclaration.EOperation.OTAvoirPayments
                        GSO.Amount.Value = OrderAmount * -1
                    Else
                        GSO.OperationType = GSale.GDeclaration.EOperation.OTPayments
                        GSO.Amount.Value = OrderAmount
                    End If
                Else
                    If TotalAmount >= 0 Then
                        GSO.OperationType = GSale.GDeclaration.EOperation.OTAvoirPayments
                        GSO.Amount.Value = OrderAmount
                    Else
                        GSO.OperationType = GSale.GDeclaration.EOperation.OTPayments
                        GSO.Amount.Value = OrderAmount * -1
                    End If
                End If

                CurrentInternalRef = CurrentInternalRef + 1

                GSO.InternalRef = CurrentInternalRef
                GSO.TransactionCode = CurrentTransactionCode
                ' Order-level operations are always in the main currency, so the currency amount
                ' equals Amount.
                GSO.CurrencyAmount.Value = GSO.Amount.Value
                GSO.TicketCompanyCode.Value = ""
                GSO.Label.Value = ""
                GSO.CurrencyCode.Value = GGlobal.GDataGDGlobal.GD.MainCurrency.Code.Value
                GSO.Amountlabel.Value = GGlobal.GDataGDGlobal.GD.MainCurrency.FormatCurr(GSO.Amount.Value)

                If Not client Is Nothing Then
                    GSO.ClientCompanyCode.Value = client.CompanyCode.Value
                    GSO.ClientCode.Value = client.Code.Value
                End If

                ' The payment type comes from the order payment type configured in DTAConfig, and
                ' its label becomes the operation and ticket label.
                OK = GGlobal.GDataGDGlobal.GD.FindPaymentType(DTAConfig.OrderPaymentTypeCompanyCode, DTAConfig.OrderPaymentTypeCode, PT)
                If Not OK Then
                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                    GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                    GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                    GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                    GGlobal.HistoryLog.Log("")

                    RaiseEvent ErrorEvent(GGlobal.Error)
                    Return False
                End If
                GSO.PaymentTypeCode.Value = PT.Code.Value
                GSO.TicketLabel.Value = PT.Label.Value
                GSO.Label.Value = PT.Label.Value

                If Not (ContractCustomer.Value = "") Then
                    GSO.ContractCustomerCode.Value = ContractCustomer.Value
                End If
                GSO.Voucher.Value = RefVoucher.Value

                OK = InsertAndUpdateGsale(GSO)
                If Not OK Then
                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                    GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                    GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                    GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                    GGlobal.HistoryLog.Log("")

                    RaiseEvent ErrorEvent(GGlobal.Error)
                    Return False
                End If

            End If

            ' GetPayment returns the order's payments keyed by payment type code. Nothing stops
            ' the order with a fatal error and a log entry naming the confirmation number.
            PaymentCol = GetPayment(ST, OnCredit, createtickets, OrderAmount, TotalAmount)

            If PaymentCol Is Nothing Then
                GGlobal.trace.Print(SelraLia.TraceLevel.Error, "Aucun règlement créés pour la commande : " & ST.ConfirmationNumber.Value)
                GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                GGlobal.HistoryLog.Log("Aucun règlement créés pour la commande : " & ST.ConfirmationNumber.Value)
                GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                GGlobal.HistoryLog.Log("")

                RaiseEvent ErrorEvent(GGlobal.Error)
                Return False
            End If


            ' One payment operation per payment type, each continuing the internal reference count
            ' inside the same transaction.
            For Each Payment As KeyValuePair(Of String, IntegrationPayment) In PaymentCol
                GSO = New GSale.GSOperation

                GSO.MainCurrencyCode.Value = GGlobal.GDataGDGlobal.GD.MainCurrency.Code.Value
                GSO.SCashState_InternalRef.Value = CurrentCaissierLogIntRef
                GSO.OperationDate.Value = CurrDate.Value
                GSO.ExternalRef.Value = ST.ConfirmationNumber.Value

                ' The type follows the sign alone: zero and positive amounts are payments,
                ' negative ones avoirs, and the amount keeps its sign.
                If Payment.Value.Amount >= 0 Then
                    GSO.OperationType = GSale.GDeclaration.EOperation.OTPayments
                Else
                    GSO.OperationType = GSale.GDeclaration.EOperation.OTAvoirPayments
                End If

                CurrentInternalRef = CurrentInternalRef + 1

                GSO.InternalRef = CurrentInternalRef
                GSO.TransactionCode = CurrentTransactionCode

                GSO.Amount.Value = Convert.ToDouble(Payment.Value.Amount)
                GSO.CurrencyAmount.Value = Convert.ToDouble(Payment.Value.Amount)

                GSO.TicketCompanyCode.Value = ""
                GSO.Label.Value = ""
                GSO.CurrencyCode.Value = GGlobal.GDataGDGlobal.GD.MainCurrency.Code.Value
                GSO.Amountlabel.Value = GGlobal.GDataGDGlobal.GD.MainCurrency.FormatCurr(GSO.Amount.Value)

                If Not client Is Nothing Then
                    GSO.ClientCompanyCode.Value = client.CompanyCode.Value
                    GSO.ClientCode.Value = client.Code.Value
                End If

                If Not (ContractCustomer.Value = "") Then
                    GSO.ContractCustomerCode.Value = ContractCustomer.Value
                End If
                GSO.Voucher.Value = RefVoucher.Value

                ' The dictionary key is the payment type code, looked up in the B2C payment type
                ' company from DTAConfig.
                OK = GGlobal.GDataGDGlobal.GD.FindPaymentType(DTAConfig.B2CPaymentTypeCompanyCode, New GBasic.GBString(Payment.Key), PT)
                If Not OK Then
                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                    GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                    GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                    GGlobal.HistoryLog.Log(GGlobal.MMessage.FindMessage(1, 28))
                    GGlobal.HistoryLog.Log("")

                    RaiseEvent ErrorEvent(GGlobal.Error)
                    Return False
                End If
                GSO.PaymentTypeCode.Value = PT.Code.Value
                GSO.TicketLabel.Value = PT.Label.Value
                GSO.Label.Value = PT.Label.Value

                ' The ticket company set blank above is replaced by the contract customer's
                ' company, which may itself be empty.
                GSO.TicketCompanyCode.Value = ContractCustCompany.Value

                GSO.OperationDate.Value = CurrDate.Value

                OK = InsertAndUpdateGsale(GSO)

                ' A payment attribute is stored as a payment more-info with its own reference from
                ' GB.InternalRef, linked to the inserted operation's cash state and internal
                ' reference. It is skipped when the insert failed.
                If OK AndAlso Not String.IsNullOrEmpty(Payment.Value.AttributeCode) Then

                    SMIPayment = New GSale.GSPaymentMoreInfo
                    SMIPayment.Code.Value = Payment.Value.AttributeCode
                    SMIPayment.CompanyCode.Value = GSO.CompanyCode.Value
                    SMIPayment.Info.Value = Payment.Value.AttributeValue
                    SMIPayment.InternalRef = GGlobal.GBasicGBGlobal.GB.InternalRef
                    SMIPayment.SCashState_InternalRef.Value = GSO.SCashState_InternalRef.Value
                    SMIPayment.SOperation_InternalRef = GSO.InternalRef

                    OK = GSO.AddNewSPaymentMoreInfo(SMIPayment, True)

                End If

                If Not OK Then

                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)

                    RaiseEvent ErrorEvent(GGlobal.Error)

                    GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")
                    Return False
                End If
            Next

            ' Opens the next transaction: a blank waiting-service operation with the next internal
            ' reference and the transaction code plus one. For example, transaction 5 ending at
            ' reference 48 opens transaction 6 at reference 49.
            GSO = New GSale.GSOperation

            CurrentInternalRef = CurrentInternalRef + 1

            GSO.SCashState_InternalRef.Value = CurrentCaissierLogIntRef
            GSO.InternalRef = CurrentInternalRef
            CurrentTransactionCode = CurrentTransactionCode + 1
            GSO.TransactionCode = CurrentTransactionCode
            GSO.OperationType = GSale.GDeclaration.EOperation.OTWaitingService

            GSO.TicketCompanyCode.Value = ""
            GSO.PaymentTypeCode.Value = ""
            GSO.Label.Value = ""
            GSO.ContractCustomerCode.Value = ""
            GSO.Voucher.Value = ""
            GSO.Amount.Value = 0
            GSO.Amountlabel.Value = ""

            GSO.MakeTransactionLabel()

            OK = GGlobal.GSaleGSLGlobal.GSL.AddNewUpdateSOperation(GSO)

            If Not OK Then

                GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.Fatal

                RaiseEvent ErrorEvent(GGlobal.Error)

                GGlobal.HistoryLog.Log(GGlobal.Error.message.Message & "(" & GGlobal.Error.Info & ")")

                Return False
            Else

                ' Reloads the opening waiting-service operation and stores the net amount
                ' TotalAmount minus OrderAmount (e.g. 120 - 20 = 100), along with the client,
                ' confirmation number, contract customer and voucher.
                GSO = New GSale.GSOperation

                OK = GGlobal.GSaleGSLGlobal.GSL.FindSOperation(WaitingServiceInternalREF, GSO)

                If OK Then
                    Dim CurrClientCode As GBasic.GBString = Nothing
                    Dim CurrClientName As GBasic.GBString = Nothing

                    If Not client Is Nothing Then
                        GSO.ClientCompanyCode.Value = client.CompanyCode.Value
                        GSO.ClientCode.Value = client.Code.Value
                        CurrClientCode = New GBasic.GBString(client.Code.Value)
                        CurrClientName = New GBasic.GBString(client.Name.Value)
                    End If
                    GSO.Amount.Value = TotalAmount - OrderAmount
                    GSO.CurrencyAmount.Value = TotalAmount - OrderAmount
                    GSO.ExternalRef.Value = ST.ConfirmationNumber.Value
                    ' With no order items the label carries no control number; otherwise it
                    ' carries the last CTNUM recorded for the last line.
                    If ST.OrderItems.Count = 0 Then
                        PConLabel.Value = ""
                    End If
                    GSO.Amountlabel.Value = GGlobal.GDataGDGlobal.GD.MainCurrency.FormatCurr(GSO.Amount.Value)

                    Dim C As New GData.GContractCustomer
                    ' C stays a new, empty contract customer when the order has none, and is
                    ' passed that way to the label.
                    If Not (ContractCustomer.Value = "") Then
                        GSO.ContractCustomerCode.Value = ContractCustomer.Value
                        GGlobal.GDataGDGlobal.GD.FindContractCustomer(ContractCustCompany, ContractCustomer, C)
                    End If
                    GSO.Voucher.Value = RefVoucher.Value
                    GSO.MakeTransactionLabel(, , C, RefVoucher, CurrClientCode, CurrClientName, PConLabel)

                    GSO.Update()
                End If
                ' Returns whether the opening operation was found again; when it is not, nothing
                ' is updated.
                Return OK
            End If

        End If


    End Function

#End Region


End Class
