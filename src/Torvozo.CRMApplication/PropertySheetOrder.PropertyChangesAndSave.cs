/*
 * Keeps the order sheet's controls in step with the bound Order, sets the localized texts of its
 * labels, and copies edited values onto the bound orders before saving them. Order_PropertyChanged
 * receives one property name at a time and refreshes only the matching control. Id values are
 * looked up in in-memory dictionaries, while customer and delivery-contact ids are fetched from
 * B2CCustomerServiceManager and kept in small per-control caches of recent selections.
 * LoadMessages also stores the three status texts that the Status case displays, so it must have
 * run before a status can show text. SaveBoundObjects copies a field only when its control is
 * enabled, then saves each bound order.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.Services;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Internationalization;
using Torvozo.Helpers;
using TorvoZo.Resources;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Control which allow to edit and create orders.
    /// </summary>
    // Access Level : Internal
	internal partial class PropertySheetOrder : Torvozo.Application.PropertySheetControl
    {
        #region EventHandlers
        /// <summary>
        /// Event when order changed.
        /// </summary>
        // Access Level : Private
        private void Order_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // With no order bound there is nothing to display, so every notification is ignored.
            if (Order == null)
            {
                return;
            }

            // Cases match the property name string exactly, so a name not listed here changes no
            // control.
            switch (e.PropertyName)
            {
                // Every plain text property follows the same rule: a null value is shown as
                // String.Empty, so the box never keeps text from an earlier value.
                case "Address1":
                    if (Order.Address1 != null)
                    {
                        textBoxAddress1.Text = Order.Address1;
                    }
                    else
                    {
                        textBoxAddress1.Text = String.Empty;
                    }
                    break;
                case "Address2":
                    if (Order.Address2 != null)
                    {
                        textBoxAddress2.Text = Order.Address2;
                    }
                    else
                    {
                        textBoxAddress2.Text = String.Empty;
                    }
                    break;
                case "Address3":
                    if (Order.Address3 != null)
                    {
                        textBoxAddress3.Text = Order.Address3;
                    }
                    else
                    {
                        textBoxAddress3.Text = String.Empty;
                    }
                    break;
                case "Address4":
                    if (Order.Address4 != null)
                    {
                        textBoxAddress4.Text = Order.Address4;
                    }
                    else
                    {
                        textBoxAddress4.Text = String.Empty;
                    }
                    break;
                case "B2BCustomerId":
                    // The null test runs before ContainsKey, so the dictionary is never queried
                    // with a null key. An id that is absent from _b2bCustomers clears the
                    // selection rather than failing on the indexer.
                    if ((Order.B2BCustomerId != null) && _b2bCustomers.ContainsKey(Order.B2BCustomerId))
                    {
                        oneToOneRelationB2BCustomer.SelectedObject = _b2bCustomers[Order.B2BCustomerId];
                    }
                    else
                    {
                        oneToOneRelationB2BCustomer.SelectedObject = null;
                    }
                    break;
                case "B2CCustomerId":
                    // The short view is fetched from the service on every change rather than from
                    // the local cache. A null view or an empty Id takes the else branch and clears
                    // the selection.
                    ShortView b2cCustomer = CRMServices.B2CCustomerServiceManager.MyInstance.GetShortView(_login, Order.B2CCustomerId);
                    if ((b2cCustomer != null) && !String.IsNullOrEmpty(b2cCustomer.Id))
                    {                        
                        // An entry is evicted only when the id is new and the cache already holds
                        // more than _cMaxSelectedItemsInOneToOne entries. For example, with a
                        // limit of 5 and 6 entries, one is removed and the new one added, so the
                        // count settles at limit + 1.
                        if (!_selectedB2CCustomers.ContainsKey(b2cCustomer.Id) && _selectedB2CCustomers.Count > _cMaxSelectedItemsInOneToOne)
                        {
                            string first = null;
                            // The entry removed is the first non-empty key the enumeration yields.
                            // If every key were empty, nothing would be removed and the cache
                            // would grow by one.
                            foreach (string keyId in _selectedB2CCustomers.Keys)
                            {
                                if (!String.IsNullOrEmpty(keyId))
                                {
                                    first = keyId;
                                    break;
                                }
                            }
                            if (!String.IsNullOrEmpty(first))
                            {
                                _selectedB2CCustomers.Remove(first);
                            }
                        }

                        // Indexer assignment replaces an existing entry with the same id, so
                        // picking the same customer again never adds a duplicate to the list.
                        _selectedB2CCustomers[b2cCustomer.Id] = new OneToOneRelationStruct(b2cCustomer, b2cCustomer.StringRepresentation);
                        // The handler is detached while the list is refilled and an item selected,
                        // so these programmatic changes do not invoke
                        // oneToOneB2CCustomer_SelectedObjectChanged. It is attached again right
                        // after.
                        oneToOneB2CCustomer.SelectedObjectChanged -= oneToOneB2CCustomer_SelectedObjectChanged;
                        // The dictionary values are copied into an array because FillValuesList
                        // takes an array of OneToOneRelationStruct.
                        OneToOneRelationStruct[] b2cCustomers = new OneToOneRelationStruct[_selectedB2CCustomers.Values.Count];
                        _selectedB2CCustomers.Values.CopyTo(b2cCustomers, 0);
                        oneToOneB2CCustomer.FillValuesList(b2cCustomers);
                        // The selection is the value stored under this id, which the refill has
                        // just placed in the list.
                        oneToOneB2CCustomer.SelectedObject = _selectedB2CCustomers[b2cCustomer.Id];
                        oneToOneB2CCustomer.SelectedObjectChanged += oneToOneB2CCustomer_SelectedObjectChanged;
                    }
                    else
                    {
                        // The selection is cleared only when something is selected, so an already
                        // empty control is not assigned again.
                        if (oneToOneB2CCustomer.SelectedObject != null)
                        {
                            oneToOneB2CCustomer.SelectedObject = null;
                        }
                    }                    
                    // Both calls run on every B2CCustomerId change, including when the lookup
                    // failed and the selection was cleared.
                    UpdateB2BCustomerList();

                    SetMandatoriesDataFilled();
                    break;
                case "Comment":
                    if (Order.Comment != null)
                    {
                        textBoxComment.Text = Order.Comment;
                    }
                    else
                    {
                        textBoxComment.Text = String.Empty;
                    }
                    break;
                case "ConformityStatus":
                    // Only the root node of treeViewItems is refreshed, and only if the tree has
                    // one.
                    if (treeViewItems.Nodes.Count > 0)
                    {
                        RefreshNode(treeViewItems.Nodes[0]);
                    }
                    break;
                case "CountryId":
                    // Uses the same lookup rule as the B2B customer case: a null or unknown id
                    // clears the selection. The location, rejection reason and source cases below
                    // follow the same rule.
                    if ((Order.CountryId != null) && _countries.ContainsKey(Order.CountryId))
                    {
                        oneToOneRelationCountry.SelectedObject = _countries[Order.CountryId];
                    }
                    else
                    {
                        oneToOneRelationCountry.SelectedObject = null;
                    }
                    break;
                case "DeliveryDate":
                    DateTime deliveryDate = Order.DeliveryDate;
                    // The picker's Value setter throws if the date lies outside its MinDate to
                    // MaxDate range, so the order's date must fit that range.
                    dateTimePickerDeliveryDate.Value = deliveryDate;
                    break;
                case "DeliveryDateUnknown":
                    bool deliveryDateUnknown = Order.DeliveryDateUnknown;
                    checkBoxDeliveryDateUnknown.Checked = deliveryDateUnknown;
                    break;
                case "ExternalReference":
                    if (Order.ExternalReference != null)
                    {
                        textBoxExternalRef.Text = Order.ExternalReference;
                    }
                    else
                    {
                        textBoxExternalRef.Text = String.Empty;
                    }
                    break;
                case "InternalReference":
                    if (Order.InternalReference != null)
                    {
                        textBoxOrderId.Text = Order.InternalReference;
                    }
                    else
                    {
                        textBoxOrderId.Text = String.Empty;
                    }
                    break;
                case "IssuingDate":
                    DateTime issuingDate = Order.IssuingDate;
                    // The issuing date is shown as text through DateTime.ToString(), which uses
                    // the current culture's default date and time pattern, not a picker.
                    textBoxIssuingDate.Text = issuingDate.ToString();
                    break;
                case "LocationId":
                    if ((Order.LocationId != null) && _locations.ContainsKey(Order.LocationId))
                    {
                        oneToOneRelationLocation.SelectedObject = _locations[Order.LocationId];
                    }
                    else
                    {
                        oneToOneRelationLocation.SelectedObject = null;
                    }
                    break;
                case "OrderDate":
                    DateTime orderDate = Order.OrderDate;
                    dateTimePickerOrderDate.Value = orderDate;
                    break;
                case "RegistrationDate":
                    DateTime registrationDate = Order.RegistrationDate;
                    // Shown as formatted text, like the issuing date.
                    textBoxRegistrationDate.Text = registrationDate.ToString();
                    break;
                case "RejectionReasonId":
                    if ((Order.RejectionReasonId != null) && _rejectionReasons.ContainsKey(Order.RejectionReasonId))
                    {
                        oneToOneRelationRejectionReason.SelectedObject = _rejectionReasons[Order.RejectionReasonId];
                    }
                    else
                    {
                        oneToOneRelationRejectionReason.SelectedObject = null;
                    }
                    break;
                case "SourceId":
                    if ((Order.SourceId != null) && _sources.ContainsKey(Order.SourceId))
                    {
                        oneToOneRelationSource.SelectedObject = _sources[Order.SourceId];
                    }
                    else
                    {
                        oneToOneRelationSource.SelectedObject = null;
                    }
                    break;
                case "DeliveryMode":
                    // The enum value's name from ToString() is the key into _deliveryModes. This
                    // case has no ContainsKey test, so the dictionary must hold a key for every
                    // mode the order can have. UpdateContextDeliveryMode runs only after the
                    // selection has been set.
                    oneToOneRelationDeliveryMode.SelectedObject = _deliveryModes[Order.DeliveryMode.ToString()];
                    UpdateContextDeliveryMode();
                    break;
                case "DeliveryContactId":
                    // Delivery contact ids are resolved through B2CCustomerServiceManager, the
                    // same service used for the B2C customer. The same capped cache pattern
                    // applies, using _selectedDeliveryContacts.
                    ShortView deliveryContactView = CRMServices.B2CCustomerServiceManager.MyInstance.GetShortView(_login, Order.DeliveryContactId);
                    if ((deliveryContactView != null) && !String.IsNullOrEmpty(deliveryContactView.Id))
                    {
                        // Eviction rule is the same as for B2C customers: a new id is added only
                        // after one entry is removed once the count exceeds
                        // _cMaxSelectedItemsInOneToOne.
                        if (!_selectedDeliveryContacts.ContainsKey(deliveryContactView.Id) && _selectedDeliveryContacts.Count > _cMaxSelectedItemsInOneToOne)
                        {
                            string first = null;
                            foreach (string keyId in _selectedDeliveryContacts.Keys)
                            {
                                if (!String.IsNullOrEmpty(keyId))
                                {
                                    first = keyId;
                                    break;
                                }
                            }
                            if (!String.IsNullOrEmpty(first))
                            {
                                _selectedDeliveryContacts.Remove(first);
                            }
                        }

                        _selectedDeliveryContacts[deliveryContactView.Id] = new OneToOneRelationStruct(deliveryContactView, deliveryContactView.StringRepresentation);
                        // Detaching oneToOneRelationDeliveryContact_SelectedObjectChanged keeps
                        // the refill and selection below from invoking it.
                        oneToOneRelationDeliveryContact.SelectedObjectChanged -= oneToOneRelationDeliveryContact_SelectedObjectChanged;
                        OneToOneRelationStruct[] selectedDeliverContacts = new OneToOneRelationStruct[_selectedDeliveryContacts.Values.Count];
                        _selectedDeliveryContacts.Values.CopyTo(selectedDeliverContacts, 0);
                        oneToOneRelationDeliveryContact.FillValuesList(selectedDeliverContacts);
                        oneToOneRelationDeliveryContact.SelectedObject = _selectedDeliveryContacts[deliveryContactView.Id];
                        oneToOneRelationDeliveryContact.SelectedObjectChanged += oneToOneRelationDeliveryContact_SelectedObjectChanged;
                    }
                    else
                    {
                        if (oneToOneRelationDeliveryContact.SelectedObject != null)
                        {
                            oneToOneRelationDeliveryContact.SelectedObject = null;
                        }
                    }  
                    // Unlike the B2CCustomerId case, no follow-up list or mandatory-field update
                    // runs here.
                    break;
                case "Status":
                    OrderStatusEnum status = Order.Status;
                    // Each status is shown with the localized text cached by LoadMessages. Any
                    // status other than these three blanks the field.
                    switch (status)
                    {
                        case OrderStatusEnum.Pending:
                            textBoxStatus.Text = _statusPendingMessage;
                            break;
                        case OrderStatusEnum.Closed:
                            textBoxStatus.Text = _statusClosedMessage;
                            break;
                        case OrderStatusEnum.Archived:
                            textBoxStatus.Text = _statusArchivedMessage;
                            break;
                        default:
                            textBoxStatus.Text = String.Empty;
                            break;
                    }
                    break;
                case "TotalAmount":
                    decimal someAmount = Order.TotalAmount;
                    // The amount is formatted in the currency returned by GetMainCurrency. A null
                    // result from Format is shown as empty text.
                    string amountFormated = CRMServices.CurrencyServiceManager.MyInstance.Format(someAmount, CRMServices.CurrencyServiceManager.MyInstance.GetMainCurrency());
                    if (amountFormated == null)
                    {
                        amountFormated = String.Empty;
                    }
                    labelAmountWithTaxValue.Text = amountFormated;
                    break;
                case "Town":
                    if (Order.Town != null)
                    {
                        textBoxTown.Text = Order.Town;
                    }
                    else
                    {
                        textBoxTown.Text = String.Empty;
                    }
                    break;
                case "Voucher":
                    if (Order.Voucher != null)
                    {
                        textBoxVoucher.Text = Order.Voucher;
                    }
                    else
                    {
                        textBoxVoucher.Text = String.Empty;
                    }
                    break;
                case "ZipCode":
                    if (Order.ZipCode != null)
                    {
                        textBoxZipCode.Text = Order.ZipCode;
                    }
                    else
                    {
                        textBoxZipCode.Text = String.Empty;
                    }
                    break;
            }
        }

        #endregion

        #region methods

        // LoadMessages method
        private void LoadMessages()
        {
            // Tab pages, group boxes and the delivery-date check box take the message as it is.
            tabPageFeatures.Text = FindMessage(LocalizationEnum.Features);
            tabPageOperations.Text = FindMessage(LocalizationEnum.Operations);

            groupBoxIdentification.Text = FindMessage(LocalizationEnum.Identification);
            groupBoxOrderStatus.Text = FindMessage(LocalizationEnum.OrderStatus);
            groupBoxOrderDelivery.Text = FindMessage(LocalizationEnum.OrderDelivery);

            // Most labels pass the message and an empty second argument to the
            // LocalizedText.StringConcatenationColon format. The label text is therefore whatever
            // that resource builds around the message, with nothing in the second slot.
            massEditionLabelB2CCustomer.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.B2CCustomer), string.Empty);
            massEditionLabelB2BCustomer.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.B2BCustomer), string.Empty);
            massEditionLabelVoucher.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Voucher), string.Empty);
            massEditionLabelOrderId.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.OrderId), string.Empty);
            massEditionLabelExternalRef.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.ExternalRef), string.Empty);
            massEditionLabelSource.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.OrderSource), string.Empty);
            massEditionLabelOrderDate.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.OrderDate), string.Empty);
            massEditionLabelRegistrationDate.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.RegistrationDate), string.Empty);
            massEditionLabelStatus.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Status), string.Empty);
            massEditionLabelComment.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Comment), string.Empty);
            massEditionLabelRejectionReason.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.ReasonRejection), string.Empty);
            massEditionLabelIssuingDate.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.IssuingDate), string.Empty);
            massEditionLabelDeliveryMode.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.DeliveryMode), string.Empty);
            massEditionLabelDeliveryDate.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.DeliveryDate), string.Empty);
            // The check box gets the bare message, without the colon format used for the labels.
            checkBoxDeliveryDateUnknown.Text = FindMessage(LocalizationEnum.DeliveryDateUnknown);
            LabelLocation.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Location), string.Empty);
            massEditionLabelDeliveryContact.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Contact), string.Empty);

            massEditionLabelAddress.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.HomeAddress), string.Empty);
            massEditionLabelZipCode.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.ZipCode), string.Empty);
            massEditionLabelTown.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Town), string.Empty);
            massEditionLabelCountry.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Country), string.Empty);

            // Button tooltips also use the bare messages.
            buttonEditOperations.ToolTipText = FindMessage(LocalizationEnum.ButtonEditOperationsToolTipText);
            buttonEditB2CCustomer.ToolTipText = FindMessage(LocalizationEnum.ButtonEditB2CCustomerToolTipText);
            buttonSetConformity.ToolTipText = FindMessage(LocalizationEnum.ButtonSetConformityToolTipText);
            buttonSetConformityUnChecked.ToolTipText = FindMessage(LocalizationEnum.ButtonSetConformityUnCheckedToolTipText);
            buttonSetConformityChecked.ToolTipText = FindMessage(LocalizationEnum.ButtonSetConformityCheckedToolTipText);
            buttonSetConformityBlocked.ToolTipText = FindMessage(LocalizationEnum.ButtonSetConformityBlockedToolTipText);            

            labelAmountTaxFree.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.AmountTaxFree), string.Empty);
            labelAmountWithTax.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.AmountWithTax), string.Empty);
            labelTaxAmount.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.TaxAmount), string.Empty);


            // These texts are stored in fields rather than on controls because
            // Order_PropertyChanged reads them in its Status case. Until this method runs they are
            // unset, and a status change would show no text.
            _statusPendingMessage = FindMessage(LocalizationEnum.StatusPending);
            _statusClosedMessage = FindMessage(LocalizationEnum.StatusClosed);
            _statusArchivedMessage = FindMessage(LocalizationEnum.StatusArchived);
        }

        // SaveBoundObjects method
        public override void SaveBoundObjects()
        {
            // Order holds the values being edited. Without it there is nothing to copy, and no
            // bound order is saved.
            if (Order == null)
            {
                return;
            }
            // Copies happen only when the working object is an Order and at least one bound object
            // exists. In any other case nothing is copied or saved.
            if ((WorkingObject is Order) && (boundObjects.Count > 0))
            {
                // The foreach casts each bound object to Order. An element of any other type would
                // throw InvalidCastException.
                foreach (Order boundOrder in boundObjects)
                {
                    // A control's Enabled state decides whether its field is copied. A disabled
                    // control leaves the bound order's current value untouched.
                    if (textBoxAddress1.Enabled)
                    {
                        boundOrder.Address1 = Order.Address1;
                    }

                    if (textBoxAddress2.Enabled)
                    {
                        boundOrder.Address2 = Order.Address2;
                    }

                    if (textBoxAddress3.Enabled)
                    {
                        boundOrder.Address3 = Order.Address3;
                    }

                    if (textBoxAddress4.Enabled)
                    {
                        boundOrder.Address4 = Order.Address4;
                    }

                    if (oneToOneRelationB2BCustomer.Enabled)
                    {
                        boundOrder.B2BCustomerId = Order.B2BCustomerId;
                    }

                    if (oneToOneB2CCustomer.Enabled)
                    {
                        boundOrder.B2CCustomerId = Order.B2CCustomerId;
                    }

                    if (textBoxComment.Enabled)
                    {
                        boundOrder.Comment = Order.Comment;
                    }

                    if (oneToOneRelationCountry.Enabled)
                    {
                        boundOrder.CountryId = Order.CountryId;
                    }

                    // The delivery date needs both the picker and the "unknown" check box enabled.
                    // The flag below needs only its check box, so a disabled check box blocks the
                    // date even when the picker is enabled.
                    if (dateTimePickerDeliveryDate.Enabled && checkBoxDeliveryDateUnknown.Enabled)
                    {
                        boundOrder.DeliveryDate = Order.DeliveryDate;
                    }

                    if (checkBoxDeliveryDateUnknown.Enabled)
                    {
                        boundOrder.DeliveryDateUnknown = Order.DeliveryDateUnknown;
                    }

                    if (textBoxExternalRef.Enabled)
                    {
                        boundOrder.ExternalReference = Order.ExternalReference;
                    }

                    if (oneToOneRelationDeliveryMode.Enabled)
                    {
                        boundOrder.DeliveryMode = Order.DeliveryMode;
                    }

                    // The issuing date, registration date and status are copied from Order's
                    // properties, not parsed back from the text shown in their boxes.
                    if (textBoxIssuingDate.Enabled)
                    {
                        boundOrder.IssuingDate = Order.IssuingDate;
                    }

                    if (oneToOneRelationLocation.Enabled)
                    {
                        boundOrder.LocationId = Order.LocationId;
                    }

                    if (dateTimePickerOrderDate.Enabled)
                    {
                        boundOrder.OrderDate = Order.OrderDate;
                    }

                    if (textBoxRegistrationDate.Enabled)
                    {
                        boundOrder.RegistrationDate = Order.RegistrationDate;
                    }

                    if (oneToOneRelationRejectionReason.Enabled)
                    {
                        boundOrder.RejectionReasonId = Order.RejectionReasonId;
                    }

                    if (oneToOneRelationSource.Enabled)
                    {
                        boundOrder.SourceId = Order.SourceId;
                    }

                    if (textBoxStatus.Enabled)
                    {
                        boundOrder.Status = Order.Status;
                    }

                    if (textBoxTown.Enabled)
                    {
                        boundOrder.Town = Order.Town;
                    }

                    if (textBoxVoucher.Enabled)
                    {
                        boundOrder.Voucher = Order.Voucher;
                    }

                    if (textBoxZipCode.Enabled)
                    {
                        boundOrder.ZipCode = Order.ZipCode;
                    }

                    if (oneToOneRelationDeliveryContact.Enabled)
                    {
                        boundOrder.DeliveryContactId = Order.DeliveryContactId;
                    }

                    // Each order is saved right after its own fields are copied. An exception from
                    // one Save ends the loop, so later orders are neither updated nor saved.
                    boundOrder.Save();
                }

                // Disabling the B2C customer controls after the save means a later call no longer
                // copies B2CCustomerId, because that copy checks oneToOneB2CCustomer.Enabled.
                massEditionLabelB2CCustomer.Enabled = false;
                oneToOneB2CCustomer.Enabled = false;
            }
        }
        #endregion
    }
}
