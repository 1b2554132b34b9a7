' A Windows Forms client that loads contractor data and a product catalog, lets the user build a
' basket of order items in a tree, books that basket and shows per-item results. It can also
' cancel a booked item and check the online status of access locations. The tree root holds one
' node per top-level order item, each tagged with an OrderItemNode that wraps the item and, after
' booking, its confirmation; booking, status display, saving and cancelling all read and write
' through those tags. Ids are regenerated on each booking and written into the same item objects
' the tree holds, which is how returned confirmations are matched back to nodes.
' UpdateContextBasket recomputes which buttons are usable after every change, and each step
' reports through the timestamped Log.
Imports System.Xml
Imports System.Xml.Serialization
Imports GWSDTACommon

Friend Class frmMain
    ''' <summary>
    ''' Shared lock for Log, so appends made at the same time cannot interleave their
    ''' read-and-concatenate of the log text.
    ''' </summary>
    Dim objLock = New Object()

    Public Sub New()

        ' An appel de la procédure requise par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        TextBox_log.Text = Now.ToString("HH:mm:ss") & " : Start" + vbNewLine

        ' Afficher les logs
        ShowLogToolStripMenuItem.Checked = My.Settings.ShowLog

        ' init list
        TreeViewOrder.Nodes.Add("", "Order")
        ' The root "Order" node gets image 4, while item nodes use 2 (pending), 0 (success) and 1
        ' (failure); every item is added under this one root, so Nodes(0) is assumed everywhere
        ' below.
        TreeViewOrder.Nodes(0).ImageIndex = 4
        TreeViewOrder.Nodes(0).SelectedImageIndex = 4
        ' Runs before any catalog is loaded, so Contractor is still Nothing and add and load start
        ' disabled; with an empty basket, book and save are disabled too.
        UpdateContextBasket()
    End Sub

    ''' <summary>
    ''' Runs on Shown rather than in the constructor, so the configuration dialog opens over the
    ''' already visible main window, preselected on its first tab.
    ''' </summary>
    Private Sub LoadSettings(sender As Object, e As EventArgs) Handles Me.Shown
        Dim frmConfig As New frmConfig
        frmConfig.TabControl_options.SelectedTab = frmConfig.TabPage1
        If frmConfig.ShowDialog() <> DialogResult.OK Then
        End If
    End Sub

    Private Sub Button_getproductcatalog_Click(sender As Object, e As EventArgs) Handles Button_getproductcatalog.Click
        Me.Cursor = Cursors.WaitCursor

        Try
            Log(String.Format("Ask Catalog {0} to '{1}'", SelectedCatalogSetting.ClientID, WSUrl))

            ' Contractor is fetched before the catalog because product and location names below
            ' are localized with its DefaultLanguage; if either call throws, the catch logs it and
            ' both lists keep their previous contents.
            Contractor = WS.GetContractorData()
            Catalog = WS.GetProductCatalog()

            MyListView.Items.Clear()

            For Each p As Product In Catalog.Products
                ' Each product row carries name, kind, id and a "Yes" flag for additional-only
                ' products, so the list view's column order must match these subitems.
                Dim item As New ListViewItem(GetName(p.Name, Contractor.DefaultLanguage), 0)
                item.SubItems.Add(GetTypeName(p))
                item.SubItems.Add(p.Id)
                item.SubItems.Add(IIf(p.IsAdditionalProductOnly, "Yes", ""))
                MyListView.Items.Add(item)
            Next

            ListView_OnlineStatus.Items.Clear()
            For Each l As LocationDescriptor In Contractor.AccessLocations
                Dim item As New ListViewItem(GetName(l.Name, Contractor.DefaultLanguage), 12)
                ' The LocationDescriptor is kept in Tag so SetAccessLocationStatus can later find
                ' the row by location Id; image 12 marks a location whose status has not been
                ' checked yet.
                item.Tag = l
                ListView_OnlineStatus.Items.Add(item)
            Next

            Log(String.Format("Got {0} products from '{1}'", CStr(Catalog.Products.Length), SelectedCatalogSetting.ClientID))

            ' Online checking needs the location rows filled above, so it is enabled only here and
            ' not at start.
            Button_checkOnline.Enabled = True

            ' Contractor is now set, so this enables adding items and loading a basket.
            UpdateContextBasket()

        Catch ex As Exception
            Log("ERROR : " + ex.ToString())
        End Try

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns the second dot-separated segment of the runtime type's full name: "Ns.Kind" gives
    ''' "Kind", while a deeper name such as "A.B.Kind" would give "B".
    ''' </summary>
    Private Function GetTypeName(ByVal product As Product) As String
        Dim tokens As String() = product.GetType().ToString().Split(New [Char]() {"."C})
        Return tokens(1)
    End Function

    Private Sub Button_BookOrder_Click(sender As Object, e As EventArgs) Handles Button_BookOrder.Click
        Me.Cursor = Cursors.WaitCursor
        ' Both resets run before the request is built, so icons, labels and stored confirmations
        ' from an earlier booking cannot be mistaken for this one's results.
        InitStatus()
        InitConfirmations()

        Dim l_OrderItem As New List(Of OrderItem)

        Dim l_orderInformation As New List(Of OrderInformation)
        Dim l_orderInformation1 As New OrderInformation
        Dim l_OrderInformation_Order As New Order
        ' The seller is sent as an empty object; only the order itself is filled from the form.
        Dim l_seller As New Seller

        Dim l_attribute As GWSDTACommon.Attribute = Nothing
        Dim l_Name As LocalizedText
        Dim l_attributeValue As StringAttributeValue

        ' Ajout de la date du paiement de la commande
        l_OrderInformation_Order.Date = dtpOrderDate.Value

        'Add Id for each orderItemId
        l_OrderInformation_Order.Id = System.Guid.NewGuid.ToString

        ' Voucher number
        l_OrderInformation_Order.VoucherNumber = TextBox_voucherNumber.Text

        ' PaymentTransactionCode
        l_OrderInformation_Order.PaymentTransactionCode = TextBox_paymentCode.Text

        'Numéro de confirmation
        l_OrderInformation_Order.ConfirmationNumber = Msk_ConfNum.Text

        ' A single OrderInformation wraps this one order; SendOrder later reads only element 0.
        l_orderInformation1.Seller = l_seller
        l_orderInformation1.Order = l_OrderInformation_Order
        l_orderInformation.Add(l_orderInformation1)

        ' -- Création de L'object Order
        Dim _list As New List(Of GWSDTACommon.Attribute)
        ' Waiting queue handling (attribute)
        If chkWaitingQueue.Checked Then
            ' When the waiting-queue box is ticked, one string attribute is attached to the order,
            ' with key, French name and value all set to "WAITING_QUEUE".
            l_attribute = New GWSDTACommon.Attribute
            l_attribute.AttributeTypeId = "String"
            l_attribute.IsVariable = False
            l_attribute.Key = "WAITING_QUEUE"
            l_Name = New LocalizedText
            l_Name.LanguageCode = LanguageCodeEnum.fr
            l_Name.Text = "WAITING_QUEUE"
            l_attribute.Name = {l_Name}

            l_attributeValue = New StringAttributeValue
            l_attributeValue.Value = "WAITING_QUEUE"
            l_attribute.Value = l_attributeValue
            _list.Add(l_attribute)
        End If

        ' With no attribute chosen, Attributes is left unset rather than set to an empty array.
        If _list.Count > 0 Then
            l_OrderInformation_Order.Attributes = _list.ToArray
        End If
        ' -- --------------------------- --

        ' -- Création de L'object OrderItem
        For Each node As TreeNode In TreeViewOrder.Nodes.Item(0).Nodes
            ' l_oi is the same object held by the node's tag, so the fresh Ids set here are also
            ' seen by UpdateItemViewStatus, which matches confirmations to nodes by these Ids;
            ' booking the same basket twice therefore sends different Ids.
            Dim l_oi As OrderItem = CType(node.Tag, OrderItemNode).orderItem

            'Add Id for each orderItemId
            l_oi.Id = System.Guid.NewGuid.ToString
            l_OrderItem.Add(l_oi)

            If TypeOf l_oi Is TicketOrderItem Then
                ' Each ticket item inside a ticket order item also gets its own Id.
                For Each l_ticketitem As TicketItem In CType(l_oi, TicketOrderItem).TicketItems
                    'Add Id For each TicketItem
                    l_ticketitem.Id = System.Guid.NewGuid.ToString
                Next
            End If
            'Suboder level
            If Not l_oi.OrderItems Is Nothing Then
                ' Ids are assigned only to top-level items and their direct sub-items, the same
                ' two tree levels that the status update searches.
                For Each subitem As OrderItem In l_oi.OrderItems
                    'Add Id for each suborderitemid
                    subitem.Id = System.Guid.NewGuid.ToString
                    If TypeOf subitem Is TicketOrderItem Then
                        For Each l_ticketitem As TicketItem In CType(subitem, TicketOrderItem).TicketItems
                            'Add Id For each TicketItem
                            l_ticketitem.Id = System.Guid.NewGuid.ToString
                        Next
                    End If
                Next
            End If
        Next
        ' Only top-level items go into the order; sub-items travel inside their parent's
        ' OrderItems.
        l_OrderInformation_Order.OrderItems = l_OrderItem.ToArray()
        ' -- --------------------------- --

        Log("Order {0} sent", l_OrderInformation_Order.Id)
        ' SendOrder catches its own errors, so the cursor is restored here even when booking
        ' fails.
        SendOrder(l_orderInformation.ToArray())
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Button_AddOrder_Click(sender As Object, e As EventArgs) Handles Button_AddOrder.Click
        ' The dialog starts with no item, and only an OK result turns its orderItem into a node,
        ' sub-items included.
        Dim frm As New frmTicketOrderItem()
        If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim node As TreeNode = GetOrderItemNode(frm.orderItem)
            ' Ajout du noeud
            TreeViewOrder.Nodes(0).Nodes.Add(node)
        End If

        ' Book and save become enabled once the first item exists.
        UpdateContextBasket()
        TreeViewOrder.ExpandAll()
    End Sub

    ''' <summary>
    ''' Remove is enabled only for level-1 nodes, so the selection is expected to be a direct child
    ''' of the root.
    ''' </summary>
    Private Sub Button_RemoveOrder_Click(sender As Object, e As EventArgs) Handles Button_RemoveOrder.Click
        ' Suppression du noeud

        TreeViewOrder.Nodes(0).Nodes.Remove(TreeViewOrder.SelectedNode)

        UpdateContextBasket()
    End Sub

    Private Sub Button_OpenOrder_Click(sender As Object, e As EventArgs) Handles Button_OpenOrder.Click
        ' The dialog edits the item held by the selected node's tag; Open is enabled only for a
        ' level-1 selection, so SelectedNode is set here.
        Dim frm As New frmTicketOrderItem
        frm.orderItem = CType(TreeViewOrder.SelectedNode.Tag, OrderItemNode).orderItem

        ' On OK, GetOrderItemNode rebuilds the edited item into a fresh node tree, and its label
        ' and child nodes are then applied with the pending icon 2.
        If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            'Mofification du noeud selectionné

            Dim TempNode As TreeNode = GetOrderItemNode(frm.orderItem)
            TreeViewOrder.SelectedNode = TempNode
            TreeViewOrder.SelectedNode.Text = TempNode.Text
            TreeViewOrder.SelectedNode.ImageIndex = 2
            TreeViewOrder.SelectedNode.SelectedImageIndex = 2
            TreeViewOrder.SelectedNode.Nodes.Clear()
            For Each tn As TreeNode In TempNode.Nodes
                TreeViewOrder.SelectedNode.Nodes.Add(tn)
            Next
            TreeViewOrder.Refresh()
            TreeViewOrder.ExpandAll()
        End If

        UpdateContextBasket()
    End Sub

    ''' <summary>
    ''' Builds the node tree recursively to any depth; each node's Tag wraps its own item in a new
    ''' OrderItemNode that has no confirmation yet.
    ''' </summary>
    Private Function GetOrderItemNode(oi As OrderItem) As TreeNode
        Dim rootNode As New TreeNode
        With rootNode
            .Text = GetNodeText(oi)
            .ImageIndex = 2
            .SelectedImageIndex = 2
            .Tag = New OrderItemNode(oi)
            If Not oi.OrderItems Is Nothing Then
                For Each loi As OrderItem In oi.OrderItems
                    .Nodes.Add(GetOrderItemNode(loi))
                Next
            End If
        End With
        Return rootNode
    End Function

    Private Function GetNodeText(oi As OrderItem) As String
        ' The label is whatever ListOrderItem's ToString returns for the item; InitStatus and the
        ' status updates rebuild labels the same way, so changing this changes every label.
        Dim _new As New ListOrderItem(oi)
        Return _new.ToString
    End Function

    ''' <summary>
    ''' Restores the pending icon and the plain label on both tree levels, which removes any "--&gt;
    ''' error" suffix added by a failed booking.
    ''' </summary>
    Private Sub InitStatus()
        For Each n As TreeNode In TreeViewOrder.Nodes.Item(0).Nodes
            n.ImageIndex = 2
            n.SelectedImageIndex = 2
            n.Text = GetNodeText(CType(n.Tag, OrderItemNode).orderItem)
            For Each sn As TreeNode In n.Nodes
                sn.ImageIndex = 2
                sn.SelectedImageIndex = 2
                sn.Text = GetNodeText(CType(sn.Tag, OrderItemNode).orderItem)
            Next
        Next
        TreeViewOrder.Refresh()
    End Sub

    ''' <summary>
    ''' Clearing the stored confirmations disables cancel for every item until a new booking
    ''' response stores fresh ones.
    ''' </summary>
    Private Sub InitConfirmations()
        For Each n As TreeNode In TreeViewOrder.Nodes.Item(0).Nodes
            CType(n.Tag, OrderItemNode).confirmation = Nothing
            For Each sn As TreeNode In n.Nodes
                CType(sn.Tag, OrderItemNode).confirmation = Nothing
            Next
        Next
    End Sub


    ''' <summary>
    ''' Used for ticket items: success only sets icon 0, while failure sets icon 1, appends the
    ''' error message to the label and logs the item's id, the error code and the message.
    ''' </summary>
    Private Sub UpdateItemViewStatus(node As TreeNode, confirmation As TicketItemConfirmation)
        If confirmation.OrderError.SuccessfulFlag Then
            node.ImageIndex = 0
            node.SelectedImageIndex = 0
        Else
            Dim oi As OrderItem = CType(node.Tag, OrderItemNode).orderItem
            node.ImageIndex = 1
            node.SelectedImageIndex = 1
            node.Text = GetNodeText(oi) & String.Format("   --> {0}", confirmation.OrderError.ErrorMessage)
            With oi
                Log("Id=[{0}] Error({1})=[{2}]", .Id, confirmation.OrderError.ErrorCode, confirmation.OrderError.ErrorMessage)
            End With
        End If
    End Sub


    ''' <summary>
    ''' Same as the ticket overload, except that a success also logs the reservation number returned
    ''' for the item.
    ''' </summary>
    Private Sub UpdateItemViewStatus(node As TreeNode, confirmation As OrderItemConfirmation)
        If confirmation.OrderError.SuccessfulFlag Then
            node.ImageIndex = 0
            node.SelectedImageIndex = 0
            With CType(node.Tag, OrderItemNode).orderItem
                Log("Id=[{0}]  Reservation=[{1}]", .Id, confirmation.ReservationNumber)
            End With
        Else
            Dim oi As OrderItem = CType(node.Tag, OrderItemNode).orderItem
            node.ImageIndex = 1
            node.SelectedImageIndex = 1
            node.Text = GetNodeText(oi) & String.Format("   --> {0}", confirmation.OrderError.ErrorMessage)
            With oi
                Log("Id=[{0}] Error({1})=[{2}]", .Id, confirmation.OrderError.ErrorCode, confirmation.OrderError.ErrorMessage)
            End With
        End If
    End Sub

    Private Sub UpdateContextBasket()
        ' Only direct children of the root count as editable; a selected sub-item node or the root
        ' itself leaves open, remove and cancel disabled.
        Dim editableItem As Boolean = TreeViewOrder.SelectedNode IsNot Nothing AndAlso
                                      TreeViewOrder.SelectedNode.Level = 1
        Button_OpenOrder.Enabled = editableItem
        Button_RemoveOrder.Enabled = editableItem
        ' AndAlso keeps the tag cast from running when nothing editable is selected; cancel also
        ' needs a confirmation stored by an earlier booking.
        cmdCancel.Enabled = editableItem AndAlso CType(TreeViewOrder.SelectedNode.Tag, OrderItemNode).confirmation IsNot Nothing
        Button_AddOrder.Enabled = Contractor IsNot Nothing
        Button_loadBasket.Enabled = Contractor IsNot Nothing
        Button_BookOrder.Enabled = TreeViewOrder.Nodes(0).Nodes.Count > 0
        Button_saveBasket.Enabled = TreeViewOrder.Nodes(0).Nodes.Count > 0
    End Sub

    Private Sub SendOrder(orderInformations() As OrderInformation)
        Try

            ' Only the first OrderInformation and the first OrderConfirmation are used below,
            ' matching the single order built by the booking button.
            Dim l_orderConfirmation As OrderConfirmation() = WS.BookOrders(orderInformations)

            Dim toBeUpdated As New Hashtable
            Dim toBeUpdatedView As New Hashtable
            Dim order = orderInformations(0).Order
            For Each l_orderItem As OrderItem In order.OrderItems
                toBeUpdatedView.Add(l_orderItem.Id, l_orderItem)
                If l_orderItem.OrderItems IsNot Nothing Then
                    For Each l_subOrderItem As OrderItem In l_orderItem.OrderItems
                        toBeUpdatedView.Add(l_subOrderItem.Id, l_subOrderItem)
                    Next
                End If
            Next

            ' data starts empty, so the final log line holds just the summary and a newline; when
            ' no confirmation comes back it stays empty and an empty timestamped line is logged.
            Dim data As String = ""
            Dim errorCount As Integer = 0

            If Not l_orderConfirmation Is Nothing _
               AndAlso l_orderConfirmation.Length > 0 Then
                For Each item As AbstractOrderItemConfirmation In l_orderConfirmation(0).OrderItemConfirmations
                    ' The matching tree node is marked first, then failures are counted: every
                    ' ticket confirmation of a ticket item counts separately, while a plain item
                    ' contributes one error at most.
                    UpdateItemViewStatus(item)
                    Dim l_error As New List(Of OrderError)
                    If TypeOf item Is TicketOrderItemConfirmation Then
                        ' Example: a ticket item with three ticket confirmations, two of them
                        ' failed, plus one failed plain item gives errorCount 3 and "failed with 3
                        ' error(s)".
                        For Each ticketItem As TicketItemConfirmation In CType(item, TicketOrderItemConfirmation).TicketItemConfirmations
                            l_error.Add(ticketItem.OrderError)
                        Next
                    Else
                        l_error.Add(CType(item, OrderItemConfirmation).OrderError)
                    End If
                    For Each l_oi_error As OrderError In l_error
                        If Not l_oi_error.SuccessfulFlag Then
                            errorCount += 1
                        End If
                    Next
                Next
                If errorCount = 0 Then
                    data = String.Format("Order {0} succeeded:", l_orderConfirmation(0).OrderID) & vbNewLine & data
                Else
                    data = String.Format("Order {0} failed with {1} error(s)", l_orderConfirmation(0).OrderID, errorCount.ToString) & vbNewLine & data
                End If
            End If

            Log(data)
        Catch ex As Exception
            Log("ERROR : " + ex.ToString())
            ' Per-item failures show only in the tree and the log, but a thrown exception also
            ' raises a message box.
            MessageBox.Show("Order request failed." + vbNewLine + "See log for more details", "Request result", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


    ''' <summary>
    ''' Searches top-level nodes and, for each one that does not match, its direct children,
    ''' stopping at the first node that accepts the confirmation; deeper nodes are never searched.
    ''' </summary>
    Private Sub UpdateItemViewStatus(aoic As AbstractOrderItemConfirmation)
        For Each n As TreeNode In TreeViewOrder.Nodes.Item(0).Nodes
            If Not UpdateItemViewStatus(aoic, n) Then
                For Each sn As TreeNode In n.Nodes
                    If UpdateItemViewStatus(aoic, sn) Then
                        Return
                    End If
                Next
            Else
                Return
            End If
        Next
    End Sub

    Private Function UpdateItemViewStatus(aoic As AbstractOrderItemConfirmation, node As TreeNode) As Boolean
        Dim oi As OrderItem = CType(node.Tag, OrderItemNode).orderItem
        'Traitement des tickets
        If oi.GetType Is GetType(TicketOrderItem) AndAlso aoic.GetType Is GetType(TicketOrderItemConfirmation) Then
            Dim toi As TicketOrderItem = CType(oi, TicketOrderItem)
            Dim tic As TicketOrderItemConfirmation = CType(aoic, TicketOrderItemConfirmation)
            If oi.Id = tic.TicketOrderItemID Then
                CType(node.Tag, OrderItemNode).confirmation = aoic
                ' The node's icon reflects only the first ticket confirmation, although SendOrder
                ' counts errors across all of them.
                UpdateItemViewStatus(node, tic.TicketItemConfirmations(0))
                Return True
            End If
        ElseIf oi.GetType Is GetType(OrderItem) AndAlso aoic.GetType Is GetType(OrderItemConfirmation) Then
            Dim loi As OrderItemConfirmation = CType(aoic, OrderItemConfirmation)
            If oi.Id = loi.OrderItemID Then
                CType(node.Tag, OrderItemNode).confirmation = aoic
                UpdateItemViewStatus(node, loi)
                Return True
            End If
        End If
        ' Returns False when either the types or the Ids differ, so the caller moves on to the
        ' next node.
        Return False
    End Function

    Private Sub Button_loadBasket_Click(sender As Object, e As EventArgs) Handles Button_loadBasket.Click
        ' Reuses the last basket path: its folder becomes the starting directory and its file name
        ' is preselected.
        If My.Settings.DefaultSaveFileBasket <> "" Then
            OpenFileDialog1.InitialDirectory = IO.Path.GetDirectoryName(My.Settings.DefaultSaveFileBasket)
        End If
        OpenFileDialog1.FileName = IO.Path.GetFileName(My.Settings.DefaultSaveFileBasket)
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK _
            AndAlso IO.File.Exists(OpenFileDialog1.FileName) Then
            Try
                ' The chosen path is saved before the file is read, so it is remembered even if
                ' parsing then fails.
                My.Settings.DefaultSaveFileBasket = OpenFileDialog1.FileName 'path du fichier déjà existant
                My.Settings.Save()
                Dim sr As New System.IO.StreamReader(OpenFileDialog1.FileName)
                Dim str As String = sr.ReadToEnd
                sr.Close()

                Dim l_list As New List(Of OrderItem)
                Dim ser2 As New System.Xml.Serialization.XmlSerializer(l_list.GetType)
                Dim reader2 As New IO.StringReader(str)
                ' Reads back a List(Of OrderItem) as written by the save button; if this throws,
                ' the catch shows the message and the tree is left as it was, because the basket
                ' is cleared only after this succeeds.
                l_list = ser2.Deserialize(reader2)

                ' Ajout du noeud
                TreeViewOrder.Nodes(0).Nodes.Clear()
                For Each oi In l_list
                    TreeViewOrder.Nodes(0).Nodes.Add(GetOrderItemNode(oi))
                Next

                TreeViewOrder.ExpandAll()


                UpdateContextBasket()

            Catch ex As Exception
                ' Only the exception message is shown here, whereas a save failure shows the full
                ' exception text.
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub Button_saveBasket_Click(sender As Object, e As EventArgs) Handles Button_saveBasket.Click
        If My.Settings.DefaultSaveFileBasket <> "" Then
            SaveFileDialog1.InitialDirectory = IO.Path.GetDirectoryName(My.Settings.DefaultSaveFileBasket)
        End If
        SaveFileDialog1.FileName = IO.Path.GetFileName(My.Settings.DefaultSaveFileBasket)
        If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            My.Settings.DefaultSaveFileBasket = SaveFileDialog1.FileName 'path du fichier déjà existant
            My.Settings.Save()
            ' The XML is first written to memory as UTF-8, decoded back to a string, and then
            ' written to the chosen file.
            Dim stream As New IO.MemoryStream
            Dim xwriter As New XmlTextWriter(stream, System.Text.Encoding.UTF8)

            'générer la collection à sauvegarder

            Dim l_list As New List(Of OrderItem)
            ' Only top-level node items are collected, which mirrors what loading rebuilds through
            ' GetOrderItemNode.
            For Each node As TreeNode In TreeViewOrder.Nodes.Item(0).Nodes
                l_list.Add(CType(node.Tag, OrderItemNode).orderItem)
            Next

            Try

                Dim serializer = New XmlSerializer(l_list.GetType())

                serializer.Serialize(xwriter, l_list)
                stream = xwriter.BaseStream


                Dim utf8encod As New System.Text.UTF8Encoding()
                Dim codec As String = utf8encod.GetString(stream.ToArray())

                ' CreateText overwrites any existing file, and WriteLine adds a trailing line
                ' break after the XML.
                Dim objWriter As System.IO.StreamWriter = System.IO.File.CreateText(SaveFileDialog1.FileName)
                objWriter.WriteLine(codec)
                objWriter.Flush()
                objWriter.Close()

                UpdateContextBasket()

            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub ListViewBasket_SelectedIndexChanged(sender As Object, e As EventArgs)
        UpdateContextBasket()
    End Sub


    Private Sub ConfigurationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfigurationToolStripMenuItem.Click
        Dim frming As New frmConfig
        frming.ShowDialog()
    End Sub

    Private Sub ShowLogToolStripMenuItem_CheckedChanged(sender As Object, e As EventArgs) Handles ShowLogToolStripMenuItem.CheckedChanged
        SplitContainer1.Panel2Collapsed = Not ShowLogToolStripMenuItem.Checked
    End Sub

    Private Sub GMainForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub QuitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub lblCloseLog_Click(sender As Object, e As EventArgs) Handles lblCloseLog.Click
        ShowLogToolStripMenuItem.Checked = Not ShowLogToolStripMenuItem.Checked
    End Sub

    Private Sub lblCloseLog_MouseHover(sender As Object, e As EventArgs) Handles lblCloseLog.MouseHover
        lblCloseLog.BackColor = Color.LightGray
    End Sub

    Private Sub lblCloseLog_MouseLeave(sender As Object, e As EventArgs) Handles lblCloseLog.MouseLeave
        lblCloseLog.BackColor = lstLogTitle.BackColor
    End Sub

    Private Sub MyListView_Resize(sender As Object, e As EventArgs) Handles MyListView.Resize
        ExtendRightColumn(MyListView)
    End Sub

    ''' <summary>
    ''' Makes the last column fill the remaining width: a 500-pixel list whose other columns are
    ''' 120, 100 and 80 gives the last column 500 - 300 - 1 = 199; the list needs at least one
    ''' column.
    ''' </summary>
    Private Sub ExtendRightColumn(list As ListView)
        Dim totalW As Int32 = 0
        For iCol As Int32 = 0 To list.Columns.Count - 2
            totalW += list.Columns.Item(iCol).Width
        Next
        list.Columns(list.Columns.Count - 1).Width = list.Width - totalW - 1
    End Sub

#Region "Log function"
    ''' <summary>
    ''' Appends "HH:mm:ss : text" to mainForm's log box and scrolls to the end; an error while
    ''' logging is shown in a message box instead of reaching the caller.
    ''' </summary>
    Private Sub Log(ByVal textToLog As String)
        Try
            SyncLock objLock
                mainForm.TextBox_log.Text = _
                          mainForm.TextBox_log.Text & _
                          Now.ToString("HH:mm:ss") & _
                          " : " & textToLog & vbNewLine

                mainForm.TextBox_log.Select(mainForm.TextBox_log.Text.Length, 0)
                mainForm.TextBox_log.ScrollToCaret()
                ' Refresh repaints at once, so lines appear while a long synchronous call still
                ' holds the UI thread.
                mainForm.TextBox_log.Refresh()
            End SyncLock
        Catch ex As Exception
            MessageBox.Show("Error with log !!!" + vbNewLine + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A call with one string and no extra arguments resolves to the plain overload, so braces in
    ''' such text are never treated as placeholders.
    ''' </summary>
    Private Sub Log(ByVal format As String, ByVal ParamArray params() As Object)
        Log(String.Format(format, params))
    End Sub
#End Region

#Region "OnlineStatus"

    Private Sub Button_checkOnline_Click(sender As Object, e As EventArgs) Handles Button_checkOnline.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Log("Status request to: " + WSUrl)

            ' Each returned item updates its location's icon, and ids with no matching row are
            ' ignored.
            Dim onlineStatus() As AccessLocationItem = WS.CheckOnlineStatus

            For Each item As AccessLocationItem In onlineStatus
                SetAccessLocationStatus(item.AccessLoccationId, item.SystemOnlineFlag)
            Next

            Log(String.Format("Request succeeded. System found {0} access locations from '{1}'", CStr(onlineStatus.Length), SelectedCatalogSetting.ClientID))

            MessageBox.Show("Request succeeded.", "Request result", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Log("ERROR : " + ex.ToString())
            MessageBox.Show("Request failed. See log for more details", "Request result", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets icon 11 for online and 10 for offline on the first row whose LocationDescriptor Id
    ''' matches; rows missing from the response keep their previous icon.
    ''' </summary>
    Friend Sub SetAccessLocationStatus(AccessLocationId As String, Status As Boolean)
        For Each item As ListViewItem In ListView_OnlineStatus.Items
            If CType(item.Tag, LocationDescriptor).Id = AccessLocationId Then
                item.ImageIndex = CInt(IIf(Status, 11, 10))
                Return
            End If
        Next
    End Sub

#End Region

    Private Sub TreeViewOrder_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewOrder.AfterSelect
        UpdateContextBasket()
    End Sub

    ''' <summary>
    ''' Button states are re-evaluated on focus loss as well as on selection, so they follow the
    ''' current selection.
    ''' </summary>
    Private Sub TreeViewOrder_LostFocus(sender As Object, e As EventArgs) Handles TreeViewOrder.LostFocus
        UpdateContextBasket()
    End Sub

    Private Sub TreeViewOrder_DoubleClick(sender As Object, e As EventArgs) Handles TreeViewOrder.DoubleClick
        ' Opens the item only when Open is enabled, that is, for a level-1 node.
        If Button_OpenOrder.Enabled Then
            Button_OpenOrder.PerformClick()
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Try
            ' Every label and icon is reset to pending before the request, but stored
            ' confirmations are kept, so cancel stays enabled afterwards.
            InitStatus()

            Dim selectedItem As OrderItemNode = CType(TreeViewOrder.SelectedNode.Tag, OrderItemNode)
            Dim confirmations() As GWSDTACommon.CancelationError
            ' Only an item of exact type OrderItem is cancelled by item identifier; any other item
            ' is cancelled by ticket, and its stored confirmation must then be a ticket
            ' confirmation.
            If selectedItem.orderItem.GetType Is GetType(OrderItem) Then
                Dim loi As ItemIdentifier = New ItemIdentifier
                With loi
                    ' Both branches send a zero cancellation price in euros.
                    .CancelationPrice = New Money(0, CurrencyCodeEnum.EUR)
                    .OrderItemID = selectedItem.orderItem.Id
                    .Quantity = selectedItem.orderItem.Quantity
                    ' The reservation number comes from the confirmation stored by the last
                    ' booking.
                    .ReservationNumber = CType(selectedItem.confirmation, OrderItemConfirmation).ReservationNumber
                End With
                confirmations = WS.CancelItems(New ItemIdentifier() {loi})
            Else
                Dim toi As TicketItemIdentifier = New TicketItemIdentifier
                ' Only the first ticket confirmation is cancelled, the same one whose result set
                ' the node's icon.
                Dim tic As TicketItemConfirmation = CType(selectedItem.confirmation, TicketOrderItemConfirmation).TicketItemConfirmations(0)
                With toi
                    .CancelationPrice = New Money(0, CurrencyCodeEnum.EUR)
                    .TicketOrderItemID = selectedItem.orderItem.Id
                    .TicketItems = New TicketIdentifier() {New TicketIdentifier(tic.TicketItemID, tic.ReservationNumber)}
                End With
                confirmations = WS.CancelTicketItems(New TicketItemIdentifier() {toi})
            End If
            ' Failures come back as a list of cancellation errors, and an empty list is taken as
            ' success.
            If confirmations.Length = 0 Then
                Log("Cancelation succeeded")
            Else
                Log("Cancelation failed with {0} errors", confirmations.Length)
                For Each confirm As GWSDTACommon.CancelationError In confirmations
                    Log("ERROR: {0}", confirm.ErrorMessage)
                Next
            End If
        Catch ex As Exception
            Log("ERROR : " + ex.ToString())
            MessageBox.Show("Cancelation failed." + vbNewLine + "See log for more details", "Request result", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
