' Creates or edits one order item for a catalog product, either a main item or an additional item
' nested under a main one. On load it fills the product list from the global catalog, then copies
' an existing item's values into the controls. Every control change reruns UpdateContext, which
' sets which controls and the OK button are enabled; it does nothing until loading has finished.
' OK builds a new orderItem or updates the existing one in place, and callers read it after
' DialogResult.OK. Additional items are handled by opening another instance of this same form with
' mainProduct and mainPriceCategoryId set, and they are held in lstAdditionnalProducts until OK
' copies them into OrderItems.
Imports GWSDTACommon
Public Class frmTicketOrderItem
    'Editing an existing ordeItem
    Public orderItem As OrderItem

    'if Nothing the item is the main one else it is an additionnal one
    Public mainProduct As Product

    'only additionnal products having the same PriceCategoryId could be proposed for this additionnal product
    Public mainPriceCategoryId As String = String.Empty

    'lock context update until all fields are updated (see frmLoaded=True)
    Private frmLoaded As Boolean = False

    'icon handle created for an additionnal product dialog, released when the form closes
    Private iconHandle As IntPtr = IntPtr.Zero

    ''' <summary>
    ''' Win32 call that frees the icon handle created by Bitmap.GetHicon; Icon.FromHandle does not
    ''' take ownership of that handle, so it must be released here.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' The order matters: the lists are filled first, then the existing item's values are applied,
    ''' and only then is frmLoaded set. Selection and check changes made during loading raise
    ''' handlers, but UpdateContext ignores them until one final call here.
    ''' </summary>
    Private Sub frmTicketOrderItem_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadcmbProduct()
        Me.Text = IIf(mainProduct Is Nothing, "Product", "Additionnal Product")
        GroupBox1.Visible = mainProduct Is Nothing
        If mainProduct IsNot Nothing Then
            ' Only the additional-product dialog gets the icon taken from PictureBox3, and the
            ' handle is kept so that FormClosed can free it.
            iconHandle = CType(Me.PictureBox3.Image, System.Drawing.Bitmap).GetHicon
            Me.Icon = System.Drawing.Icon.FromHandle(iconHandle)
        End If
        If orderItem IsNot Nothing Then
            LoadOrderItem()
        End If
        frmLoaded = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Resetting to Zero means a second close event cannot free the same handle twice.
    ''' </summary>
    Private Sub frmTicketOrderItem_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        If iconHandle <> IntPtr.Zero Then
            DestroyIcon(iconHandle)
            iconHandle = IntPtr.Zero
        End If
    End Sub

    ''' <summary>
    ''' Linear search by product Id; if no entry matches, the current selection is left unchanged.
    ''' </summary>
    Private Sub SelectProductItem(ByVal list As ComboBox, ByVal id As String)
        Dim def As ListProductItem
        For Each obj As Object In list.Items
            def = DirectCast(obj, ListProductItem)
            If def.product.Id = id Then
                list.SelectedItem = def
                Return
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same search over category entries; used for both the price and the consumer category lists.
    ''' </summary>
    Private Sub SelectCategoryItem(ByVal list As ComboBox, ByVal id As String)
        Dim def As ListCategoryItem
        For Each obj As Object In list.Items
            def = DirectCast(obj, ListCategoryItem)
            If def.category.Id = id Then
                list.SelectedItem = def
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' The defaults (no data carrier, not a depot ticket) apply to plain items and are overridden
    ''' below for ticket items. Selecting the product raises cmbProduct_SelectedIndexChanged, which
    ''' reloads both category lists and clears the additional list. That is why categories are
    ''' selected and additional items are added only after the product.
    ''' </summary>
    Private Sub LoadOrderItem()
        With orderItem
            optWithoutDataCarrier.Checked = True
            optWithDataCarrier.Checked = False

            optWithDepotTicket.Checked = False
            optWithoutDepotTicket.Checked = True

            numPrice.Value = .UnitPrice.Amount
            numQuantity.Value = .Quantity

            SelectProductItem(cmbProduct, .ProductId)
            ' An empty category Id leaves the default first entry that the reload chose.
            If .PriceCategoryId <> "" Then SelectCategoryItem(cmbPriceCategory, .PriceCategoryId)
            If .ConsumerCategoryId <> "" Then SelectCategoryItem(cmbConsumerCategory, .ConsumerCategoryId)

            For Each item As OrderItem In .OrderItems
                lstAdditionnalProducts.Items.Add(New ListOrderItem(item))
            Next
        End With

        If TypeOf orderItem Is TicketOrderItem Then
            With DirectCast(orderItem, TicketOrderItem)
                If .ValidFromSpecified Then
                    Me.dtpValidFrom.Value = .ValidFrom
                End If
                optWithDepotTicket.Checked = .IsDepotTicket
                optWithoutDepotTicket.Checked = Not .IsDepotTicket

                ' The data carrier is restored only when the first ticket item is booked with a
                ' carrier and its first identification is a DataCarrierDescriptor; otherwise the
                ' "without data carrier" default stays.
                If (Not .TicketItems Is Nothing) AndAlso (.TicketItems.Length > 0) AndAlso
                    (Not .TicketItems(0).IsBookingWithoutDatacarrier) AndAlso
                    (TypeOf .TicketItems(0).Identifications(0) Is DataCarrierDescriptor) Then
                    Me.pnlDataCarrier.SetDataCarrierDescriptor(.TicketItems(0).Identifications(0))
                    optWithDataCarrier.Checked = True
                    optWithoutDataCarrier.Checked = False
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Works out enabled states from the current selections. OK requires a selected product and,
    ''' through GGlobal.IsFieldValid, a valid data carrier panel unless "without data carrier" is
    ''' checked or the product is exactly MerchandizeProduct. For example, a TicketProduct with
    ''' "with data carrier" checked and an invalid panel disables OK.
    ''' </summary>
    Private Sub UpdateContext()
        'control global validity
        Dim addIsEnabled As Boolean
        Dim valid As Boolean = True
        Dim ticketValid As Boolean = True

        Dim quantityIsEnabled As Boolean = False

        If Not frmLoaded Then Return

        Me.dtpValidFrom.Enabled = Me.optWithoutDepotTicket.Checked
        pnlDataCarrier.Enabled = Me.optWithDataCarrier.Checked

        cmdDelete.Enabled = Me.lstAdditionnalProducts.SelectedItems.Count > 0
        cmdEdit.Enabled = Me.lstAdditionnalProducts.SelectedItems.Count > 0

        'Additionnal prodauct cannot be added if no product selected
        addIsEnabled = Not Me.cmbProduct.SelectedItem Is Nothing
        valid = valid And addIsEnabled

        If Not Me.cmbProduct.SelectedItem Is Nothing Then
            Dim prod As Product = DirectCast(Me.cmbProduct.SelectedItem, ListProductItem).product

            'additionnal products can only be added if the main product proposes some
            If (TypeOf prod Is MerchandizeProduct) Then
                ' Non-merchandize products keep addIsEnabled True from the selection alone. The
                ' grouping lets AndAlso skip Length when the array is Nothing, since And yields
                ' False first.
                With DirectCast(prod, MerchandizeProduct)
                    addIsEnabled = (addIsEnabled And
                        Not .AdditionalProductItems Is Nothing) AndAlso
                        .AdditionalProductItems.Length > 0
                End With
            End If

            valid = valid And
                GGlobal.IsFieldValid(
                    (Me.pnlDataCarrier.IsValid Or
                    (Not Me.optWithDataCarrier.Checked) Or
                    prod.GetType Is GetType(MerchandizeProduct)),
                    Me.optWithDataCarrier)

            ' The valid-from and data-carrier group boxes apply only to ticket products.
            ticketValid = ticketValid And TypeOf prod Is TicketProduct

            ' The exact-type test excludes subclasses of MerchandizeProduct. Forcing the quantity
            ' to 1 raises numQuantity.ValueChanged and re-enters this method once; the second pass
            ' finds the value already 1.
            quantityIsEnabled = prod.GetType() Is GetType(MerchandizeProduct)
            If Not quantityIsEnabled Then
                numQuantity.Value = 1
            End If

            ' Once additional items exist, the product and categories are frozen because changing
            ' the product would clear them. The price category is also fixed when a main price
            ' category was passed in.
            cmbPriceCategory.Enabled = (Me.lstAdditionnalProducts.Items.Count = 0) And
                String.IsNullOrEmpty(Me.mainPriceCategoryId)

            cmbProduct.Enabled = (Me.lstAdditionnalProducts.Items.Count = 0)
            cmbConsumerCategory.Enabled = (Me.lstAdditionnalProducts.Items.Count = 0)
        End If

        numQuantity.Enabled = quantityIsEnabled
        cmdAdd.Enabled = addIsEnabled
        gboxValidFrom.Enabled = ticketValid
        gboxDataCarrier.Enabled = ticketValid

        cmdOK.Enabled = valid
    End Sub

    ''' <summary>
    ''' Leaves the list empty when there is no contractor. Selecting index 0 raises
    ''' cmbProduct_SelectedIndexChanged, which fills the category lists. For an additional dialog
    ''' whose main product is not a MerchandizeProduct, no products are listed.
    ''' </summary>
    Private Sub LoadcmbProduct()
        Me.cmbProduct.Items.Clear()

        If GGlobal.Contractor Is Nothing Then Return

        If mainProduct Is Nothing Then
            'get ALL products available as SUBSCRIPTIONS
            For Each prod As Product In GGlobal.Catalog.Products
                If Not prod.IsAdditionalProductOnly Then
                    Me.cmbProduct.Items.Add(New ListProductItem(prod))
                End If
            Next
        ElseIf TypeOf mainProduct Is MerchandizeProduct Then
            'looking for additionnal products
            Dim merch As MerchandizeProduct = DirectCast(mainProduct, MerchandizeProduct)
            ' Each map entry adds every catalog product whose Id equals the entry's ProductId, so
            ' two entries pointing to the same product list it twice.
            For Each kvp As AdditionalProductItemMapItem In merch.AdditionalProductItems
                'same price category is required if nor main nor additionnal
                'have no pricecategory set
                If Not String.IsNullOrEmpty(mainPriceCategoryId) Then
                    ' An entry is skipped only when both price categories are set and differ. With
                    ' main "A", an entry keyed "B" is skipped, while an entry with no price
                    ' category is kept.
                    If Not String.IsNullOrEmpty(kvp.Key.PriceCategoryId) AndAlso
                        (kvp.Key.PriceCategoryId <> mainPriceCategoryId) Then Continue For
                End If

                'get ALL products available as ADDITIONAL ONLY
                For Each prod As Product In GGlobal.Catalog.Products
                    If (prod.Id = kvp.Value.AdditionalProductItem.ProductId) Then
                        Me.cmbProduct.Items.Add(New ListProductItem(prod))
                    End If
                Next
            Next
        End If

        If Me.cmbProduct.Items.Count > 0 Then
            Me.cmbProduct.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Changing the product discards any additional items, since they were chosen for the previous
    ''' product.
    ''' </summary>
    Private Sub cmbProduct_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProduct.SelectedIndexChanged
        Dim prod As Product = DirectCast(Me.cmbProduct.SelectedItem, ListProductItem).product

        LoadcmbConsumerCategory(prod)
        LoadcmbPriceCategory(prod)

        lstAdditionnalProducts.Items.Clear()

        UpdateContext()
    End Sub

    Private Sub LoadcmbConsumerCategory(ByVal prod As Product)
        Me.cmbConsumerCategory.Items.Clear()
        If Not prod.ConsumerCategoryIds Is Nothing Then
            For Each id As String In prod.ConsumerCategoryIds
                ' Ids are resolved through GGlobal.FindConsumerCategory, and the first entry is
                ' preselected.
                Me.cmbConsumerCategory.Items.Add(New ListCategoryItem(GGlobal.FindConsumerCategory(id)))
            Next
        End If
        If Me.cmbConsumerCategory.Items.Count > 0 Then Me.cmbConsumerCategory.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Within an additional dialog only the main item's price category is offered. With
    ''' PriceCategoryIds {"A","B"} and main "B", only "B" is listed; if the product lacks "B" the
    ''' list stays empty.
    ''' </summary>
    Private Sub LoadcmbPriceCategory(ByVal prod As Product)
        Me.cmbPriceCategory.Items.Clear()
        If Not prod.PriceCategoryIds Is Nothing Then
            For Each id As String In prod.PriceCategoryIds
                'same price than main item if Me is an additionnnal item
                If String.IsNullOrEmpty(mainPriceCategoryId) OrElse
                    id = mainPriceCategoryId Then
                    Me.cmbPriceCategory.Items.Add(New ListCategoryItem(GGlobal.FindPriceCategory(id)))
                End If
            Next
        End If
        If Me.cmbPriceCategory.Items.Count > 0 Then Me.cmbPriceCategory.SelectedIndex = 0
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
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' A new item gets its concrete type from the product and a fresh GUID Id. An existing item
    ''' keeps its Id and is modified in place, so callers holding that reference see the changes.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim prod As Product = DirectCast(Me.cmbProduct.SelectedItem, ListProductItem).product

        If orderItem Is Nothing Then
            'if subsidiary product exists, we respect its concrete type 
            If TypeOf prod Is TicketProduct Then
                orderItem = New TicketOrderItem
            ElseIf TypeOf prod Is MerchandizeProduct Then
                orderItem = New OrderItem
            End If
            orderItem.Id = System.Guid.NewGuid.ToString()
        End If

        With orderItem
            .ProductId = prod.Id
            ' The order type is always SUBSCRIPTION, and the price is always stored in EUR.
            .OrderType = OrderTypeCode.SUBSCRIPTION
            If Me.cmbConsumerCategory.SelectedItem IsNot Nothing Then
                .ConsumerCategoryId = DirectCast(Me.cmbConsumerCategory.SelectedItem, ListCategoryItem).category.Id
            End If
            If Me.cmbPriceCategory.SelectedItem IsNot Nothing Then
                .PriceCategoryId = DirectCast(Me.cmbPriceCategory.SelectedItem, ListCategoryItem).category.Id
            End If
            .UnitPrice = New Money(Me.numPrice.Value, CurrencyCodeEnum.EUR)
            .Quantity = Convert.ToUInt64(Me.numQuantity.Value)

            'First remove all  additionnal
            .OrderItems = (New List(Of OrderItem)).ToArray

            Dim lstAdd As New List(Of OrderItem)
            For Each orditem As ListOrderItem In Me.lstAdditionnalProducts.Items
                lstAdd.Add(orditem.orderItem)
            Next
            .OrderItems = lstAdd.ToArray
        End With


        If TypeOf orderItem Is TicketOrderItem Then
            ' A valid-from date counts only for non-depot tickets, although the date itself is
            ' always copied.
            With DirectCast(orderItem, TicketOrderItem)
                .ValidFrom = dtpValidFrom.Value
                .ValidFromSpecified = optWithoutDepotTicket.Checked

                .IsDepotTicket = optWithDepotTicket.Checked

                ' Any previous ticket items are replaced by one new item with a new Id.
                Dim lstTicketItem As New List(Of TicketItem)

                Dim newTicketItem As New TicketItem
                With newTicketItem
                    .Id = System.Guid.NewGuid.ToString()
                    .IsBookingWithoutDatacarrier = optWithoutDataCarrier.Checked
                    If Not .IsBookingWithoutDatacarrier Then
                        .Identifications = New Identification() {pnlDataCarrier.GetDataCarrierDescriptor()}
                        ' The serial is chip, contractor, CDK number and ticket number joined by
                        ' dashes. For example, chip "C1", contractor "7", CDK "12" and ticket "34"
                        ' give "C1-7-12-34".
                        .PermissionSerialNumber = pnlDataCarrier.GetDataCarrierDescriptor().ChipId &
                            "-" & GGlobal.WS.AuthenticationHeaderValue.ContractorId & "-"
                        .PermissionSerialNumber = .PermissionSerialNumber & mskCDKnum.Text & "-" & mskTicketnum.Text
                    End If
                End With
                lstTicketItem.Add(newTicketItem)

                .TicketItems = lstTicketItem.ToArray()
            End With

        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens a fixed-size child dialog for an additional item. The child starts with this item's
    ''' carrier, depot and date settings, and it receives the product and price category it must
    ''' match. On OK it appends the child's newly created order item.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim dlg As New frmTicketOrderItem

        Dim prod As Product = DirectCast(Me.cmbProduct.SelectedItem, ListProductItem).product
        dlg.mainProduct = prod
        dlg.MinimumSize = New System.Drawing.Size(466, 370)
        dlg.MaximumSize = New System.Drawing.Size(466, 370)

        If Me.cmbPriceCategory.SelectedItem IsNot Nothing Then
            dlg.mainPriceCategoryId = DirectCast(Me.cmbPriceCategory.SelectedItem, ListCategoryItem).category.Id
        End If

        dlg.pnlDataCarrier.SetDataCarrierDescriptor(Me.pnlDataCarrier.GetDataCarrierDescriptor())
        dlg.optWithDepotTicket.Checked = Me.optWithDepotTicket.Checked
        dlg.optWithoutDepotTicket.Checked = Me.optWithoutDepotTicket.Checked
        dlg.optWithoutDataCarrier.Checked = Me.optWithoutDataCarrier.Checked
        dlg.optWithDataCarrier.Checked = Me.optWithDataCarrier.Checked
        dlg.dtpValidFrom.Value = Me.dtpValidFrom.Value

        If dlg.ShowDialog() = DialogResult.OK Then
            Me.lstAdditionnalProducts.Items.Add(New ListOrderItem(dlg.orderItem))
            UpdateContext()
        End If
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' The child edits the selected OrderItem object in place, and LoadOrderItem sets its options
    ''' from that item. Removing and reinserting the same entry makes the list redraw it with the
    ''' edited values.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Dim dlg As New frmTicketOrderItem

        Dim index As Integer = lstAdditionnalProducts.SelectedIndex
        Dim selectedItem As ListOrderItem = DirectCast(lstAdditionnalProducts.SelectedItem, ListOrderItem)

        dlg.orderItem = selectedItem.orderItem
        dlg.mainProduct = DirectCast(Me.cmbProduct.SelectedItem, ListProductItem).product

        dlg.MinimumSize = New System.Drawing.Size(466, 320)
        dlg.MaximumSize = New System.Drawing.Size(466, 320)

        If Me.cmbPriceCategory.SelectedItem IsNot Nothing Then
            dlg.mainPriceCategoryId = DirectCast(Me.cmbPriceCategory.SelectedItem, ListCategoryItem).category.Id
        End If

        If dlg.ShowDialog() = DialogResult.OK Then
            Me.lstAdditionnalProducts.Items.RemoveAt(index)
            Me.lstAdditionnalProducts.Items.Insert(index, selectedItem)
            UpdateContext()
        End If
        dlg.Dispose()

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ' cmdDelete is enabled only while an entry is selected (see UpdateContext), so
        ' SelectedIndex is a valid index here.
        Me.lstAdditionnalProducts.Items.RemoveAt(lstAdditionnalProducts.SelectedIndex)
        UpdateContext()
    End Sub

    Private Sub lstAdditionnalProducts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAdditionnalProducts.SelectedIndexChanged
        UpdateContext()
    End Sub

    Private Sub numPrice_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numPrice.ValueChanged
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Changes to price and quantity rerun the enable logic like every other control.
    ''' </summary>
    Private Sub numQuantity_ValueChanged(sender As System.Object, e As System.EventArgs) Handles numQuantity.ValueChanged
        UpdateContext()
    End Sub
End Class
