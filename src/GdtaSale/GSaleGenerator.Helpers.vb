Imports GBasic
Imports GData
Imports GSDControl
Imports SelraLia

Partial Public Class GSaleGenerator

    Private Function GetPayment(ByVal order As GDta.GOrder, ByVal OnCredit As Boolean, ByVal Balance As Boolean, ByVal OrderAmount As Double, ByVal TotalAmount As Double) As Generic.Dictionary(Of String, IntegrationPayment)
        Dim dicoPayment As Generic.Dictionary(Of String, IntegrationPayment)
        ' Nothing here means there is no usable payment attribute. The whole amount then goes to a
        ' single payment.
        dicoPayment = GetMoneyPerPaymentType(order)
        Dim PaymentAmount As Decimal
        If Balance Then
            PaymentAmount = CDec(TotalAmount)
        Else
            ' Without Balance only the remainder is paid: a total of 100 with 30 already on the
            ' order gives 70.
            PaymentAmount = CDec(TotalAmount - OrderAmount)
        End If
        Dim LIcodereglement As String = String.Empty
        If OnCredit Then
            LIcodereglement = GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.Value
        Else
            LIcodereglement = DTAConfig.B2CPaymentTypeCode.Value
        End If
        If dicoPayment Is Nothing Then 'pas de réglement dans la table d'intégration
            dicoPayment = New Generic.Dictionary(Of String, IntegrationPayment)
            Dim LIReglement As New IntegrationPayment
            LIReglement.PaymentTypeCode = LIcodereglement
            LIReglement.Amount = PaymentAmount
            'Si le mode d'encaissement a été forcé, alors il faut ajouter le nb de rows dans l'attributs
            If LIcodereglement = DTAConfig.B2CPaymentTypeCode.Value And String.IsNullOrEmpty(DTAConfig.B2CPaymentMoreInfoCode.Value) = False Then
                LIReglement.AttributeCode = DTAConfig.B2CPaymentMoreInfoCode.Value
                LIReglement.AttributeValue = order.PaymentTransactionCode.Value
            End If
            dicoPayment.Add(LIcodereglement, LIReglement)
            Return dicoPayment
        Else
            'un réglement est présent dans la table d'intégration
            'vérifier que le montant est correct
            Dim sommereglement As Decimal = 0
            For Each intPayment As IntegrationPayment In dicoPayment.Values
                sommereglement += intPayment.Amount
            Next
            ' The amounts are compared exactly as Decimal, with no rounding of the attribute
            ' amounts.
            If sommereglement = PaymentAmount Then
                ' c'est le même prix
                'le montant global des réglement équilibres les ventes
                Return dicoPayment
            ElseIf sommereglement > PaymentAmount Then
                ' A surplus is only logged. Processing carries on and a balancing line is added
                ' below.
                GGlobal.trace.Print(TraceLevel.Warning, "Transaction [" + order.ConfirmationNumber.Value + "]")
                GGlobal.trace.Print(TraceLevel.Warning, "La somme des règlements est supérieure au montant des ventes")
                GGlobal.trace.Print(TraceLevel.Warning, "Règlements : " + sommereglement.ToString("C") + " Ventes : " + PaymentAmount.ToString("C"))
                GGlobal.HistoryLog.Log("Transaction [" + order.ConfirmationNumber.Value + "]", True, True)
                GGlobal.HistoryLog.Log("La somme des règlements est supérieure au montant des ventes", True, True)
                GGlobal.HistoryLog.Log("Règlements : " + sommereglement.ToString("C") + " Ventes : " + PaymentAmount.ToString("C"), True, True)
            End If
            ' ajouter le réglement complémentaire
            Dim IpAjout As New IntegrationPayment
            IpAjout.PaymentTypeCode = LIcodereglement
            IpAjout.Amount = PaymentAmount - sommereglement
            ' Add throws if LIcodereglement is already a key read from the order attributes, so
            ' the forced code must differ from the codes configured for those attributes. When the
            ' attributes exceed the sales, the added amount is negative: payments of 80 against
            ' sales of 70 give a line of -10.
            dicoPayment.Add(LIcodereglement, IpAjout)
            Return dicoPayment
        End If
    End Function

    Private Function SetSeparator(ByVal source As String) As String
        If String.IsNullOrEmpty(_separator) Then
            Dim d As Decimal
            ' Decided once per instance from the current culture. If "2.5" parses, the point is
            ' taken as the decimal separator, otherwise the comma. The choice stays cached in
            ' _separator for later calls.
            If Decimal.TryParse("2.5", System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.CultureInfo.CurrentCulture, d) Then
                _separator = "."
                _wrongSep = ","
            Else
                _separator = ","
                _wrongSep = "."
            End If
        End If
        Dim result As String = source
        ' Only the other separator is swapped, so "12,50" becomes "12.50" when the point was
        ' chosen. source must not be Nothing, since Contains is called on it.
        If source.Contains(_wrongSep) Then
            result = source.Replace(_wrongSep, _separator)
        End If
        Return result
    End Function


    ''' <summary>
    ''' Renvoie dans une Dictionary le montant réglés et le code mode de règlement pour chaque mode de réglement en fonction du type de caisse (ecashier ou pit )
    ''' </summary>
    ''' <param name="order">commande venant d'etre traité existant dans les tables de Gdta</param>
    ''' <returns>Une dictionary par mode de réglement avec le montant par MDR à partir des More info de la table d'intégration GDTA </returns>
    ''' <remarks>Note de DTA</remarks>
    Private Function GetMoneyPerPaymentType(ByVal order As GDta.GOrder) As Generic.Dictionary(Of String, IntegrationPayment)
        If order Is Nothing Then
            Return Nothing
        Else
            Dim moreInfos As GBasic.GGenericCollection(Of GDta.GOrderAttribute) = New GBasic.GGenericCollection(Of GDta.GOrderAttribute)
            If Not order.GetAllAttributes(moreInfos) Then
                Return Nothing
            End If
            If moreInfos.Count = 0 Then
                Return Nothing
            End If

            Dim reglements = New Generic.Dictionary(Of String, IntegrationPayment)
            For Each infos As GDta.GOrderAttribute In moreInfos
                Dim checkMonant As Decimal = 0
                Dim ipayment As IntegrationPayment = Nothing
                ' Keys are matched case-insensitively. An attribute is ignored when its payment
                ' code is not configured or its amount does not parse.
                If infos.AKey.Value.ToLower = "pit_amount_cash" Then
                    GGlobal.trace.Print(TraceLevel.Verbose, "Payment cash présent [" & order.ConfirmationNumber.Value & "]")
                    If Not String.IsNullOrEmpty(DTAConfig.PITCash.Value) AndAlso Decimal.TryParse(SetSeparator(infos.StringValue.Value), checkMonant) Then
                        GGlobal.trace.Print(TraceLevel.Verbose, "Payment cash montant :" + checkMonant.ToString)
                        ipayment = New IntegrationPayment
                        ipayment.Amount = checkMonant
                        ipayment.PaymentTypeCode = DTAConfig.PITCash.Value
                        ' Add throws on a repeated code, so cash and bank card may each appear
                        ' only once per order, and their configured codes must differ.
                        reglements.Add(DTAConfig.PITCash.Value, ipayment)
                    End If
                ElseIf infos.AKey.Value.ToLower = "pit_amount_bankcard" Then
                    GGlobal.trace.Print(TraceLevel.Verbose, "Payment CB automat présent [" & order.ConfirmationNumber.Value & "]")
                    If Not String.IsNullOrEmpty(DTAConfig.PITCreditCard.Value) AndAlso Decimal.TryParse(SetSeparator(infos.StringValue.Value), checkMonant) Then
                        GGlobal.trace.Print(TraceLevel.Verbose, "Payment CB automat montant :" + checkMonant.ToString)
                        ipayment = New IntegrationPayment
                        ipayment.Amount = checkMonant
                        ipayment.PaymentTypeCode = DTAConfig.PITCreditCard.Value
                        'Ajouter le rows TljPayOrderHeader.transaction_id où MDR between CB(TER-EPT-CPX) and (CB-Etrangere) dans l'attributs de la table d'intégration InChargeBoxItm
                        If Not String.IsNullOrEmpty(DTAConfig.B2CPaymentMoreInfoCode.Value) Then
                            ipayment.AttributeCode = DTAConfig.B2CPaymentMoreInfoCode.Value
                            ipayment.AttributeValue = order.PaymentTransactionCode.Value
                        End If
                        reglements.Add(DTAConfig.PITCreditCard.Value, ipayment)
                    End If
                ElseIf infos.AKey.Value.ToLower = "add_payment1" Then
                    GGlobal.trace.Print(TraceLevel.Verbose, "Payment 1 présent [" & order.ConfirmationNumber.Value & "]")
                    If Not String.IsNullOrEmpty(DTAConfig.AddPayment1.Value) AndAlso Decimal.TryParse(SetSeparator(infos.StringValue.Value), checkMonant) Then
                        GGlobal.trace.Print(TraceLevel.Verbose, "Payment 1 montant :" + checkMonant.ToString)
                        ' The entry may already exist from its attribute row, which can come
                        ' before the amount. A repeated amount replaces the earlier one.
                        If reglements.ContainsKey(DTAConfig.AddPayment1.Value) Then
                            reglements.Item(DTAConfig.AddPayment1.Value).Amount = checkMonant
                        Else
                            ipayment = New IntegrationPayment
                            ipayment.Amount = checkMonant
                            ipayment.PaymentTypeCode = DTAConfig.AddPayment1.Value
                            reglements.Add(DTAConfig.AddPayment1.Value, ipayment)
                        End If
                    End If
                ElseIf infos.AKey.Value.ToLower = "add_payment2" Then
                    GGlobal.trace.Print(TraceLevel.Verbose, "Payment 2 présent [" & order.ConfirmationNumber.Value & "]")
                    If Not String.IsNullOrEmpty(DTAConfig.AddPayment2.Value) AndAlso Decimal.TryParse(SetSeparator(infos.StringValue.Value), checkMonant) Then
                        GGlobal.trace.Print(TraceLevel.Verbose, "Payment 2 montant :" + checkMonant.ToString)
                        If reglements.ContainsKey(DTAConfig.AddPayment2.Value) Then
                            reglements.Item(DTAConfig.AddPayment2.Value).Amount = checkMonant
                        Else
                            ipayment = New IntegrationPayment
                            ipayment.Amount = checkMonant
                            ipayment.PaymentTypeCode = DTAConfig.AddPayment2.Value
                            reglements.Add(DTAConfig.AddPayment2.Value, ipayment)
                        End If
                    End If
                ElseIf infos.AKey.Value.ToLower = "add_payment1_attribute" Then
                    If Not String.IsNullOrEmpty(DTAConfig.AddPay1Attribute.Value) And Not String.IsNullOrEmpty(DTAConfig.AddPayment1.Value) Then
                        If reglements.ContainsKey(DTAConfig.AddPayment1.Value) Then
                            reglements.Item(DTAConfig.AddPayment1.Value).AttributeCode = DTAConfig.AddPay1Attribute.Value
                            reglements.Item(DTAConfig.AddPayment1.Value).AttributeValue = infos.StringValue.Value
                        Else
                            ipayment = New IntegrationPayment
                            ipayment.PaymentTypeCode = DTAConfig.AddPayment1.Value
                            ipayment.AttributeCode = DTAConfig.AddPay1Attribute.Value
                            ipayment.AttributeValue = infos.StringValue.Value
                            reglements.Add(DTAConfig.AddPayment1.Value, ipayment)
                        End If
                    End If
                ElseIf infos.AKey.Value.ToLower = "add_payment2_attribute" Then
                    If Not String.IsNullOrEmpty(DTAConfig.AddPay2Attribute.Value) And Not String.IsNullOrEmpty(DTAConfig.AddPayment2.Value) Then
                        If reglements.ContainsKey(DTAConfig.AddPayment2.Value) Then
                            reglements.Item(DTAConfig.AddPayment2.Value).AttributeCode = DTAConfig.AddPay2Attribute.Value
                            reglements.Item(DTAConfig.AddPayment2.Value).AttributeValue = infos.StringValue.Value
                        Else
                            ipayment = New IntegrationPayment
                            ipayment.PaymentTypeCode = DTAConfig.AddPayment2.Value
                            ipayment.AttributeCode = DTAConfig.AddPay2Attribute.Value
                            ipayment.AttributeValue = infos.StringValue.Value
                            reglements.Add(DTAConfig.AddPayment2.Value, ipayment)
                        End If
                    End If
                End If
            Next
            ' This returns Nothing, not an empty dictionary, so GetPayment falls back to its
            ' single payment.
            If reglements.Count = 0 Then
                Return Nothing
            End If
            Return reglements
        End If
    End Function

    ''' <summary>
    ''' Renvoie le nombre de photo à imprimer pour un ticket (principalement pour les voyages)
    ''' </summary>
    ''' <param name="PriceGroup">Grille contenant le ticket</param>
    ''' <param name="Ticket">Le ticket à générer</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsPhotoNeeded(ByVal PriceGroup As GData.GPriceGroup, ByVal Ticket As GData.GTicket) As Boolean

        Dim iMoreInfo As New GData.GMoreInfo
        Dim OrderMoreInfo As New GBasic.GBBoolean
        Dim ItemMoreInfo As New GBasic.GBBoolean
        Dim MIStartValidityDate As New GBasic.GBDate
        Dim MIStopValidityDate As New GBasic.GBDate
        Dim MIMin As Short, MIMax As Short
        Dim MIMandatory As GBasic.GBBoolean = New GBasic.GBBoolean
        Dim isNeeded As Boolean = False

        Dim nFound As Boolean = Ticket.FindFirstLinkMoreInfoInPG(PriceGroup,
        iMoreInfo,
        OrderMoreInfo,
        ItemMoreInfo,
        MIStartValidityDate,
        MIStopValidityDate,
        MIMin,
        MIMax,
        MIMandatory)

        ' Every link is walked even after a match. The result is a flag, not a count, and it is
        ' True when any linked question is a picture carrying the configured photo control code.
        Do While nFound
            If iMoreInfo.MIType = GData.GDeclaration.EMoreInfoType.EMITPhoto AndAlso GSDControlGSDGlobal_definst.GGSDC.MoreInfoPhotoControl = iMoreInfo.Code.Value Then
                isNeeded = True
            End If
            nFound = Ticket.FindNextLinkMoreInfoInPG(iMoreInfo,
                                         OrderMoreInfo,
                                         ItemMoreInfo,
                                         MIStartValidityDate,
                                         MIStopValidityDate,
                                         MIMin,
                                         MIMax,
                                         MIMandatory)
        Loop

        Return isNeeded

    End Function

    Private Function FindOriginalNum(ByVal Esale As GDta.GOrderItem, ByVal Order As IntegrationOrder) As Integer
        Dim orderItemId As String = Trim(Esale.OrderItemID.Value)
        ' The cancellation line ID is taken as the original line ID plus two trailing characters,
        ' so "A1234501" gives "A12345". An ID shorter than two characters makes Substring throw.
        orderItemId = orderItemId.Substring(0, orderItemId.Length() - 2)
        'Id de la ligne de commande recalculé à partir de la ligne d'annulation
        Dim orderBase As GDta.GOrder = New GDta.GOrder
        Dim orderItemBase As New GDta.GOrderItem
        Dim part As New GDta.GPartner
        Dim ticketItems As GBasic.GGenericCollection(Of GDta.GTicketItem) = New GBasic.GGenericCollection(Of GDta.GTicketItem)
        If part.Find(Order.Partner_CompanyCode, Order.Partner_Code) AndAlso part.GetOrderItemData(New GBasic.GBString(orderItemId), orderBase, orderItemBase) Then
            'Recherche de la ligne de commande d'origine
            If Not orderItemBase Is Nothing Then
                If orderItemBase.GetAllTicketItems(ticketItems) Then
                    ' Starting at Integer.MaxValue lets the lowest TicketNumber win. If there are
                    ' no ticket items the value stays unchanged and 0 is returned instead.
                    Dim IdRows As Integer = Integer.MaxValue
                    For Each ticketItem As GDta.GTicketItem In ticketItems
                        If ticketItem.TicketNumber < IdRows Then
                            IdRows = ticketItem.TicketNumber
                        End If
                    Next
                    If IdRows <> Integer.MaxValue Then
                        Return IdRows
                    End If
                End If
            End If
        End If
        Return 0
    End Function

    Private Sub InitGSaleWithESale(ByVal ESale As GDta.GOrderItem, ByRef G7Sale As GSale.GSOperation)
        G7Sale.Deposit.Value = ESale.IsDepotTicket.Value
        ' quand c'est un retour on doit avoir des prix > 0
        ' Le prix de retour est repris tel quel du Transco
        If ESale.OperationType = GDta.GDeclaration.EOperationType.[Sale] Then
            G7Sale.TicketPrice.Value = ESale.TicketPrice.Value
        Else
            ' Every operation type other than Sale is stored with a negative price, so a return of
            ' 2 at 12.50 gives an Amount of -25.00.
            G7Sale.TicketPrice.Value = ESale.TicketPrice.Value * (-1)
        End If
        G7Sale.Quantity = ESale.Quantity
        G7Sale.Amount.Value = G7Sale.TicketPrice.Value * ESale.Quantity
        ' Ajout récupération du montant * la devise
        G7Sale.CurrencyAmount.Value = G7Sale.Amount.Value
        G7Sale.MainCurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
        G7Sale.Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(G7Sale.Amount.Value)
        ' Ajout récupération du code société
        G7Sale.CompanyCode.Value = CompanyCode.Value
        ' initialiser les dates de validité
        If ESale.ValidityStartDate.DateIsNull Then
            G7Sale.StartValidityDate.Value = Today
            G7Sale.EndValidityDate.Value = GDataGDGlobal_definst.GD.GDConfig.EndDate.Value
        Else
            G7Sale.StartValidityDate.Value = ESale.ValidityStartDate.Value
            G7Sale.EndValidityDate.SetDateNull()
        End If
    End Sub

    Private Sub InitGsaleWithPubTick(ByVal G7Tic As GData.GTicket, ByVal PubTick As GDta.GPublishedTicket, ByVal PriceGroup As GData.GPriceGroup, ByRef G7Sale As GSale.GSOperation)
        Dim tauxTVA As New GBasic.GBDouble
        ' The tax rate is looked up for G7Sale.OperationDate, which must be set before this call.
        GDataGDGlobal_definst.GD.FindTaxRate(G7Tic.Tax_CompanyCode, G7Tic.TaxCode, G7Sale.OperationDate, tauxTVA)
        ' créer la vente à partir des données du ticket
        G7Sale.TaxRate.Value = tauxTVA.Value
        ' Ajout récupération du code ticket
        G7Sale.TicketCode.Value = G7Tic.Code.Value
        ' Ajout récupération du code société du ticket
        G7Sale.TicketCompanyCode.Value = G7Tic.CompanyCode.Value
        G7Sale.TicketLabel.Value = G7Tic.Label.Value
        G7Sale.TicketMinUnit = PubTick.TicketMinUnit
        ' Ajout récupération de l'usage
        G7Sale.Usage = PubTick.TicketUsage
        ' construire le libellé
        If GBasic.GGBasic.IsNewCashDesk Then
            ' The label uses StartValidityDate, so the validity dates must already be set.
            G7Sale.Label.Value = G7Sale.TicketLabel.Value & " - " & PriceGroup.Label.Value & " - " & G7Sale.StartValidityDate.DateFormatString
        Else
            G7Sale.Label.Value = G7Sale.StartValidityDate.DateFormatString & ControlChars.NewLine & G7Sale.TicketLabel.Value
        End If
        ' initialiser le code de la grille tarifaire
        G7Sale.PriceGroupCode.Value = PubTick.PriceGroupCode.Value
        ' Calculer la date de validité de fin
        If G7Sale.EndValidityDate.DateIsNull Then
            G7Tic.CalculateStopValidityDateInPG(PriceGroup, G7Sale.StartValidityDate, PubTick.TicketUsage, G7Sale.EndValidityDate)
        End If
    End Sub

    Private Function InsertAndUpdateGsale(ByVal G7Sale As GSale.GSOperation) As Boolean
        'Numéro
        'Copier en mémoire le numéro de la vente
        Dim saveOpDate As DateTime = G7Sale.OperationDate.Value
        Dim saveQtyRealPrint As Short = G7Sale.RealNumberOfPrinted
        ' On failure the error is traced, raised at level One and written to the history log
        ' before False is returned.
        If Not GSaleGSLGlobal_definst.GSL.AddNewUpdateSOperation(G7Sale, 1S) Then
            GGlobal.trace.Print(TraceLevel.[Error], GGlobal.Error.message.Message)
            GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.EInfo
            RaiseEvent ErrorEvent(GGlobal.Error)
            'Ajout Historique erreur
            GGlobal.HistoryLog.Log(GGlobal.Error.message.Message + "(" + GGlobal.Error.Info + ")", True, True)
            Return False
        End If
        ' recopier la nouvelle date après mise à jour
        G7Sale.OperationDate.Value = saveOpDate
        ' Whatever AddNewUpdateSOperation leaves in the operation date and the printed count is
        ' replaced by the values taken before the call, so Update writes those values.
        G7Sale.RealNumberOfPrinted = saveQtyRealPrint
        ' If Update fails, the operation added above stays added. Nothing here undoes it, and the
        ' caller only sees False.
        If Not G7Sale.Update Then
            GGlobal.trace.Print(TraceLevel.[Error], GGlobal.Error.message.Message)
            GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.EInfo
            RaiseEvent ErrorEvent(GGlobal.Error)
            'Ajout Historique erreur
            GGlobal.HistoryLog.Log(GGlobal.Error.message.Message + "(" + GGlobal.Error.Info + ")", True, True)
            Return False
        End If
        Return True
    End Function

    Private Function SaleMoreInfoManager(ByVal PubTicket As GDta.GPublishedTicket, ByVal MoreInfoCode As String) As Boolean
        Dim Min As Short, Max As Short
        ' These static locals keep the last price group, ticket and order-level question keys
        ' between calls on this instance. Consecutive calls for the same price group and ticket
        ' are then answered without another lookup.
        Static G7Tic As GData.GTicket = New GData.GTicket
        Static G7PG As GData.GPriceGroup = New GData.GPriceGroup
        Static Col As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        Static QuestionDemandeMoreInfoRealised As String
        Dim Result As Boolean = True
        If QuestionDemandeMoreInfoRealised Is Nothing Then
            QuestionDemandeMoreInfoRealised = GDataGDGlobal_definst.GD.MMessage.FindMessage(52, 26)
        End If
        ' The message found once under (52, 26) is accepted for every ticket without looking at
        ' its links.
        If MoreInfoCode = QuestionDemandeMoreInfoRealised Then
            Return True
        Else
            Dim iMoreInfo As GData.GMoreInfo
            ' Any difference in the price group or ticket keys, including MinUnit, rebuilds the
            ' cache. Or evaluates every comparison, and each one only reads values.
            If PubTicket.PriceGroupCode.Value <> G7PG.Code.Value Or PubTicket.PriceGroupCompanyCode.Value <> G7PG.CompanyCode.Value Or PubTicket.TicketCompanyCode.Value <> G7Tic.CompanyCode.Value Or PubTicket.TicketCode.Value <> G7Tic.Code.Value Or PubTicket.TicketMinUnit <> G7Tic.MinUnit Then
                iMoreInfo = New GData.GMoreInfo
                Dim OrderMoreInfo As GBasic.GBBoolean = New GBasic.GBBoolean
                Dim ItemMoreInfo As GBasic.GBBoolean = New GBasic.GBBoolean
                Dim MIMandatory As GBasic.GBBoolean = New GBasic.GBBoolean
                Dim MIStartValidityDate As GBasic.GBDate = New GBasic.GBDate
                Dim MIStopValidityDate As GBasic.GBDate = New GBasic.GBDate

                Dim nFound As Boolean

                Result = GDataGDGlobal_definst.GD.FindPriceGroup(PubTicket.PriceGroupCompanyCode, PubTicket.PriceGroupCode, G7PG)
                If Result = False Then
                    Return False
                End If

                Result = GDataGDGlobal_definst.GD.FindTicketInPG(G7PG.CompanyCode, G7PG.Code, PubTicket.TicketCompanyCode, PubTicket.TicketCode, PubTicket.TicketMinUnit, G7Tic)
                If Result = False Then
                    Return False
                End If

                Col = New Microsoft.VisualBasic.Collection

                ' V5.3 Se positionner en début (nécessaire avant passage sur une autre grille
                ' rechercher les liens de questions
                nFound = G7Tic.FindFirstLinkMoreInfoInPG(G7PG, iMoreInfo, OrderMoreInfo, ItemMoreInfo, MIStartValidityDate, MIStopValidityDate, Min, Max, MIMandatory)
                Do While nFound = True
                    If OrderMoreInfo.Value = True Then
                        Dim codeAndcompany As GBasic.GCodeAndCompany = New GBasic.GCodeAndCompany
                        codeAndcompany.CompanyCode = iMoreInfo.CompanyCode.Value
                        codeAndcompany.Code = iMoreInfo.Code.Value
                        ' Keys take the form "company-code", so MoreInfoCode must use that same
                        ' form for Contains to match. Only questions linked at order level are
                        ' kept.
                        Col.Add(codeAndcompany, iMoreInfo.CompanyCode.Value + "-" + iMoreInfo.Code.Value)
                    End If
                    nFound = G7Tic.FindNextLinkMoreInfoInPG(iMoreInfo, OrderMoreInfo, ItemMoreInfo, MIStartValidityDate, MIStopValidityDate, Min, Max, MIMandatory)
                Loop
            End If
            If Col.Count > 0 Then
                Return Col.Contains(MoreInfoCode)
            Else
                Return False
            End If
        End If
    End Function
    Private Function Voucherisable(ByVal ContractCustomerCode As GBasic.GBString, ByVal ContractCustomerCompanyCode As GBasic.GBString) As Boolean
        Dim LContractCustomer As GData.GContractCustomer
        ' on cherche le client ayant accepter d'enregistrer des commandes par internet
        LContractCustomer = New GData.GContractCustomer
        If LContractCustomer.Find(ContractCustomerCompanyCode, ContractCustomerCode) Then
            ' True only when the contract customer exists and accepts order entry.
            Return LContractCustomer.OrderEntry.Value
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Vérifie si la vente doit être imprimée en 1 seul ticket
    ''' ou en plusieurs avec linkages
    ''' </summary>
    ''' <param name="OrderCol">Collection des OrderItem formant la commande</param>
    ''' <param name="MorderId">Identifiant de la ligne de commande</param>
    ''' <param name="PT">Tarif imprimable associé à la  ligne de commande</param>
    ''' <returns>Vrai si les articles doivent être séparés à l'impression</returns>
    ''' <remarks></remarks>
    Private Function checkIfSeparatePrinting(ByVal OrderCol As GBasic.GGenericCollection(Of IntegrationOrderItem), ByVal MorderId As GBasic.GBString, ByVal PT As GDta.GPublishedTicket) As Boolean
        Dim MordI As New GDta.GOrderItem
        'Rechercher la ligne de commande en cours
        If OrderCol.ExistItem(MorderId.Value) Then
            MordI = OrderCol.FindItem(MorderId.Value)
            'Clé d'identification de la liaison 
            Dim key As String = MordI.PriceCategoryID.Value + "|" + MordI.ProductID.Value + "|" + PT.TicketCode.Value + PT.TicketMinUnit.ToString("00")
            'Tester si la clé figure dans la collection des liaisons indicant si lors d'une lignée de vente, les articles peuvent ou non être séparés à l'impression
            If Me.LinkedTicketsProperties.ExistItem(key) Then
                Return Me.LinkedTicketsProperties.FindItem(key)
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Crée une collection de chaines de caractères codées avec les identifiants
    ''' de liaisons entre les articles détérminant si lors d'une lignée de ventes
    ''' il est ou non possible de les imprimés en ticket unique.
    ''' </summary>
    ''' <param name="PTick">Tarif imprimable applicable pour les lignes de commandes</param>
    ''' <param name="Tick">Ticket déscrivant la lignée de ventes</param>
    ''' <remarks>Clé 'Value' :Code  "|"  Code Tarif  "|" Code Article Lié  "|" + Min Unit</remarks>
    Private Sub MakeSeparatePrintingCol(ByVal PTick As GDta.GPublishedTicket, ByVal Tick As GData.GTicket)
        'Clé = "Categorie tarifaire" "|" "Code Tarif"
        Dim key As String = PTick.PriceCategoryID.Value + "|" + PTick.ProductID.Value
        'Tester si la lignée a déjà été traitée
        If Me.LinkedTicketsProperties.ExistItem(key) Then
            Return
        Else
            ' This two-part key marks the category and product as processed, so their links are
            ' read only once per instance.
            Me.LinkedTicketsProperties.Add(True, key)
            'Trouver la Grille Tarifaire du tarif imprimable
            Dim PriceGroup As GData.GPriceGroup = New GData.GPriceGroup
            Dim nFound As Boolean = GDataGDGlobal_definst.GD.FindPriceGroup(PTick.PriceGroupCompanyCode, PTick.PriceGroupCode, PriceGroup)
            'Déclaration des variables pour itérer sur les articles associés
            Dim uTick As GData.GTicket = New GData.GTicket
            Dim uLinkType As GData.GDeclaration.ELinkTicketType
            'Déclaration des variables pour itérer les caractérisques des liaisons
            Dim Mandat As GBasic.GBBoolean = New GBasic.GBBoolean
            Dim Concat As GBasic.GBBoolean = New GBasic.GBBoolean
            Dim NExcl As GBasic.GBBoolean = New GBasic.GBBoolean
            Dim uMin As Short
            Dim Visitor As GBasic.GBBoolean = New GBasic.GBBoolean
            Dim VisitorFree As GBasic.GBBoolean = New GBasic.GBBoolean

            'Itérer sur les articles
            nFound = Tick.FindFirstLinkTicketInPG(PriceGroup,
                                                  uTick,
                                                  uLinkType,
                                                  Mandat,
                                                  Concat,
                                                  NExcl,
                                                  uMin,
                                                  Visitor,
                                                  VisitorFree)
            Do While nFound
                'Constitution de la clé
                key = PTick.PriceCategoryID.Value + "|" + PTick.ProductID.Value + "|" + uTick.Code.Value + uTick.MinUnit.ToString("00")
                ' A mandatory link is stored as False, meaning printed together. An optional one
                ' is stored as True, meaning printed separately.
                Me.LinkedTicketsProperties.Add(Not Mandat.Value, key)

                nFound = Tick.FindNextLinkTicketInPG(uTick,
                                                     uLinkType,
                                                     Mandat,
                                                     Concat,
                                                     NExcl,
                                                     uMin,
                                                     Visitor,
                                                     VisitorFree)
            Loop

        End If

    End Sub

    Private Function RollBackSales(ByVal Ord As IntegrationOrder) As Boolean
        'Toutes les lignes de commandes
        Dim MOrdis2 As GDta.GCollectionGOrderItem = New GDta.GCollectionGOrderItem
        Dim nRollback As Boolean = Ord.GetAllOrderItems(MOrdis2)
        If Not nRollback Then
            Return nRollback
        End If
        Dim TicI As GBasic.GGenericCollection(Of GDta.GTicketItem)
        For Each MOrdI As GDta.GOrderItem In MOrdis2
            MOrdI.IntegrationStatus = GDta.GDeclaration.EIntegrationStatus.ToIntegrate
            If Not MOrdI.UpdateIntegrationStatus() Then nRollback = False
            TicI = New GBasic.GGenericCollection(Of GDta.GTicketItem)
            If MOrdI.GetAllTicketItems(TicI) Then
                For Each TicketI As GDta.GTicketItem In TicI
                    TicketI.IntegrationStatus = GDta.GDeclaration.EIntegrationStatus.ToIntegrate
                    If Not TicketI.Update() Then nRollback = False
                Next
            End If
        Next
        ' The result is False when any order item's status update or any TicketI.Update fails.
        Return nRollback
    End Function
    ''' <summary>
    ''' Vérifie que le flux de commande est homogène et ne contient pas de commande mixte
    ''' </summary>
    ''' <param name="OrderItems"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckHomogenOrder(ByVal OrderItems As GBasic.GGenericCollection(Of IntegrationOrderItem)) As Boolean
        Dim IsDanishCustomerCards As Boolean
        Dim FirstBookingWithoutDatacarrier As Boolean = False
        ' FirstBookingWithoutDatacarrier is kept across order items, so ticket items of all order
        ' items are compared with the first one.
        For Each OrderItem As GDta.GOrderItem In OrderItems
            Dim TickItemCol As New GBasic.GGenericCollection(Of GDta.GTicketItem)

            If OrderItem.GetAllTicketItems(TickItemCol) Then
                For Each TickItem As GDta.GTicketItem In TickItemCol
                    If FirstBookingWithoutDatacarrier Then
                        If IsDanishCustomerCards = TickItem.IsBookingWithoutDataCarrier Then
                            Continue For
                        End If
                        Return False
                    End If
                    IsDanishCustomerCards = TickItem.IsBookingWithoutDataCarrier
                    FirstBookingWithoutDatacarrier = True
                Next
            End If

        Next

        Return True
    End Function

    Private Function IsSameB2C(ByVal ticks As GBasic.GGenericCollection(Of GDta.GTicketItem), ByVal ord As GDta.GOrderItem) As Boolean
        'récupérer le b2c principal de la commande
        Dim B2CPrincipal As New GDta.GB2CContact
        B2CPrincipal.CompanyCode.Value = ord.Contact_CompanyCode.Value
        B2CPrincipal.ContactID.Value = ord.Contact_ContactID.Value

        For Each tic As GDta.GTicketItem In ticks
            ' si le b2c de la ligne et le même, ou pas de b2c valorisé on continu
            If Not String.IsNullOrEmpty(tic.Contact_ContactID.Value) AndAlso (tic.Contact_ContactID.Value <> B2CPrincipal.ContactID.Value OrElse tic.Contact_CompanyCode.Value <> B2CPrincipal.CompanyCode.Value) Then
                ' si la ligne a un b2c et pas le meme alors
                Return False
            End If
        Next
        Return True
    End Function

    Private Function IsB2B(ByVal ContactId As GBasic.GBString, ByVal Company As GBasic.GBString) As Boolean
        ' Contruction d'un contact pour verifier s'il est soit B2B, soit B2C
        Dim Contact As GDta.GContact
        If String.IsNullOrEmpty(Company.Value) Then
            Return False
        End If
        If String.IsNullOrEmpty(ContactId.Value) Then
            Return False
        End If
        Contact = GDta.GContact.GetContact(Company, ContactId)
        ' This is also False when GetContact returns Nothing, since TypeOf is False for Nothing.
        If TypeOf Contact Is GDta.GB2BContact Then
            Return True
        End If

        Return False
    End Function

End Class
