/*
 * Builds and maintains the operations tab of the order property sheet. UpdateOrderOperations
 * fetches the order's operations from the order service and totals their tax and amounts. It then
 * builds a tree with the order as root, each operation nested under its main operation, and
 * operation items as leaves. RefreshTree and the RefreshNode overloads set each node's text,
 * colour and image from the object in its Tag. Conformity buttons and reason menus change the
 * status of items or of the whole order, after which the order status is recomputed from item
 * counts. A timer loads the checking report for the selected node once selection has settled, and
 * the remaining methods apply the hidden and disabled property masks, the delivery-mode context
 * and the splitter proportion.
 */
namespace Torvozo.CRMApplication
{
    using CrystalDecisions.CrystalReports.Engine;
    using TorvoZo.Resources;
    using TorvoZo.Windows.Forms;
    using Torvozo.Application;
    using Torvozo.CRMServices;
    using Torvozo.Internationalization;
    using Torvozo.PresentationLayer;
    using Torvozo.Services;
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Windows.Forms;

    internal partial class PropertySheetOrder : Torvozo.Application.PropertySheetControl
    {
        /// <summary>
        /// Rebuilds the tree from scratch on every call, then refreshes the totals labels, the
        /// report timer and the button states from the new tree.
        /// </summary>
        private void UpdateOrderOperations()
        {
            // The loaded flag is set before the null check, so a call without an order still
            // counts as loaded and leaves an empty tree.
            this._orderOperationsAreLoaded = true;
            // _flatNodes collects every created node (order, operations, items) in creation order,
            // whatever their nesting. It is reset together with the tree so the two never hold
            // nodes from different loads.
            this._flatNodes = new List<TreeNode>();
            this.treeViewItems.Nodes.Clear();
            if (this.Order == null)
            {
                return;
            }
            // Maps each operation Id to its node so that sub-operations can be attached to their
            // main operation once all nodes exist; a duplicate Id makes Dictionary.Add throw.
            Dictionary<string, TreeNode> operationNodes = new Dictionary<string, TreeNode>();
            // The fetched operations are stored back on the order, replacing whatever it held
            // before.
            this.Order.Operations = OrderServiceManager.MyInstance.GetOrderOperations(this._login, Torvozo.CRMApplication.Order.OrderToOrderView(this.Order));
            decimal taxTotal = 0.0M;
            decimal amountTotal = 0.0M;
            // With no operations nothing is added to the tree and both totals stay at 0, so the
            // labels below show zero amounts.
            if ((this.Order.Operations != null) && (this.Order.Operations.Length > 0))
            {
                TreeNode node;
                TreeNode orderNode = new TreeNode {
                    Tag = this.Order
                };
                this._flatNodes.Add(orderNode);
                foreach (OrderOperationView operation in this.Order.Operations)
                {
                    decimal tax = 0.0M;
                    // Amounts are treated as tax-inclusive, and the tax part is Amount minus
                    // Amount*100/(100+TaxRate). Example: Amount 120 at TaxRate 20 gives 120 -
                    // 12000/120 = 20. A zero amount or rate yields no tax, and a rate of -100
                    // skips the formula so the divisor is never zero, leaving tax at 0.
                    if ((operation.Amount == decimal.Zero) || (operation.TaxRate == decimal.Zero))
                    {
                        tax = decimal.Zero;
                    }
                    else if (operation.TaxRate != -100M)
                    {
                        tax = operation.Amount - ((operation.Amount * 100M) / (100M + operation.TaxRate));
                    }
                    // taxTotal sums tax and amountTotal sums tax-inclusive amounts across every operation,
                    // including sub-operations, before any tree nesting is applied.
                    taxTotal += tax;
                    amountTotal += operation.Amount;
                    // Each operation's currency is looked up by its own CurrencyId, and a null
                    // formatting result becomes an empty string.
                    CurrencyView currency = CurrencyServiceManager.MyInstance.GetCurrency(operation.CurrencyId);
                    string str = CurrencyServiceManager.MyInstance.Format(operation.UnitPrice, currency) ?? string.Empty;
                    string str2 = CurrencyServiceManager.MyInstance.Format(operation.Amount, currency) ?? string.Empty;
                    TreeNode operationNode = new TreeNode {
                        Tag = operation
                    };
                    this._flatNodes.Add(operationNode);
                    operationNodes.Add(operation.Id, operationNode);
                    // Items are attached under their operation node straight away, so they move
                    // with it when the operation is re-parented below.
                    if (operation.Items != null)
                    {
                        foreach (OrderOperationItemView operationItem in operation.Items)
                        {
                            node = new TreeNode {
                                Tag = operationItem
                            };
                            this._flatNodes.Add(node);
                            operationNode.Nodes.Add(node);
                        }
                    }
                }
                // The tree takes focus before the root is added only when the operations tab is
                // the one showing.
                if (this.tabControl.SelectedTab == this.tabPageOperations)
                {
                    this.treeViewItems.Select();
                }
                // The root goes into the view first; operation nodes are attached beneath it in
                // the loop below, in dictionary enumeration order.
                this.treeViewItems.Nodes.Add(orderNode);
                foreach (TreeNode operationNode in operationNodes.Values)
                {
                    OrderOperationView tag = (OrderOperationView) operationNode.Tag;
                    // An operation without MainOrderOperationId hangs off the order root;
                    // otherwise it goes under its main operation's node. If that Id is not in the
                    // map, the node is attached nowhere and does not appear in the tree, though it
                    // stays in _flatNodes.
                    if (string.IsNullOrEmpty(tag.MainOrderOperationId))
                    {
                        orderNode.Nodes.Add(operationNode);
                    }
                    else
                    {
                        node = null;
                        operationNodes.TryGetValue(tag.MainOrderOperationId, out node);
                        if (node != null)
                        {
                            node.Nodes.Add(operationNode);
                        }
                    }
                }
                // Texts, colours and images are set only after the whole hierarchy exists, walking
                // down from the root.
                this.RefreshTree(orderNode);
            }
            // Both totals are formatted with the main currency; the tax-free figure is amountTotal
            // minus taxTotal, e.g. 120 - 20 = 100.
            CurrencyView mainCurrency = CurrencyServiceManager.MyInstance.GetMainCurrency();
            this.labelAmountTaxFreeValue.Text = CurrencyServiceManager.MyInstance.Format(amountTotal - taxTotal, mainCurrency) ?? string.Empty;
            this.labelTaxAmountValue.Text = CurrencyServiceManager.MyInstance.Format(taxTotal, mainCurrency) ?? string.Empty;
            // If the summed amounts differ from the order's stored total, the order is reloaded
            // and a TotalAmount change is raised so bound controls show the reloaded value. With
            // no operations amountTotal is 0, so any order with a non-zero total also takes this
            // path.
            if (amountTotal != this.Order.TotalAmount)
            {
                this.Order.Retrieve();
                this.Order_PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs("TotalAmount"));
            }
            // The checking-report timer runs only when _checkingRight is set.
            this.timerCheckingReport.Enabled = this._checkingRight;
            this.UpdateOperationsContext();
            this.treeViewItems.ExpandAll();
            this.treeViewItems.Select();
            this.treeViewItems.Focus();
            // Selecting the root raises AfterSelect, which records it in _selectedNode so the
            // timer can load its report.
            if (this.treeViewItems.Nodes.Count > 0)
            {
                this.treeViewItems.SelectedNode = this.treeViewItems.Nodes[0];
            }
            // The voucher box is enabled only when there is no external reference; this method
            // never disables it.
            if (string.IsNullOrEmpty(this.textBoxExternalRef.Text))
            {
                this.textBoxVoucher.Enabled = true;
            }
        }

