' Splits an order's items so that each multi-quantity item whose tickets belong to different
' contacts becomes one item per ticket. It also attaches each split additional product to a split
' main item, checks that B2B contract contacts are consistent, works out loyalty credit per unit,
' and builds sold products from sale operations. MakeB2COrder first tallies the contacts on each
' item's tickets, then splits the main items, then the additional items. For the additional items
' it calls FindMostSignificantMainProduct, which hands out main items from the ColMainOrder field,
' a cache kept between calls. Split copies are added both to the returned collection and to the
' order's own OrderItems.
Imports GBasic
Imports GSale
Imports GDta
Imports GCard
Imports GBCard
Imports DallaBex
Imports SelraLia

Partial Public Class GSaleGenerator


    ' Si on est B2C, on ne peut pas avoir de billet rattachés (champs mainTicketId rempli sur les billets d'une même commande
    ' en attendant de le géré dans GSL il est nécéssaire de séparer les produits qui ont des tickets rattachés sur des produits
    ' mères différentes 
    Private Function MakeB2COrder(ByVal Order As IntegrationOrder, ByVal colorder As GDta.GCollectionGOrderItem) As GBasic.GGenericCollection(Of IntegrationOrderItem)

        Dim RetColl As New GGenericCollection(Of IntegrationOrderItem)
        ' One entry per order item, holding its parent id, its own id, and 1 plus the number of
        ' its tickets whose contact differs from the item's contact.
        Dim col_B2C_Per_Order As New List(Of B2C_Per_Order)

        Dim HaveToSplit As Boolean = False


        ' Example: an item with quantity 3 for contact A, with tickets for A, B and C, gets B2CNum
        ' 3 and forces a split. Items with an absolute quantity of 1 or less keep B2CNum 1.
        For Each oit As GOrderItem In colorder

            Dim B2C As New B2C_Per_Order
            B2C.MainId = oit.MainOrderItemID.Value
            B2C.Id = oit.OrderItemID.Value
            B2C.B2CNum = 1

            If Math.Abs(oit.Quantity) > 1 Then
                Dim colTickets As New GGenericCollection(Of GTicketItem)
                If oit.GetAllTicketItems(colTickets) Then
                    For Each ticket As GTicketItem In colTickets
                        If ticket.Contact_ContactID.Value <> oit.Contact_ContactID.Value Then

                            B2C.B2CNum += 1
                            HaveToSplit = True
                        End If
                    Next
                End If
            End If

            col_B2C_Per_Order.Add(B2C)

        Next

        ' Si on n'a pas besoin de splitter, on recycle l'order de base
        If HaveToSplit = False Then
            ' When nothing needs splitting, each item is wrapped with its tickets loaded, keyed by
            ' its own OrderItemID.
            For Each oit As GOrderItem In colorder

                Dim NewOit As IntegrationOrderItem = New IntegrationOrderItem(oit)
                oit.GetAllTicketItems(NewOit.TicketItems)

                RetColl.Add(NewOit, NewOit.OrderItemID.Value)

            Next
            Return RetColl
        End If


        Dim AdditionnalProductSplitWasDone As Boolean = False


        ' First pass: only main items, those whose MainOrderItemID is "0".
        For Each oit As GOrderItem In colorder
            ' On commence par le cas principal, soit le produit n'est pas attaché à un autre tous les autres additionnel seront checké plus tard
            ' dans cette partie de la boucle

            If oit.MainOrderItemID.Value = "0" Then

                Dim oitb As IntegrationOrderItem
                oitb = New IntegrationOrderItem(oit)

                Dim ReturnBoolean As Boolean = False
                Dim NumB2c As Integer = 0
                Dim NumB2cOwn As Integer = 0
                ' NumB2c is the highest count among items that name this one as their parent, and
                ' NumB2cOwn is this item's own count.
                For Each FromArray As B2C_Per_Order In col_B2C_Per_Order
                    If FromArray.MainId = oit.OrderItemID.Value Then
                        If NumB2c < FromArray.B2CNum Then NumB2c = FromArray.B2CNum
                    End If
                    If FromArray.Id = oit.OrderItemID.Value Then
                        If NumB2cOwn < FromArray.B2CNum Then NumB2cOwn = FromArray.B2CNum
                    End If
                Next

                ' The item stays whole only when neither it nor any child needed a split; on this
                ' path its tickets are not loaded, unlike the no-split path.
                If NumB2c <= 1 And NumB2cOwn = 1 Then

                    RetColl.Add(oitb, oitb.OrderItemID.Value)

                Else
                    GGlobal.trace.Print(SelraLia.TraceLevel.Info, "OrderItem : " & oitb.OrderItemID.Value & " split ")

                    ' The first split copy keeps the original id and takes quantity 1, or -1 when
                    ' the original quantity is negative (a return).
                    oitb.GetAllTicketItems()
                    ReturnBoolean = (oit.Quantity < 0)
                    If ReturnBoolean Then
                        oitb.Quantity = -1
                    Else
                        oitb.Quantity = 1
                    End If

                    RetColl.Add(oitb, oitb.OrderItemID.Value)


                    Dim additionnalordernum As Integer = 0

                    ' Creates one extra copy for each unit beyond the first, with ids such as
                    ' "42##2" and "42##3".
                    For i As Integer = 2 To Math.Abs(oit.Quantity)

                        Dim oita As IntegrationOrderItem
                        oita = New IntegrationOrderItem(oit)
                        oita.OrderItemID.Value = oit.OrderItemID.Value & "##" & i.ToString()
                        If ReturnBoolean Then
                            oita.Quantity = -1
                        Else
                            oita.Quantity = 1
                        End If

                        Order.OrderItems.Add(oita, oita.OrderItemID.Value)

                        ' The counter passes 2 only at the second ticket, so each copy takes the
                        ' current second ticket of oitb. With tickets T1, T2, T3: "##2" takes T2,
                        ' "##3" takes T3, and oitb keeps T1. If oitb has one ticket left, nothing
                        ' is moved.
                        additionnalordernum = 1
                        For Each tic As GTicketItem In oitb.TicketItems
                            additionnalordernum += 1
                            If additionnalordernum > 2 Then
                                tic.OrderItemID.Value = oita.OrderItemID.Value
                                oita.TicketItems.Add(tic)

                                oitb.TicketItems.Remove(oitb.TicketItems.IndexOf(tic))
                                Exit For

                            End If

                        Next

                        RetColl.Add(oita, oita.OrderItemID.Value)

                    Next


                End If

            End If

        Next

        ' On passe en revu les produits additionnels
        For Each oit As GOrderItem In colorder
            ' Second pass: additional products, which are attached to a main item.
            If oit.MainOrderItemID.Value <> "0" Then

                Dim oitb As IntegrationOrderItem
                oitb = New IntegrationOrderItem(oit)

                Dim oitc As IntegrationOrderItem
                oitc = New IntegrationOrderItem(oit)

                Dim ReturnBoolean As Boolean = False
                Dim NumB2c As Integer = 0
                Dim NumB2cOwn As Integer = 0
                ' NumB2c here covers the siblings that share the same parent, this item included,
                ' so the parent's own count is not considered.
                For Each FromArray As B2C_Per_Order In col_B2C_Per_Order
                    If FromArray.MainId = oit.MainOrderItemID.Value Then
                        If NumB2c < FromArray.B2CNum Then NumB2c = FromArray.B2CNum
                    End If
                    If FromArray.Id = oit.OrderItemID.Value Then
                        If NumB2cOwn < FromArray.B2CNum Then NumB2cOwn = FromArray.B2CNum
                    End If
                Next

                If NumB2cOwn = 1 And NumB2c = 1 Then

                    RetColl.Add(oitb, oitb.OrderItemID.Value)

                Else
                    GGlobal.trace.Print(SelraLia.TraceLevel.Info, "OrderItem (additional product): " & oit.OrderItemID.Value & " split ")

                    ReturnBoolean = (oitc.Quantity < 0)
                    ' The quantity drops to ±1 only when tickets load; otherwise the original
                    ' quantity is kept.
                    If oitc.GetAllTicketItems Then
                        If ReturnBoolean Then
                            oitc.Quantity = -1
                        Else
                            oitc.Quantity = 1
                        End If
                    End If
                    RetColl.Add(oitc, oit.OrderItemID.Value)

                    ' The ticket count is read before any removal, so the loop makes one copy for
                    ' each ticket after the first.
                    Dim ordernum As Integer = oitc.TicketItems.Count

                    For i As Integer = 2 To ordernum

                        Dim oita As IntegrationOrderItem
                        oita = New IntegrationOrderItem(oit)
                        oita.OrderItemID.Value = oitc.OrderItemID.Value & "##" & i.ToString()
                        If ReturnBoolean Then
                            oita.Quantity = -1
                        Else
                            oita.Quantity = 1
                        End If

                        Order.OrderItems.Add(oita, oita.OrderItemID.Value)

                        ' The parent is chosen from the ticket about to be moved, before it leaves
                        ' oitc.
                        oita.MainOrderItemID.Value = FindMostSignificantMainProduct(colorder, oit.MainOrderItemID.Value, oitc.TicketItems(1))

                        oita.TicketItems.Add(oitc.TicketItems(1))

                        ' Removes index 1 (the collection is 1-based). With T1, T2, T3: "##2"
                        ' takes T1, "##3" takes T2, and oitc keeps T3.
                        oitc.TicketItems.Remove(1)

                        RetColl.Add(oita, oita.OrderItemID.Value)

                    Next

                End If
            End If
        Next

        Return RetColl
    End Function

    ' Pour une orderitem "oit", si la proposition DefaultOrderProduct n'est pas présente avec sur les TicketItems
    ' de l'orderitem parente, trouve une autre proposition 
    Private Function FindMostSignificantMainProduct(ByVal colorder As GDta.GCollectionGOrderItem, ByVal mainId As String, ByVal tick As GTicketItem) As String

        Dim RetId As String = String.Empty
        Dim OldId As String = String.Empty

        ' ColMainOrder is a class field that persists between calls. It is refilled only when
        ' empty, and each returned id is removed, so every cached main item is handed out at most
        ' once per fill.
        If ColMainOrder Is Nothing Then ColMainOrder = New GCollectionGOrderItem
        ' On sauvegarde les oit parentes disponibles lors de cette creation de commande / suppose qu'une commande se traite intégralement
        ' dans le même appel
        If ColMainOrder.Count = 0 Then
            For Each oit As GOrderItem In colorder
                If oit.MainOrderItemID.Value = "0" Then
                    ' Caches clones of the parent and of any "##"-suffixed copies of it found in
                    ' colorder.
                    If oit.OrderItemID.Value = mainId OrElse oit.OrderItemID.Value.StartsWith(mainId & "##") Then
                        Dim mainoit As New GOrderItem
                        mainoit = oit.Clone
                        ColMainOrder.Add(mainoit, mainoit.OrderItemID.Value, Nothing, Nothing)
                    End If
                End If
            Next
        End If

        Dim ticol As New GGenericCollection(Of GTicketItem)

        ' Every cached main item is scanned and later matches overwrite earlier ones. A match is a
        ' shared Identification (checked only when neither ticket is a booking without a data
        ' carrier) or a shared contact.
        For Each mainoit As GOrderItem In ColMainOrder

            mainoit.GetAllTicketItems(ticol)
            For Each ti As GTicketItem In ticol
                If Not ti.IsBookingWithoutDataCarrier AndAlso Not tick.IsBookingWithoutDataCarrier Then
                    If ti.Identification.Value = tick.Identification.Value Then
                        RetId = mainoit.OrderItemID.Value
                    End If
                End If
                If ti.Contact_ContactID.Value = tick.Contact_ContactID.Value Then
                    RetId = mainoit.OrderItemID.Value
                End If
            Next

            OldId = mainoit.OrderItemID.Value
        Next

        ' With no match, the last cached item scanned is used. If the cache is empty, String.Empty
        ' is returned.
        If RetId = String.Empty Then RetId = OldId

        ColMainOrder.Remove(RetId)

        Return RetId


    End Function

    ''' <summary>
    ''' Returns False when a contract code exists and a B2B contact on an item or ticket either sits
    ''' in an order whose contact is not B2B or differs from the order's contact. Without a contract
    ''' code, it always returns True.
    ''' </summary>
    Private Function CheckB2B(ByVal Order As IntegrationOrder, ByVal ColOrder As GDta.GCollectionGOrderItem) As Boolean

        Dim contractCode As New GBasic.GBString()
        Dim contractTypeCodeValue As New GBasic.GBString()
        Dim isvalid As Boolean
        Call GetContractCustomer(Order, contractCode, contractTypeCodeValue, isvalid)
        Dim contractCodeExist As Boolean = Not String.IsNullOrEmpty(contractCode.Value)
        Dim orderIsNotB2B As Boolean = False
        If contractCodeExist Then
            orderIsNotB2B = Not IsB2B(Order.Contact_ContactID, Order.Contact_CompanyCode)
        End If

        For Each orderItem As GOrderItem In ColOrder
            If contractCodeExist AndAlso IsB2B(orderItem.Contact_ContactID, orderItem.Contact_CompanyCode) Then
                If orderIsNotB2B Then
                    Return False
                End If
                If orderItem.Contact_ContactID.Value <> Order.Contact_ContactID.Value Then
                    Return False
                End If
            End If

            ' Tickets are checked only for items with an absolute quantity above 1.
            If Math.Abs(orderItem.Quantity) > 1 Then
                Dim colTickets As New GGenericCollection(Of GTicketItem)
                If orderItem.GetAllTicketItems(colTickets) Then
                    For Each ticket As GTicketItem In colTickets
                        If contractCodeExist AndAlso IsB2B(ticket.Contact_ContactID, ticket.Contact_CompanyCode) Then
                            If orderIsNotB2B Then
                                Return False
                            End If
                            If ticket.Contact_ContactID.Value <> Order.Contact_ContactID.Value Then
                                Return False
                            End If
                        End If
                    Next
                End If
            End If
        Next
        Return True
    End Function

    ' Calcul le nombre de crédit par produit dans GS
    ' renvoi 0 si impossible de trouver ou de calculé le nombre de crédit a l'aide du miles badge passé
    Private Function GetAllowedCreditFromGSOperationAndMilesBadgeNum(ByVal sOperation As GSale.GSOperation, ByVal milesBadgeHisto As DallaBex.GBadgeHisto) As Short

        Dim MilesBadgeNum As New GBasic.GBString()

        ' Returns 0 when either argument is Nothing or the loyalty card cannot be shown;
        ' MilesBadgeNum is filled by that call but not used after it.
        If sOperation Is Nothing OrElse milesBadgeHisto Is Nothing OrElse Not GGlobal.MyGcard.GC.MLoyaltyCard.ShowLoyaltyCard(milesBadgeHisto, MilesBadgeNum) Then Return 0

        ' Credit Parameter
        Dim aSoldProduct As GSoldProduct = GetGSoldProductFromGSOperation(sOperation)


        ' Nothing here means the operation is not a sale operation.
        If aSoldProduct Is Nothing Then Return 0

        Dim aCreditParameter As New GCreditParameter
        aCreditParameter.SoldProducts = New GCollectionSoldProduct
        aCreditParameter.SoldProducts.Add(aSoldProduct)

        ' Requires the call to succeed and to leave exactly one sold product with a non-zero
        ' quantity, which also guards the division below.
        If Not (GGlobal.MyGcard.GC.GetCreditParameterFromTransaction(GGlobal.MyGcard.GC.MLoyaltyCard.ManagementModel, GGlobal.MyGcard.GC.MLoyaltyCard.Card, aCreditParameter) AndAlso
              Not aCreditParameter.SoldProducts Is Nothing AndAlso aCreditParameter.SoldProducts.Count = 1 AndAlso aCreditParameter.SoldProducts(1).Quantity <> 0) Then Return 0

        ' Integer division gives credit per unit, ignoring the sign of the quantity: credit 10
        ' with quantity -4 gives 10 \ 4 = 2. CShort throws OverflowException if the result exceeds
        ' the Short range.
        Return CShort(aCreditParameter.SoldProducts(1).Credit \ Math.Abs(aCreditParameter.SoldProducts(1).Quantity))

    End Function

    ' Crée un GSoldProduct à partir d'une GSOperation (utile pour les parcours qui basé sur des produits similaires ( Vente/Annulation ... )
    Private Function GetGSoldProductFromGSOperation(ByVal sOperation As GSale.GSOperation) As GBCard.GSoldProduct

        Dim aSoldProduct As GBCard.GSoldProduct = Nothing

        ' Returns Nothing for a missing operation or one that IsSaleOperation rejects.
        If sOperation Is Nothing OrElse Not GGlobal.GSaleGSLGlobal_definst.GSL.IsSaleOperation(sOperation.OperationType) Then Return Nothing

        aSoldProduct = New GBCard.GSoldProduct
        aSoldProduct.Amount.Value = sOperation.Amount.Value
        ' Credit starts at 0 and is filled in by GetCreditParameterFromTransaction in
        ' GetAllowedCreditFromGSOperationAndMilesBadgeNum.
        aSoldProduct.Credit = 0
        aSoldProduct.PriceGroupCode.Value = sOperation.PriceGroupCode.Value
        aSoldProduct.PriceGroupCompanyCode.Value = sOperation.CompanyCode.Value
        aSoldProduct.Quantity = sOperation.Quantity
        aSoldProduct.TicketCode.Value = sOperation.TicketCode.Value
        aSoldProduct.TicketCompanyCode.Value = sOperation.TicketCompanyCode.Value
        aSoldProduct.TicketMinUnit = sOperation.TicketMinUnit
        aSoldProduct.TicketUsage = sOperation.Usage
        ' The type is Cancel only when IsCancelOperation accepts the operation type; otherwise it
        ' is Sale.
        If GGlobal.GSaleGSLGlobal_definst.GSL.IsCancelOperation(sOperation.OperationType) Then
            aSoldProduct.Type = GBCard.GDeclaration.ESoldProductType.Cancel
        Else
            aSoldProduct.Type = GBCard.GDeclaration.ESoldProductType.Sale
        End If
        aSoldProduct.ValidityStartDate.Value = sOperation.StartValidityDate.Value

        Return aSoldProduct
    End Function


    ''' <summary>
    ''' Logs the product id and quantity of each ticket order at Verbose level; a Nothing collection
    ''' logs nothing.
    ''' </summary>
    Private Sub traceCollOrderItem(ByVal sicol As GBasic.GGenericCollection(Of IntegrationTicketOrder))
        If (sicol Is Nothing = False) Then
            For Each si As IntegrationTicketOrder In sicol
                GGlobal.trace.Print(SelraLia.TraceLevel.Verbose, "Produit : " & si.ProductID.Value & " Qty : " & si.Quantity.ToString)
            Next
        End If

    End Sub

End Class
