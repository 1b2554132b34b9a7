' Turns one integration order and its ticket items into back-office sale records: an order header,
' one sale line per item, more-info rows for those lines, and a payment order, all tied to a
' client and a cash-state reference. AddCRMOrderOfDTAOrder first reorders the items so that main
' items come before their linked items and accessory products become main items. It then takes the
' order, client and payment codes from the last codes stored for the cash desk. Each item is
' resolved through the partner contract, the price group, the ticket and the tax rate before its
' line is inserted, and its integration status is updated right after its rows. A failed lookup or
' insert logs the error, raises ErrorEvent and returns False, leaving earlier inserts in place,
' and only full success adds the line count to Compte.
Imports GDta.GDeclaration
Imports GData.GDeclaration
Imports DallaBex.GDeclaration
Imports GBasic.GDeclaration
Imports GBasic
Imports SelraLia
Imports System.Collections.Generic


Partial Public Class GSaleGenerator

    ''' <summary>
    ''' Returns True only after the header, every item line, their more-info rows and the payment
    ''' order have all been inserted, and Compte grows by the number of lines only in that case. A
    ''' Nothing client is replaced by a new anonymous client. OrderCol is rebuilt locally, but the
    ''' item objects in it are the caller's and are modified here (MainOrderItemID and integration
    ''' status).
    ''' </summary>
    Private Function AddCRMOrderOfDTAOrder(ByVal ST As IntegrationOrder, ByVal OrderCol As GGenericCollection(Of IntegrationTicketOrder), ByVal client As DallaBex.GClient, ByRef Compte As Integer, ByVal CashDeskCode As GBasic.GBString, ByVal CashDeskModelCode As GBasic.GBString, ByVal UserCode As GBasic.GBString, ByVal OrderAmount As Double) As Boolean

        Dim GCSorder As New DallaBex.GOrder
        ' A single sale-line object is reused for every item. Each pass overwrites its fields and
        ' gives it a fresh InternalRef before AddNew, so any field not set in a pass keeps the
        ' previous item's value.
        Dim GCSSaleOrder As New DallaBex.GSOOrder
        Dim GCSPayOrder As New DallaBex.GPaymentOrder
        Dim GCSMIOrder As New DallaBex.GSMIOrder
        Dim GTax As New GData.GTax
        Dim GPublishedTicket As GDta.GPublishedTicket
        Dim IntegrationTicketOrder As IntegrationTicketOrder
        ' Counts the sale lines written. It numbers each line through InsertNum and is added to
        ' Compte when the whole order succeeds.
        Dim n As Integer
        Dim result As Boolean
        Dim lastcode As Long
        Dim GTicket As GData.GTicket
        Dim TaxAmount As New GBDouble
        Dim GPriceGroup As GData.GPriceGroup
        Dim OrderCode As String
        Dim GCIntegrationLinkAttributes As GGenericCollection(Of GDta.GOrderItemAttribute) = Nothing
        ' Maps the InternalRef of each main sale line to its item's OrderItemID, so that linked
        ' items can find their main line.
        Dim oList As New GCollectionDouble
        Dim GMoreinfo As GData.GMoreInfo
        Dim findnext As New GBBoolean
        Dim LinkedToMainTicket As New GBBoolean
        Dim GCRIInfoClient As DallaBex.GDeclaration.EInfoClient
        Dim MILinkQuantity As Short

        trace.Print(TraceLevel.Info, "Début de la remise en ordre")
        trace.Print(TraceLevel.Info, "Etat de l'order :")

        Dim result2 As Boolean
        Dim orderitemlist As New SortedList(Of String, IntegrationTicketOrder)
        Dim newOrderCol As GGenericCollection(Of IntegrationTicketOrder)
        Dim lastClientCode As Integer

        For Each IntegrationTicketOrder In OrderCol
            trace.Print(TraceLevel.Info, "Produit = " & IntegrationTicketOrder.ProductID.Value + " Id = " + IntegrationTicketOrder.OrderItemID.Value + " mainId = " & IntegrationTicketOrder.MainOrderItemID.Value)
            Dim str As String
            ' The key places each item beside its main item's id. A main item 12 gets "12-0" and
            ' an item 15 linked to it gets "12-15", so the main item sorts just ahead of the items
            ' linked to it. Two items that produce the same key make SortedList.Add throw
            ' ArgumentException.
            If (IntegrationTicketOrder.MainOrderItemID.Value = "0") Then
                str = IntegrationTicketOrder.OrderItemID.Value + "-" + "0"
            Else
                str = IntegrationTicketOrder.MainOrderItemID.Value + "-" + IntegrationTicketOrder.OrderItemID.Value
            End If
            orderitemlist.Add(str, IntegrationTicketOrder)
        Next

        trace.Print(TraceLevel.Info, "Première remise en ordre : ")
        newOrderCol = New GGenericCollection(Of IntegrationTicketOrder)

        For Each item As String In orderitemlist.Keys
            Dim ItemOrder As IntegrationTicketOrder = orderitemlist.Item(item)
            trace.Print(TraceLevel.Info, "Produit = " & ItemOrder.ProductID.Value + " Id = " + ItemOrder.OrderItemID.Value + " mainId = " + ItemOrder.MainOrderItemID.Value)
            newOrderCol.Add(ItemOrder)
        Next
        ' From here on OrderCol is the sorted copy, and the caller's collection keeps its own
        ' order.
        OrderCol = newOrderCol

        Dim OrderContainsAccesoryProd As Boolean = False
        ' An item is an accessory product when its ProductID ends with any KeyCodes suffix. With
        ' no KeyCodes, the second reordering below is skipped.
        If (KeyCodes IsNot Nothing AndAlso KeyCodes.Length > 0) Then
            For Each code As String In KeyCodes
                For Each it As GDta.GOrderItem In OrderCol
                    If it.ProductID.Value.EndsWith(code) Then
                        OrderContainsAccesoryProd = True
                    End If

                Next
            Next
        End If

        If OrderContainsAccesoryProd Then
            Dim OrderColWithSomeNulMainProductId As New GGenericCollection(Of IntegrationTicketOrder)
            Dim cpitemref As IntegrationTicketOrder = Nothing
            Dim AccessoryProductWereTraited As Boolean
            For Each item As IntegrationTicketOrder In OrderCol

                AccessoryProductWereTraited = False

                ' cpitemref marks the first item of the current run of items that share a contact,
                ' as judged by IsItSameContact against that first item. A change of contact starts
                ' a new run.
                If cpitemref Is Nothing OrElse Not IsItSameContact(CompanyCode.Value, cpitemref.Contact_ContactID.Value, item.Contact_ContactID.Value) Then
                    cpitemref = item
                    trace.Print(TraceLevel.Info, "Premier produit = " & item.ProductID.Value)
                End If

                For Each KeyCode As String In KeyCodes
                    If item.ProductID.Value.EndsWith(KeyCode) Then
                        trace.Print(TraceLevel.Info, "Produit trouvé = " & item.ProductID.Value)
                        ' An accessory product is detached from any main item and becomes a main
                        ' line itself, so it gets MainInternalRef 0 when its line is written.
                        item.MainOrderItemID.Value = "0"
                        ' When the run's first item is already in the new collection, the
                        ' accessory is added with that item's index as the third Add argument,
                        ' which positions it by the run's start rather than at the end. Otherwise
                        ' it is appended.
                        If OrderColWithSomeNulMainProductId.Contains(cpitemref) Then
                            OrderColWithSomeNulMainProductId.Add(item, , OrderColWithSomeNulMainProductId.IndexOf(cpitemref))
                        Else
                            OrderColWithSomeNulMainProductId.Add(item)
                        End If
                        AccessoryProductWereTraited = True
                        ' Stops at the first matching suffix so that each item is added only once.
                        Exit For
                    End If
                Next

                ' Items that match no suffix are appended in their sorted order, with their links
                ' unchanged.
                If Not AccessoryProductWereTraited Then
                    OrderColWithSomeNulMainProductId.Add(item)
                End If
            Next
            OrderCol = OrderColWithSomeNulMainProductId
            trace.Print(TraceLevel.Info, "Fin de la remise en ordre")

            For Each item As IntegrationTicketOrder In OrderCol
                trace.Print(TraceLevel.Info, "Produit = " & item.ProductID.Value + " Id = " + item.OrderItemID.Value + " mainId = " & item.MainOrderItemID.Value)
            Next
        End If

        ' The cash-state reference is kept on the instance across calls. It is rebuilt only when
        ' it is empty or when its prefix (company, user, cash-desk model and cash desk, each
        ' trimmed) no longer matches, and the rebuilt value appends the current time as
        ' ddMMyyyyhhmmss. Every sale line of the order carries it.
        OrderCode = Trim(Me.CompanyCode.Value) + Trim(UserCode.Value) + Trim(CashDeskModelCode.Value) + Trim(CashDeskCode.Value)
        If Me.scashinternalref = "" OrElse Not Me.scashinternalref.StartsWith(OrderCode) Then
            Me.scashinternalref = Trim(Me.CompanyCode.Value) + Trim(UserCode.Value) + Trim(CashDeskModelCode.Value) + Trim(CashDeskCode.Value) + Now.ToString("ddMMyyyyhhmmss")
        End If
        ' Reads the last order code used for this cash desk into lastcode, which is incremented
        ' when the header code is built below.
        result2 = DallaBexGGCGlobal_definst.GGC.FindLastOrderCodeInDB(CashDeskCode, lastcode)

        Dim ContractCustCode1 As New GBasic.GBString
        Dim ContractCustCCode1 As New GBasic.GBString
        Dim boolvisitor As Boolean
        ' Fills the contract customer codes from ST. An empty code means the header and the
        ' payment order skip their contract customer fields.
        Me.GetContractCustomer(ST, ContractCustCode1, ContractCustCCode1, boolvisitor)

        ' Without a client, an anonymous one is created with the next client number for the cash
        ' desk, padded to seven digits: desk "C1" with last number 7 gives "C10000008".
        If client Is Nothing Then
            result2 = DallaBexGGCGlobal_definst.GGC.FindLastClientCodeInDB(CashDeskCode, lastClientCode)
            lastClientCode = lastClientCode + 1
            client = New DallaBex.GClient
            client.Code.Value = CashDeskCode.Value + lastClientCode.ToString("000000#")
            client.CompanyCode.Value = CompanyCode.Value
            client.Name.Value = "Anonymous"
            client.ContractCustomer_Code.Value = ContractCustCode1.Value
            client.ContractCustomer_CompanyCode.Value = ContractCustCCode1.Value
            ' The client must exist before the header refers to its code. If this insert fails,
            ' nothing else has been written yet.
            result2 = client.AddNew(False)
            If result2 = False Then
                trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.Error)
                HistoryLog.Log(GGlobal.Error.message.Message & " " + "(" + ST.ConfirmationNumber.Value + ")", True, True)
                result = False
                Return result
            End If
        End If
        If ContractCustCode1.Value <> "" Then
            GCsorder.ContractCustomer_Code.Value = ContractCustCode1.Value
            GCsorder.ContractCustomer_CompanyCode.Value = ContractCustCCode1.Value
        End If

        If ST.VoucherNumber.Value <> "" Then
            GCsorder.Voucher.Value = ST.VoucherNumber.Value
        End If

        ' The order code is the trimmed cash desk code plus the next number padded to twelve
        ' digits: desk "C1" with last code 41 gives "C1000000000042".
        lastcode = lastcode + 1
        OrderCode = Trim(CashDeskCode.Value) + Format(lastcode, "00000000000#")
        GCsorder.Code.Value = OrderCode

        Dim ContractCust As New GData.GContractCustomer
        ' A contract customer flagged with OrderEntry only produces an informational message and a
        ' log entry, and the order is still created.
        If GDataGDGlobal_definst.GD.FindContractCustomer(ContractCustCCode1, ContractCustCode1, ContractCust) Then
            If ContractCust.OrderEntry.Value Then
                RaiseEvent MessageEvent(MMessage.FindMessage(1, 30) + " " + "(" + OrderCode + ")")
                HistoryLog.Log(MMessage.FindMessage(1, 30) + " " + "(" + OrderCode + ")", True, True)
            End If
        End If

        GCsorder.Client_Code.Value = client.Code.Value
        GCsorder.CompanyCode.Value = Me.CompanyCode.Value
        GCsorder.EditionDate.Value = Now
        GCsorder.OrderDate.Value = ST.OrderDate.Value
        GCsorder.CancelDate.SetDateNull()
        GCsorder.CancelReason_ListCode.Value = "*"
        ' TotalAmount comes from the caller's OrderAmount rather than from the lines below, and
        ' the payment order later uses the same amount.
        GCsorder.TotalAmount.Value = OrderAmount
        GCsorder.WorkTable = EOrderWorkTable.EOWTCurrent
        GCsorder.ExternalRef.Value = ST.ConfirmationNumber.Value
        Dim expectedSaleDate As New GBasic.GBDate
        ' The expected sale date starts at the configured EndDate. Whenever IsSupTo holds against
        ' an item's ValidityStartDate, it takes that date, which moves it down to the earliest
        ' start date. Each deposit item resets it to Now, and a later non-deposit item with an
        ' earlier start date can still lower it again.
        expectedSaleDate.Value = GGlobal.GDataGDGlobal_definst.GD.GDConfig.EndDate.Value

        For Each IntegrationTicketOrder In OrderCol
            If IntegrationTicketOrder.IsDepotTicket.Value Then
                expectedSaleDate.Value = Now
            Else
                If expectedSaleDate.IsSupTo(IntegrationTicketOrder.ValidityStartDate) Then
                    expectedSaleDate.Value = IntegrationTicketOrder.ValidityStartDate.Value
                End If
            End If
        Next

        GCsorder.ExpectedSaleDate.Value = expectedSaleDate.Value
        ' The order goes to home unless a DELIVERYPOINT attribute resolves to a cash desk model
        ' below.
        GCsorder.SendToHome.Value = True

        Dim GOrderAttributeCol As GGenericCollection(Of GDta.GOrderAttribute) = Nothing

        result2 = ST.GetAllAttributes(GOrderAttributeCol)

        If result2 = False Then
            trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.Error)
            HistoryLog.Log(GGlobal.Error.message.Message & " " + "(" + ST.ConfirmationNumber.Value + ")", True, True)
            result = result2
            Return result
        Else
            If Not GOrderAttributeCol Is Nothing AndAlso GOrderAttributeCol.Count > 0 Then
                For Each GOrderAttribute As GDta.GOrderAttribute In GOrderAttributeCol
                    ' The key match ignores case. The attribute's string value is looked up as a
                    ' cash desk model of this company; a failed lookup is ignored, and if several
                    ' attributes resolve, the last one sets SaleCashDeskModel.
                    If GOrderAttribute.AKey.Value.ToUpper = "DELIVERYPOINT" AndAlso _
                       GOrderAttribute.Type = EAttributeType.STExternalInfo AndAlso _
                       Not String.IsNullOrEmpty(GOrderAttribute.StringValue.Value) Then

                        Dim GCashDeskModel As New GData.GCashDeskModel
                        result2 = GDataGDGlobal_definst.GD.FindCashDeskModel(CompanyCode, GOrderAttribute.StringValue, GCashDeskModel)
                        If result2 Then
                            GCsorder.SaleCashDeskModel.Value = GCashDeskModel.Code.Value
                            GCsorder.SendToHome.Value = False
                        End If
                    End If
                Next
            End If

            ' The header is inserted before any line, because each line carries its code.
            ' LastOrderCode is stored only after this insert succeeds.
            result2 = GCsorder.AddNew(False)
            If result2 = False Then
                trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.Error)
                HistoryLog.Log(GGlobal.Error.message.Message & " " + "(" + ST.ConfirmationNumber.Value + ")", True, True)
                result = result2
                Return result
            End If
            DallaBexGGCGlobal_definst.GGC.LastOrderCode = lastcode

            For Each IntegrationTicketOrder In OrderCol

                GPublishedTicket = New GDta.GPublishedTicket
                ' Each item is resolved as a chain: the published ticket from the partner contract
                ' by product, consumer and price category, then its price group, then the ticket
                ' inside that group, then the tax rate in force at ST.InsertDate. A failure at any
                ' step marks the error EInfo and returns False, leaving the header and earlier
                ' lines in the database.
                result2 = CurrentPartnerContract.GetPublishedTicket(IntegrationTicketOrder.ProductID, IntegrationTicketOrder.ConsumerCategoryID, IntegrationTicketOrder.PriceCategoryID, GPublishedTicket)

                If result2 = False Then
                    GGlobal.Error.Level = EErrorLevel.EInfo
                    trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.Error)
                    HistoryLog.Log(GGlobal.Error.message.Message & " " + "(" + ST.ConfirmationNumber.Value + ")", True, True)
                    result = False
                    Return result
                End If

                GPriceGroup = New GData.GPriceGroup
                result2 = GDataGDGlobal_definst.GD.FindPriceGroup(GPublishedTicket.PriceGroupCompanyCode, GPublishedTicket.PriceGroupCode, GPriceGroup)
                If result2 = False Then
                    GGlobal.Error.Level = EErrorLevel.EInfo
                    trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.Error)
                    HistoryLog.Log(GGlobal.Error.message.Message & " " + "(" + ST.ConfirmationNumber.Value + ")", True, True)
                    result = False
                    Return result
                End If

                GTicket = New GData.GTicket
                result2 = GDataGDGlobal_definst.GD.FindTicketInPG(GPriceGroup.CompanyCode, _
                    GPriceGroup.Code, GPublishedTicket.TicketCompanyCode, GPublishedTicket.TicketCode, _
                    GPublishedTicket.TicketMinUnit, GTicket)
                If result2 = False Then
                    GGlobal.Error.Level = EErrorLevel.EInfo
                    trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.Error)
                    HistoryLog.Log(GGlobal.Error.message.Message & " " + "(" + ST.ConfirmationNumber.Value + ")", True, True)
                    result = False
                    Return result
                End If

                result2 = GDataGDGlobal_definst.GD.FindTaxRate(GTicket.Tax_CompanyCode, GTicket.TaxCode, ST.InsertDate, TaxAmount)
                If result2 = False Then
                    GGlobal.Error.Level = EErrorLevel.EInfo
                    trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.Error)
                    HistoryLog.Log(GGlobal.Error.message.Message & " " + "(" + ST.ConfirmationNumber.Value + ")", True, True)
                    result = False
                    Return result
                End If

                Dim ResultClient As New DallaBex.GClient
                Dim Contactg As GDta.GContact = Nothing
                Dim tmp As String
                ' A ticket-level contact that differs from the order contact takes precedence. tmp
                ' keeps the id that was tried, for the log message below.
                If ((Not [String].IsNullOrEmpty(IntegrationTicketOrder.TContact_Id.Value)) AndAlso IntegrationTicketOrder.TContact_Id.Value <> IntegrationTicketOrder.Contact_ContactID.Value) Then
                    tmp = IntegrationTicketOrder.TContact_Id.Value
                    Contactg = GDta.GContact.GetContact(IntegrationTicketOrder.TContact_CompanyCode, IntegrationTicketOrder.TContact_Id)
                Else
                    tmp = IntegrationTicketOrder.Contact_ContactID.Value
                    Contactg = GDta.GContact.GetContact(IntegrationTicketOrder.Contact_CompanyCode, IntegrationTicketOrder.Contact_ContactID)
                End If

                If Not Contactg Is Nothing Then
                    ' Only B2C contacts are converted into a client for the line, and other
                    ' contact types fall back to the order's client.
                    If TypeOf Contactg Is GDta.GB2CContact Then
                        'Personne physique 
                        result2 = GPersonToClient.person2Client(DirectCast(Contactg, GDta.GB2CContact), ResultClient, ST.OrderDate)
                        If result2 = False Then
                            GGlobal.Error.Level = EErrorLevel.EInfo
                            trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
                            RaiseEvent ErrorEvent(GGlobal.Error)
                            HistoryLog.Log(GGlobal.Error.message.Message & " " + "(" + ST.ConfirmationNumber.Value + ")", True, True)
                            result = False
                            Return result
                        End If
                    Else
                        ResultClient = client
                    End If
                Else
                    ' A missing contact builds its own error, with the item's Order_InternalRef as
                    ' Info, instead of relying on an error set by the lookup.
                    GGlobal.Error.message.Message = MMessage.FindMessage(1, 15)
                    GGlobal.Error.Class = Me.GetType.Name
                    GGlobal.Error.Method = System.Reflection.MethodBase.GetCurrentMethod.Name
                    GGlobal.Error.Info = IntegrationTicketOrder.Order_InternalRef.Value
                    GGlobal.Error.Level = EErrorLevel.EInfo
                    trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
                    HistoryLog.Log(MMessage.FindMessage(1, 15) + " " + "(" + tmp + ")", True, True)
                    HistoryLog.Log(MMessage.FindMessage(1, 28), True, True)

                    RaiseEvent ErrorEvent(GGlobal.Error)
                    result = False
                    Return result
                End If
                n = n + 1

                GCSSaleOrder.Order_Code.Value = OrderCode
                GCSSaleOrder.OrderCompanyCode.Value = CompanyCode.Value
                ' Amount is the unsigned price times quantity, while Quantity and TicketPrice
                ' below are negated for a sale and kept positive for ReturnDTA. For example, two
                ' tickets at 15 on a sale give Amount 30, Quantity -2 and TicketPrice -15.
                GCSSaleOrder.Amount.Value = IntegrationTicketOrder.TicketPrice.Value * IntegrationTicketOrder.Quantity
                GCSSaleOrder.SCashState_InternalRef.Value = scashinternalref
                GCSSaleOrder.Client_Code.Value = ResultClient.Code.Value
                GCSSaleOrder.ClientCompanyCode.Value = ResultClient.CompanyCode.Value
                GCSSaleOrder.CompanyCode.Value = CompanyCode.Value
                GCSSaleOrder.Deposit.Value = IntegrationTicketOrder.IsDepotTicket.Value
                ' A missing validity start defaults to today. If the ticket cannot compute an end
                ' date in its price group, the line is valid only on its start day.
                If IntegrationTicketOrder.ValidityStartDate.DateIsNull Then
                    GCSSaleOrder.StartValidityDate.Value = Today
                Else
                    GCSSaleOrder.StartValidityDate.Value = IntegrationTicketOrder.ValidityStartDate.Value
                End If
                If Not GTicket.CalculateStopValidityDateInPG(GPriceGroup, GCSSaleOrder.StartValidityDate, GPublishedTicket.TicketUsage, GCSSaleOrder.EndValidityDate) Then
                    GCSSaleOrder.EndValidityDate.Value = GCSSaleOrder.StartValidityDate.Value
                End If
                GCSSaleOrder.InsertDate.Value = Now
                ' Each line gets a new InternalRef. This value links the more-info rows to the
                ' line and, for main items, is recorded in oList.
                GCSSaleOrder.InternalRef = GBasicGBGlobal_definst.GB.InternalRef

                ' Main items have no parent. A linked item takes its parent's InternalRef from
                ' oList by the parent's OrderItemID, so the parent must appear earlier in
                ' OrderCol.
                If IntegrationTicketOrder.MainOrderItemID.Value = "0" Then
                    GCSSaleOrder.MainInternalRef = 0
                    GCSSaleOrder.LinkQuantity = 0
                    oList.Add(GCSSaleOrder.InternalRef, IntegrationTicketOrder.OrderItemID.Value)
                    trace.Print(TraceLevel.Info, "Produit Principal =" + GCSSaleOrder.TicketCode.Value + ", Ref =" + GCSSaleOrder.InternalRef.ToString + ", DTA ID =" + IntegrationTicketOrder.OrderItemID.Value)

                Else

                    GCSSaleOrder.MainInternalRef = CType(oList.FindItem(IntegrationTicketOrder.MainOrderItemID.Value), Double)
                    GCSSaleOrder.LinkQuantity = 1
                    trace.Print(TraceLevel.Info, "Produit Lié =" + GCSSaleOrder.TicketCode.Value + ", Ref =" + GCSSaleOrder.InternalRef.ToString + ", DTA ID =" + IntegrationTicketOrder.OrderItemID.Value)
                    trace.Print(TraceLevel.Info, "Lié au Principal =" + GCSSaleOrder.TicketCode.Value + ", Ref =" + GCSSaleOrder.MainInternalRef.ToString + ", DTA ID =" + IntegrationTicketOrder.MainOrderItemID.Value)

                End If

                GCSSaleOrder.MainCurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
                GCSSaleOrder.PriceGroupCode.Value = GPublishedTicket.PriceGroupCode.Value

                If IntegrationTicketOrder.OperationType = EOperationType.ReturnDTA Then
                    GCSSaleOrder.Quantity = IntegrationTicketOrder.Quantity
                    GCSSaleOrder.TicketPrice.Value = IntegrationTicketOrder.TicketPrice.Value
                Else
                    GCSSaleOrder.Quantity = IntegrationTicketOrder.Quantity * -1
                    GCSSaleOrder.TicketPrice.Value = IntegrationTicketOrder.TicketPrice.Value * -1
                End If
                GCSSaleOrder.TaxRate.Value = TaxAmount.Value

                GCSSaleOrder.TicketCode.Value = GPublishedTicket.TicketCode.Value
                GCSSaleOrder.TicketCompanyCode.Value = GPublishedTicket.TicketCompanyCode.Value
                GCSSaleOrder.TicketLabel.Value = GTicket.Label.Value
                GCSSaleOrder.TicketMinUnit = GPublishedTicket.TicketMinUnit
                GCSSaleOrder.TicketUsage = GPublishedTicket.TicketUsage

                GCSSaleOrder.InsertNum = n
                GCSSaleOrder.ExternalRef.Value = ST.ConfirmationNumber.Value
                GCSSaleOrder.WorkTable = EOrderWorkTable.EOWTCurrent

                ' If the line insert fails, the method returns False, and the header and earlier
                ' lines stay written.
                result2 = GCSSaleOrder.AddNew(False)
                If result2 = False Then
                    GGlobal.Error.Level = EErrorLevel.EInfo
                    trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.Error)
                    HistoryLog.Log(GGlobal.Error.message.Message & " " + "(" + ST.ConfirmationNumber.Value + ")", True, True)
                    result = False
                    Return result
                End If

                'Attributs
                GCIntegrationLinkAttributes = New GGenericCollection(Of GDta.GOrderItemAttribute)
                ' The item's own attributes are written first. The same collection is checked
                ' below so that a linked more-info definition the item already supplied is not
                ' generated twice.
                result2 = IntegrationTicketOrder.GetAllAttributes(GCIntegrationLinkAttributes)

                Dim GCIATTMoreInfo As GDta.GOrderItemAttribute

                For Each GCIATTMoreInfo In GCIntegrationLinkAttributes

                    ' Only attributes that SaleMoreInfoManager accepts for this published ticket
                    ' become more-info rows.
                    If SaleMoreInfoManager(GPublishedTicket, GCIATTMoreInfo.AKey.Value) Then

                        GCSMIOrder = New DallaBex.GSMIOrder

                        GCSMIOrder.Companycode.Value = GCSSaleOrder.CompanyCode.Value
                        ' An attribute key is split at its last hyphen into company and code:
                        ' "AB-C-7" gives MoreInfoCompanyCode "AB-C" and MoreInfoCode "7". A key
                        ' without a hyphen makes Substring throw ArgumentOutOfRangeException.
                        GCSMIOrder.MoreInfoCompanyCode.Value = GCIATTMoreInfo.AKey.Value.Substring(0, GCIATTMoreInfo.AKey.Value.LastIndexOf("-"c))
                        GCSMIOrder.MoreInfoCode.Value = GCIATTMoreInfo.AKey.Value.Substring(GCIATTMoreInfo.AKey.Value.LastIndexOf("-"c) + 1)
                        GCSMIOrder.Info.Value = GCIATTMoreInfo.StringValue.Value

                        ' NumOrder numbers the rows from 1 to the order item's Quantity, which is
                        ' positive for a sale (the line's own Quantity is negated above).
                        For i As Int16 = 1 To IntegrationTicketOrder.Quantity
                            ' The same object is re-added once per unit with a new NumOrder and a
                            ' fresh InternalRef, so each insert is a separate row. A quantity of
                            ' zero writes no rows.
                            GCSMIOrder.NumOrder = i
                            GCSMIOrder.Order_Code.Value = OrderCode
                            GCSMIOrder.SOOrder_InternalRef = GCSSaleOrder.InternalRef
                            GCSMIOrder.WorkTable = EOrderWorkTable.EOWTCurrent
                            GCSMIOrder.InternalRef = GBasicGBGlobal_definst.GB.InternalRef

                            result2 = GCSMIOrder.AddNew(False)

                            If result2 = False Then
                                GGlobal.Error.Level = EErrorLevel.EInfo
                                trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
                                RaiseEvent ErrorEvent(GGlobal.Error)
                                HistoryLog.Log(GGlobal.Error.message.Message & " " + "(" + ST.ConfirmationNumber.Value + ")", True, True)
                                result = False
                                Return result
                            End If
                        Next
                    End If
                Next
                Dim GMoreInfoGenFound As New GBBoolean
                GMoreinfo = New GData.GMoreInfo
                ' Walks the more-info definitions linked to the ticket in its price group,
                ' FindFirst and then FindNext with the same state variables, until a call returns
                ' False. A definition is handled only when findnext is set after that call.
                result2 = GTicket.FindFirstLinkMoreInfoInPG(GPriceGroup, GMoreinfo, LinkedToMainTicket, findnext, GCSSaleOrder.StartValidityDate, _
                    GCSSaleOrder.EndValidityDate, GCSSaleOrder.TicketUsage, MILinkQuantity, GMoreInfoGenFound)

                Do While result2
                    Dim addMI As Boolean = True
                    If findnext.Value Then
                        ' A definition whose company and code match one of the item's attributes
                        ' is skipped, because that row was already written above.
                        If GCIntegrationLinkAttributes.Count > 0 Then
                            For Each GCIATTMoreInfo In GCIntegrationLinkAttributes

                                If GMoreinfo.Code.Value = GCIATTMoreInfo.AKey.Value.Substring(GCIATTMoreInfo.AKey.Value.LastIndexOf("-"c) + 1) AndAlso _
                                    GMoreinfo.CompanyCode.Value = GCIATTMoreInfo.AKey.Value.Substring(0, GCIATTMoreInfo.AKey.Value.LastIndexOf("-"c)) Then
                                    addMI = False
                                End If
                            Next
                        End If

                        ' A definition is filled only when it maps to a client info field.
                        ' GetCRMMapping reads that field from the line's client, and a value of
                        ' "*" or an empty value means no row is written.
                        Dim bool1 As Boolean = DallaBexGGCGlobal_definst.GGC.FindInfoClientCorrespondToMI(GMoreinfo.CompanyCode, GMoreinfo.Code, GCRIInfoClient)

                        If (bool1 And addMI) Then
                            GCSMIOrder = New DallaBex.GSMIOrder
                            GCSMIOrder.Companycode.Value = GCSSaleOrder.CompanyCode.Value
                            GCSMIOrder.MoreInfoCompanyCode.Value = GMoreinfo.CompanyCode.Value
                            GCSMIOrder.MoreInfoCode.Value = GMoreinfo.Code.Value
                            GCSMIOrder.Info.Value = GetCRMMapping(ResultClient, GCRIInfoClient)

                            If GCSMIOrder.Info.Value = "*" Or [String].IsNullOrEmpty(GCSMIOrder.Info.Value) Then
                                addMI = False
                            End If

                            If addMI Then
                                ' This is the same per-unit loop as for the attribute rows,
                                ' applied to the generated definition.
                                For i As Int16 = 1 To IntegrationTicketOrder.Quantity
                                    GCSMIOrder.NumOrder = i
                                    GCSMIOrder.Order_Code.Value = OrderCode
                                    GCSMIOrder.SOOrder_InternalRef = GCSSaleOrder.InternalRef
                                    GCSMIOrder.WorkTable = EOrderWorkTable.EOWTCurrent
                                    GCSMIOrder.InternalRef = GBasicGBGlobal_definst.GB.InternalRef

                                    result2 = GCSMIOrder.AddNew(False)
                                    If result2 = False Then
                                        GGlobal.Error.Level = EErrorLevel.EInfo
                                        trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
                                        RaiseEvent ErrorEvent(GGlobal.Error)
                                        HistoryLog.Log(GGlobal.Error.message.Message & " " + "(" + ST.ConfirmationNumber.Value + ")", True, True)
                                        result = False
                                        Return result
                                    End If
                                Next
                            End If

                        End If

                    End If
                    ' result2 is reassigned here, so only FindNext's result decides whether the
                    ' walk continues; an insert failure inside has already returned.
                    result2 = GTicket.FindNextLinkMoreInfoInPG(GMoreinfo, LinkedToMainTicket, findnext, GCSSaleOrder.StartValidityDate, _
                        GCSSaleOrder.EndValidityDate, GCSSaleOrder.TicketUsage, MILinkQuantity, GMoreInfoGenFound)
                Loop

                ' The status is written for each item right after its rows. Items with a
                ' TicketItemID update the ticket item's status, and the others update the order
                ' item's status. A failure here returns False with this item's rows already
                ' written.
                If Not IntegrationTicketOrder.TicketItemID.Value = "" Then
                    IntegrationTicketOrder.TIntegrationStatus = EIntegrationStatus.BackOfficeDone
                    result2 = IntegrationTicketOrder.updateTicketItem(False)
                Else
                    IntegrationTicketOrder.IntegrationStatus = EIntegrationStatus.BackOfficeDone
                    result2 = IntegrationTicketOrder.UpdateIntegrationStatus(False)
                End If

                If result2 = False Then
                    GGlobal.Error.Level = EErrorLevel.EInfo
                    trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.Error)
                    HistoryLog.Log(GGlobal.Error.message.Message & " " + "(" + ST.ConfirmationNumber.Value + ")", True, True)
                    result = False
                    Return result
                End If
            Next

            ' The payment order has its own code sequence for the cash desk and uses the same
            ' twelve-digit format, so OrderCode now holds the payment code.
            result2 = DallaBexGGCGlobal_definst.GGC.FindLastPaymentOrderCodeInDB(CashDeskCode, lastcode)
            lastcode = lastcode + 1
            OrderCode = Trim(CashDeskCode.Value) + Format(lastcode, "00000000000#")
            GCSPayOrder.Code.Value = OrderCode
            ' Amount and CurrencyAmount both equal OrderAmount in the main currency. The payment
            ' type comes from DTAConfig, and ST's payment transaction code goes into Comment.
            GCSPayOrder.Amount.Value = OrderAmount

            If ContractCustCode1.Value <> "" Then
                GCSPayOrder.ContractCustomer_Code.Value = ContractCustCode1.Value
                GCSPayOrder.ContractCustomer_CompanyCode.Value = ContractCustCCode1.Value
            End If
            GCSPayOrder.Client_Code.Value = client.Code.Value
            GCSPayOrder.CompanyCode.Value = CompanyCode.Value
            GCSPayOrder.Currency_CompanyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value
            GCSPayOrder.CurrencyAmount.Value = OrderAmount
            GCSPayOrder.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
            GCSPayOrder.InternalStatus = 0
            GCSPayOrder.MainCurrency_CompanyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value
            GCSPayOrder.MainCurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
            GCSPayOrder.Payment_CompanyCode.Value = DTAConfig.OrderPaymentTypeCompanyCode.Value
            GCSPayOrder.PaymentDate.Value = ST.InsertDate.Value
            GCSPayOrder.CancelDate.SetDateNull()
            GCSPayOrder.PaymentTypeCode.Value = DTAConfig.OrderPaymentTypeCode.Value
            GCSPayOrder.Comment.Value = ST.PaymentTransactionCode.Value
            GCSPayOrder.WorkTable = EPaymentOrderWorkTable.EPOWTCurrent
            GCSPayOrder.ExternalRef.Value = ST.ConfirmationNumber.Value
            result2 = GCSPayOrder.AddNew(False)

            ' If the payment insert fails, the method returns False after all lines are written
            ' and their items are marked BackOfficeDone, and Compte stays unchanged.
            If result2 = False Then
                GGlobal.Error.Level = EErrorLevel.EInfo
                trace.Print(TraceLevel.Error, GGlobal.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.Error)
                HistoryLog.Log(GGlobal.Error.message.Message & " " + "(" + ST.ConfirmationNumber.Value + ")", True, True)
                result = False
            Else

                ' LastPayOrderCode and Compte are updated only when the payment order insert
                ' succeeds.
                DallaBexGGCGlobal_definst.GGC.LastPayOrderCode = lastcode
                Compte = Compte + n
                result = result2
            End If
        End If

        Return result
    End Function

End Class