        /// <summary>
        /// Depth-first and pre-order: each node is redrawn before its children.
        /// </summary>
        private void RefreshTree(TreeNode node)
        {
            this.RefreshNode(node);
            foreach (TreeNode childNode in node.Nodes)
            {
                this.RefreshTree(childNode);
            }
        }

        /// <summary>
        /// Shared drawing routine. The text is the base text, then the localized colon and the
        /// contact's representation when a contact is given, then ", " and the reason's displayed
        /// name when the rejection reason Id is known in _rejectionReasons. An empty or unknown
        /// reason Id adds nothing.
        /// </summary>
        private void RefreshNode(OrderConformityStatusEnum conformityStatus, string rejectionReasonId, OperationImageKeyEnum imageKey, string text, ShortView contactView, object tag, TreeNode node)
        {
            node.Text = text;
            if (contactView != null)
            {
                node.Text = node.Text + LocalizedText.Colon + " " + contactView.StringRepresentation;
            }
            if (!string.IsNullOrEmpty(rejectionReasonId) && this._rejectionReasons.ContainsKey(rejectionReasonId))
            {
                node.Text = node.Text + ", " + this._rejectionReasons[rejectionReasonId].DisplayedName;
            }
            // Status maps to colour: checked is dark green, blocked is blue, invalid is red, and
            // anything else, unchecked included, is black.
            switch (conformityStatus)
            {
                case OrderConformityStatusEnum.CHECKED:
                    node.ForeColor = Color.DarkGreen;
                    break;

                case OrderConformityStatusEnum.BLOCKED:
                    node.ForeColor = Color.Blue;
                    break;

                case OrderConformityStatusEnum.INVALID:
                    node.ForeColor = Color.Red;
                    break;

                default:
                    node.ForeColor = Color.Black;
                    break;
            }
            // Image and selected image use the enum member's name, so the tree's image list keys
            // must match those names.
            node.Tag = tag;
            node.ImageKey = imageKey.ToString();
            node.SelectedImageKey = imageKey.ToString();
        }

