' Turns one partner integration order into sales. The items are checked and converted, and each
' ticket line is routed either to a classic ticket sale or to a CRM order. GSL and GGC
' transactions are opened together, and both are ended with one shared outcome flag.
' MainTicketFirst reorders the classic lines so that main tickets lead. MakeQuantity merges the
' CRM lines by order item. IsItSameContact compares two contact references, first by reference,
' then by B2C name or client code.
Imports GBasic
Imports DallaBex
Imports GSale
Imports GData
Imports System.Reflection
Imports TraceLevel = SelraLia.TraceLevel

Partial Public Class GSaleGenerator

    ''' <summary>
    ''' Returns True only when every step succeeds, or when the steps it skips leave the running
    ''' result True. SalesCount and CRMSalesCount are passed by reference to the two recording
    ''' calls, which can update them. Early exits before the transactions open need no rollback.
    ''' Every failure after that point ends both GSL and GGC with False before returning.
    ''' </summary>
    Private Function AddSalesOfDTAOrder(ByVal ST As IntegrationOrder,
                                        ByVal ContractCustomer As GBasic.GBString,
                                        ByVal ContractCustCompany As GBasic.GBString,
                                        ByVal OnCredit As Boolean,
                                        ByVal client As GClient,
                                        ByRef SalesCount As Integer,
                                        ByRef CRMSalesCount As Integer,
                                        ByVal RefVoucher As GBasic.GBString,
                                        ByVal CashDeskCode As GBasic.GBString,
                                        ByVal CashDeskModelCode As GBasic.GBString,
                                        ByVal UserCode As GBasic.GBString
                                        ) As Boolean
        Dim NewIOpCol As New GBasic.GGenericCollection(Of IntegrationOrderItem)
        Dim IOpCol As New Gdta.GCollectionGOrderItem
        ' Collects lines for the classic sale. CRMIOpTiCol on the next line collects lines for the
        ' CRM order. Each ticket line of each converted item lands in exactly one of the two.
        Dim IOpTiCol As New GBasic.GGenericCollection(Of IntegrationTicketOrder)
        Dim CRMIOpTiCol As New GBasic.GGenericCollection(Of IntegrationTicketOrder)
        Dim resultIOp As Boolean
        Dim resultTi As Boolean

        ' iopsum totals TicketPrice times Quantity over every converted item, CRM ones included.
        ' CRMiopsum totals only the lines routed to CRM. Both totals are handed to the recording
        ' calls.
        Dim iopsum As Double = 0
        Dim CRMiopsum As Double = 0

        ' A failed read returns False at once, with no error event raised here.
        resultIOp = ST.GetAllOrderItems(IOpCol)
        If Not resultIOp Then
            Return resultIOp
        End If

        ' Fails with a fatal error event and two history entries. No transaction is open yet, so
        ' nothing needs to be ended.
        If (CheckB2B(ST, IOpCol) = False) Then
            [Error].Class = Me.GetType.Name
            [Error].Method = MethodBase.GetCurrentMethod().Name
            [Error].Info = ST.Contract_Code.Value & " " & ST.Partner_Code.Value
            [Error].message.Message = MMessage.FindMessage(1, 22)
            [Error].Level = GBasic.GDeclaration.EErrorLevel.Fatal
            trace.Print(TraceLevel.Info, [Error].message.Message)
            RaiseEvent ErrorEvent([Error])
            HistoryLog.Log(MMessage.FindMessage(1, 22) & " (" & ST.ConfirmationNumber.Value & ")", True, True)
            HistoryLog.Log(MMessage.FindMessage(1, 28), True, True)
            Return False
        End If

        ' An empty conversion result returns False even though nothing went wrong, so callers
        ' cannot tell it apart from a failure.
        NewIOpCol = MakeB2COrder(ST, IOpCol)
        If (NewIOpCol.Count = 0) Then
            ' No item to sale, but ok
            Return False
        End If
        ' Replaces the order's items with the converted set, so ST as later passed to
        ' AddSalesOfDTATransaction and AddCRMOrderOfDTAOrder carries only these items.
        ST.OrderItems = NewIOpCol

        ' Recupérer le contrat
        CurrentPartnerContract = New Gdta.GPartnerContract
        ' Stores the contract in the shared CurrentPartnerContract field. The loop below depends
        ' on it for every GetPublishedTicket lookup.
        resultTi = CurrentPartnerContract.Find(ST.Partner_CompanyCode, ST.Partner_Code, ST.Contract_CompanyCode, ST.Contract_Code)
        If (resultTi = False) Then
            Return resultTi
        End If

        Dim TicketItemSale As Boolean
        Dim ClassTi As GData.GTicket

        Dim IOp As IntegrationOrderItem
        Dim ITi As Gdta.GTicketItem
        Dim ITiOr As IntegrationTicketOrder
        Dim PTi As Gdta.GPublishedTicket

        Dim LinkedTicket As Boolean
        Dim IsSeparatePrintingTicket As Boolean
        Dim reason As String

        Dim CRMMainTicketHomogenInd As Boolean
        ' The homogeneity flag is consulted in one place only: for linked, non-controlled lines
        ' whose own checks refused the CRM route.
        CRMMainTicketHomogenInd = CheckHomogenOrder(NewIOpCol)
        trace.Print(TraceLevel.Verbose, StrDup(100, "="))
        trace.Print(TraceLevel.Verbose, "Order : " & ST.OrderID.Value & " homogeneity : " & CRMMainTicketHomogenInd.ToString)
        ' Maps each main item's OrderItemID, meaning items whose MainOrderItemID is "0", to "X".
        ' The loop flips an entry to "CRM" once that main ticket goes to CRM. Linked lines read
        ' this map to follow their main ticket.
        Dim CRMTicketR12Ind As New GBasic.GGenericCollection(Of String)
        For Each MainItem As Gdta.GOrderItem In NewIOpCol
            If MainItem.MainOrderItemID.Value = "0" Then
                CRMTicketR12Ind.Add("X", MainItem.OrderItemID.Value, Nothing, Nothing)
            End If
        Next MainItem

        '2005.05.11 debut
        resultTi = GSL.BeginTransaction
        ' GSL is opened first. If that fails, it is ended with False and the method returns,
        ' without touching GGC.
        If Not resultTi Then
            resultTi = GSL.EndTransaction(False)
            [Error].Level = GBasic.GDeclaration.EErrorLevel.Fatal
            RaiseEvent ErrorEvent([Error])
            HistoryLog.Log([Error].message.Message & " (" & ST.ConfirmationNumber.Value & ")", True, True)
            Return False
        End If

        ' If GGC cannot open, both transactions are ended with False, so GSL is not left open.
        resultTi = GGC.BeginTransaction
        If Not resultTi Then
            resultTi = GSL.EndTransaction(False)
            resultTi = GGC.EndTransaction(False)
            trace.Print(TraceLevel.Info, [Error].message.Message)
            RaiseEvent ErrorEvent([Error])
            HistoryLog.Log([Error].message.Message & " (" & ST.ConfirmationNumber.Value & ")", True, True)
            Return False
        End If
        ' Routing reads CRMTicketR12Ind as it stands at each step. A linked item processed before
        ' its main item therefore still sees "X" for that main.
        For Each IOp In NewIOpCol
            trace.Print(TraceLevel.Debug, "traitement produit : " & IOp.ProductID.Value & " QTY : " & IOp.Quantity.ToString)
            If Not IOp.SuccessfulFlag Then
                trace.Print(TraceLevel.Verbose, "OrderItem : " & IOp.OrderItemID.Value & " This Item was in error : " & IOp.ErrorMessage.Value)
            End If
            ClassTi = New GData.GTicket
            PTi = New Gdta.GPublishedTicket
            ' Resolves the published ticket from product, consumer category and price category. A
            ' miss ends both transactions with False and raises the current error.
            resultTi = CurrentPartnerContract.GetPublishedTicket(IOp.ProductID, IOp.ConsumerCategoryID, IOp.PriceCategoryID, PTi)
            If resultTi = False Then
                resultTi = GSL.EndTransaction(False)
                resultTi = GGC.EndTransaction(False)
                HistoryLog.Log([Error].message.Message & " (" & ST.ConfirmationNumber.Value & " " & IOp.ProductID.Value & ")", True, True)
                HistoryLog.Log(MMessage.FindMessage(1, 26), True, True)
                trace.Print(TraceLevel.Info, [Error].message.Message)
                RaiseEvent ErrorEvent([Error])
                Return False
            End If
            ' Fills ClassTi from the price group and ticket codes of the published ticket.
            ' ClassTi.Printable is read later for non-linked lines.
            resultTi = GD.FindTicketInPG(PTi.PriceGroupCompanyCode, PTi.PriceGroupCode, PTi.TicketCompanyCode, PTi.TicketCode, PTi.TicketMinUnit, ClassTi)
            If Not resultTi Then
                resultTi = GSL.EndTransaction(False)
                resultTi = GGC.EndTransaction(False)
                HistoryLog.Log([Error].message.Message & " (" & ST.ConfirmationNumber.Value & ")", True, True)
                HistoryLog.Log(MMessage.FindMessage(1, 26), True, True)
                trace.Print(TraceLevel.Info, [Error].message.Message)
                RaiseEvent ErrorEvent([Error])
                Return False
            End If
            ' Example: an item priced 12.5 with Quantity 2 adds 25 to iopsum, whichever route its
            ' ticket lines take later.
            iopsum += IOp.TicketPrice.Value * IOp.Quantity

            ' Any MainOrderItemID other than "0" marks the item as a ticket linked to a main item.
            LinkedTicket = (IOp.MainOrderItemID.Value <> "0")
            Dim UniqueTicketItem As New GBasic.GGenericCollection(Of Gdta.GTicketItem)
            Dim extendedTicket As Boolean = False
            ' Items with ticket items are routed one ticket item at a time. Items without any are
            ' wrapped once, with Nothing as the ticket item.
            If IOp.TicketItems.Count > 0 Then
                For Each ITi In IOp.TicketItems
                    ' debut 20011002
                    ITiOr = New IntegrationTicketOrder(IOp, ITi)
                    ' extendedTicket is recomputed for every ticket item, so one item can mix
                    ' lines booked with and without a data carrier.
                    If ITi.IsBookingWithoutDataCarrier Then
                        extendedTicket = True
                    Else
                        extendedTicket = False
                    End If
                    ' fin 20011002

                    If Not DTAConfig.ACType = GDta.GDeclaration.EControlType.None Then
                        ' Under access control, a line can go to CRM only when the order type is
                        ' manual and the item succeeded. Each branch below can then only narrow
                        ' this, except for the homogeneous-order override.
                        TicketItemSale = (IOp.OrderType = GDta.GDeclaration.EOrderType.enManual)
                        TicketItemSale = (TicketItemSale And IOp.SuccessfulFlag)

                        ' Linked and controlled lines need a booking without data carrier. Linked
                        ' and uncontrolled lines need separate printing relative to their main
                        ' item.
                        If LinkedTicket Then
                            If PTi.IsControlled.Value Then
                                TicketItemSale = (TicketItemSale And extendedTicket)
                                reason = ", Booked without KC : " & extendedTicket.ToString
                            Else
                                IsSeparatePrintingTicket = checkIfSeparatePrinting(NewIOpCol, IOp.MainOrderItemID, PTi)
                                TicketItemSale = (TicketItemSale And IsSeparatePrintingTicket)
                                reason = ", Separate printing : " & IsSeparatePrintingTicket.ToString
                                ' In a homogeneous order, a refused linked line still goes to CRM
                                ' when its main ticket is already marked "CRM", so it stays with
                                ' its main ticket.
                                If TicketItemSale = False And CRMMainTicketHomogenInd Then
                                    If CRMTicketR12Ind.ExistItem(ITiOr.MainOrderItemID.Value) Then
                                        If CRMTicketR12Ind.FindItem(ITiOr.MainOrderItemID.Value) = "CRM" Then
                                            TicketItemSale = True
                                            reason = reason & ", But main ticket (" & ITiOr.MainOrderItemID.Value & ") in CRM Orders : " & TicketItemSale.ToString
                                        End If
                                    End If
                                End If 'CRMMainTicketHomogenInd
                            End If
                        Else
                            ' MakeSeparatePrintingCol runs for every non-linked line before the
                            ' controlled test, whichever route the line then takes.
                            MakeSeparatePrintingCol(PTi, ClassTi)
                            If PTi.IsControlled.Value Then
                                TicketItemSale = (TicketItemSale And extendedTicket)
                                reason = ", Booked without KC : " & extendedTicket.ToString
                            Else
                                TicketItemSale = (TicketItemSale And ClassTi.Printable.Value)
                                reason = ", Printable : " & ClassTi.Printable.Value
                            End If
                        End If
                        trace.Print(TraceLevel.Verbose, "OrderItem : " & ITiOr.OrderItemID.Value & " integrated as CRM Order : " & TicketItemSale.ToString & _
                        ", Linked Ticket : " & LinkedTicket.ToString & ", Controled : " & PTi.IsControlled.Value.ToString & _
                        reason)
                    Else
                        ' Without access control, the item's success flag alone decides, and the
                        ' published ticket flags are not consulted.
                        TicketItemSale = IOp.SuccessfulFlag
                        trace.Print(TraceLevel.Verbose, "OrderItem : " & ITiOr.OrderItemID.Value & " integrated as CRM Order (ACType = None) : " & TicketItemSale.ToString)
                    End If
                    If TicketItemSale Then
                        ' A main ticket going to CRM changes its map entry from "X" to "CRM".
                        ' Later linked lines of that main follow it into CRM.
                        If ITiOr.MainOrderItemID.Value = "0" Then
                            If CRMTicketR12Ind.ExistItem(ITiOr.OrderItemID.Value) Then
                                If CRMTicketR12Ind.FindItem(ITiOr.OrderItemID.Value) = "X" Then
                                    CRMTicketR12Ind.Remove(ITiOr.OrderItemID.Value)
                                    CRMTicketR12Ind.Add("CRM", ITiOr.OrderItemID.Value, Nothing, Nothing)
                                End If
                            End If
                        End If
                        ' An anonymous contact or a missing client only raises a small warning and
                        ' a history entry; the line still goes to CRM.
                        If (CurrentPartner.Anonymous_ContactID.Value = ST.Contact_ContactID.Value And
                         CurrentPartner.Anonymous_CompanyCode.Value = ST.Contact_CompanyCode.Value) _
                         Or client Is Nothing Then
                            [Error].Class = Me.GetType.Name
                            [Error].Method = MethodBase.GetCurrentMethod().Name
                            [Error].Info = ST.Contract_Code.Value & " " & ST.Partner_Code.Value & " " & ST.Contact_ContactID.Value
                            [Error].message.Message = MMessage.FindMessage(1, 20)
                            [Error].Level = GBasic.GDeclaration.EErrorLevel.EHSmallWarning
                            HistoryLog.Log(MMessage.FindMessage(1, 20) & " (" & ST.ConfirmationNumber.Value & ")", True, True)
                            trace.Print(TraceLevel.Warning, [Error].message.Message)
                            RaiseEvent ErrorEvent([Error])
                        End If
                        ' A linked CRM line whose main ticket is not marked "CRM" has its
                        ' MainOrderItemID set to "0", so it stands as a main ticket in the CRM
                        ' order.
                        If LinkedTicket Then
                            If CRMTicketR12Ind.ExistItem(ITiOr.MainOrderItemID.Value) Then
                                If CRMTicketR12Ind.FindItem(ITiOr.MainOrderItemID.Value) <> "CRM" Then
                                    ITiOr.MainOrderItemID.Value = "0"
                                    trace.Print(TraceLevel.Verbose, "OrderItem : " & ITiOr.OrderItemID.Value & " changed from Linked ticket to main ticket")
                                End If
                            End If
                        End If
                        ' CRM lines with ticket items are keyed by TicketItemID, so two ticket
                        ' items of one order item stay separate until MakeQuantity merges them by
                        ' OrderItemID.
                        CRMIOpTiCol.Add(ITiOr, ITiOr.TicketItemID.Value, Nothing, Nothing)
                        CRMiopsum += ITiOr.TicketPrice.Value * ITiOr.Quantity
                    Else 'classic TG sale 
                        '20110701 debut
                        If LinkedTicket Then
                            ' The reverse case: a classic linked line whose main ticket went to
                            ' CRM becomes a main ticket in the classic sale and is logged in the
                            ' history.
                            If CRMTicketR12Ind.ExistItem(ITiOr.MainOrderItemID.Value) Then
                                If CRMTicketR12Ind.FindItem(ITiOr.MainOrderItemID.Value) = "CRM" Then
                                    ITiOr.MainOrderItemID.Value = "0"
                                    HistoryLog.Log(MMessage.FindMessage(1, 17) & " (" & ST.ConfirmationNumber.Value & ")", True, True)
                                    trace.Print(TraceLevel.Verbose, "OrderItem : " & ITiOr.OrderItemID.Value & " changed from Linked ticket to main ticket")
                                End If
                            End If
                        End If
                        '20110701 fin
                        IOpTiCol.Add(ITiOr, ITiOr.TicketItemID.Value, Nothing, Nothing)
                        trace.Print(TraceLevel.Debug, "Insertion produit : " & IOp.ProductID.Value & " QTY : " & IOp.Quantity.ToString & " position : " & IOpTiCol.Count.ToString)
                    End If
                Next ITi
            Else
                ' Without ticket items, the line follows its main ticket: CRM only if the main is
                ' marked "CRM", otherwise classic. Main items themselves always go classic here.
                ' These lines are keyed by OrderItemID.
                ITiOr = New IntegrationTicketOrder(IOp, Nothing)
                Dim CRMLinkTicOrder As String = ""
                If LinkedTicket Then
                    If CRMTicketR12Ind.ExistItem(ITiOr.MainOrderItemID.Value) Then
                        CRMLinkTicOrder = CRMTicketR12Ind.FindItem(ITiOr.MainOrderItemID.Value)
                    End If
                End If
                ' CRMLinkTicOrder stays empty for main items and for unknown mains, which sends
                ' them to the classic sale.
                If CRMLinkTicOrder = "CRM" Then
                    CRMIOpTiCol.Add(ITiOr, ITiOr.OrderItemID.Value, Nothing, Nothing)
                    CRMiopsum += ITiOr.TicketPrice.Value * ITiOr.Quantity
                Else
                    IOpTiCol.Add(ITiOr, ITiOr.OrderItemID.Value, Nothing, Nothing)
                    trace.Print(TraceLevel.Debug, "Insertion produit : " & IOp.ProductID.Value & " QTY : " & IOp.Quantity.ToString & " position : " & IOpTiCol.Count.ToString)
                End If
            End If
        Next IOp

        ' CRM lines need the order payment type code. If it is empty, the whole order fails as
        ' fatal and both transactions are ended with False.
        If CRMIOpTiCol.Count > 0 And DTAConfig.OrderPaymentTypeCode.Value = "" Then
            [Error].Class = Me.GetType.Name
            [Error].Method = MethodBase.GetCurrentMethod().Name
            [Error].Info = ST.Contract_Code.Value & " " & ST.Partner_Code.Value
            [Error].message.Message = MMessage.FindMessage(1, 18)
            [Error].Level = GBasic.GDeclaration.EErrorLevel.Fatal
            HistoryLog.Log(MMessage.FindMessage(1, 18) & " (" & DTAConfig.OrderPaymentTypeCode.Value & ")", True, True)
            HistoryLog.Log(MMessage.FindMessage(1, 26), True, True)
            resultIOp = GSL.EndTransaction(False)
            resultIOp = GGC.EndTransaction(False)
            trace.Print(TraceLevel.Info, [Error].message.Message)
            RaiseEvent ErrorEvent([Error])
            Return False
        End If

        ' The classic sale is recorded when there are classic lines, or when iopsum is non-zero
        ' even with none, since iopsum includes CRM lines. When skipped, resultTi keeps True from
        ' the last successful lookup, so the CRM step can still run.
        If (IOpTiCol.Count > 0 Or Math.Abs(iopsum) > 0) Then
            Dim TmpIOpTiCol As GGenericCollection(Of IntegrationTicketOrder)
            TmpIOpTiCol = MainTicketFirst(IOpTiCol)
            resultTi = AddSalesOfDTATransaction(ST, TmpIOpTiCol, ContractCustomer, ContractCustCompany, OnCredit, client, SalesCount, RefVoucher, CashDeskCode, iopsum, CRMiopsum)
        End If

        ' The CRM order is recorded only after a successful classic step or a skipped one. A
        ' classic failure leaves resultTi False for the shared end below.
        If resultTi AndAlso CRMIOpTiCol.Count > 0 Then
            ' make unique quantity line item
            Dim result = True, Amount As Double = 0
            Dim MakeQuantityCrmIOpTiCol As GGenericCollection(Of IntegrationTicketOrder)
            ' The amount returned here is used only in the trace line. A False result fails the
            ' order without calling AddCRMOrderOfDTAOrder.
            MakeQuantityCrmIOpTiCol = MakeQuantity(CRMIOpTiCol, result, Amount)
            trace.Print(TraceLevel.Verbose, "Order amount = " & CRMiopsum.ToString & ", sum of item = " & Amount.ToString & " number of item = " & MakeQuantityCrmIOpTiCol.Count.ToString)
            If result Then
                resultTi = AddCRMOrderOfDTAOrder(ST, MakeQuantityCrmIOpTiCol, client, CRMSalesCount, CashDeskCode, CashDeskModelCode, UserCode, CRMiopsum)
            Else
                resultTi = False
            End If
        End If

        ' Both transactions are ended with the same flag, so GSL and GGC finish alike. Neither
        ' call's own result is checked.
        GSL.EndTransaction(resultTi)
        GGC.EndTransaction(resultTi)
        ' fin 2005.05.11
        Return resultTi
    End Function

    ''' <summary>
    ''' Returns a collection with main tickets (MainOrderItemID "0") first and linked tickets after,
    ''' each group in its original order. Keys are renumbered from "0". Example: linked A, main B,
    ''' linked C gives B as "0", A as "1" and C as "2". Fewer than two lines come back as the same
    ''' collection, keys unchanged.
    ''' </summary>
    Private Function MainTicketFirst(ByVal OrderCol As GBasic.GGenericCollection(Of IntegrationTicketOrder)) As GBasic.GGenericCollection(Of IntegrationTicketOrder)
        Dim TmpOrderCol As GBasic.GGenericCollection(Of IntegrationTicketOrder)

        ' If No Matching Sum_Parent_Child ticket lines skip this method and exit function
        If OrderCol.Count < 2 Then Return OrderCol

        ' Renumbering avoids key clashes, because the input mixes TicketItemID and OrderItemID
        ' keys.
        TmpOrderCol = New GBasic.GGenericCollection(Of IntegrationTicketOrder)
        Dim Num As Integer = 0
        For Each OrderItemTicket As IntegrationTicketOrder In OrderCol
            If OrderItemTicket.MainOrderItemID.Value = "0" Then
                TmpOrderCol.Add(OrderItemTicket, Num.ToString, Nothing, Nothing)
                Num += 1
            End If
        Next OrderItemTicket
        For Each OrderItemTicket As IntegrationTicketOrder In OrderCol
            If OrderItemTicket.MainOrderItemID.Value <> "0" Then
                TmpOrderCol.Add(OrderItemTicket, Num.ToString, Nothing, Nothing)
                Num += 1
            End If
        Next OrderItemTicket
        Return TmpOrderCol
    End Function

    ''' <summary>
    ''' Merges CRM lines into one line per OrderItemID. The first line seen is kept, and each later
    ''' line with that ID adds exactly 1 to its Quantity, whatever that later line's own Quantity
    ''' is. Example: three lines for order item "7", each with Quantity 1, give one line with
    ''' Quantity 3. Merging always completes, even when result is set to False.
    ''' </summary>
    Private Function MakeQuantity(ByVal OrderCol As GBasic.GGenericCollection(Of IntegrationTicketOrder), ByRef result As Boolean, ByRef Amount As Double) As GBasic.GGenericCollection(Of IntegrationTicketOrder)
        Dim TmpOrderCol As New GBasic.GGenericCollection(Of IntegrationTicketOrder)
        ' For B2B Order 2000.11.26
        Dim Key1 As String
        result = True
        Amount = 0

        For Each OrderItemTicket As IntegrationTicketOrder In OrderCol
            Key1 = OrderItemTicket.OrderItemID.Value
            ' Any ticket-type line booked with a data carrier sets result to False and is traced
            ' in full. The loop goes on, so every such line is reported.
            If OrderItemTicket.OrderItemType = GDta.GOrderItem.OrderItemTypeEnum.enTicket And Not OrderItemTicket.IsBookingWithoutDataCarrier Then
                trace.Print(TraceLevel.Info, "ERROR on ticketItem :[" & OrderItemTicket.TicketItemID.Value & "] of order [" & OrderItemTicket.Order_InternalRef.Value & "]")
                trace.Print(TraceLevel.Info, "This ticket is booked with datacarrier : (" & OrderItemTicket.ProductID.Value & ")")
                trace.PrintObject(TraceLevel.Info, "Ticket Item : ", OrderItemTicket)
                result = False
            End If

            ' The stored line's Quantity is changed in place when a duplicate arrives.
            If TmpOrderCol.ExistItem(Key1) Then
                TmpOrderCol(Key1).Quantity += 1
            Else
                TmpOrderCol.Add(OrderItemTicket, Key1, Nothing, Nothing)
            End If
        Next OrderItemTicket

        ' Amount is summed only when verbose or debug tracing is on. Otherwise it stays 0, so it
        ' must not drive any decision.
        If trace.IsTraceEnabled(TraceLevel.Verbose) Or trace.IsTraceEnabled(TraceLevel.Debug) Then
            For Each OrderItemTicket As IntegrationTicketOrder In TmpOrderCol
                Amount += OrderItemTicket.TicketPrice.Value * OrderItemTicket.Quantity
            Next OrderItemTicket
        End If

        ' For B2B Order 2000.11.26 end B2B
        Return TmpOrderCol
    End Function

    ''' <summary>
    ''' Returns True for identical references without any lookup. Otherwise both contacts are loaded
    ''' under one company code and compared as B2C contacts. Every other outcome is False, including
    ''' both contacts missing and any non-B2C contact.
    ''' </summary>
    Private Function IsItSameContact(ByVal companyCode As String, ByVal contactRef1 As String, ByVal contactRef2 As String) As Boolean
        Dim contact1 As GDta.GContact
        Dim contact2 As GDta.GContact

        trace.Print(TraceLevel.Verbose, "Contact 1ier produit : " & contactRef1)
        trace.Print(TraceLevel.Verbose, "Contact 2ieme produit : " & contactRef2)

        ' The comparison is exact and case-sensitive, so "a1" and "A1" fall through to the
        ' lookups.
        If contactRef1 = contactRef2 Then
            trace.Print(TraceLevel.Verbose, "Contacts identiques")
            Return True
        End If

        contact1 = Gdta.GContact.GetContact(New GBString(companyCode), New GBString(contactRef1))
        contact2 = Gdta.GContact.GetContact(New GBString(companyCode), New GBString(contactRef2))

        ' When only one contact is found, the answer is False. When both are missing, neither
        ' TypeOf test passes, so the method also ends at the final False.
        If (contact1 IsNot Nothing And contact2 Is Nothing) Then
            trace.Print(TraceLevel.Verbose, "Contact 1  existe mais contact 2 n'existe pas")
            Return False
        End If
        If (contact1 Is Nothing And contact2 IsNot Nothing) Then
            trace.Print(TraceLevel.Verbose, "Contact 2  existe mais contact 1 n'existe pas")
            Return False
        End If

        ' Non-short-circuit And evaluates both TypeOf tests. A missing contact fails its test and
        ' never reaches the B2C cast.
        If TypeOf contact1 Is Gdta.GB2CContact And TypeOf contact2 Is Gdta.GB2CContact Then
            Dim B2CContact1 As Gdta.GB2CContact
            Dim B2CContact2 As Gdta.GB2CContact
            B2CContact1 = contact1
            B2CContact2 = contact2
            If B2CContact1.LastName.Value = B2CContact2.LastName.Value AndAlso _
                B2CContact1.FirstName.Value = B2CContact2.FirstName.Value Then
                trace.Print(TraceLevel.Verbose, "Contacts avec noms et prénoms identiques")
                Return True
            End If
            ' Client codes decide only when both are filled in. Equal names return True before
            ' this test, so matching codes are checked only for contacts whose names differ.
            If Not String.IsNullOrEmpty(B2CContact1.ClientCode.Value) And _
                Not String.IsNullOrEmpty(B2CContact2.ClientCode.Value) Then
                trace.Print(TraceLevel.Verbose, "Code client 1 : " & B2CContact1.ClientCode.Value)
                trace.Print(TraceLevel.Verbose, "Code client 2 : " & B2CContact2.ClientCode.Value)
                Return (B2CContact1.ClientCode.Value = B2CContact2.ClientCode.Value)
            End If
        End If

        ' Reached by B2C contacts with different names and at least one empty client code, and by
        ' every non-B2C or missing pair.
        Return False
    End Function
End Class
