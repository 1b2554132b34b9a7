/*
 * Binds an order to this property sheet and copies each control edit back into that order.
 * BindProperties picks the working order. In modify mode it is the single bound order; otherwise
 * it is the result of cloning the first bound object. It then works out rights flags from the
 * order service and attaches or detaches on-screen input pads. Those flags
 * (_modifyOperationsRight, _modifyB2cCustomerIsAllowed, _conformityChangeRight, _checkingRight)
 * are read later by SetMandatoriesDataFilled and the Load handler. Most input handlers write one
 * control value into Order; the relation-picker handlers also do nothing while _firstPresentation
 * is true. Editing a customer opens a secondary window, then re-raises Order_PropertyChanged and
 * refreshes any matching tree nodes.
 */
using TorvoZo.Windows.Forms;
using Torvozo.CRMServices;
using System;
using System.Windows.Forms;
using Torvozo.Services;
using Torvozo.Application;
using Torvozo.PresentationLayer;
using System.Collections.Generic;
using Torvozo.Application.Reporting;
using System.ComponentModel;
using ObjectPadWindowManager = Torvozo.Application.ObjectPadWindowManager;

namespace Torvozo.CRMApplication
{
    internal partial class PropertySheetOrder : Torvozo.Application.PropertySheetControl
    {
        /// <summary>
        /// Sets up the working order, the rights flags, the input pads and the enabled or visible
        /// state of a few fields. All later handlers depend on the Order and flags it leaves
        /// behind.
        /// </summary>
        protected override void BindProperties()
        {
            // Binding happens only while no Order is the working object. Once WorkingObject holds
            // an Order, later calls do nothing, so current edits and computed rights are kept.
            if (WorkingObject == null || !(WorkingObject is Order))
            {
                // Exactly one bound object means an existing order is being modified. With any
                // other count, the first bound object is cloned and treated as a new order.
                if (boundObjects.Count == 1) // modify
                {
                    WorkingObject = (IStorableObject)boundObjects[0];
                    // A missing ValidationView counts as granted for the operations right:
                    // IsRightEnabled gets a default of true here.
                    _modifyOperationsRight = IsRightEnabled(OrderServiceManager.MyInstance.GetOrderRight(_login,
                        Order.OrderToOrderView((Order)WorkingObject),
                        OrderFunctionEnum.Operations),
                        true);
                    // Write access to the features gates both customer flags below. A null view
                    // counts as allowed, the same default IsRightEnabled would give.
                    ValidationView view = OrderServiceManager.MyInstance.GetOrderRight(_login, Order.OrderToOrderView((Order)WorkingObject), OrderFunctionEnum.FeaturesWrite);
                    OrderView orderView = Order.OrderToOrderView((Order)WorkingObject);
                    // The B2C customer stays editable only while the order has none. For example,
                    // an order whose B2CCustomerId is already filled gets false, so the picker is
                    // locked even with full rights.
                    _modifyB2cCustomerIsAllowed = !_isReadOnly && _modifyOperationsRight && (view == null || view.Value) && orderView != null && string.IsNullOrEmpty(orderView.B2CCustomerId);
                    // Same rule as the B2C customer, applied to the delivery contact.
                    _modifyDeliveryContactIsAllowed = !_isReadOnly && _modifyOperationsRight && (view == null || view.Value) && orderView != null && string.IsNullOrEmpty(orderView.DeliveryContactId);
                    // Conformity management defaults to denied when the service returns no view,
                    // unlike the operations right.
                    _conformityChangeRight = IsRightEnabled(OrderServiceManager.MyInstance.GetOrderRight(_login,
                        Order.OrderToOrderView((Order)WorkingObject),
                        OrderFunctionEnum.ConformityManage),
                        false);
                    // Checking also defaults to denied. It drives the splitter grid here and the
                    // browser panel in SetMandatoriesDataFilled.
                    _checkingRight = IsRightEnabled(OrderServiceManager.MyInstance.GetOrderRight(_login,
                        Order.OrderToOrderView((Order)WorkingObject),
                        OrderFunctionEnum.Checking),
                        false);
                    splitterGrid.Visible = _checkingRight;
                }
                else // new
                {
                    // The working object is the result of Clone on the first bound object, not
                    // that object itself.
                    Order key = (Order)boundObjects[0];
                    WorkingObject = (IStorableObject)key.Clone();
                    // A new order never allows customer or delivery-contact editing, so both
                    // pickers are disabled at the end of this method.
                    _modifyB2cCustomerIsAllowed = false;
                    _modifyDeliveryContactIsAllowed = false;
                }
                // Order is the typed view of WorkingObject; every handler below reads and writes
                // through it.
                this.Order = (Order)this.WorkingObject;
                ValidationView touchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
                // A null touch-screen right counts as enabled. In that case every listed control
                // gets a pad: date pickers get the date pad, text boxes get the keyboard pad, and
                // relation pickers call Add with no pad argument.
                if (touchScreenRight == null || touchScreenRight.Value)
                {
                    dateTimePickerDeliveryDate.Add(PresentationLayerHelper.PadDateTime);
                    dateTimePickerOrderDate.Add(PresentationLayerHelper.PadDateTime);
                    oneToOneRelationB2BCustomer.Add();
                    oneToOneRelationCountry.Add();
                    oneToOneRelationLocation.Add();
                    oneToOneRelationRejectionReason.Add();
                    oneToOneRelationSource.Add();
                    textBoxAddress1.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxAddress2.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxAddress3.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxAddress4.Add(PresentationLayerHelper.PadKeyboard);
                    oneToOneB2CCustomer.Add();
                    textBoxComment.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxExternalRef.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxIssuingDate.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxOrderId.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxRegistrationDate.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxStatus.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxTown.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxVoucher.Add(PresentationLayerHelper.PadKeyboard);
                    textBoxZipCode.Add(PresentationLayerHelper.PadKeyboard);
                    oneToOneRelationDeliveryContact.Add();
                    oneToOneRelationDeliveryMode.Add();
                    reportViewer.Add();
                    // The tree-view pad is created once with CustomLocation set and then reused on
                    // later binds.
                    if (_padTreeView == null)
                    {
                        _padTreeView = new TreeViewPad();
                        _padTreeView.CustomLocation = true;
                    }
                    treeViewItems.Add(_padTreeView);
                }
                else
                {
                    // Without the touch-screen right, the same controls that get pads in the other
                    // branch are detached instead.
                    dateTimePickerDeliveryDate.Remove();
                    dateTimePickerOrderDate.Remove();
                    oneToOneRelationB2BCustomer.Remove();
                    oneToOneRelationCountry.Remove();
                    oneToOneRelationLocation.Remove();
                    oneToOneRelationRejectionReason.Remove();
                    oneToOneRelationSource.Remove();
                    textBoxAddress1.Remove();
                    textBoxAddress2.Remove();
                    textBoxAddress3.Remove();
                    textBoxAddress4.Remove();
                    oneToOneB2CCustomer.Remove();
                    textBoxComment.Remove();
                    textBoxExternalRef.Remove();
                    textBoxIssuingDate.Remove();
                    textBoxOrderId.Remove();
                    textBoxRegistrationDate.Remove();
                    textBoxStatus.Remove();
                    textBoxTown.Remove();
                    textBoxVoucher.Remove();
                    textBoxZipCode.Remove();
                    oneToOneRelationDeliveryContact.Remove();
                    oneToOneRelationDeliveryMode.Remove();
                    reportViewer.Remove();
                    treeViewItems.Remove();
                }
                // The B2C customer fields follow the computed flag. The B2B customer and voucher
                // fields are always disabled here, whatever the rights.
                massEditionLabelB2CCustomer.Enabled = _modifyB2cCustomerIsAllowed;
                oneToOneB2CCustomer.Enabled = _modifyB2cCustomerIsAllowed;
                massEditionLabelB2BCustomer.Enabled = false;
                oneToOneRelationB2BCustomer.Enabled = false;
                massEditionLabelVoucher.Enabled = false;
                textBoxVoucher.Enabled = false;
                if (Order != null)
                {
                    // The issuing date is hidden for captured orders and shown for validated or
                    // processed ones. Any other status leaves its visibility as it was.
                    switch (Order.Status)
                    {
                        case OrderStatusEnum.Captured:
                            massEditionLabelIssuingDate.Visible = false;
                            textBoxIssuingDate.Visible = false;
                            break;
                        case OrderStatusEnum.Validated:
                        case OrderStatusEnum.Processed:
                            massEditionLabelIssuingDate.Visible = true;
                            textBoxIssuingDate.Visible = true;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Turns a service right into a bool. A null view means the service gave no decision, so
        /// the caller's default is used. For example, the operations right falls back to true and
        /// conformity falls back to false.
        /// </summary>
        private bool IsRightEnabled(ValidationView validationView, bool defaultValue)
        {
            if (validationView == null)
            {
                return defaultValue;
            }
            else
            {
                return validationView.Value;
            }
        }

        /// <summary>
        /// This sheet is always shown as a modal dialog.
        /// </summary>
        public override bool ShowAsModalDialog
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// Reports _isReadOnly, the same flag that blocks customer and delivery-contact editing in
        /// BindProperties.
        /// </summary>
        public override bool IsReadOnly
        {
            get
            {
                return _isReadOnly;
            }
        }

        /// <summary>
        /// The mandatory data counts as filled only when the B2C picker holds a relation struct.
        /// Editing operations then needs both that and the operations right.
        /// </summary>
        private void SetMandatoriesDataFilled()
        {
            bool isMandatoryDataFilled = oneToOneB2CCustomer.SelectedObject is OneToOneRelationStruct;
            buttonEditOperations.Enabled = _modifyOperationsRight ? isMandatoryDataFilled : false;
            SetMandatoryDataFilled(isMandatoryDataFilled);
            // The generic conformity button is always hidden. The specific conformity buttons and
            // their separator appear only with the conformity-management right.
            buttonSetConformity.Visible = false;
            buttonSetConformityChecked.Visible = _conformityChangeRight;
            buttonSetConformityUnChecked.Visible = _conformityChangeRight;
            buttonSetConformityInvalid.Visible = _conformityChangeRight;
            toolStripConformitySeparator.Visible = _conformityChangeRight;
            buttonSetConformityBlocked.Visible = _conformityChangeRight;
            // The browser panel follows the checking right, like the splitter grid in
            // BindProperties.
            panelBrowser.Visible = _checkingRight;
        }

        /// <summary>
        /// On the first display of an order, the tab depends on whether the customer may still be
        /// chosen. If it may, the features tab opens with focus on the customer picker; otherwise
        /// the operations tab opens.
        /// </summary>
        private void PropertySheetOrder_Load(object sender, EventArgs e)
        {
            if (Order != null && _firstPresentation)
            {
                if (_modifyB2cCustomerIsAllowed)
                {
                    tabControl.SelectedTab = tabPageFeatures;
                    oneToOneB2CCustomer.Select();
                    oneToOneB2CCustomer.Focus();
                }
                else
                {
                    tabControl.SelectedTab = tabPageOperations;
                }
            }

            // On any later load where operations are not loaded, they are reloaded and the
            // customer picker is locked. buttonEditOperations_Click clears the loaded flag before
            // closing, so the next load lands here.
            if (!_firstPresentation && !_orderOperationsAreLoaded)
            {
                UpdateOrderOperations();
                massEditionLabelB2CCustomer.Enabled = false;
                oneToOneB2CCustomer.Enabled = false;
            }
            // Clearing this flag ends the first presentation. From then on the relation-picker
            // handlers start writing selections into Order.
            _firstPresentation = false;
        }

        /// <summary>
        /// Lets the user pick a B2C customer in a secondary window.
        /// </summary>
        private void oneToOneB2CCustomer_BrowseButtonClicked(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Cursor oldCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            using (ObjectPadWindowManager manager = new B2CCustomerObjectPadWindowManager(_login, false))
            {
                PresentationLayerHelper.OnSecondaryWindowRequired(this.FindForm(), new SecondaryWindowEventArgs(manager));
                // Only an OK result with exactly one selected id changes the order. A cancel, no
                // selection or several selections leave B2CCustomerId as it was.
                if (manager.DialogResult == DialogResult.OK && manager.SelectedIds != null && manager.SelectedIds.Length == 1)
                {
                    Order.B2CCustomerId = (string)manager.SelectedIds[0];
                }
            }
            // The cursor saved before the window opened is put back afterwards.
            this.Cursor = oldCursor;
        }

        private void oneToOneB2CCustomer_EditButtonClicked(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Cursor oldCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            EditB2CCustomer(Order.B2CCustomerId);
            this.Cursor = oldCursor;
        }

        /// <summary>
        /// Opens the full B2C customer sheet for the given id, then refreshes every place on this
        /// sheet that shows that customer. A null or empty id, or no order, does nothing.
        /// </summary>
        private void EditB2CCustomer(string id)
        {
            if (Order != null && !string.IsNullOrEmpty(id))
            {
                Cursor oldCursor = this.Cursor;
                this.Cursor = Cursors.WaitCursor;
                // If the service returns no full view, no window opens and nothing is refreshed.
                B2CCustomerView b2CCustomerView = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(_login, id);
                if (b2CCustomerView != null)
                {
                    // The default cursor is shown while the user works in the customer window, and
                    // the wait cursor is set again for the refresh that follows.
                    this.Cursor = Cursors.Default;
                    using (B2CCustomerPropertySheetWindowManager manager = new B2CCustomerPropertySheetWindowManager(_login, b2CCustomerView, false, false))
                    {
                        PresentationLayerHelper.OnSecondaryWindowRequired(this.FindForm(), new SecondaryWindowEventArgs(manager));
                    }
                    this.Cursor = Cursors.WaitCursor;
                    // The two checks are separate, not else-if, because the same customer can be
                    // both the B2C customer and the delivery contact, and both displays then need
                    // refreshing.
                    if (id == Order.B2CCustomerId)
                    {
                        Order_PropertyChanged(Order, new PropertyChangedEventArgs("B2CCustomerId"));
                    }
                    if (id == Order.DeliveryContactId)
                    {
                        Order_PropertyChanged(Order, new PropertyChangedEventArgs("DeliveryContactId"));
                    }
                    // Tree nodes whose customer id matches the edited one are refreshed so their
                    // text reflects the edits.
                    foreach (TreeNode treeNode in _flatNodes)
                    {
                        if (GetNodeB2CCustomerId(treeNode) == id)
                        {
                            RefreshNode(treeNode);
                        }
                    }
                }
                // Callers also save and restore the cursor. The restore here returns to the
                // caller's wait cursor, and the caller then restores the original.
                this.Cursor = oldCursor;
            }
        }

        /// <summary>
        /// Keeps B2CCustomerId in line with the picker. A struct wrapping a ShortView sets the id,
        /// but only when it differs; anything else clears it, and a null id is not set again.
        /// </summary>
        private void oneToOneB2CCustomer_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (oneToOneB2CCustomer.SelectedObject is OneToOneRelationStruct)
            {
                OneToOneRelationStruct selectedObject = (OneToOneRelationStruct)oneToOneB2CCustomer.SelectedObject;
                if (selectedObject.RelatedObject is ShortView)
                {
                    ShortView shortView = (ShortView)selectedObject.RelatedObject;
                    if (Order.B2CCustomerId != shortView.Id)
                    {
                        Order.B2CCustomerId = shortView.Id;
                    }
                }
                else
                {
                    if (Order.B2CCustomerId != null) { Order.B2CCustomerId = null; }
                }
            }
            else
            {
                if (Order.B2CCustomerId != null) { Order.B2CCustomerId = null; }
            }
            // The B2B customer list and the mandatory-data state both depend on the B2C customer,
            // so they are refreshed after every change.
            UpdateB2BCustomerList();
            SetMandatoriesDataFilled();
        }
        /// <summary>
        /// Reuses EditB2CCustomer, because delivery contacts are B2C customers.
        /// </summary>
        private void oneToOneRelationDeliveryContact_EditButtonClicked(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Cursor oldCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            EditB2CCustomer(Order.DeliveryContactId);
            this.Cursor = oldCursor;
        }

        /// <summary>
        /// Same single-selection rule as the B2C browse handler, written to DeliveryContactId.
        /// </summary>
        private void oneToOneRelationDeliveryContact_BrowseButtonClicked(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Cursor oldCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            using (ObjectPadWindowManager manager = new B2CCustomerObjectPadWindowManager(_login, false))
            {
                PresentationLayerHelper.OnSecondaryWindowRequired(this.FindForm(), new SecondaryWindowEventArgs(manager));
                if (manager.DialogResult == DialogResult.OK && manager.SelectedIds != null && manager.SelectedIds.Length == 1)
                {
                    Order.DeliveryContactId = (string)manager.SelectedIds[0];
                }
            }
            this.Cursor = oldCursor;
        }

        /// <summary>
        /// Same mapping as the B2C picker: a struct wrapping a ShortView sets the id, anything else
        /// clears it. No list refresh or mandatory-data update follows.
        /// </summary>
        private void oneToOneRelationDeliveryContact_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (oneToOneRelationDeliveryContact.SelectedObject is OneToOneRelationStruct)
            {
                OneToOneRelationStruct selectedObject = (OneToOneRelationStruct)oneToOneRelationDeliveryContact.SelectedObject;
                if (selectedObject.RelatedObject is ShortView)
                {
                    ShortView shortView = (ShortView)selectedObject.RelatedObject;
                    if (Order.DeliveryContactId != shortView.Id)
                    {
                        Order.DeliveryContactId = shortView.Id;
                    }
                }
                else
                {
                    if (Order.DeliveryContactId != null) { Order.DeliveryContactId = null; }
                }
            }
            else
            {
                if (Order.DeliveryContactId != null) { Order.DeliveryContactId = null; }
            }
        }

        /// <summary>
        /// Skipped while the order is absent or on first display. A non-null selection is cast to a
        /// relation struct wrapping a ShortView, and its Id becomes B2BCustomerId; null clears it.
        /// </summary>
        private void oneToOneRelationB2BCustomer_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Order == null || _firstPresentation) { return; }
            if (oneToOneRelationB2BCustomer.SelectedObject != null)
            {
                Order.B2BCustomerId = ((ShortView)((OneToOneRelationStruct)oneToOneRelationB2BCustomer.SelectedObject).RelatedObject).Id;
            }
            else
            {
                Order.B2BCustomerId = null;
            }
        }