        /// <summary>
        /// Picks the drawing inputs by Tag type. Operations are always drawn as unchecked with no
        /// reason, so they show in black, while items and the order use their own status and
        /// reason. Nodes that are null or whose Tag is of another type are left unchanged.
        /// </summary>
        private void RefreshNode(TreeNode node)
        {
            if (node != null)
            {
                if (node.Tag is OrderOperationView)
                {
                    OrderOperationView tag = (OrderOperationView) node.Tag;
                    OperationImageKeyEnum operationImageKey = this.GetOperationImageKey(tag);
                    // The customer is looked up through the service on every redraw, one call per
                    // operation or item node.
                    ShortView shortView = B2CCustomerServiceManager.MyInstance.GetShortView(this._login, tag.B2CCustomerId);
                    this.RefreshNode(OrderConformityStatusEnum.UNCHECKED, string.Empty, operationImageKey, tag.StringRepresentation, shortView, tag, node);
                }
                else if (node.Tag is OrderOperationItemView)
                {
                    OrderOperationItemView operationItem = (OrderOperationItemView) node.Tag;
                    // Fulfilled items get the sold-ticket image and all other statuses get the
                    // plain ticket image.
                    OperationImageKeyEnum imageKey = (operationItem.Status == OrderOperationStatusEnum.FULFILLED) ? OperationImageKeyEnum.TicketProductSolded : OperationImageKeyEnum.TicketProduct;
                    ShortView customerView = B2CCustomerServiceManager.MyInstance.GetShortView(this._login, operationItem.B2CCustomerId);
                    this.RefreshNode(operationItem.ConformityStatus, operationItem.RejectionReasonId, imageKey, operationItem.StringRepresentation, customerView, operationItem, node);
                }
                else if (node.Tag is Torvozo.CRMApplication.Order)
                {
                    Torvozo.CRMApplication.Order tag = (Torvozo.CRMApplication.Order) node.Tag;
                    // The order node gets no customer suffix because null is passed for the
                    // contact.
                    this.RefreshNode(tag.ConformityStatus, tag.RejectionReasonId, OperationImageKeyEnum.Order, tag.ToString(), null, tag, node);
                }
            }
        }

        /// <summary>
        /// Package, merchandise and ticket-product types have their own image; any other product
        /// type falls back to MainProduct.
        /// </summary>
        private OperationImageKeyEnum GetOperationImageKey(OrderOperationView orderOperation)
        {
            switch (orderOperation.ProductType)
            {
                case OrderOperationProductTypeEnum.PACKAGE:
                    return OperationImageKeyEnum.Package;

                case OrderOperationProductTypeEnum.MERCHANDISE:
                    return OperationImageKeyEnum.Merchandise;

                case OrderOperationProductTypeEnum.TICKET_PRODUCT:
                    return OperationImageKeyEnum.TicketProduct;
            }
            return OperationImageKeyEnum.MainProduct;
        }

        /// <summary>
        /// Returns the customer Id held by whichever of the three Tag types the node carries. Null
        /// nodes, null Tags and other types give an empty string, which callers treat as having no
        /// customer.
        /// </summary>
        private string GetNodeB2CCustomerId(TreeNode node)
        {
            if ((node != null) && (node.Tag != null))
            {
                if (node.Tag is OrderOperationView)
                {
                    return ((OrderOperationView) node.Tag).B2CCustomerId;
                }
                if (node.Tag is OrderOperationItemView)
                {
                    return ((OrderOperationItemView) node.Tag).B2CCustomerId;
                }
                if (node.Tag is Torvozo.CRMApplication.Order)
                {
                    return ((Torvozo.CRMApplication.Order) node.Tag).B2CCustomerId;
                }
            }
            return string.Empty;
        }

        /// <summary>
        /// Only records the selection; the report is loaded later by the timer, so quick navigation
        /// does not load a report for every node passed over.
        /// </summary>
        private void treeViewItems_AfterSelect(object sender, TreeViewEventArgs e)
        {
            this._selectedNode = e.Node;
        }

        /// <summary>
        /// Loads the report matching the node's Tag type; for the order node the current Order is
        /// converted rather than the Tag. A Tag of any other type sets the viewer's document to
        /// null. Afterwards the button states are re-evaluated and focus returns to the tree.
        /// </summary>
        private void RefreshCheckingReport(TreeNode node)
        {
            if ((node != null) && (node.Tag != null))
            {
                ReportDocument orderCheckingReport = null;
                if (node.Tag is OrderOperationView)
                {
                    orderCheckingReport = OrderServiceManager.MyInstance.GetOrderOperationCheckingReport(this._login, (OrderOperationView) node.Tag);
                }
                else if (node.Tag is OrderOperationItemView)
                {
                    orderCheckingReport = OrderServiceManager.MyInstance.GetOrderOperationItemCheckingReport(this._login, (OrderOperationItemView) node.Tag);
                }
                else if (node.Tag is Torvozo.CRMApplication.Order)
                {
                    orderCheckingReport = OrderServiceManager.MyInstance.GetOrderCheckingReport(this._login, Torvozo.CRMApplication.Order.OrderToOrderView(this.Order));
                }
                this.reportViewer.ReportDocument = orderCheckingReport;
                this.UpdateOperationsContext();
                this.treeViewItems.Focus();
            }
        }

