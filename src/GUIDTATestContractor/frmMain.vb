' Main test window that drives a contractor web service through GGlobal.WS. It fetches contractor
' data and the product catalog, lets the user build a basket of order items in a tree view, and
' books that basket. It then matches each returned confirmation back to its tree node so the item
' can later be cancelled, and it also checks access-location online status and blocks or unblocks
' data carriers. All basket handlers rely on the fixed root node Nodes(0), whose children carry
' OrderItemNode tags. Adding or loading a basket is enabled only after a successful catalog fetch
' has set GGlobal.Contractor.
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Partial Class frmMain

    ''' <summary>
    ''' Lock object taken by Log around each append to the log text box. It is per form instance, so
    ''' it only serializes calls made through this form.
    ''' </summary>
    Private objLock As New Object()

    ''' <summary>
    ''' Builds the form and prepares the basket root before any handler can index
    ''' TreeViewOrder.Nodes(0), then sets the initial enabled state of the basket and blocking
    ''' buttons.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        TextBox_log.Text = Now.ToString("HH:mm:ss") + " : Start" + vbCrLf

        ' Restores the log-visibility choice; a change of Checked raises CheckedChanged, which
        ' collapses or shows the log panel.
        ShowLogToolStripMenuItem.Checked = My.Settings.ShowLog
        ' The single root node under which every basket item is added as a level-1 child;
        ' UpdateContextBasket reads Nodes(0).Nodes.Count, so this must exist before it is called
        ' below.
        TreeViewOrder.Nodes.Add("", "Order")
        TreeViewOrder.Nodes(0).ImageIndex = 4
        TreeViewOrder.Nodes(0).SelectedImageIndex = 4

        ' init du contexte de la ligne painier
        Me.UpdateContextBasket()

        ' Blocage
        UpdateBlockingContext()

    End Sub


    ''' <summary>
    ''' Runs when the form is first shown and opens the configuration dialog on its first tab; the
    ''' dialog result is stored but not acted on here.
    ''' </summary>
    Private Sub LoadSettings(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim frmConfig As New frmConfig
        Dim dlgStatus As Windows.Forms.DialogResult
        frmConfig.TabControl_options.SelectedTab = frmConfig.TabPage1
        dlgStatus = frmConfig.ShowDialog()
    End Sub

    ''' <summary>
    ''' Query product catalogs
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub Button_getproductcatalog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_getproductcatalog.Click

        ' Wait cursor for the synchronous web calls; it is reset after the Try block, so both
        ' success and failure restore it.
        Me.Cursor = Cursors.WaitCursor

        Try
            'Query Product Catalogs
            Me.Log(String.Format("Ask Catalog {0} to '{1}'", GGlobal.SelectedCatalogSetting.ClientID, GGlobal.WSUrl))
            ' Contractor data is fetched first because its DefaultLanguage is used for every
            ' displayed name below and its AccessLocations fill the status list; once set,
            ' UpdateContextBasket enables adding and loading baskets.
            GGlobal.Contractor = GGlobal.WS.GetContractorData()
            GGlobal.Catalog = GGlobal.WS.GetProductCatalog()

            ' Both lists are cleared and rebuilt on each fetch, so repeated clicks do not
            ' duplicate rows; an exception part-way leaves them partly filled.
            MyListView.Items.Clear()
            For Each product In GGlobal.Catalog.Products

                ' Columns are filled in order: localized name, product type name, product id, and
                ' "Yes" when the product may only be sold as an additional product.
                Dim item As New System.Windows.Forms.ListViewItem(GGlobal.GetName(product.Name, GGlobal.Contractor.DefaultLanguage), 0)
                item.SubItems.Add(Me.GetTypeName(product))
                item.SubItems.Add(product.Id)
                item.SubItems.Add(IIf(product.IsAdditionalProductOnly, "Yes", ""))
                MyListView.Items.Add(item)
            Next


            'Query Access Locations
            ListView_OnlineStatus.Items.Clear()
            ' Each location is kept in the item's Tag so SetAccessLocationStatus can find it later
            ' by Id; icon 12 is shown until a status is known.
            For Each location As GWSDTACommon.LocationDescriptor In GGlobal.Contractor.AccessLocations

                Dim item As New System.Windows.Forms.ListViewItem(GGlobal.GetName(location.Name, GGlobal.Contractor.DefaultLanguage), 12)
                item.Tag = location
                ListView_OnlineStatus.Items.Add(item)
            Next

            'Query Product Catalogs Succeeded
            Me.Log(String.Format("Got {0} products from '{1}'", CStr(GGlobal.Catalog.Products.Length), GGlobal.SelectedCatalogSetting.ClientID))
            ' Only reached when both calls succeed, so online checking stays disabled after a
            ' failed fetch.
            Button_checkOnline.Enabled = True

            Me.UpdateContextBasket()

        Catch ex As Exception
            Me.Log("ERROR : " + ex.ToString)
        End Try

        Me.Cursor = Cursors.Default
    End Sub


    Private Function GetTypeName(product As GWSDTACommon.Product) As String
        ' Splits the full type name on "." and returns the second segment, e.g.
        ' "GWSDTACommon.TicketOrderItem" gives "TicketOrderItem"; any deeper namespace segments
        ' would be dropped.
        Return product.GetType().ToString().Split(".")(1)
    End Function

#Region "Order"

    ''' <summary>
    ''' Builds one order from the basket tree and sends it. Fresh ids are written into the same
    ''' order item objects the tree nodes hold, so confirmations that come back can be matched to
    ''' nodes by id.
    ''' </summary>
    Private Sub Button_BookOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_BookOrder.Click
        Me.Cursor = Cursors.WaitCursor

        ' Clears icons, error texts and stored confirmations from any earlier booking so stale
        ' results neither show nor keep Cancel enabled.
        Me.InitStatus()
        Me.InitConfirmations()

        Dim orderItems As New List(Of GWSDTACommon.OrderItem)
        Dim ordersInfo As New List(Of GWSDTACommon.OrderInformation)
        Dim orderInfo As New GWSDTACommon.OrderInformation
        Dim order As New GWSDTACommon.Order
        Dim seller As New GWSDTACommon.Seller
        Dim attribute As GWSDTACommon.Attribute = Nothing

        ' One contact instance is shared by the order and every ticket item when the matching
        ' boxes are checked; its Id is the empty GUID and its nationality is fixed to FR.
        Dim contact = New GWSDTACommon.B2CContact With {
            .BirthDate = Me.birthDatePicker.Value,
            .BirthDateSpecified = True,
            .FirstName = Me.txtFirstName.Text,
            .Gender = IIf(Me.GenderChoiceM.Checked, GWSDTACommon.GenderTypeEnum.male, GWSDTACommon.GenderTypeEnum.female),
            .GenderSpecified = True,
            .Id = Guid.Empty.ToString(),
            .LastName = Me.txtName.Text,
            .Nationality = GWSDTACommon.CountryCodeEnum.FR,
            .NationalitySpecified = True
        }

        order.Date = Me.dtpOrderDate.Value
        ' A new order id is made on every booking, so re-booking the same basket sends a distinct
        ' order.
        order.Id = Guid.NewGuid.ToString
        order.VoucherNumber = TextBox_voucherNumber.Text
        order.PaymentTransactionCode = TextBox_paymentCode.Text
        order.ConfirmationNumber = Me.Msk_ConfNum.Text

        If Me.chkOrderContact.Checked Then
            order.Contact = contact
        End If
        ' The seller is sent as an empty object; the list holds exactly one OrderInformation, and
        ' SendOrder reads only index 0.
        orderInfo.Seller = seller
        orderInfo.Order = order
        ordersInfo.Add(orderInfo)

        Dim orderAttributes As New List(Of GWSDTACommon.Attribute)

        ' Add an order attribute
        If Me.chkWaitingQueue.Checked Then
            attribute = New GWSDTACommon.Attribute()

            attribute.AttributeTypeId = "String"
            attribute.IsVariable = False
            attribute.Key = "WAITING_QUEUE"

            Dim attributeName As New GWSDTACommon.LocalizedText()
            attributeName.LanguageCode = GWSDTACommon.LanguageCodeEnum.en
            attributeName.Text = "WAITING_QUEUE"
            attribute.Name = New GWSDTACommon.LocalizedText() {attributeName}

            Dim attributeValue As New GWSDTACommon.StringAttributeValue()
            attributeValue.Value = "WAITING_QUEUE"
            attribute.Value = attributeValue

            orderAttributes.Add(attribute)

        End If

        ' Attributes stay Nothing rather than an empty array when no attribute was added.
        If orderAttributes.Count > 0 Then
            order.Attributes = orderAttributes.ToArray
        End If


        ' Only level-1 nodes are walked; their nested items are reached through
        ' orderItem.OrderItems. Child nodes built by GetOrderItemNode wrap these same objects, so
        ' the ids set here match the child nodes too. Items nested deeper than one level get no
        ' new id.
        For Each node As System.Windows.Forms.TreeNode In TreeViewOrder.Nodes(0).Nodes
            Dim orderItem = CType(node.Tag, OrderItemNode).orderItem
            orderItem.Id = Guid.NewGuid.ToString
            orderItems.Add(orderItem)

            ' Every ticket in a ticket order item gets its own id, and the shared contact when
            ' ticket contacts are requested.
            If TypeOf (orderItem) Is GWSDTACommon.TicketOrderItem Then
                Dim toi = CType(orderItem, GWSDTACommon.TicketOrderItem)
                For Each ti In toi.TicketItems
                    ti.Id = Guid.NewGuid.ToString
                    If Me.chkTicketContact.Checked Then
                        ti.Contact = contact
                    End If

                Next
            End If
            If orderItem.OrderItems IsNot Nothing Then
                For Each item In orderItem.OrderItems
                    item.Id = Guid.NewGuid.ToString
                    If TypeOf (item) Is GWSDTACommon.TicketOrderItem Then
                        Dim toi = CType(item, GWSDTACommon.TicketOrderItem)
                        For Each ti In toi.TicketItems
                            ti.Id = Guid.NewGuid.ToString
                            If Me.chkTicketContact.Checked Then
                                ti.Contact = contact
                            End If
                        Next
                    End If
                Next
            End If
        Next

        ' Assigned after the loop so the order carries the items with their regenerated ids.
        order.OrderItems = orderItems.ToArray
        Me.Log("Order {0} sent", order.Id)

        ' SendOrder handles its own exceptions, so the cursor reset below always runs.
        SendOrder(ordersInfo.ToArray)

        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' A node is added only when the dialog returns OK; button states are refreshed either way,
    ''' which enables Book and Save once the first item exists.
    ''' </summary>
    Private Sub Button_AddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_AddOrder.Click
        Dim dlg As New frmTicketOrderItem
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TreeViewOrder.Nodes(0).Nodes.Add(GetOrderItemNode(dlg.orderItem))
        End If
        UpdateContextBasket()
        TreeViewOrder.ExpandAll()

    End Sub
    Private Sub Button_RemoveOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_RemoveOrder.Click
        ' The Remove button is enabled only while a level-1 node is selected, so the removed node
        ' is a direct child of the root.
        TreeViewOrder.Nodes(0).Nodes.Remove(TreeViewOrder.SelectedNode)
        UpdateContextBasket()
    End Sub
    Private Sub Button_OpenOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OpenOrder.Click
        Dim dlg As New frmTicketOrderItem
        ' The dialog is handed the object stored in the node's tag, not a copy.
        dlg.orderItem = CType(TreeViewOrder.SelectedNode.Tag, OrderItemNode).orderItem
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim n As System.Windows.Forms.TreeNode = GetOrderItemNode(dlg.orderItem)
            TreeViewOrder.SelectedNode = n
            TreeViewOrder.SelectedNode.Text = n.Text
            TreeViewOrder.SelectedNode.ImageIndex = 2
            TreeViewOrder.SelectedNode.SelectedImageIndex = 2
            TreeViewOrder.SelectedNode.Nodes.Clear()
            For Each node As System.Windows.Forms.TreeNode In n.Nodes
                TreeViewOrder.SelectedNode.Nodes.Add(node)
            Next
            TreeViewOrder.Refresh()
            TreeViewOrder.ExpandAll()
        End If
        UpdateContextBasket()

    End Sub
    ''' <summary>
    ''' Recursively mirrors an order item and its nested items as tree nodes. Each node's
    ''' OrderItemNode wraps the very object it shows, which is what lets booking, confirmation
    ''' matching, saving and cancelling all work through node tags.
    ''' </summary>
    Private Function GetOrderItemNode(ByVal oi As GWSDTACommon.OrderItem) As Windows.Forms.TreeNode
        Dim n As Windows.Forms.TreeNode = New Windows.Forms.TreeNode
        With n
            .Text = GetNodeText(oi)
            .ImageIndex = 2
            .SelectedImageIndex = 2
            .Tag = New OrderItemNode(oi)
            If oi.OrderItems IsNot Nothing Then
                For Each item As GWSDTACommon.OrderItem In oi.OrderItems
                    .Nodes.Add(GetOrderItemNode(item))
                Next
            End If
        End With
        Return n
    End Function
    ''' <summary>
    ''' Node text comes from ListOrderItem.ToString, so the same item always gets the same base
    ''' text; status handlers append an error suffix to it.
    ''' </summary>
    Private Function GetNodeText(ByVal oi As GWSDTACommon.OrderItem) As String
        Dim loi As New ListOrderItem(oi)
        Return loi.ToString
    End Function
    ''' <summary>
    ''' Restores the neutral icon (index 2) and plain text on level-1 nodes and their direct
    ''' children, removing error suffixes from a previous booking; deeper levels are not touched.
    ''' </summary>
    Private Sub InitStatus()
        For Each t As System.Windows.Forms.TreeNode In TreeViewOrder.Nodes(0).Nodes
            t.ImageIndex = 2
            t.SelectedImageIndex = 2
            t.Text = Me.GetNodeText(CType(t.Tag, OrderItemNode).orderItem)
            For Each n As System.Windows.Forms.TreeNode In t.Nodes
                n.ImageIndex = 2
                n.SelectedImageIndex = 2
                n.Text = Me.GetNodeText(CType(n.Tag, OrderItemNode).orderItem)
            Next
        Next
        TreeViewOrder.Refresh()
    End Sub
    ''' <summary>
    ''' Drops stored confirmations on the same two levels, which disables Cancel until a new booking
    ''' stores fresh ones.
    ''' </summary>
    Private Sub InitConfirmations()
        For Each t As System.Windows.Forms.TreeNode In TreeViewOrder.Nodes(0).Nodes
            CType(t.Tag, OrderItemNode).confirmation = Nothing
            For Each n As System.Windows.Forms.TreeNode In t.Nodes
                CType(n.Tag, OrderItemNode).confirmation = Nothing
            Next
        Next
    End Sub
    ''' <summary>
    ''' Shows the result of one ticket confirmation on its node: icon 0 on success; on failure icon
    ''' 1, the error message appended to the node text, and the item id, error code and message
    ''' logged.
    ''' </summary>
    Private Sub UpdateItemViewStatus(ByVal node As Windows.Forms.TreeNode, ByVal confirmation As GWSDTACommon.TicketItemConfirmation)
        If confirmation.OrderError.SuccessfulFlag Then
            node.ImageIndex = 0
            node.SelectedImageIndex = 0
            Dim item As GWSDTACommon.OrderItem = CType(node.Tag, OrderItemNode).orderItem
        Else
            Dim item As GWSDTACommon.OrderItem = CType(node.Tag, OrderItemNode).orderItem
            node.ImageIndex = 1
            node.SelectedImageIndex = 1
            node.Text = Me.GetNodeText(item) + String.Format("   --> {0}", confirmation.OrderError.ErrorMessage)

            With item
                Me.Log("Id=[{0}] Error({1})=[{2}]", .Id, confirmation.OrderError.ErrorCode, confirmation.OrderError.ErrorMessage)
            End With
        End If

    End Sub
    ''' <summary>
    ''' Same display for a plain order item confirmation, except that success also logs the
    ''' reservation number needed later for cancellation.
    ''' </summary>
    Private Sub UpdateItemViewStatus(ByVal node As Windows.Forms.TreeNode, ByVal confirmation As GWSDTACommon.OrderItemConfirmation)
        If confirmation.OrderError.SuccessfulFlag Then
            node.ImageIndex = 0
            node.SelectedImageIndex = 0
            With CType(node.Tag, OrderItemNode).orderItem
                Me.Log("Id=[{0}]  Reservation=[{1}]", .Id, CType(confirmation, GWSDTACommon.OrderItemConfirmation).ReservationNumber)
            End With

        Else
            Dim item As GWSDTACommon.OrderItem = CType(node.Tag, OrderItemNode).orderItem
            node.ImageIndex = 1
            node.SelectedImageIndex = 1
            node.Text = Me.GetNodeText(item) + String.Format("   --> {0}", confirmation.OrderError.ErrorMessage)

            With item
                Me.Log("Id=[{0}] Error({1})=[{2}]", .Id, confirmation.OrderError.ErrorCode, confirmation.OrderError.ErrorMessage)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Recomputes which basket buttons are usable. Level 1 means a direct child of the root, the
    ''' only nodes that can be opened, removed or cancelled.
    ''' </summary>
    Private Sub UpdateContextBasket()
        Dim selected As Boolean = TreeViewOrder.SelectedNode IsNot Nothing AndAlso TreeViewOrder.SelectedNode.Level = 1
        Button_OpenOrder.Enabled = selected
        Button_RemoveOrder.Enabled = selected
        ' AndAlso keeps the Tag from being read when nothing valid is selected; Cancel needs a
        ' confirmation stored by a previous booking.
        cmdCancel.Enabled = selected AndAlso CType(TreeViewOrder.SelectedNode.Tag, OrderItemNode).confirmation IsNot Nothing
        Button_AddOrder.Enabled = GGlobal.Contractor IsNot Nothing
        Button_loadBasket.Enabled = GGlobal.Contractor IsNot Nothing
        ' Book and Save need at least one item under the root.
        Button_BookOrder.Enabled = TreeViewOrder.Nodes(0).Nodes.Count > 0
        Button_saveBasket.Enabled = TreeViewOrder.Nodes(0).Nodes.Count > 0

    End Sub

    ''' <summary>
    ''' Books the orders and reflects the first returned confirmation in the tree and the log. Any
    ''' exception, including one from the service call or an unexpected confirmation type, is logged
    ''' and reported in a message box.
    ''' </summary>
    Private Sub SendOrder(ByVal orderInformations() As GWSDTACommon.OrderInformation)
        Try
            Dim confirmations As GWSDTACommon.OrderConfirmation() = GGlobal.WS.BookOrders(orderInformations)

            Dim itemConfirmations As New Hashtable
            Dim orders As New Hashtable

            '' Fill the orders table with order items on order level
            For Each orderItem As GWSDTACommon.OrderItem In orderInformations(0).Order.OrderItems
                ' Hashtable.Add throws on a repeated id, which would end up in the Catch below.
                orders.Add(orderItem.Id, orderItem)

                '' Fill the order table with order items on order item level
                If orderItem.OrderItems IsNot Nothing Then
                    For Each itemOrderItem As GWSDTACommon.OrderItem In orderItem.OrderItems
                        orders.Add(itemOrderItem.Id, itemOrderItem)
                    Next
                End If
            Next

            Dim orderConfirmation = ""
            Dim errorNumber = 0

            ' Only the first order confirmation is processed, matching the single order built by
            ' the Book handler.
            If Not confirmations Is Nothing AndAlso confirmations.Length > 0 Then

                '' Update views
                For Each j As GWSDTACommon.AbstractOrderItemConfirmation In confirmations(0).OrderItemConfirmations
                    Me.UpdateItemViewStatus(j)

                    ' Log the confirmation status
                    Dim orderErrorList As New List(Of GWSDTACommon.OrderError)

                    ' Errors are counted per ticket for ticket confirmations and once for any
                    ' other confirmation. Example: a ticket item with 3 tickets of which 2 failed,
                    ' plus one failed plain item, gives errorNumber 3. The tree icon, in contrast,
                    ' reflects only the first ticket.
                    If TypeOf j Is GWSDTACommon.TicketOrderItemConfirmation Then
                        For Each ticketItemConfirmation In (CType(j, GWSDTACommon.TicketOrderItemConfirmation).TicketItemConfirmations)
                            orderErrorList.Add(ticketItemConfirmation.OrderError)
                        Next
                    Else
                        ' Any confirmation that is not a ticket confirmation is cast to
                        ' OrderItemConfirmation; another type throws and is caught below.
                        orderErrorList.Add(CType(j, GWSDTACommon.OrderItemConfirmation).OrderError)
                    End If


                    For Each Err As GWSDTACommon.OrderError In orderErrorList
                        If Not Err.SuccessfulFlag Then
                            errorNumber = errorNumber + 1
                        End If
                    Next
                Next

                ' orderConfirmation starts empty, so the logged text is just the status line plus
                ' a line break; with no confirmations returned, an empty entry is logged.
                If errorNumber = 0 Then
                    orderConfirmation = String.Format("Order {0} succeeded:", CType(confirmations(0), GWSDTACommon.OrderConfirmation).OrderID) & vbCrLf & orderConfirmation
                Else
                    orderConfirmation = String.Format("Order {0} failed with {1} error(s)", CType(confirmations(0), GWSDTACommon.OrderConfirmation).OrderID, errorNumber.ToString) & vbCrLf & orderConfirmation
                End If
            End If
            Me.Log(orderConfirmation)

        Catch ex As Exception
            Me.Log("ERROR : " + ex.ToString)
            MessageBox.Show("Order request failed." + vbCrLf + "See log for more details", "Request result", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Searches level-1 nodes and then their direct children, stopping at the first node that
    ''' accepts the confirmation.
    ''' </summary>
    Private Sub UpdateItemViewStatus(ByVal aoic As GWSDTACommon.AbstractOrderItemConfirmation)
        For Each t As System.Windows.Forms.TreeNode In TreeViewOrder.Nodes(0).Nodes
            If Me.UpdateItemViewStatus(aoic, t) Then Exit Sub
            For Each n As System.Windows.Forms.TreeNode In t.Nodes
                If Me.UpdateItemViewStatus(aoic, n) Then Exit Sub
            Next
        Next
    End Sub
    ''' <summary>
    ''' Matches on exact runtime types, so subclasses of TicketOrderItem or OrderItem never match,
    ''' and then on the item id. On a match the confirmation is stored in the node tag, which
    ''' enables Cancel, and the node's display is updated. A ticket item's display uses only its
    ''' first ticket confirmation.
    ''' </summary>
    Private Function UpdateItemViewStatus(ByVal aoic As GWSDTACommon.AbstractOrderItemConfirmation, ByVal node As System.Windows.Forms.TreeNode) As Boolean
        Dim orderItem = CType(node.Tag, OrderItemNode).orderItem
        If orderItem.GetType() Is GetType(GWSDTACommon.TicketOrderItem) AndAlso aoic.GetType() Is GetType(GWSDTACommon.TicketOrderItemConfirmation) _
            AndAlso orderItem.Id = CType(aoic, GWSDTACommon.TicketOrderItemConfirmation).TicketOrderItemID Then

            CType(node.Tag, OrderItemNode).confirmation = aoic
            Me.UpdateItemViewStatus(node, CType(aoic, GWSDTACommon.TicketOrderItemConfirmation).TicketItemConfirmations(0))
            Return True
        ElseIf orderItem.GetType() Is GetType(GWSDTACommon.OrderItem) AndAlso aoic.GetType() Is GetType(GWSDTACommon.OrderItemConfirmation) _
            AndAlso orderItem.Id = CType(aoic, GWSDTACommon.OrderItemConfirmation).OrderItemID Then

            CType(node.Tag, OrderItemNode).confirmation = aoic
            Me.UpdateItemViewStatus(node, CType(aoic, GWSDTACommon.OrderItemConfirmation))
            Return True

        End If
        Return False
    End Function

    ''' <summary>
    ''' Replaces the basket with order items read from an XML file, starting the dialog at the last
    ''' used basket path.
    ''' </summary>
    Private Sub Button_loadBasket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_loadBasket.Click
        If My.Settings.DefaultSaveFileBasket <> "" Then
            OpenFileDialog1.InitialDirectory = Path.GetDirectoryName(My.Settings.DefaultSaveFileBasket)
        End If
        ' Path.GetFileName of an empty setting yields an empty name, so the dialog simply opens
        ' with no file preselected.
        OpenFileDialog1.FileName = Path.GetFileName(My.Settings.DefaultSaveFileBasket)
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If File.Exists(OpenFileDialog1.FileName) Then
                Try

                    ' The path is remembered before parsing, so even a file that fails to load
                    ' becomes the next default.
                    My.Settings.DefaultSaveFileBasket = OpenFileDialog1.FileName
                    My.Settings.Save()

                    Dim sRead As New System.IO.StreamReader(OpenFileDialog1.FileName)
                    Dim results As String = sRead.ReadToEnd
                    sRead.Close()
                    Dim orderItems As New List(Of GWSDTACommon.OrderItem)
                    Dim ser As Xml.Serialization.XmlSerializer = New Xml.Serialization.XmlSerializer(orderItems.GetType)
                    Dim reader As System.IO.StringReader = New StringReader(results)
                    Dim readerSettings As New System.Xml.XmlReaderSettings()
                    ' DTDs are refused and no resolver is set, so the reader never fetches
                    ' external entities or DTDs while loading.
                    readerSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                    readerSettings.XmlResolver = Nothing

                    orderItems = CType(ser.Deserialize(System.Xml.XmlReader.Create(reader, readerSettings)), List(Of GWSDTACommon.OrderItem))
                    ' Cleared only after deserialization succeeds, so a bad file leaves the
                    ' current basket unchanged; loaded ids are replaced anyway at booking time.
                    TreeViewOrder.Nodes(0).Nodes.Clear()
                    For Each oi As GWSDTACommon.OrderItem In orderItems
                        TreeViewOrder.Nodes(0).Nodes.Add(GetOrderItemNode(oi))
                    Next
                    TreeViewOrder.ExpandAll()
                    Me.UpdateContextBasket()


                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the level-1 order items, with their nested items as part of each object, to the
    ''' chosen file as XML and remembers that path as the default.
    ''' </summary>
    Private Sub Button_saveBasket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_saveBasket.Click
        If My.Settings.DefaultSaveFileBasket <> "" Then
            SaveFileDialog1.InitialDirectory = Path.GetDirectoryName(My.Settings.DefaultSaveFileBasket)
        End If
        SaveFileDialog1.FileName = Path.GetFileName(My.Settings.DefaultSaveFileBasket)

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then


            My.Settings.DefaultSaveFileBasket = SaveFileDialog1.FileName
            My.Settings.Save()

            Dim mstream As New System.IO.MemoryStream
            Dim writer As New System.Xml.XmlTextWriter(mstream, Encoding.UTF8)
            Dim s As String
            Dim orderItems As New List(Of GWSDTACommon.OrderItem)

            For Each n As System.Windows.Forms.TreeNode In TreeViewOrder.Nodes(0).Nodes
                orderItems.Add(CType(n.Tag, OrderItemNode).orderItem)
            Next

            Try
                Dim ser As Xml.Serialization.XmlSerializer = New Xml.Serialization.XmlSerializer(orderItems.GetType)

                ' Serialisation
                ser.Serialize(writer, orderItems)
                ' BaseStream is the same MemoryStream created above; its bytes are decoded back to
                ' a string so it can be written as text.
                mstream = CType(writer.BaseStream, System.IO.MemoryStream)
                s = (New UTF8Encoding).GetString(mstream.ToArray)

                ' Ecriture dans le fichier
                Dim sw As StreamWriter = File.CreateText(SaveFileDialog1.FileName)
                sw.WriteLine(s)
                sw.Flush()
                sw.Close()
                Me.UpdateContextBasket()

            Catch ex As Exception
                MessageBox.Show(ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Refreshes basket button states; this handler has no Handles clause.
    ''' </summary>
    Private Sub ListViewBasket_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' CONTEXT UPDATE
        Me.UpdateContextBasket()

    End Sub
#End Region

    Private Sub ConfigurationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfigurationToolStripMenuItem.Click
        Dim dlg As New frmConfig
        dlg.ShowDialog()
    End Sub
    ''' <summary>
    ''' The log is the split container's second panel and is collapsed whenever the menu item is
    ''' unchecked.
    ''' </summary>
    Private Sub ShowLogToolStripMenuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowLogToolStripMenuItem.CheckedChanged
        Me.SplitContainer1.Panel2Collapsed = Not Me.ShowLogToolStripMenuItem.Checked
    End Sub
    Private Sub GMainForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub
    Private Sub QuitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuitToolStripMenuItem.Click
        Me.Close()
    End Sub


    Private Sub lblCloseLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCloseLog.Click
        ' Toggling the menu item raises its CheckedChanged handler, which does the actual hiding
        ' or showing.
        Me.ShowLogToolStripMenuItem.Checked = Not Me.ShowLogToolStripMenuItem.Checked
    End Sub

    Private Sub lblCloseLog_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCloseLog.MouseHover
        lblCloseLog.BackColor = Color.LightGray
    End Sub

    Private Sub lblCloseLog_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCloseLog.MouseLeave
        ' Restores the title's color to undo the hover highlight.
        lblCloseLog.BackColor = lstLogTitle.BackColor
    End Sub

    Private Sub MyListView_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyListView.Resize
        ' Keeps the last catalog column stretched to the list width after every resize.
        ExtendRightColumn(MyListView)

    End Sub

    ''' <summary>
    ''' Dynamically provide to extend the last columm
    ''' </summary>
    ''' <param name="list"></param>
    ''' <remarks></remarks>
    Private Sub ExtendRightColumn(ByVal list As ListView)
        ' Add up the width of all but the last
        ' column.
        Dim total_width As Integer
        ' Sums every column but the last. Example: width 500 with earlier columns of 150 and 200
        ' gives the last column 500 - 350 - 1 = 149. The list needs at least one column.
        For i As Integer = 0 To list.Columns.Count - 2
            total_width += list.Columns(i).Width
        Next i

        '' Set the width of the last column.
        list.Columns(list.Columns.Count - 1).Width = _
        list.Width - total_width - 1
    End Sub

    ''' <summary>
    ''' Log in log textbox
    ''' </summary>
    ''' <param name="textToLog"></param>
    ''' <remarks></remarks>

    Private Sub Log(ByVal textToLog As String)
        ' Appends a timestamped line to the log box of GGlobal.mainForm, which may be a different
        ' instance from this form. Moving the caret to the end and scrolling keeps the newest line
        ' visible; Refresh repaints right away, since the UI thread stays busy during synchronous
        ' web calls.
        Try
            SyncLock Me.objLock
                GGlobal.mainForm.TextBox_log.Text &= Now.ToString("HH:mm:ss") + " : " + textToLog + vbCrLf
                GGlobal.mainForm.TextBox_log.Select(GGlobal.mainForm.TextBox_log.Text.Length, 0)
                GGlobal.mainForm.TextBox_log.ScrollToCaret()
                GGlobal.mainForm.TextBox_log.Refresh()
            End SyncLock
        Catch ex As Exception
            ' A failure while logging is shown in a message box instead of being re-thrown into
            ' the calling handler.
            MessageBox.Show("Error with log !!!" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Format overload. Calls with a single string argument resolve to the plain overload, so
    ''' braces in such text are written as-is rather than parsed.
    ''' </summary>
    Private Sub Log(ByVal format As String, ByVal ParamArray params() As Object)
        Me.Log(String.Format(format, params))
    End Sub

#Region "Access locations"

    ''' <summary>
    ''' Asks the service for the online status of all access locations and updates each list icon.
    ''' </summary>
    Private Sub Button_checkOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_checkOnline.Click

        Me.Cursor = Cursors.WaitCursor

        Try
            Me.Log("Status request to: " + GGlobal.WSUrl)
            Dim accessLocationStatus = GGlobal.WS.CheckOnlineStatus()

            For Each accessLocation As GWSDTACommon.AccessLocationItem In accessLocationStatus
                ' Status ids with no matching row are ignored by SetAccessLocationStatus.
                Me.SetAccessLocationStatus(accessLocation.AccessLoccationId, accessLocation.SystemOnlineFlag)
            Next

            'Check Online Status Succeeded
            Me.Log(String.Format("Request succeeded. System found {0} access locations from '{1}'", CStr(accessLocationStatus.Length), GGlobal.SelectedCatalogSetting.ClientID))
            MessageBox.Show("Request succeeded.", "Request result", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            Me.Log("ERROR : " + ex.ToString)
            MessageBox.Show("Request failed. See log for more details", "Request result", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Finds the first row whose tagged LocationDescriptor has the given id and sets icon 11 when
    ''' online or 10 when offline. Every row's Tag must be a LocationDescriptor, as set when the
    ''' catalog is fetched.
    ''' </summary>
    Friend Sub SetAccessLocationStatus(ByVal AccessLocationId As String, ByVal Status As Boolean)
        For Each li As System.Windows.Forms.ListViewItem In ListView_OnlineStatus.Items
            If CType(li.Tag, GWSDTACommon.LocationDescriptor).Id = AccessLocationId Then
                li.ImageIndex = IIf(Status, 11, 10)
                Exit For
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Selection and focus changes both refresh the basket buttons so they follow the current node.
    ''' </summary>
    Private Sub TreeViewOrder_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewOrder.AfterSelect
        Me.UpdateContextBasket()
    End Sub

    Private Sub TreeViewOrder_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles TreeViewOrder.LostFocus
        Me.UpdateContextBasket()
    End Sub

    Private Sub TreeViewOrder_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles TreeViewOrder.DoubleClick
        ' A double-click opens the item only when a level-1 node is selected, because that is when
        ' Open is enabled.
        If Me.Button_OpenOrder.Enabled Then
            Me.Button_OpenOrder.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Cancels the selected booked item using the confirmation stored when it was booked, with a
    ''' cancellation price of 0 EUR. A plain OrderItem, matched by exact type, is identified by its
    ''' reservation number. Anything else is treated as a ticket item and cancels only its first
    ''' ticket. An empty error array counts as success.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Resets all node icons and texts first. The stored confirmation is kept, so Cancel
            ' stays enabled afterwards.
            Me.InitStatus()
            Dim oin As OrderItemNode = CType(Me.TreeViewOrder.SelectedNode.Tag, OrderItemNode)
            Dim ce() As GWSDTACommon.CancelationError

            If oin.orderItem.GetType() Is GetType(GWSDTACommon.OrderItem) Then
                Dim oi As New GWSDTACommon.ItemIdentifier

                oi.CancelationPrice = New GWSDTACommon.Money(0, GWSDTACommon.CurrencyCodeEnum.EUR)
                oi.OrderItemID = oin.orderItem.Id
                oi.Quantity = oin.orderItem.Quantity
                oi.ReservationNumber = CType(oin.confirmation, GWSDTACommon.OrderItemConfirmation).ReservationNumber
                ce = GGlobal.WS.CancelItems(New GWSDTACommon.ItemIdentifier() {oi})
            Else
                Dim oi As New GWSDTACommon.TicketItemIdentifier
                Dim tic As GWSDTACommon.TicketItemConfirmation = CType(oin.confirmation, GWSDTACommon.TicketOrderItemConfirmation).TicketItemConfirmations(0)
                oi.CancelationPrice = New GWSDTACommon.Money(0, GWSDTACommon.CurrencyCodeEnum.EUR)
                oi.TicketOrderItemID = oin.orderItem.Id
                oi.TicketItems = New GWSDTACommon.TicketIdentifier() {New GWSDTACommon.TicketIdentifier(tic.TicketItemID, tic.ReservationNumber)}
                ce = GGlobal.WS.CancelTicketItems(New GWSDTACommon.TicketItemIdentifier() {oi})

            End If

            If ce.Length = 0 Then
                Me.Log("Cancelation succeeded")
            Else
                Me.Log("Cancelation failed with {0} errors", ce.Length)
                For Each cErr As GWSDTACommon.CancelationError In ce
                    Me.Log("ERROR: {0}", cErr.ErrorMessage)
                Next
            End If


        Catch ex As Exception
            Me.Log("ERROR : " + ex.ToString)
            MessageBox.Show("Cancelation failed." + vbCrLf + "See log for more details", "Request result", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


#Region "Blocking"

    ''' <summary>
    ''' Blocks the data carrier entered in the panel, starting now; the descriptor is rebuilt from
    ''' its chip id, serial number and Luhn number. Finally restores the cursor on every path.
    ''' </summary>
    Private Sub cmdBlockIdentification_Click(sender As System.Object, e As System.EventArgs) Handles cmdBlockIdentification.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Récuperation de l'identification
            Dim identifications As New List(Of GWSDTACommon.BlockIdentificationCallItem)
            Dim toBlock As New GWSDTACommon.BlockIdentificationCallItem
            toBlock.BlockingStartDate = Date.Now
            toBlock.Identification = New GWSDTACommon.DataCarrierDescriptor(Me.pnlDataCarrier.GetDataCarrierDescriptor.ChipId _
                                                                            , Me.pnlDataCarrier.GetDataCarrierDescriptor.SerialNumber, Me.pnlDataCarrier.GetDataCarrierDescriptor.LuhnNumber)
            identifications.Add(toBlock)
            ' Appel du web service pour Bloquer
            Dim ie() As GWSDTACommon.IdentificationError = GGlobal.WS.BlockIdentifications(identifications.ToArray)


            ' The service reports problems as a returned error list; an empty list means success.
            If ie.Length = 0 Then
                Me.Log("Blocking succeeded")
            Else
                Me.Log("Blocking failed with {0} errors", ie.Length)
                For Each iErr As GWSDTACommon.IdentificationError In ie
                    Me.Log("ERROR: {0}", iErr.ErrorMessage)
                Next
            End If

        Catch ex As Exception
            Me.Log("ERROR : " + ex.ToString)
            MessageBox.Show("Blocking failed." + vbCrLf + "See log for more details", "Request result", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Unblocks the data carrier from the panel; it is sent as a plain identification, with no
    ''' start date.
    ''' </summary>
    Private Sub cmdUnblockIdentification_Click(sender As System.Object, e As System.EventArgs) Handles cmdUnblockIdentification.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Récuperation de l'identification
            Dim identifications As New List(Of GWSDTACommon.Identification)
            identifications.Add(New GWSDTACommon.DataCarrierDescriptor(Me.pnlDataCarrier.GetDataCarrierDescriptor.ChipId, Me.pnlDataCarrier.GetDataCarrierDescriptor.SerialNumber, Me.pnlDataCarrier.GetDataCarrierDescriptor.LuhnNumber))

            ' Appel du web service pour Débloquer
            Dim ie() As GWSDTACommon.IdentificationError = GGlobal.WS.UnblockIdentifications(identifications.ToArray)

            If ie.Length = 0 Then
                Me.Log("Unblocking succeeded")
            Else
                Me.Log("Unblocking failed with {0} errors", ie.Length)
                For Each iErr As GWSDTACommon.IdentificationError In ie
                    Me.Log("ERROR: {0}", iErr.ErrorMessage)
                Next

            End If

        Catch ex As Exception
            Me.Log("ERROR : " + ex.ToString)
            MessageBox.Show("Unblocking failed." + vbCrLf + "See log for more details", "Request result", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Any edit in the data carrier panel re-evaluates whether Block and Unblock may be used.
    ''' </summary>
    Private Sub pnlDataCarrier_TextChanged() Handles pnlDataCarrier.TextChanged
        Me.UpdateBlockingContext()
    End Sub

    ''' <summary>
    ''' Both buttons follow one flag, computed by GGlobal.IsFieldValid from the panel's own validity
    ''' and its label.
    ''' </summary>
    Private Sub UpdateBlockingContext()
        ' Vérifie que l'identifiant est valide pour activer ou non les boutons
        Dim enabled As Boolean = GGlobal.IsFieldValid(pnlDataCarrier.IsValid, lblDatacarrier)
        Me.cmdBlockIdentification.Enabled = enabled
        Me.cmdUnblockIdentification.Enabled = enabled
    End Sub

#End Region

End Class
