' Builds or edits one product order item, and lets the user nest additional products under it by
' opening another copy of this same form. The caller sets orderItem to edit an existing item, and
' for a nested item also sets mainProduct and mainPriceCategoryId, before showing the form. Load
' fills the product combo, whose selection event fills the category combos, and then copies any
' existing item into the controls. Every control event runs UpdateContext, which does nothing
' until frmLoaded is set. On OK, the form writes the result into orderItem, creating it if needed,
' and the caller reads it after DialogResult.OK.
Imports GWSDTACommon

Public Class frmTicketOrderItem

    ''' <summary>
    ''' Holds the item to edit on entry and the result after OK. An existing instance is filled in
    ''' place, so the caller's reference sees the changes.
    ''' </summary>
    Public orderItem As GWSDTACommon.OrderItem
    ''' <summary>
    ''' When set, the form edits an additional product: only this product's AdditionalProductItems
    ''' are offered, GroupBox1 is hidden and the icon is replaced.
    ''' </summary>
    Public mainProduct As Product = Nothing
    ''' <summary>
    ''' Empty means no restriction. Otherwise it limits both the offered products and the price
    ''' categories to this id, and locks cmbPriceCategory.
    ''' </summary>
    Public mainPriceCategoryId As String = String.Empty
    ''' <summary>
    ''' Stays False during Load, because filling combos and setting option buttons raises events
    ''' before all controls hold their data.
    ''' </summary>
    Private frmLoaded As Boolean = False

    ' user32 DestroyIcon: here the handle that GetHicon gives is a GDI+ image, freed by libgdiplus.
    Private Declare Function DestroyIcon Lib "gdiplus" Alias "GdipDisposeImage" (ByVal hIcon As IntPtr) As Integer

    Private Sub frmTicketOrderItem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadcmbProduct()
        Me.Text = CStr(IIf(mainProduct Is Nothing, "Product", "Additionnal Product"))
        GroupBox1.Visible = mainProduct Is Nothing
        If mainProduct IsNot Nothing Then
            ' The handle from GetHicon is released once Icon.FromHandle has been cloned, so the
            ' form keeps its own copy of the icon.
            Dim hIcon As IntPtr = DirectCast(PictureBox3.Image, Bitmap).GetHicon()
            Me.Icon = DirectCast(Icon.FromHandle(hIcon).Clone(), Icon)
            DestroyIcon(hIcon)
        End If
        ' Runs after LoadcmbProduct because it selects entries by id among the items just loaded.
        If orderItem IsNot Nothing Then
            LoadOrderItem()
        End If
        frmLoaded = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Linear search that stops at the first match. If no item has the id, the previous selection
    ''' stays, which is usually index 0 from loading.
    ''' </summary>
    Private Sub SelectProductItem(ByVal list As ComboBox, ByVal id As String)
        For Each item As ListProductItem In list.Items
            If item.product.Id = id Then
                list.SelectedItem = item
                Exit For
            End If
        Next
    End Sub

    Private Sub SelectCategoryItem(ByVal list As ComboBox, ByVal id As String)
        For Each item As ListCategoryItem In list.Items
            If item.category.Id = id Then
                list.SelectedItem = item
                Exit For
            End If
        Next
    End Sub

    Private Sub LoadOrderItem()
        With orderItem
            ' Sets defaults of no data carrier and no depot ticket; the TicketOrderItem branch
            ' below may override them.
            optWithoutDataCarrier.Checked = True
            optWithDataCarrier.Checked = False
            optWithDepotTicket.Checked = False
            optWithoutDepotTicket.Checked = True

            numPrice.Value = .UnitPrice.Amount
            numQuantity.Value = .Quantity
            ' The product must be selected first: a change of product reloads both category combos
            ' and clears lstAdditionnalProducts, so categories and nested items are restored only
            ' after it.
            SelectProductItem(cmbProduct, .ProductId)
            If (.PriceCategoryId <> "") Then
                SelectCategoryItem(cmbPriceCategory, .PriceCategoryId)
            End If
            If .ConsumerCategoryId <> "" Then
                SelectCategoryItem(cmbConsumerCategory, .ConsumerCategoryId)
            End If
            ' Each nested item is wrapped in a ListOrderItem so the list can show it and return it
            ' in cmdOK_Click.
            For Each item As OrderItem In .OrderItems
                lstAdditionnalProducts.Items.Add(New ListOrderItem(item))
            Next

            If TypeOf orderItem Is TicketOrderItem Then
                With DirectCast(orderItem, TicketOrderItem)
                    If .ValidFromSpecified Then
                        dtpValidFrom.Value = .ValidFrom
                    End If
                    optWithDepotTicket.Checked = .IsDepotTicket
                    optWithoutDepotTicket.Checked = Not .IsDepotTicket
                    If (.TicketItems IsNot Nothing) Then
                        If .TicketItems.Length > 0 Then
                            ' Only the first ticket item and its first identification are
                            ' examined. The data carrier option is turned on only when that
                            ' identification is a DataCarrierDescriptor and the item is not marked
                            ' as booked without a data carrier.
                            If .TicketItems(0).Identifications IsNot Nothing AndAlso .TicketItems(0).Identifications.Length > 0 AndAlso (TypeOf .TicketItems(0).Identifications(0) Is DataCarrierDescriptor) Then
                                If (Not .TicketItems(0).IsBookingWithoutDatacarrier) Then
                                    pnlDataCarrier.SetDataCarrierDescriptor(TryCast(.TicketItems(0).Identifications(0), GWSDTACommon.DataCarrierDescriptor))
                                    optWithDataCarrier.Checked = True
                                    optWithoutDataCarrier.Checked = False
                                End If
                            End If
                        End If
                    End If
                End With
            End If
        End With
    End Sub

    ''' <summary>
    ''' Recomputes the enabled state of each control. OK needs a product and a valid data carrier
    ''' panel, unless no data carrier was chosen or the product is merchandise. Add needs a product,
    ''' and a merchandise product must also have at least one additional product item.
    ''' </summary>
    Private Sub UpdateContext()
        Dim valid As Boolean = True
        Dim validVoucher As Boolean = True
        Dim enabled As Boolean
        Dim Merchandise As Boolean = False

        If Not frmLoaded Then Return

        dtpValidFrom.Enabled = optWithoutDepotTicket.Checked
        pnlDataCarrier.Enabled = optWithDataCarrier.Checked
        cmdDelete.Enabled = lstAdditionnalProducts.SelectedItems.Count > 0

        cmdEdit.Enabled = lstAdditionnalProducts.SelectedItems.Count > 0
        enabled = cmbProduct.SelectedItem IsNot Nothing
        valid = enabled
        If cmbProduct.SelectedItem IsNot Nothing Then
            Dim prod As Product = DirectCast(cmbProduct.SelectedItem, ListProductItem).product
            If TypeOf prod Is MerchandizeProduct Then
                ' And and AndAlso share one precedence level and evaluate left to right.
                ' Non-merchandise products leave enabled unchanged.
                enabled = enabled And CType(prod, MerchandizeProduct).AdditionalProductItems IsNot Nothing AndAlso CType(prod, MerchandizeProduct).AdditionalProductItems.Length > 0
            End If
            ' Or does not short-circuit, so pnlDataCarrier.IsValid() runs even when the data
            ' carrier option is off.
            valid = valid And GGlobal.IsFieldValid(pnlDataCarrier.IsValid() Or Not optWithDataCarrier.Checked Or prod.GetType Is GetType(MerchandizeProduct), optWithDataCarrier)
            validVoucher = validVoucher And (TypeOf prod Is TicketProduct)
            ' Compares the exact type, whereas the TypeOf test above also accepts subclasses.
            Merchandise = prod.GetType() Is GetType(MerchandizeProduct)
            If Not Merchandise Then
                ' Setting the value raises ValueChanged, which calls back into this method. The
                ' second pass sets 1 again without a change, so the recursion stops there.
                numQuantity.Value = 1
            End If
            ' After an additional product is listed, product and categories are locked so nested
            ' items stay consistent with the main selection.
            cmbPriceCategory.Enabled = (lstAdditionnalProducts.Items.Count = 0 And String.IsNullOrEmpty(mainPriceCategoryId))
            cmbProduct.Enabled = (lstAdditionnalProducts.Items.Count = 0)
            cmbConsumerCategory.Enabled = (lstAdditionnalProducts.Items.Count = 0)
        End If

        ' With no product selected, Merchandise stays False, so quantity is disabled.
        numQuantity.Enabled = Merchandise
        cmdAdd.Enabled = enabled
        gboxValidFrom.Enabled = validVoucher
        gboxDataCarrier.Enabled = validVoucher
        cmdOK.Enabled = valid
    End Sub

    ''' <summary>
    ''' At top level, it offers every catalog product not flagged IsAdditionalProductOnly. Under a
    ''' merchandise main product, it offers catalog products matching the map entries. Under any
    ''' other main product, or with no contractor, the combo stays empty.
    ''' </summary>
    Private Sub LoadcmbProduct()
        cmbProduct.Items.Clear()
        If GGlobal.Contractor Is Nothing Then Return

        If (mainProduct Is Nothing) Then
            For Each map As Product In GGlobal.Catalog.Products
                If Not map.IsAdditionalProductOnly Then
                    cmbProduct.Items.Add(New ListProductItem(map))
                End If
            Next
        ElseIf TypeOf mainProduct Is MerchandizeProduct Then
            For Each map As AdditionalProductItemMapItem In CType(mainProduct, MerchandizeProduct).AdditionalProductItems
                ' Keeps an entry when either side is empty or both ids match. For example, with
                ' main "A", entries keyed "A" and "" are kept and one keyed "B" is skipped.
                If String.IsNullOrEmpty(mainPriceCategoryId) OrElse _
                    String.IsNullOrEmpty(map.Key.PriceCategoryId) OrElse _
                    map.Key.PriceCategoryId = mainPriceCategoryId Then
                    ' Every catalog product with the entry's ProductId is added, so two entries
                    ' naming the same product give two combo items.
                    For Each product As Product In GGlobal.Catalog.Products
                        If product.Id = map.Value.AdditionalProductItem.ProductId Then
                            cmbProduct.Items.Add(New ListProductItem(product))
                        End If
                    Next
                End If
            Next
        End If

        If cmbProduct.Items.Count > 0 Then
            ' Selecting index 0 raises SelectedIndexChanged, which loads the category combos;
            ' during Load its UpdateContext call returns early.
            cmbProduct.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Assumes an item is selected. Nested items are cleared because they belonged to the previous
    ''' product.
    ''' </summary>
    Private Sub cmbProduct_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProduct.SelectedIndexChanged
        Dim prod As Product = DirectCast(cmbProduct.SelectedItem, ListProductItem).product

        LoadcmbConsumerCategory(prod)
        LoadcmbPriceCategory(prod)
        lstAdditionnalProducts.Items.Clear()

        UpdateContext()
    End Sub

    Private Sub LoadcmbConsumerCategory(ByVal prod As Product)
        cmbConsumerCategory.Items.Clear()

        If (prod.ConsumerCategoryIds IsNot Nothing) Then
            For Each Id As String In prod.ConsumerCategoryIds
                cmbConsumerCategory.Items.Add(New ListCategoryItem(GGlobal.FindConsumerCategory(Id)))
            Next
        End If

        If cmbConsumerCategory.Items.Count > 0 Then
            cmbConsumerCategory.SelectedIndex = 0
        End If
    End Sub

    Private Sub LoadcmbPriceCategory(ByVal prod As Product)
        cmbPriceCategory.Items.Clear()

        If (prod.PriceCategoryIds IsNot Nothing) Then
            For Each id As String In prod.PriceCategoryIds
                ' With main category "Y" and product categories X and Y, only Y is offered.
                If String.IsNullOrEmpty(mainPriceCategoryId) OrElse id = mainPriceCategoryId Then
                    cmbPriceCategory.Items.Add(New ListCategoryItem(GGlobal.FindPriceCategory(id)))
                End If
            Next
        End If

        If cmbPriceCategory.Items.Count > 0 Then
            cmbPriceCategory.SelectedIndex = 0
        End If
    End Sub

    Private Sub radWithDataCerrier_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optWithDataCarrier.CheckedChanged
        UpdateContext()
    End Sub

    Private Sub radWithoutDataCarrier_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optWithoutDataCarrier.CheckedChanged
        UpdateContext()
    End Sub

    Private Sub radWithoutDepotTicket_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optWithoutDepotTicket.CheckedChanged
        UpdateContext()
    End Sub

    Private Sub radWithDepotTicket_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optWithDepotTicket.CheckedChanged
        UpdateContext()
    End Sub

    Private Sub pnlDataCarrier_TextChanged() Handles pnlDataCarrier.TextChanged
        UpdateContext()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' A new item gets the type that matches the product and a fresh GUID; an existing item keeps
    ''' its Id.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim prod As Product = DirectCast(cmbProduct.SelectedItem, ListProductItem).product

        If (orderItem Is Nothing) Then
            If TypeOf prod Is TicketProduct Then
                orderItem = New TicketOrderItem
            ElseIf TypeOf prod Is MerchandizeProduct Then
                orderItem = New OrderItem
            End If
            orderItem.Id = Guid.NewGuid().ToString
        End If

        With orderItem
            .ProductId = prod.Id
            .OrderType = OrderTypeCode.PRODUCT_ORDER
            If (cmbConsumerCategory.SelectedItem IsNot Nothing) Then
                .ConsumerCategoryId = DirectCast(cmbConsumerCategory.SelectedItem, ListCategoryItem).category.Id
            Else
                .ConsumerCategoryId = Nothing
            End If
            If (cmbPriceCategory.SelectedItem IsNot Nothing) Then
                .PriceCategoryId = DirectCast(cmbPriceCategory.SelectedItem, ListCategoryItem).category.Id
            Else
                .PriceCategoryId = Nothing
            End If
            ' The unit price is always recorded in CHF, whatever the product.
            .UnitPrice = New Money(numPrice.Value, CurrencyCodeEnum.CHF)
            .Quantity = numQuantity.Value
            .OrderItems = New List(Of OrderItem)().ToArray
            Dim start As New List(Of OrderItem)
            ' Nested items are stored in their list display order.
            For Each item As ListOrderItem In lstAdditionnalProducts.Items
                start.Add(item.orderItem)
            Next
            .OrderItems = start.ToArray

        End With

        ' TicketItems is replaced by exactly one new TicketItem with a new GUID on each OK, so
        ' earlier ticket item ids are not kept. ValidFrom is always written but marked specified
        ' only for a non-depot ticket.
        If TypeOf (orderItem) Is TicketOrderItem Then
            With DirectCast(orderItem, TicketOrderItem)
                .ValidFrom = dtpValidFrom.Value
                .ValidFromSpecified = optWithoutDepotTicket.Checked
                .IsDepotTicket = optWithDepotTicket.Checked
                Dim list As New List(Of TicketItem)
                Dim item As New TicketItem
                With item
                    .Id = Guid.NewGuid.ToString
                    .IsBookingWithoutDatacarrier = optWithoutDataCarrier.Checked
                    If Not .IsBookingWithoutDatacarrier Then
                        .Identifications = New Identification() {pnlDataCarrier.GetDataCarrierDescriptor}
                        ' The serial joins chip id, contractor id and both masked texts with
                        ' hyphens. For example, "C1", "K", "12" and "34" give "C1-K-12-34".
                        .PermissionSerialNumber = pnlDataCarrier.GetDataCarrierDescriptor().ChipId + "-" + GGlobal.WS.AuthenticationHeaderValue.ContractorId + "-"
                        .PermissionSerialNumber += mskCDKnum.Text + "-" + mskTicketnum.Text
                    End If
                End With
                list.Add(item)
                .TicketItems = list.ToArray
            End With
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        ' Opens a nested dialog tied to the current product and price category. It copies the data
        ' carrier and option states so the additional item starts with the same settings.
        Dim frm As New frmTicketOrderItem
        Dim prod As Product = DirectCast(cmbProduct.SelectedItem, ListProductItem).product

        frm.mainProduct = prod
        frm.MinimumSize = New Size(466, 370)
        frm.MaximumSize = New Size(466, 370)
        If cmbPriceCategory.SelectedItem IsNot Nothing Then
            frm.mainPriceCategoryId = DirectCast(cmbPriceCategory.SelectedItem, ListCategoryItem).category.Id
        End If

        frm.pnlDataCarrier.SetDataCarrierDescriptor(pnlDataCarrier.GetDataCarrierDescriptor())
        frm.optWithDepotTicket.Checked = optWithDepotTicket.Checked
        frm.optWithoutDepotTicket.Checked = optWithoutDepotTicket.Checked
        frm.optWithoutDataCarrier.Checked = optWithoutDataCarrier.Checked
        frm.optWithDataCarrier.Checked = optWithDataCarrier.Checked
        frm.dtpValidFrom.Value = dtpValidFrom.Value

        ' Only a confirmed child adds an item, and its orderItem is read before Dispose.
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            lstAdditionnalProducts.Items.Add(New ListOrderItem(frm.orderItem))
            UpdateContext()
        End If
        frm.Dispose()
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        ' Runs only with a list selection, because cmdEdit is enabled only then.
        Dim frm As New frmTicketOrderItem
        Dim pos As Integer = lstAdditionnalProducts.SelectedIndex
        Dim item As ListOrderItem = DirectCast(lstAdditionnalProducts.SelectedItem, ListOrderItem)

        ' The child gets the same OrderItem object and, on OK, changes it in place. Cancel leaves
        ' it untouched.
        frm.orderItem = item.orderItem
        frm.mainProduct = DirectCast(cmbProduct.SelectedItem, ListProductItem).product
        frm.MinimumSize = New Size(466, 320)
        frm.MaximumSize = New Size(466, 320)
        If cmbPriceCategory.SelectedItem IsNot Nothing Then
            frm.mainPriceCategoryId = DirectCast(cmbPriceCategory.SelectedItem, ListCategoryItem).category.Id
        End If

        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Removing and reinserting the same ListOrderItem at its position makes the list
            ' redraw its text from the changed item.
            lstAdditionnalProducts.Items.RemoveAt(pos)
            lstAdditionnalProducts.Items.Insert(pos, item)
            UpdateContext()
        End If
        frm.Dispose()
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ' Runs only with a selection, because cmdDelete is enabled only then.
        lstAdditionnalProducts.Items.RemoveAt(lstAdditionnalProducts.SelectedIndex)
        UpdateContext()
    End Sub

    Private Sub lstAdditionnalProducts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAdditionnalProducts.SelectedIndexChanged
        UpdateContext()
    End Sub

    Private Sub numPrice_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numPrice.ValueChanged
        UpdateContext()
    End Sub

    Private Sub numQuantity_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numQuantity.ValueChanged
        UpdateContext()
    End Sub

End Class