        private void timerCheckingReport_Tick(object sender, EventArgs e)
        {
            // Acts only when a node is selected, it differs from the node whose report was last
            // loaded, and more than minNodeSelectionDelay milliseconds have passed since the
            // previous load. Because lastNodeSelection is set after each load, the delay is
            // measured from the last load, not from the last click.
            if (((this._selectedNode != null) && (this._checkingNode != this._selectedNode)) && (this.lastNodeSelection.AddMilliseconds(minNodeSelectionDelay) < DateTime.Now))
            {
                // The timer is stopped while the report loads and restarted afterwards, and
                // _checkingNode is set before loading so the same node is not loaded twice.
                this.timerCheckingReport.Stop();
                this._checkingNode = this._selectedNode;
                this.RefreshCheckingReport(this._selectedNode);
                this.lastNodeSelection = DateTime.Now;
                this.timerCheckingReport.Start();
            }
        }

        /// <summary>
        /// Handles a reason item under the invalid button. The chosen item becomes the only checked
        /// entry and the button's tooltip, so a later click on the button body reuses that reason.
        /// The reason Id comes from the item's ShortView Tag; an item without one only updates the
        /// check mark and tooltip.
        /// </summary>
        private void SetConformityInvalidWithReason_Click(object sender, EventArgs e)
        {
            ToolStripMenuItem menuItem = (ToolStripMenuItem) sender;
            TreeNode selectedNode = this.treeViewItems.SelectedNode;
            if (((menuItem != null) && (selectedNode != null)) && (selectedNode.Tag != null))
            {
                this.CheckMenuItem(menuItem);
                this.buttonSetConformityInvalid.ToolTipText = menuItem.Text;
                ShortView tag = (ShortView) menuItem.Tag;
                if (tag != null)
                {
                    this.SetNodeConformityStatus(this.treeViewItems.SelectedNode, OrderConformityStatusEnum.INVALID, tag.Id);
                }
            }
        }

        /// <summary>
        /// Same flow as the invalid handler, for the blocked button and BLOCKED status.
        /// </summary>
        private void SetConformityBlockedWithReason_Click(object sender, EventArgs e)
        {
            ToolStripMenuItem menuItem = (ToolStripMenuItem) sender;
            TreeNode selectedNode = this.treeViewItems.SelectedNode;
            if (((menuItem != null) && (selectedNode != null)) && (selectedNode.Tag != null))
            {
                this.CheckMenuItem(menuItem);
                this.buttonSetConformityBlocked.ToolTipText = menuItem.Text;
                ShortView tag = (ShortView) menuItem.Tag;
                if (tag != null)
                {
                    this.SetNodeConformityStatus(this.treeViewItems.SelectedNode, OrderConformityStatusEnum.BLOCKED, tag.Id);
                }
            }
        }

        /// <summary>
        /// Checks the given item and unchecks all its siblings in the parent drop-down; every entry
        /// there must be a ToolStripMenuItem because the foreach casts each one.
        /// </summary>
        private void CheckMenuItem(ToolStripMenuItem menuItem)
        {
            foreach (ToolStripMenuItem item in ((ToolStripDropDownItem) menuItem.OwnerItem).DropDownItems)
            {
                item.Checked = item == menuItem;
            }
        }

        /// <summary>
        /// Clicking the button body replays the handler of the reason last checked in its
        /// drop-down; with nothing checked, the click does nothing.
        /// </summary>
        private void buttonSetConformityInvalid_Click(object sender, EventArgs e)
        {
            foreach (ToolStripMenuItem menuItem in ((ToolStripDropDownItem) sender).DropDownItems)
            {
                if (menuItem.Checked)
                {
                    this.SetConformityInvalidWithReason_Click(menuItem, EventArgs.Empty);
                    break;
                }
            }
        }

        private void buttonSetConformityBlocked_Click(object sender, EventArgs e)
        {
            foreach (ToolStripMenuItem menuItem in ((ToolStripDropDownItem) sender).DropDownItems)
            {
                if (menuItem.Checked)
                {
                    this.SetConformityBlockedWithReason_Click(menuItem, EventArgs.Empty);
                    break;
                }
            }
        }

        /// <summary>
        /// Checked and unchecked carry no rejection reason, so an empty Id is passed.
        /// </summary>
        private void buttonSetConformityChecked_Click(object sender, EventArgs e)
        {
            this.SetNodeConformityStatus(this.treeViewItems.SelectedNode, OrderConformityStatusEnum.CHECKED, string.Empty);
        }

        private void buttonSetConformityUnChecked_Click(object sender, EventArgs e)
        {
            this.SetNodeConformityStatus(this.treeViewItems.SelectedNode, OrderConformityStatusEnum.UNCHECKED, string.Empty);
        }

