Imports GBasic
Imports GWSDTACommon

Namespace GACDTA

    ''' <summary>
    ''' What the ticket kiosk (GAutomat) asks of the sales service: whether a product may be issued
    ''' on a data carrier, and the reserved orders it sells, commits and reports the barcodes of.
    ''' </summary>
    Partial Public Class GAccessControlDTA

        ''' <summary>
        ''' Whether the product of the ticket (Nothing: any) in the price group may be issued on the
        ''' data carrier; CheckIssuedProducts also refuses a carrier that holds it already. Status
        ''' is the answer of the service; a failed ValidationView when the call fails.
        ''' </summary>
        Public Function ValidateDataCarrier(ByVal CompanyCode As String, ByVal DataCarrier As GKDLibCS.RFDataCarrier, ByVal Ticket As GData.GTicket, ByVal PriceGroup As GData.GPriceGroup, _
                                            ByVal CheckIssuedProducts As Boolean, ByRef Status As SalesService.IdentificationValidationEnum) As GSDControl.ValidationView
            Try
                Dim id As New GSDControl.DataCarrierIdView(DataCarrier.Descriptor)
                Dim req As New SalesService.ValidateIdentificationRequest
                req.DataCarrier = New DataCarrierDescriptor With {.ChipId = CInt(id.ChipType).ToString, .SerialNumber = id.SerialNumber, .LuhnNumber = CShort(id.LuhnNumber)}
                If Ticket IsNot Nothing Then req.ProductId = GetIdFromExternalRef(Ticket.ExternalRef.Value)
                If PriceGroup IsNot Nothing Then req.PriceCategoryId = GetIdFromExternalRef(PriceGroup.ExternalRef.Value)
                req.CheckIssuedProducts = CheckIssuedProducts
                Status = GetSalesService().ValidateIdentification(req).Result
                Return New GSDControl.ValidationView(True)
            Catch ex As Exception
                Return New GSDControl.ValidationView(False, ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' The reserved order of a confirmation number (a web-shop reservation: of an order id) as
        ''' cash-desk sale operations on the catalogue tickets of the company; ErrorCode tells why
        ''' it can't be sold.
        ''' </summary>
        Public Function GetReservation(ByVal CompanyCode As String, ByVal ReservationNumber As String, ByVal WebShop As Boolean) As GOrder
            Dim result As New GOrder
            If String.IsNullOrEmpty(ReservationNumber) Then
                result.ErrorCode = GetOrderError.InvalidConfirmationNumber
                Return result
            End If
            Dim order As Order = Nothing
            Try
                Dim req As New SalesService.GetOrderRequest
                If WebShop Then req.OrderId = ReservationNumber Else req.ConfirmationNumber = ReservationNumber
                order = GetSalesService().GetOrder(req).Order
            Catch ex As Exception
            End Try
            If order Is Nothing Then
                result.ErrorCode = GetOrderError.NoExist
            ElseIf order.Contact IsNot Nothing AndAlso Not TypeOf order.Contact Is B2CContact Then
                result.ErrorCode = GetOrderError.ContactNotB2C
            ElseIf order.OrderItems Is Nothing OrElse order.OrderItems.Length = 0 Then
                result.ErrorCode = GetOrderError.EmptyReservedOrder
            Else
                result.OrderId = order.Id
                For Each oi As OrderItem In order.OrderItems
                    Dim item As GOrderItem = Nothing
                    result.ErrorCode = MakeOrderItem(CompanyCode, oi, item)
                    If result.ErrorCode <> GetOrderError.Success Then
                        result.OrderItems.Clear()
                        Exit For
                    End If
                    result.OrderItems.Add(item)
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' One order item (and the items linked to it) as a sale operation on the ticket of its
        ''' product and consumer category in the price group of its price category.
        ''' </summary>
        Private Function MakeOrderItem(ByVal CompanyCode As String, ByVal oi As OrderItem, ByRef Item As GOrderItem) As GetOrderError
            If oi.OrderStateHistories IsNot Nothing Then
                For Each h As OrderStateHistory In oi.OrderStateHistories
                    If h.FieldName = "State" AndAlso h.FieldValue = "Produced" Then Return GetOrderError.AlreadyProduced
                    If h.FieldName = "State" AndAlso h.FieldValue = "Canceled" Then Return GetOrderError.Canceled
                Next
            End If
            If oi.Quantity = 0 Then Return GetOrderError.NegativeQuantity
            If oi.Quantity > Short.MaxValue Then Return GetOrderError.UnconsistantQuantity
            Dim pg As GData.GPriceGroup = Nothing
            Dim ticket As GData.GTicket = Nothing
            Dim consumerFound As Boolean = False
            Dim catalogues As List(Of GContractorCatalogue) = GContractorCatalogue.GetAllContractors(New GBString(CompanyCode))
            If catalogues IsNot Nothing Then
                For Each cc As GContractorCatalogue In catalogues
                    Dim pgs As GGenericCollection(Of GData.GPriceGroup) = GData.GPriceGroup.FindByExternalRef(New GBString(GGBasic.FormatId(cc.CatalogId.Value, oi.PriceCategoryId)))
                    Dim consumers As GGenericCollection(Of GData.GCustomerType) = GData.GCustomerType.FindByExternalRef(New GBString(GGBasic.FormatId(cc.CatalogId.Value, oi.ConsumerCategoryId)))
                    If pgs Is Nothing OrElse pgs.Count = 0 Then Continue For
                    pg = pgs.Item(1)
                    Dim tickets As GGenericCollection(Of GData.GTicket) = GData.GTicket.FindByExternalRef(GGBasic.FormatId(cc.CatalogId.Value, oi.ProductId), pg.Code.Value)
                    If tickets Is Nothing Then Continue For
                    For Each t As GData.GTicket In tickets
                        If consumers Is Nothing OrElse consumers.Count = 0 Then Continue For
                        consumerFound = True
                        If t.CustomerType_Code.Value = consumers.Item(1).Code.Value Then ticket = t
                    Next
                    If ticket IsNot Nothing Then Exit For
                Next
            End If
            If ticket Is Nothing Then
                If consumerFound Then Return GetOrderError.ConsumerCategoryNotFound
                Return GetOrderError.ProductNotFound
            End If
            Item = New GOrderItem
            Item.OrderItemId = oi.Id
            Item.PriceGroup = pg
            Item.Ticket = ticket
            Item.TicketUsage = ticket.MinUnit
            Item.Operation = New DallaBex.GSOOrder
            With Item.Operation
                .CompanyCode.Value = CompanyCode
                .TicketCompanyCode.Value = ticket.CompanyCode.Value
                .TicketCode.Value = ticket.Code.Value
                .TicketMinUnit = ticket.MinUnit
                .TicketUsage = ticket.MinUnit
                .TicketLabel.Value = ticket.Label.Value
                .PriceGroupCode.Value = pg.Code.Value
                .Quantity = CShort(oi.Quantity)
                If oi.UnitPrice IsNot Nothing Then .TicketPrice.Value = oi.UnitPrice.Amount
                .Amount.Value = .TicketPrice.Value * .Quantity
                .StartValidityDate.Value = Today
                .ExternalRef.Value = oi.Id
            End With
            Item.Attributes = New List(Of DallaBex.GSMIOrder)
            If oi.Attributes IsNot Nothing Then
                For Each a As Attribute In oi.Attributes
                    Dim smi As New DallaBex.GSMIOrder
                    smi.MoreInfoCompanyCode.Value = CompanyCode
                    smi.MoreInfoCode.Value = a.Key
                    If TypeOf a.Value Is StringAttributeValue Then smi.Info.Value = CType(a.Value, StringAttributeValue).Value
                    smi.NumOrder = CShort(Item.Attributes.Count + 1)
                    Item.Attributes.Add(smi)
                Next
            End If
            Item.LinkedOperations = New List(Of GOrderItem)
            If oi.OrderItems IsNot Nothing Then
                For Each linked As OrderItem In oi.OrderItems
                    Dim li As GOrderItem = Nothing
                    Dim err As GetOrderError = MakeOrderItem(CompanyCode, linked, li)
                    If err <> GetOrderError.Success Then Return err
                    Item.LinkedOperations.Add(li)
                Next
            End If
            Return GetOrderError.Success
        End Function

        ''' <summary>Tells the sales service that the reserved order has been produced.</summary>
        Public Function CommitReservedOrder(ByVal Order As GOrder) As GSDControl.ValidationView
            If Order Is Nothing OrElse String.IsNullOrEmpty(Order.OrderId) Then Return New GSDControl.ValidationView(False, "No reserved order")
            Try
                GetSalesService().CommitOrder(New SalesService.CommitOrderRequest With {.OrderId = Order.OrderId})
                Return New GSDControl.ValidationView(True)
            Catch ex As Exception
                Return New GSDControl.ValidationView(False, ex.Message)
            End Try
        End Function

        ''' <summary>Sends the barcodes printed for the items of the reserved order (and their linked items).</summary>
        Public Function UpdateBarcodeId(ByVal Order As GOrder) As GSDControl.ValidationView
            If Order Is Nothing OrElse String.IsNullOrEmpty(Order.OrderId) Then Return New GSDControl.ValidationView(False, "No reserved order")
            Dim ids As New List(Of SalesService.OrderItemBarcodeId)
            AddBarcodeIds(Order.OrderItems, ids)
            If ids.Count = 0 Then Return New GSDControl.ValidationView(True)
            Try
                GetSalesService().UpdateBarcodeIds(New SalesService.UpdateBarcodeIdsRequest With {.OrderId = Order.OrderId, .BarcodeIds = ids.ToArray()})
                Return New GSDControl.ValidationView(True)
            Catch ex As Exception
                Return New GSDControl.ValidationView(False, ex.Message)
            End Try
        End Function

        Private Shared Sub AddBarcodeIds(ByVal Items As List(Of GOrderItem), ByVal Ids As List(Of SalesService.OrderItemBarcodeId))
            If Items Is Nothing Then Return
            For Each item As GOrderItem In Items
                If item.BarcodeIds IsNot Nothing Then
                    For Each b As GBarcodeId In item.BarcodeIds
                        Ids.Add(New SalesService.OrderItemBarcodeId With {.OrderItemId = item.OrderItemId, .SerialNumber = b.SerialNumber, .PermissionId = b.PermissionId})
                    Next
                End If
                AddBarcodeIds(item.LinkedOperations, Ids)
            Next
        End Sub

    End Class

End Namespace