        /// <summary>
        /// The voucher text is copied as typed, including an empty string.
        /// </summary>
        private void textBoxVoucher_TextChanged(object sender, EventArgs e)
        {
            if (Order != null)
            {
                Order.Voucher = textBoxVoucher.Text;
            }
        }

        /// <summary>
        /// The text is compared with the status enum names. For example, "Validated" sets
        /// Validated, while text matching no listed name leaves the status unchanged.
        /// </summary>
        private void textBoxStatus_TextChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            if (textBoxStatus.Text == OrderStatusEnum.Captured.ToString())
            {
                Order.Status = OrderStatusEnum.Captured;
            }
            else if (textBoxStatus.Text == OrderStatusEnum.Validated.ToString())
            {
                Order.Status = OrderStatusEnum.Validated;
            }
            else if (textBoxStatus.Text == OrderStatusEnum.Processed.ToString())
            {
                Order.Status = OrderStatusEnum.Processed;
            }
        }

        /// <summary>
        /// The text is parsed with the current culture. Unparsable text, such as a half-typed date,
        /// leaves RegistrationDate at its last valid value.
        /// </summary>
        private void textBoxRegistrationDate_TextChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            DateTime result = new DateTime();
            if (DateTime.TryParse(textBoxRegistrationDate.Text, out result))
            {
                Order.RegistrationDate = result;
            }
        }

        /// <summary>
        /// Same parse rule as the registration date, applied to IssuingDate.
        /// </summary>
        private void textBoxIssuingDate_TextChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            DateTime result = new DateTime();
            if (DateTime.TryParse(textBoxIssuingDate.Text, out result))
            {
                Order.IssuingDate = result;
            }
        }

        /// <summary>
        /// The picker value is copied as-is, time part included.
        /// </summary>
        private void dateTimePickerOrderDate_ValueChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Order.OrderDate = dateTimePickerOrderDate.Value;
        }

        private void textBoxExternalReference_TextChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Order.ExternalReference = textBoxExternalRef.Text;
        }

        private void textBoxComment_TextChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Order.Comment = textBoxComment.Text;
        }

        /// <summary>
        /// Same selection-to-id rule as the B2B customer picker, for the source.
        /// </summary>
        private void oneToOneRelationSource_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Order == null || _firstPresentation) { return; }
            if (oneToOneRelationSource.SelectedObject != null)
            {
                Order.SourceId = ((ShortView)((OneToOneRelationStruct)oneToOneRelationSource.SelectedObject).RelatedObject).Id;
            }
            else
            {
                Order.SourceId = null;
            }
        }

        /// <summary>
        /// Same selection-to-id rule, for the rejection reason.
        /// </summary>
        private void oneToOneRelationRejectionReason_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Order == null || _firstPresentation) { return; }
            if (oneToOneRelationRejectionReason.SelectedObject != null)
            {
                Order.RejectionReasonId = ((ShortView)((OneToOneRelationStruct)oneToOneRelationRejectionReason.SelectedObject).RelatedObject).Id;
            }
            else
            {
                Order.RejectionReasonId = null;
            }
        }

        /// <summary>
        /// Stores the flag, then sets the date picker. It is always disabled when the date is
        /// unknown; otherwise it follows the checkbox's own Enabled state, so disabling the
        /// checkbox also disables the picker.
        /// </summary>
        private void checkBoxDeliveryDateUnknown_CheckedChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Order.DeliveryDateUnknown = checkBoxDeliveryDateUnknown.Checked;
            if (Order.DeliveryDateUnknown)
            {
                dateTimePickerDeliveryDate.Enabled = false;
            }
            else
            {
                dateTimePickerDeliveryDate.Enabled = checkBoxDeliveryDateUnknown.Enabled;
            }
        }

        /// <summary>
        /// Reruns the checked logic so the date picker follows whenever the checkbox is enabled or
        /// disabled.
        /// </summary>
        private void checkBoxDeliveryDateUnknown_EnabledChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            checkBoxDeliveryDateUnknown_CheckedChanged(sender, e);
        }

        /// <summary>
        /// Writes the picker value even while the date is marked unknown; the flag is kept
        /// separately.
        /// </summary>
        private void dateTimePickerDeliveryDate_ValueChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Order.DeliveryDate = dateTimePickerDeliveryDate.Value;
        }

        /// <summary>
        /// Same selection-to-id rule, for the location.
        /// </summary>
        private void oneToOneRelationLocation_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Order == null || _firstPresentation) { return; }
            if (oneToOneRelationLocation.SelectedObject != null)
            {
                Order.LocationId = ((ShortView)((OneToOneRelationStruct)oneToOneRelationLocation.SelectedObject).RelatedObject).Id;
            }
            else
            {
                Order.LocationId = null;
            }
        }

        /// <summary>
        /// The delivery mode is stored as an enum, not an id. No selection gives NotInitialized.
        /// </summary>
        private void oneToOneRelationDeliveryMode_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Order == null || _firstPresentation) { return; }
            if (oneToOneRelationDeliveryMode.SelectedObject == null)
            {
                Order.DeliveryMode = OrderDeliveryModeEnum.NotInitialized;
            }
            else
            {
                // The ShortView Id is parsed as a delivery-mode enum name. If the parse fails,
                // NotInitialized is used, so unknown ids never raise an error.
                string sOrderDeliveryMode = ((ShortView)((OneToOneRelationStruct)oneToOneRelationDeliveryMode.SelectedObject).RelatedObject).Id;
                OrderDeliveryModeEnum orderDeliveryMode;
                if (!Torvozo.Helpers.EnumHelper.EnumTryParse(sOrderDeliveryMode, out orderDeliveryMode))
                {
                    orderDeliveryMode = OrderDeliveryModeEnum.NotInitialized;
                }
                Order.DeliveryMode = orderDeliveryMode;
            }
        }

        /// <summary>
        /// The address, zip code and town handlers copy their text unchanged, empty strings
        /// included.
        /// </summary>
        private void textBoxAddress1_TextChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Order.Address1 = textBoxAddress1.Text;
        }

        private void textBoxAddress2_TextChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Order.Address2 = textBoxAddress2.Text;
        }

        private void textBoxAddress3_TextChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Order.Address3 = textBoxAddress3.Text;
        }

        private void textBoxAddress4_TextChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Order.Address4 = textBoxAddress4.Text;
        }

        private void textBoxZipCode_TextChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Order.ZipCode = textBoxZipCode.Text;
        }

        private void textBoxTown_TextChanged(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            Order.Town = textBoxTown.Text;
        }

        /// <summary>
        /// Same selection-to-id rule, for the country.
        /// </summary>
        private void oneToOneRelationCountry_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Order == null || _firstPresentation) { return; }
            if (oneToOneRelationCountry.SelectedObject != null)
            {
                Order.CountryId = ((ShortView)((OneToOneRelationStruct)oneToOneRelationCountry.SelectedObject).RelatedObject).Id;
            }
            else
            {
                Order.CountryId = null;
            }
        }

        /// <summary>
        /// Saves the bound objects before asking the service to set the order as captured, so the
        /// service sees the current edits.
        /// </summary>
        private void buttonEditOperations_Click(object sender, EventArgs e)
        {
            if (Order == null) { return; }
            SaveBoundObjects();
            ValidationView validationView = OrderServiceManager.MyInstance.SetCapturedOrder(_login,
                Order.OrderToOrderView(Order)
                );
            // A refused validation is shown through the secondary window's own manager when this
            // sheet is hosted in one, and through _windowManagerOwner otherwise.
            if (validationView != null && !validationView.Value)
            {
                IWindowManager manager = _windowManagerOwner;
                Form form = this.FindForm();
                if (form is SecondaryWindowForm)
                {
                    manager = ((SecondaryWindowForm)form).Manager;
                }
                Torvozo.Application.HelperClass.ShowValidationViewMessage(manager, validationView);
            }
            // This form and its owner are both closed with OK, whether or not validation
            // succeeded.
            this.ParentForm.DialogResult = DialogResult.OK;
            ParentForm.Close();
            ParentForm.Owner.DialogResult = DialogResult.OK;
            ParentForm.Owner.Close();
            // Marks operations as not loaded, so the next Load reloads them and locks the customer
            // picker.
            _orderOperationsAreLoaded = false;
        }
    }
}