        /// <summary>
        /// Only item and order nodes can change status; operation nodes and a null selection are
        /// ignored.
        /// </summary>
        private void SetNodeConformityStatus(TreeNode node, OrderConformityStatusEnum conformityStatus, string rejectionReasonId)
        {
            if (((node != null) && (node.Tag != null)) && (node.Tag is OrderOperationItemView))
            {
                this.SetOperationItemConformityStatus(node, conformityStatus, rejectionReasonId);
            }
            else if (((node != null) && (node.Tag != null)) && (node.Tag is Torvozo.CRMApplication.Order))
            {
                this.SetOrderConformityStatus(node, conformityStatus, rejectionReasonId);
            }
        }

        /// <summary>
        /// Saves the item's new status through the order, redraws the item and its report, then
        /// derives the order status from item counts under the root. Rules in order: all items
        /// checked gives CHECKED, no invalid and no blocked gives UNCHECKED, any blocked gives
        /// BLOCKED ahead of invalid, otherwise INVALID. Example: one checked, one blocked and one
        /// invalid item give BLOCKED.
        /// </summary>
        private void SetOperationItemConformityStatus(TreeNode node, OrderConformityStatusEnum conformityStatus, string rejectionReasonId)
        {
            OrderOperationItemView tag = (OrderOperationItemView) node.Tag;
            this.Order.UpdateOperationItem(tag, conformityStatus, rejectionReasonId);
            TreeNode orderNode = this.treeViewItems.Nodes[0];
            Torvozo.CRMApplication.Order order = (Torvozo.CRMApplication.Order) orderNode.Tag;
            this.RefreshNode(node);
            this.RefreshCheckingReport(node);
            int invalidCount = this.GetTicketConformityStatusCount(orderNode, OrderConformityStatusEnum.INVALID);
            int blockedCount = this.GetTicketConformityStatusCount(orderNode, OrderConformityStatusEnum.BLOCKED);
            int checkedCount = this.GetTicketConformityStatusCount(orderNode, OrderConformityStatusEnum.CHECKED);
            // Only items reachable from the root are counted, so items under an operation that was
            // left unattached play no part.
            if (checkedCount == this.GetTicketCount(orderNode))
            {
                order.ConformityStatus = OrderConformityStatusEnum.CHECKED;
            }
            else if ((invalidCount == 0) && (blockedCount == 0))
            {
                order.ConformityStatus = OrderConformityStatusEnum.UNCHECKED;
            }
            else if (blockedCount > 0)
            {
                order.ConformityStatus = OrderConformityStatusEnum.BLOCKED;
            }
            else if (invalidCount > 0)
            {
                order.ConformityStatus = OrderConformityStatusEnum.INVALID;
            }
            this.RefreshNode(orderNode);
        }

        /// <summary>
        /// INVALID is set on the order alone, together with its reason, leaving items untouched.
        /// Any other status is pushed down the whole tree from the root with every rejection reason
        /// cleared, so marking the order checked also checks every item.
        /// </summary>
        private void SetOrderConformityStatus(TreeNode node, OrderConformityStatusEnum conformityStatus, string rejectionReasonId)
        {
            TreeNode orderNode = this.treeViewItems.Nodes[0];
            if (conformityStatus == OrderConformityStatusEnum.INVALID)
            {
                this.Order.ConformityStatus = conformityStatus;
                this.Order.RejectionReasonId = rejectionReasonId;
                this.RefreshNode(node);
            }
            else
            {
                this.SetTreeConformityStatus(conformityStatus, string.Empty, orderNode);
            }
            this.RefreshCheckingReport(node);
        }

        /// <summary>
        /// Applies the status to the order and to every item beneath the node; operation nodes are
        /// only walked through, as they hold no status of their own.
        /// </summary>
        private void SetTreeConformityStatus(OrderConformityStatusEnum status, string rejectionReason, TreeNode node)
        {
            if ((node.Tag != null) && (node.Tag is OrderOperationItemView))
            {
                OrderOperationItemView tag = (OrderOperationItemView) node.Tag;
                this.Order.UpdateOperationItem(tag, status, rejectionReason);
                this.RefreshNode(node);
            }
            else if ((node.Tag != null) && (node.Tag is Torvozo.CRMApplication.Order))
            {
                Torvozo.CRMApplication.Order tag = (Torvozo.CRMApplication.Order) node.Tag;
                tag.ConformityStatus = status;
                tag.RejectionReasonId = rejectionReason;
                this.RefreshNode(node);
            }
            foreach (TreeNode childNode in node.Nodes)
            {
                this.SetTreeConformityStatus(status, rejectionReason, childNode);
            }
        }

        /// <summary>
        /// Counts items with the given status below the node, recursing only through operation
        /// nodes, so items under nested sub-operations are counted too.
        /// </summary>
        private int GetTicketConformityStatusCount(TreeNode node, OrderConformityStatusEnum status)
        {
            int count = 0;
            foreach (TreeNode childNode in node.Nodes)
            {
                if (childNode.Tag is OrderOperationView)
                {
                    count += this.GetTicketConformityStatusCount(childNode, status);
                }
                else if (childNode.Tag is OrderOperationItemView)
                {
                    OrderOperationItemView tag = (OrderOperationItemView) childNode.Tag;
                    if (tag.ConformityStatus == status)
                    {
                        count++;
                    }
                }
            }
            return count;
        }

        /// <summary>
        /// Same traversal as the status count, but counts every item whatever its status.
        /// </summary>
        private int GetTicketCount(TreeNode node)
        {
            int count = 0;
            foreach (TreeNode childNode in node.Nodes)
            {
                if (childNode.Tag is OrderOperationView)
                {
                    count += this.GetTicketCount(childNode);
                }
                else if (childNode.Tag is OrderOperationItemView)
                {
                    count++;
                }
            }
            return count;
        }

        /// <summary>
        /// The hidden and disabled masks are reapplied each time the control becomes visible.
        /// </summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            if (base.Visible)
            {
                this.UpdatePropertyContext();
            }
        }

        /// <summary>
        /// Visibility of each listed control is set both ways from the hidden mask, whereas comment
        /// and delivery mode are only ever disabled here and never re-enabled.
        /// </summary>
        private void UpdatePropertyContext()
        {
            this.textBoxExternalRef.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.ExternalRef);
            this.massEditionLabelExternalRef.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.ExternalRef);
            this.oneToOneRelationSource.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.Source);
            this.massEditionLabelSource.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.Source);
            this.dateTimePickerOrderDate.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.OrderDate);
            this.massEditionLabelOrderDate.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.OrderDate);
            this.panelDeliveryDate.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.DeliveryDate);
            this.panelDeliveryContact.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.DeliveryContactAndAddress);
            this.panelAddress.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.DeliveryContactAndAddress);
            this.panelTown.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.DeliveryContactAndAddress);
            this.oneToOneRelationB2BCustomer.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.B2BCustomer);
            this.massEditionLabelB2BCustomer.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.B2BCustomer);
            this.massEditionLabelRejectionReason.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.RejectionReason);
            this.oneToOneRelationRejectionReason.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.RejectionReason);
            this.oneToOneRelationLocation.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.Location);
            this.LabelLocation.Visible = this.IsVisibleAllowed(AvailableProperties4OrderWindow.Location);
            if (!this.IsEnabledAllowed(AvailableProperties4OrderWindow.Comment))
            {
                this.textBoxComment.Enabled = false;
                this.massEditionLabelComment.Enabled = false;
            }
            if (!this.IsEnabledAllowed(AvailableProperties4OrderWindow.DeliveryMode))
            {
                this.oneToOneRelationDeliveryMode.Enabled = false;
                this.massEditionLabelDeliveryMode.Enabled = false;
            }
        }

        /// <summary>
        /// The base class's label and control pairing is applied only when the property is neither
        /// hidden nor disabled.
        /// </summary>
        private void SetLabelControls(MassEditionLabel label, Control control, AvailableProperties4OrderWindow property)
        {
            if (this.IsEnabledAllowed(property) && this.IsVisibleAllowed(property))
            {
                base.SetLabelControls(label, control);
            }
        }

        /// <summary>
        /// Disabling always happens, but enabling happens only when the property is not in the
        /// disabled mask; e.g. passing true for a disabled property leaves the control as it was.
        /// </summary>
        private void SetEnabled(AvailableProperties4OrderWindow property, Control control, bool visible)
        {
            if (!visible || this.IsEnabledAllowed(property))
            {
                control.Enabled = visible;
            }
        }

        /// <summary>
        /// Hiding always happens, but showing happens only when the property is not in the hidden
        /// mask.
        /// </summary>
        private void SetVisible(AvailableProperties4OrderWindow property, Control control, bool visible)
        {
            if (!visible || this.IsVisibleAllowed(property))
            {
                control.Visible = visible;
            }
        }

        /// <summary>
        /// A property counts as hidden only when all of its flag bits are present in
        /// _hiddenProperties; for a combined flag, one matching bit is not enough.
        /// </summary>
        private bool IsVisibleAllowed(AvailableProperties4OrderWindow property) => 
            (this._hiddenProperties & property) != property;

        private bool IsEnabledAllowed(AvailableProperties4OrderWindow property) => 
            (this._disabledProperties & property) != property;

        /// <summary>
        /// Reduces to enabled &amp;&amp; IsEnabledAllowed(property): false whenever enabled is
        /// false.
        /// </summary>
        private bool IsControlEnabled(bool enabled, AvailableProperties4OrderWindow property) => 
            (!enabled || this.IsEnabledAllowed(property)) && enabled;

        /// <summary>
        /// Reloads the B2B customer choices for the current order. _b2bCustomers maps each customer
        /// Id to its relation entry, and a repeated Id keeps the last entry, so selecting the first
        /// customer through that map may pick a later duplicate.
        /// </summary>
        private void UpdateB2BCustomerList()
        {
            List<OneToOneRelationStruct> items = new List<OneToOneRelationStruct>();
            ShortView[] listItem = OrderServiceManager.MyInstance.GetListItem(this._login, Torvozo.CRMApplication.Order.OrderToOrderView(this.Order), OrderDataListEnum.B2BCUSTOMER_LIST);
            this._b2bCustomers.Clear();
            if (listItem != null)
            {
                foreach (ShortView customer in listItem)
                {
                    OneToOneRelationStruct customerRelation = new OneToOneRelationStruct(customer, customer.StringRepresentation);
                    items.Add(customerRelation);
                    this._b2bCustomers[customer.Id] = customerRelation;
                }
            }
            this.oneToOneRelationB2BCustomer.FillValuesList(items.ToArray());
            if (items.Count > 0)
            {
                this.oneToOneRelationB2BCustomer.SelectedObject = this._b2bCustomers[((ShortView) items[0].RelatedObject).Id];
            }
            else if (!_firstPresentation && this.Order != null)
            {
                // FillValuesList empties the list without SelectedObjectChanged: a customer without
                // company leaves the order none.
                this.Order.B2BCustomerId = null;
            }
        }

        /// <summary>
        /// Resize and layout both recompute the mandatory-field panel of the sending control.
        /// </summary>
        private void panelIdentification1_Resize(object sender, EventArgs e)
        {
            PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control) sender);
        }

        private void panelIdentification1_Layout(object sender, LayoutEventArgs e)
        {
            PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control) sender);
        }

        /// <summary>
        /// Delivery panels can be enabled only in DELIVERY mode while the delivery-mode selector is
        /// itself enabled, and the contact panel also needs _modifyDeliveryContactIsAllowed.
        /// Location can be enabled only in COLLECT mode. Visibility follows the mode alone, and the
        /// contact panel also needs a DeliveryContactId. Masked properties are never turned on.
        /// </summary>
        private void UpdateContextDeliveryMode()
        {
            bool isDelivery = (this.Order != null) && (this.Order.DeliveryMode == OrderDeliveryModeEnum.DELIVERY);
            bool visible = isDelivery && this.oneToOneRelationDeliveryMode.Enabled;
            this.SetEnabled(AvailableProperties4OrderWindow.DeliveryContactAndAddress, this.panelDeliveryContact, visible && this._modifyDeliveryContactIsAllowed);
            this.SetEnabled(AvailableProperties4OrderWindow.DeliveryContactAndAddress, this.panelAddress, visible);
            this.SetEnabled(AvailableProperties4OrderWindow.DeliveryContactAndAddress, this.panelTown, visible);
            bool enabled = (this.Order != null) && (this.Order.DeliveryMode == OrderDeliveryModeEnum.COLLECT);
            this.SetEnabled(AvailableProperties4OrderWindow.Location, this.oneToOneRelationLocation, enabled);
            // isDelivery is false when Order is null, so short-circuit evaluation keeps
            // DeliveryContactId from being read without an order.
            this.SetVisible(AvailableProperties4OrderWindow.DeliveryContactAndAddress, this.panelDeliveryContact, isDelivery && !string.IsNullOrEmpty(this.Order.DeliveryContactId));
            this.SetVisible(AvailableProperties4OrderWindow.DeliveryContactAndAddress, this.panelAddress, isDelivery);
            this.SetVisible(AvailableProperties4OrderWindow.DeliveryContactAndAddress, this.panelTown, isDelivery);
        }

        /// <summary>
        /// Enabling or disabling the delivery-mode selector changes which delivery panels may be
        /// enabled, so the whole context is recomputed.
        /// </summary>
        private void oneToOneRelationDeliveryMode_EnabledChanged(object sender, EventArgs e)
        {
            this.UpdateContextDeliveryMode();
        }

        /// <summary>
        /// Edits the selected node's customer under a wait cursor, then redraws the node and
        /// reloads its report so the edits show.
        /// </summary>
        private void buttonEditB2CCustomer_Click(object sender, EventArgs e)
        {
            string nodeB2CCustomerId = this.GetNodeB2CCustomerId(this.treeViewItems.SelectedNode);
            if ((this.Order != null) && !string.IsNullOrEmpty(nodeB2CCustomerId))
            {
                Cursor cursor = base.Cursor;
                base.Cursor = Cursors.WaitCursor;
                this.EditB2CCustomer(nodeB2CCustomerId);
                this.RefreshNode(this.treeViewItems.SelectedNode);
                this.RefreshCheckingReport(this.treeViewItems.SelectedNode);
                base.Cursor = cursor;
            }
        }

        /// <summary>
        /// Runs after the tree is built and after each report load, so the buttons follow the
        /// current selection.
        /// </summary>
        private void UpdateOperationsContext()
        {
            this.buttonEditB2CCustomer.Enabled = !string.IsNullOrEmpty(this.GetNodeB2CCustomerId(this.treeViewItems.SelectedNode));
            this.buttonSetConformity.Enabled = this.IsButtonSetConformityEnabled();
            this.buttonSetConformityChecked.Enabled = this.IsButtonSetConformityCheckedEnabled();
            this.buttonSetConformityUnChecked.Enabled = this.IsButtonSetConformityUncheckedEnabled();
            this.buttonSetConformityInvalid.Enabled = this.IsButtonSetConformityInvalidEnabled();
            this.buttonSetConformityBlocked.Enabled = this.IsButtonSetConformityBlockedEnabled();
        }

        /// <summary>
        /// Blocked is offered for item nodes only, whatever their current status.
        /// </summary>
        private bool IsButtonSetConformityBlockedEnabled()
        {
            TreeNode selectedNode = this.treeViewItems.SelectedNode;
            return ((((selectedNode != null) && (selectedNode.Tag != null)) && (selectedNode.Tag is OrderOperationItemView)) && true);
        }

        /// <summary>
        /// Invalid is offered for item nodes only, whatever their current status.
        /// </summary>
        private bool IsButtonSetConformityInvalidEnabled()
        {
            TreeNode selectedNode = this.treeViewItems.SelectedNode;
            return ((((selectedNode != null) && (selectedNode.Tag != null)) && (selectedNode.Tag is OrderOperationItemView)) && true);
        }

        /// <summary>
        /// Checked is offered for an item that is not already checked, or for the order node when
        /// the ConformityStatus property is hidden and the order is not already checked.
        /// </summary>
        private bool IsButtonSetConformityCheckedEnabled()
        {
            TreeNode selectedNode = this.treeViewItems.SelectedNode;
            if ((selectedNode != null) && (selectedNode.Tag != null))
            {
                if (selectedNode.Tag is OrderOperationItemView)
                {
                    return (this.GetNodeConformityStatus(selectedNode) != OrderConformityStatusEnum.CHECKED);
                }
                if ((selectedNode.Tag is Torvozo.CRMApplication.Order) && !this.IsVisibleAllowed(AvailableProperties4OrderWindow.ConformityStatus))
                {
                    return (this.GetNodeConformityStatus(selectedNode) != OrderConformityStatusEnum.CHECKED);
                }
            }
            return false;
        }

        /// <summary>
        /// Mirrors the checked rule: offered when the item or order is not already unchecked.
        /// </summary>
        private bool IsButtonSetConformityUncheckedEnabled()
        {
            TreeNode selectedNode = this.treeViewItems.SelectedNode;
            if ((selectedNode != null) && (selectedNode.Tag != null))
            {
                if (selectedNode.Tag is OrderOperationItemView)
                {
                    return (this.GetNodeConformityStatus(selectedNode) != OrderConformityStatusEnum.UNCHECKED);
                }
                if ((selectedNode.Tag is Torvozo.CRMApplication.Order) && !this.IsVisibleAllowed(AvailableProperties4OrderWindow.ConformityStatus))
                {
                    return (this.GetNodeConformityStatus(selectedNode) != OrderConformityStatusEnum.UNCHECKED);
                }
            }
            return false;
        }

        /// <summary>
        /// The drop-down conformity button uses the same node rule as checked and unchecked,
        /// without looking at the current status.
        /// </summary>
        private bool IsButtonSetConformityEnabled()
        {
            TreeNode selectedNode = this.treeViewItems.SelectedNode;
            if ((selectedNode != null) && (selectedNode.Tag != null))
            {
                if (selectedNode.Tag is OrderOperationItemView)
                {
                    return true;
                }
                if ((selectedNode.Tag is Torvozo.CRMApplication.Order) && !this.IsVisibleAllowed(AvailableProperties4OrderWindow.ConformityStatus))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Callers pass the selected node; returns the item's or the order's status and defaults to
        /// UNCHECKED for a null node or Tag.
        /// </summary>
        private OrderConformityStatusEnum GetNodeConformityStatus(TreeNode node)
        {
            if ((node != null) && (node.Tag != null))
            {
                if (this.treeViewItems.SelectedNode.Tag is OrderOperationItemView)
                {
                    return ((OrderOperationItemView) node.Tag).ConformityStatus;
                }
                if (node.Tag is Torvozo.CRMApplication.Order)
                {
                    return ((Torvozo.CRMApplication.Order) node.Tag).ConformityStatus;
                }
            }
            return OrderConformityStatusEnum.UNCHECKED;
        }

        /// <summary>
        /// Keeps the splitter at the same share of the panel width: position = width / factor, with
        /// 1.5 until the user has moved it. Example: width 900 gives 600 by default; after a drag
        /// to 300 at width 900 the factor is 3, so a resize to 1200 gives 400.
        /// </summary>
        private void panelProductList_SizeChanged(object sender, EventArgs e)
        {
            if (this._proportionFactor == 0.0)
            {
                this.splitterGrid.SplitPosition = Convert.ToInt32(this.panelProductList.Width / 1.5);
            }
            else
            {
                this.splitterGrid.SplitPosition = Convert.ToInt32(this.panelProductList.Width / this._proportionFactor);
            }
        }

        /// <summary>
        /// Stores width divided by position as the factor; a position of 0 is skipped so the factor
        /// stays finite.
        /// </summary>
        private void splitterGrid_SplitterMoved(object sender, SplitterEventArgs e)
        {
            if (this.splitterGrid.SplitPosition != 0)
            {
                this._proportionFactor = ((double) this.panelProductList.Width) / ((double) this.splitterGrid.SplitPosition);
            }
        }
    }
}
