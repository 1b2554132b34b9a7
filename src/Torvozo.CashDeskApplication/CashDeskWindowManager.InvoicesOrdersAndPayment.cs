/*
 * Drives the cash desk window manager's invoicing, order closing, payment and status-panel work as
 * part of one partial class that shares its private fields. An invoice is produced in stages: a
 * delivery mode is chosen, the addressee is captured or validated, an email address may be
 * captured, and then either HelperClass handles the invoice or a PDF is exported and handed to
 * MailTo. Closing orders also runs in stages. LoadCloseOrders fills the _ordersToClose and
 * _orderPaymentsToClose queues, ValidateCloseOrders asks the user to confirm, and
 * StartFirstCloseOrder loads the queued entries one by one. PaymentProcess opens a payments window
 * and ends the transaction when that window returns OK. The update methods refresh the
 * information-panel fields and raise PropertyChanged so the bound view redraws.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.ConfiguratorApplication;
using Torvozo.CRMApplication;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.CrystalReportControls;
using TorvoZo.Windows.Forms.GridControls;
using DialogResult = System.Windows.Forms.DialogResult;
using EMailView = Torvozo.CashDeskServices.EMailView;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// A class to provide application-specific window management functionality for the application.
    /// </summary>
    /// <remarks>
    /// This component is used together with the <see cref="Torvozo.PresentationLayer"/> to provide user interface for 
    /// the application.
    /// </remarks>
    internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
    {
        #region private utility methods

        /// <summary>
        /// Invoice the given transaction using the given invoice report
        /// </summary>
        /// <param name="invoiceReport">The invoice report view</param>
        /// <param name="transaction">The transaction view</param>
        /// <param name="withOrderEMail">Indicates if it's a sale record invoice with order email or not</param>
        private void DoSingleInvoiceOfTransaction(InvoiceReportView invoiceReport, TransactionView transaction, bool withOrderEMail)
        {
            // Does nothing when no report is given or its production mode is Nothing, so no cursor
            // change or dialog happens in that case.
            if ((invoiceReport != null) && (invoiceReport.ProductionMode != InvoiceProductionModeEnum.Nothing))
            {
                // The cursor on entry is kept here so the finally block can put it back after
                // every early return or exception.
                Cursor currentCursor = Cursor;
                try
                {
                    Cursor = Cursors.WaitCursor;

                    // Capture the addressee if required
                    AttributeView[] attributeView = null;
                    string attributeValue = string.Empty;
                    // The user picks how the invoice is delivered. Choosing Nothing cancels the
                    // whole invoice before any addressee or email is asked for.
                    HelperClass.InvoiceDeliveryModeEnum invoiceDeliveryMode = HelperClass.SelectInvoiceDeliveryMode(this, invoiceReport);
                    if (invoiceDeliveryMode == HelperClass.InvoiceDeliveryModeEnum.Nothing)
                    {
                        return;
                    }

                    // The addressee is looked up from the transaction's B2C customers only when no
                    // B2B customer is set. For a B2B transaction, attributeView stays null and
                    // attributeValue stays empty until the validation step below.
                    if (invoiceReport.AddresseeCapture && (string.IsNullOrEmpty(transaction.B2BCustomerId)))
                    {

                        // If the transaction is on B2C
                        ListAttributeTypeView list = B2CCustomerServiceManager.MyInstance.GetTransactionB2CCustomers(_currentContext.Login, _currentContext.Shift, transaction);
                        // A null or empty customer list leaves the addressee unset, and the
                        // validation step below then decides whether the input window is needed.
                        if ((list != null) && (list.List != null) && (list.List.Length != 0))
                        {
                            // With exactly one customer, that customer becomes the addressee and
                            // no selection window is shown.
                            if (list.List.Length == 1)
                            {
                                attributeView = new[] { new AttributeView(string.Empty, string.Empty, list.Id, list.List[0], 0) };
                                attributeValue = list.List[0].Id;
                            }
                            else
                            {
                                // Differenciate the quotes (over all orders creator are the same) that just order to have all the creators
                                // ids mixed in the customers quote like a customers that are proxies or a family
                                if (string.IsNullOrEmpty(transaction.OrderId))
                                {
                                    // Several customers on a transaction that has no order are
                                    // offered in a list. The manager, the list data and the window
                                    // manager are all disposed when this block ends, whatever the
                                    // outcome.
                                    using (IListDataControlManager manager = HelperClass.GetListAttributeTypeViewControlManager(list))
                                    {
                                        using (ControlListData data = new ControlListData(manager))
                                        {
                                            using (InvoiceAddresseeWindowManager invoiceAddresseeWindowManager = new InvoiceAddresseeWindowManager(_currentContext.Login, _currentContext.Shift, transaction, invoiceReport, string.Empty, false))
                                            {
                                                // The header is the localized selection caption
                                                // followed by a colon, and the big secondary-window
                                                // size gives room for a long customer list.
                                                invoiceAddresseeWindowManager.ControlHeader = FindMessage(LocalizationEnum.HeaderSelection) + LocalizedText.Colon;
                                                invoiceAddresseeWindowManager.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
                                                // The default cursor is shown while the modal
                                                // selection window is open, and the wait cursor is
                                                // restored once it closes.
                                                Cursor = Cursors.Default;
                                                OnSecondaryWindowRequired(new SecondaryWindowEventArgs(invoiceAddresseeWindowManager, data));
                                                Cursor = Cursors.WaitCursor;
                                                // Any result other than OK aborts the invoice
                                                // without producing anything.
                                                if (invoiceAddresseeWindowManager.DialogResult == DialogResult.OK)
                                                {
                                                    // manager.Value holds the row picked in the list
                                                    // control. It is cast to ListItem and copied into a
                                                    // ListItemView for the attribute.
                                                    ListItem listItem = (ListItem)manager.Value;
                                                    ListItemView listItemView = null;
                                                    if (listItem != null)
                                                    {
                                                        listItemView = new ListItemView(listItem.Id, listItem.Name);
                                                    }
                                                    // This attribute carries the list id, as in the
                                                    // single-customer case above.
                                                    // attributeValue is null when nothing was selected.
                                                    attributeView = new[] { new AttributeView(string.Empty, string.Empty, list.Id, listItemView, 0) };
                                                    attributeValue = listItemView != null ? listItemView.Id : null;
                                                }
                                                else
                                                {
                                                    return;
                                                }
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    // For order (and payment) print warning for family and proxies
                                    OrderView order = OrderServiceManager.MyInstance.GetOrder(_currentContext.Login, transaction.OrderId);
                                    // When the transaction belongs to an order, the addressee is
                                    // the order's own B2C customer rather than a user choice. If
                                    // the order or that customer can't be found, attributeView
                                    // stays null.
                                    if ((order != null) && (!string.IsNullOrEmpty(order.B2CCustomerId)))
                                    {
                                        B2CCustomerView b2CCustomer = B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, order.B2CCustomerId);
                                        if (b2CCustomer != null)
                                        {
                                            attributeView = new[] { new AttributeView(string.Empty, string.Empty, b2CCustomer.Id, b2CCustomer, 0) };
                                            attributeValue = b2CCustomer.Id;
                                        }
                                    }
                                }
                            }
                        }
                    }

                    // Get the validation and display the addressee attribute input window if required
                    if (invoiceReport.AddresseeCapture)
                    {
                        // The service checks the captured attribute value against the report's
                        // rules. A null result or a true Value means no input window is needed.
                        ValidationView validation = TransactionServiceManager.MyInstance.ValidateInvoiceAttribute(_currentContext.Login, _currentContext.Shift, transaction, attributeValue, invoiceReport);
                        if ((validation != null) && (!validation.Value))
                        {
                            // This window opens already filled with attributeValue, and its final
                            // flag differs from the selection window above. Only an OK result
                            // replaces attributeView with the attributes entered there.
                            using (InvoiceAddresseeWindowManager secondaryWindowManager = new InvoiceAddresseeWindowManager(_currentContext.Login, _currentContext.Shift, transaction, invoiceReport, attributeValue, true))
                            {
                                OnSecondaryWindowRequired(new SecondaryWindowEventArgs(secondaryWindowManager));
                                if (secondaryWindowManager.DialogResult == DialogResult.OK)
                                {
                                    attributeView = secondaryWindowManager.Attributes;
                                }
                                else
                                {
                                    // A cancelled addressee input stops the invoice entirely.
                                    return;
                                }
                            }
                        }
                    }

                    // Capture the email if the collect mode is the email and email not specified
                    string email = null;
                    // For email delivery without the order email, the address is asked for now. An
                    // empty or null answer cancels the invoice.
                    if ((invoiceDeliveryMode == HelperClass.InvoiceDeliveryModeEnum.Email) && (!withOrderEMail))
                    {
                        email = HelperClass.CaptureEmail(this, _currentContext, transaction, attributeValue, invoiceReport);
                        if (string.IsNullOrEmpty(email))
                        {
                            return;
                        }
                    }

                    // Email delivery with the order email skips HandleInvoice. Instead the report
                    // is exported to a temporary PDF that MailTo attaches, and nothing happens if
                    // the service returns no report.
                    if ((invoiceDeliveryMode == HelperClass.InvoiceDeliveryModeEnum.Email) && (withOrderEMail))
                    {
                        // Deal here with the specific case of the email message that needs to contain the order number in the subject, 
                        // needing the creation of the pdf file to attach in a temporary directory - orderNumber.pdf
                        ReportDocument report = TransactionServiceManager.MyInstance.GetInvoiceReport(_currentContext.Login, _currentContext.Shift, transaction, attributeView, invoiceReport);

                        if (report != null)
                        {
                            string fileName = string.Empty;
                            // For an order id containing "##", the file name is the text after the
                            // last '#'. For example, "ORD##1234" gives "1234" and so "1234.pdf".
                            if (!string.IsNullOrEmpty(transaction.OrderId) && (transaction.OrderId.Contains("##"))) 
                            {
                                fileName = transaction.OrderId.Substring(transaction.OrderId.LastIndexOf('#') + 1);
                            }
                            else // Printing in the case of a sale => transaction.OrderId= null => Generating a Guid (to avoid conflicts where multiple printing are launched in same time)
                            {
                                // Without such an order id, a new Guid keeps concurrent exports
                                // from choosing the same name.
                                fileName = Guid.NewGuid().ToString();
                            }

                            fileName += ".pdf";

                            // The name is placed in the user's temp folder, and
                            // HelperClass.GetUniqueFilePath is given the combined path before the
                            // export writes to it.
                            string attachmentName = HelperClass.GetUniqueFilePath(System.IO.Path.Combine(System.IO.Path.GetTempPath(), fileName));

                            // export to pdf
                            report.ExportToDisk(ExportFormatType.PortableDocFormat, attachmentName);

                            // Mail it with the pdf as attachment
                            EMailConfigurationView configuration =
                                EMailServiceManager.MyInstance.GetEMailConfiguration();

                            // Without an email configuration the PDF is still exported, but no
                            // mail window is shown.
                            if (configuration != null)
                            {
                                MailTo(transaction, configuration, attachmentName);
                            }
                        }
                        
                    }
                    else
                    {
                        // Invoice the transaction
                        HelperClass.HandleInvoice(this, _currentContext.Login, _currentContext.Shift, transaction,
                                                  attributeView, invoiceReport, invoiceDeliveryMode, email);
                    }
                }
                finally
                {
                    // Restoring here covers the return statements inside the try as well as
                    // exceptions from the services or the export.
                    Cursor = currentCursor;
                }
            }
        }

        /// <summary>
        /// Builds and shows an email window that has the exported invoice PDF attached, with SMTP
        /// settings taken from the configuration. The recipient and body come from the customer's
        /// stored mail data only when the transaction has exactly one B2C customer.
        /// </summary>
        private void MailTo(TransactionView transaction, EMailConfigurationView eMailConfiguration, string attachmentName)
        {
            // Retrieve the customer e-mail from the transaction
            EMailView eMail = null;
            ListAttributeTypeView list = B2CCustomerServiceManager.MyInstance.GetTransactionB2CCustomers(_currentContext.Login, _currentContext.Shift, transaction);
            // With zero or several customers eMail stays null, so the To list starts empty and the
            // body is set to an empty string further down.
            if ((list != null) && (list.List != null) && (list.List.Length == 1))
            {
                eMail = B2CCustomerServiceManager.MyInstance.GetB2CMail(_currentContext.Login, list.List[0].Id);
            }

            if (eMailConfiguration != null)
            {
                EMailWindowManager secondaryWindowManager = new EMailWindowManager();

                // An empty server address leaves the window's existing SmtpClient in place.
                // Otherwise a new client is built for that address.
                if (!string.IsNullOrEmpty(eMailConfiguration.SMTPServerAddress))
                {
                    secondaryWindowManager.EMail.SmtpClient.Host = eMailConfiguration.SMTPServerAddress;

                    if (eMailConfiguration.SMTPPortNumber == 0)
                    {
                        // A port of zero means no port is configured, so the constructor that
                        // takes only the host is used. Any other value is passed as the port.
                        secondaryWindowManager.EMail.SmtpClient = new System.Net.Mail.SmtpClient(eMailConfiguration.SMTPServerAddress);
                    }
                    else
                    {
                        secondaryWindowManager.EMail.SmtpClient = new System.Net.Mail.SmtpClient(eMailConfiguration.SMTPServerAddress, eMailConfiguration.SMTPPortNumber);
                    }
                }

                // An empty login sends with the process's default network credentials. Otherwise a
                // NetworkCredential is built from the configured login and password.
                if (string.IsNullOrEmpty(eMailConfiguration.Login))
                {
                    secondaryWindowManager.EMail.SmtpClient.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                }
                else
                {
                    secondaryWindowManager.EMail.SmtpClient.Credentials = new System.Net.NetworkCredential(eMailConfiguration.Login, eMailConfiguration.Password);
                }
                secondaryWindowManager.EMail.SmtpClient.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network;
                secondaryWindowManager.EMail.SmtpClient.EnableSsl = eMailConfiguration.UseSSLEncryption;

                // The From field is editable only when no shipper address is configured, so the
                // user can type one.
                secondaryWindowManager.EMail.AddressFromEnabled = string.IsNullOrEmpty(eMailConfiguration.ShipperAddress);
                try
                {
                    // Assigning an address that can't be parsed throws FormatException. The field
                    // is then made editable so the user can correct it instead of the mail
                    // failing.
                    secondaryWindowManager.EMail.AddressFrom = eMailConfiguration.ShipperAddress;
                }
                catch (FormatException)
                {
                    secondaryWindowManager.EMail.AddressFromEnabled = true;
                }
                // The To field is always editable, so the user can add or change recipients even
                // when one was filled in from the customer data.
                secondaryWindowManager.EMail.AddressesToEnabled = true;

                // A customer address is added only when it is present. A malformed one is dropped
                // through the FormatException handler, and the field stays editable.
                if ((eMail != null) && (!string.IsNullOrEmpty(eMail.Email)))
                {
                    try
                    {
                        secondaryWindowManager.EMail.AddAddressTo(eMail.Email);
                    }
                    catch (FormatException)
                    {
                        secondaryWindowManager.EMail.AddressesToEnabled = true;
                    }
                }

                // The subject is the localized quote subject followed by today's date in the long
                // date format of the current culture.
                secondaryWindowManager.EMail.Subject = FindMessage(LocalizationEnum.SubjectForQuote) + " " + DateTime.Today.ToLongDateString(); ;

                // CC, BCC and attachments are all shown so the user can see the PDF file and add
                // more recipients before sending.
                secondaryWindowManager.EMail.AddressesCCVisible = true;
                secondaryWindowManager.EMail.AddressesBCCVisible = true;
                secondaryWindowManager.EMail.AttachmentsVisible = true;
                secondaryWindowManager.EMail.AddAttachment(attachmentName);

                if (eMail != null)
                {
                    secondaryWindowManager.EMail.Body = eMail.Body;
                }
                else
                {
                    secondaryWindowManager.EMail.Body = string.Empty;
                }

                // The touch-screen setting is passed on from this manager, so the mail window uses
                // the same input style as the cash desk.
                secondaryWindowManager.UseTouchScreenExtension = UseTouchScreenExtension;
                ShowSecondaryWindow(new SecondaryWindowEventArgs(secondaryWindowManager));
                // ShowSecondaryWindow returns after the window is closed, so the window manager is
                // disposed only once the user is done with it.
                secondaryWindowManager.Dispose();
            }
        }

        /// <summary>
        /// Turns the action's reference ids into the two closing queues. Each id is tried first as
        /// an order and then, if no order is found, as an order payment. Ids that match neither are
        /// skipped silently.
        /// </summary>
        private void LoadCloseOrders(ActionInfoView actionInfo)
        {
            // With no ids the queues and counters keep their previous values and the cursor is not
            // changed.
            if ((actionInfo.ReferenceIds == null) || (actionInfo.ReferenceIds.Length == 0))
            {
                return;
            }

            Cursor = Cursors.WaitCursor;
            if ((actionInfo.ReferenceIds != null) && (actionInfo.ReferenceIds.Length != 0))
            {
                // The counters and both lists are reset so entries left from an earlier closing
                // run are not processed again.
                _ordersIndex = 0;
                _ordersQuantity = 0;
                _ordersToClose = new List<OrderView>();
                _orderPaymentsToClose = new List<OrderPaymentView>();
                for (int index = 0; index < actionInfo.ReferenceIds.Length; index++)
                {
                    // "$NONE$" entries carry no object and are skipped without any service call.
                    if (actionInfo.ReferenceIds[index] != "$NONE$")
                    {
                        OrderView order = OrderServiceManager.MyInstance.GetOrder(_currentContext.Login, actionInfo.ReferenceIds[index]);
                        if (order != null)
                        {
                            // _ordersQuantity counts only orders. StartFirstCloseOrder later
                            // compares _ordersIndex with it to see when the orders are finished.
                            _ordersQuantity++;
                            _ordersToClose.Add(order);
                        }
                        else
                        {
                            OrderPaymentView orderPayment = OrderServiceManager.MyInstance.GetOrderPayment(_currentContext.Login, actionInfo.ReferenceIds[index]);
                            if (orderPayment != null)
                            {
                                _orderPaymentsToClose.Add(orderPayment);
                            }
                        }
                    }
                }
                // Empty queues are set to null, so callers can test for null before checking the
                // count. For example, ids that are all order payments leave _ordersToClose null.
                if (_ordersToClose.Count == 0)
                {
                    _ordersToClose = null;
                }
                if (_orderPaymentsToClose.Count == 0)
                {
                    _orderPaymentsToClose = null;
                }
            }
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Asks the user to confirm closing the queued orders, or, when there are none, the queued
        /// order payments. It returns true and sets _closingOrders when the user answers Yes.
        /// </summary>
        private bool ValidateCloseOrders()
        {
            Cursor = Cursors.WaitCursor;
            // Orders take priority. Payments are asked about in this call only when no orders are
            // queued.
            bool ordersValidation = ((_ordersToClose != null) && (_ordersToClose.Count > 0));
            bool orderPaymentsValidation = ((!ordersValidation) && (_orderPaymentsToClose != null) && (_orderPaymentsToClose.Count > 0));
            StandardMessageBoxEventArgs messageBox = null;
            ValidationView validation = null;
            if (ordersValidation)
            {
                // The wording depends on the number of entries and on whether the first order's Id
                // contains "Quote". Only the first entry is checked, so the whole list gets the
                // wording that fits its first entry.
                if (_ordersToClose.Count == 1)
                {
                    // Quote or Order
                    if (_ordersToClose[0].Id.Contains("Quote"))
                    {
                        messageBox =
                            new StandardMessageBoxEventArgs(
                                FindMessage(LocalizationEnum.QuoteClose),
                                ApplicationServiceManager.MyInstance.GetApplicationTitle(), 
                                StandardMessageBoxButtons.YesNo, 
                                StandardMessageBoxIcon.Question, string.Empty);
                    }
                    else
                    {
                        messageBox =
                            new StandardMessageBoxEventArgs(FindMessage(LocalizationEnum.OrderClose),
                                ApplicationServiceManager.MyInstance.GetApplicationTitle(),
                                StandardMessageBoxButtons.YesNo, 
                                StandardMessageBoxIcon.Question, string.Empty);
                    }
                }
                else
                {
                    // Quotes of Orders
                    if (_ordersToClose[0].Id.Contains("Quote"))
                    {
                        messageBox =
                            new StandardMessageBoxEventArgs(FindMessage(LocalizationEnum.QuotesClose),
                                ApplicationServiceManager.MyInstance.GetApplicationTitle(), 
                                StandardMessageBoxButtons.YesNo,
                                StandardMessageBoxIcon.Question, 
                                string.Empty);
                    }
                    else
                    {
                        messageBox =
                            new StandardMessageBoxEventArgs(FindMessage(LocalizationEnum.OrdersClose),
                                ApplicationServiceManager.MyInstance.GetApplicationTitle(), 
                                StandardMessageBoxButtons.YesNo,
                                StandardMessageBoxIcon.Question, 
                                string.Empty);
                    }
                }
            }
            else if (orderPaymentsValidation)
            {
                // Payments use one message for a single payment and another for several. The Quote
                // check does not apply to them.
                if (_orderPaymentsToClose.Count == 1)
                {
                    // Proxy or family payment
                    messageBox =
                        new StandardMessageBoxEventArgs(FindMessage(LocalizationEnum.OrderPaymentClose),
                            ApplicationServiceManager.MyInstance.GetApplicationTitle(),
                            StandardMessageBoxButtons.YesNo, 
                            StandardMessageBoxIcon.Question, string.Empty);
                }
                else
                {
                    // Proxies or families payment
                    messageBox =
                        new StandardMessageBoxEventArgs(FindMessage(LocalizationEnum.OrderPaymentsClose),
                         ApplicationServiceManager.MyInstance.GetApplicationTitle(),
                         StandardMessageBoxButtons.YesNo, 
                         StandardMessageBoxIcon.Question, string.Empty);
                }
            }
            // The cursor goes back to default before any message is shown, so the user is not
            // faced with a wait cursor during the question.
            Cursor = Cursors.Default;
            HelperClass.ShowValidationViewMessage(this, validation);

            if ((validation == null) || (validation.Value))
            {
                if (messageBox != null)
                {
                    OnStandardMessageBoxRequired(messageBox);
                    // A Yes answer is the only path that returns true. The queues are left
                    // untouched for StartFirstCloseOrder to use.
                    if (messageBox.Result == StandardMessageBoxButtons.Yes)
                    {
                        _closingOrders = true;
                        return _closingOrders;
                    }
                }
            }

            // If the user declines the orders, the orders queue and its counters are dropped and
            // the method calls itself. The second call sees no orders and asks about the payments,
            // or returns false when there are none.
            if (ordersValidation)
            {
                _ordersIndex = 0;
                _ordersQuantity = 0;
                _ordersToClose = null;
                _closingOrders = ValidateCloseOrders();
                return _closingOrders;
            }
            else if (orderPaymentsValidation)
            {
                // If the user declines the payments, only the payment queue is dropped, because
                // the orders queue is already empty on this path.
                _orderPaymentsToClose = null;
                _closingOrders = false;
                return _closingOrders;
            }

            _closingOrders = false;
            return _closingOrders;

        }

        /// <summary>
        /// Loads the head of the closing queues into the cash desk one entry at a time, orders
        /// first and then order payments. It calls itself after each entry that SetCurrent does not
        /// block. A blocked entry stops the run, and the entries still queued stay in the fields.
        /// </summary>
        private void StartFirstCloseOrder()
        {
            // _closingOrders stays true while anything is queued, and it is set before
            // UpdateActionPad so the pad shows the closing state.
            _closingOrders = ((_ordersToClose != null) && (_ordersToClose.Count > 0)) ||
                             ((_orderPaymentsToClose != null) && (_orderPaymentsToClose.Count > 0));
            UpdateActionPad();
            _endOrderTransactionLabel = null;
            if ((_ordersToClose != null) && (_ordersToClose.Count > 0))
            {
                // The head entry is marked as the last selection, with the LoadSelectedOrder
                // action, before it is loaded.
                SetLastSelectedId(new ActionInfoView(_ordersToClose[0].Id, _ordersToClose[0].StringRepresentation, ActionPadActionEnum.LoadSelectedOrder), _ordersToClose[0].Id);
                // _ordersIndex counts the orders taken from the queue. Once it reaches
                // _ordersQuantity, the payment branch resets both counters for the payments.
                _ordersIndex++;
                // The order is fetched again from the service by id, so SetCurrent gets the order
                // as it is stored now rather than the copy taken when the queue was loaded.
                OrderView order = OrderServiceManager.MyInstance.GetOrder(_currentContext.Login, _ordersToClose[0].Id);
                bool blockOrderWithProductOperations = false;
                if (order != null)
                {
                    // A true result from SetCurrent blocks the order while its product operations
                    // are handled. The order is then fetched once more, and its id is kept in
                    // _closedOrderIdsToProduceLettersAndLabels, which is created on first use.
                    blockOrderWithProductOperations = SetCurrent(order, false);
                    if (blockOrderWithProductOperations)
                    {
                        _currentIssuingOrder = OrderServiceManager.MyInstance.GetOrder(_currentContext.Login, order.Id);
                        if (_closedOrderIdsToProduceLettersAndLabels == null)
                        {
                            _closedOrderIdsToProduceLettersAndLabels = new List<string>();
                        }

                        if (_currentIssuingOrder != null)
                        {
                            _closedOrderIdsToProduceLettersAndLabels.Add(_currentIssuingOrder.Id);
                        }
                    }
                }
                if (_ordersToClose != null)
                {
                    // The head is removed whether or not the order was found, so an id that no
                    // longer resolves can't stall the queue.
                    _ordersToClose.RemoveAt(0);
                    if (_ordersToClose.Count == 0)
                    {
                        _ordersToClose = null;
                        // When the last order is taken and payments are still queued, a flag is
                        // set so the payment branch asks for confirmation before loading any
                        // payment.
                        if ((_orderPaymentsToClose != null) && (_orderPaymentsToClose.Count > 0))
                        {
                            _callValidateCloseOrderPayments = true;
                        }
                    }
                }
                // Without a block the next entry is loaded at once. With a block the run pauses
                // here.
                if (!blockOrderWithProductOperations)
                {
                    StartFirstCloseOrder();
                }
            }
            else if ((_orderPaymentsToClose != null) && (_orderPaymentsToClose.Count > 0))
            {
                // Switching from orders to payments resets the counters. For example, after 2 of 2
                // orders, with 3 payments queued, _ordersQuantity becomes 3 and _ordersIndex
                // becomes 0.
                if (_ordersIndex >= _ordersQuantity)
                {
                    _ordersQuantity = _orderPaymentsToClose.Count;
                    _ordersIndex = 0;
                }
                // The flag is cleared before asking. If the user confirms, the run continues with
                // the payments. If the user declines, ValidateCloseOrders has already dropped the
                // payment queue, and only the action pad is refreshed.
                if (_callValidateCloseOrderPayments)
                {
                    _callValidateCloseOrderPayments = false;
                    if (ValidateCloseOrders())
                    {
                        StartFirstCloseOrder();
                    }
                    else
                    {
                        UpdateActionPad();
                    }
                }
                else
                {
                    SetLastSelectedId(new ActionInfoView(_orderPaymentsToClose[0].Id, _orderPaymentsToClose[0].StringRepresentation, ActionPadActionEnum.LoadSelectedOrder), _orderPaymentsToClose[0].Id);
                    _ordersIndex++;
                    OrderPaymentView orderPayment = OrderServiceManager.MyInstance.GetOrderPayment(_currentContext.Login, _orderPaymentsToClose[0].Id);
                    bool blockOrderPayment = false;
                    if (orderPayment != null)
                    {
                        // SetCurrent for a payment returns true when loading must pause. The head
                        // is removed either way, and the queue is set to null once it is empty.
                        blockOrderPayment = SetCurrent(orderPayment);
                    }
                    _orderPaymentsToClose.RemoveAt(0);
                    if (_orderPaymentsToClose.Count == 0)
                    {
                        _orderPaymentsToClose = null;
                    }
                    if (!blockOrderPayment)
                    {
                        StartFirstCloseOrder();
                    }
                }
            }
        }

        /// <summary>
        /// Update the preferences used in this window manager.
        /// </summary>
        private void UpdatePreferences()
        {
            // The end-of-transaction preferences (quantity, date, customers, price category,
            // product and data carrier mode) are reapplied only when the transaction end is shown
            // or no operations are displayed. The pad preferences are always refreshed.
            if (_showTransactionEnd || (_operationsToDisplay.Count == 0))
            {
                // Preferences for end of transaction
                UpdateContextWithPreferredData(PreferredDataEnum.Quantity | PreferredDataEnum.Date | PreferredDataEnum.B2CCustomer | PreferredDataEnum.B2BCustomer | PreferredDataEnum.PriceCategory | PreferredDataEnum.Product | PreferredDataEnum.DataCarrierMode);
            }
            UpdateContextWithPreferredData(PreferredDataEnum.CashDeskPad | PreferredDataEnum.FavoriteCustomPad);

            // The invoice reports offered at the end of a transaction are reloaded for the current
            // transaction, and on-demand invoicing is switched off again.
            _invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsForEndTransaction(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
            _invoiceOnDemand = false;

            ShiftPreferenceView shiftPreference = ShiftServiceManager.MyInstance.GetShiftPreference(_currentContext.Login, _currentContext.Shift);
            // A missing shift preference counts as not displaying the turnover. The top-right
            // panel is then told to redraw with the new value.
            _displayShiftTurnover = ((shiftPreference != null) && (shiftPreference.DisplayTurnover));

            OnPropertyChanged(new PropertyChangedEventArgs("InformationDataTopRight"));
 
        }

        /// <summary>
        /// Refresh depending of the current context's day if needed.
        /// </summary>
        public override void DoDayChange()
        {
            // Update the current ticket validity dates to match the shift day
            UpdateContextWithPreferredData(PreferredDataEnum.Date);
            // The date preference is updated first, so the validity dates and prices below are
            // computed for the new shift day.
            UpdateCurrentOperationValidityDates();
            // Update the current operation prices
            UpdateCurrentOperationPrices();
            UpdateActionPad();
        }

        /// <summary>
        /// Start the payment process.
        /// </summary>
        /// <param name="actionInfo">The action info</param>
        private void StartPaymentProcess(ActionInfoView actionInfo)
        {
            // The transaction discount is added only when the Discount right check returns null or
            // true.
            ValidationView validation = TransactionServiceManager.MyInstance.GetTransactionRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, TransactionFunctionEnum.Discount);
            ProductOperationView discount = null;
            bool discountAdded = false;
            if ((validation == null) || (validation.Value))
            {
                discount = TransactionServiceManager.MyInstance.GetTransactionDiscountProductOperation(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                if (discount != null)
                {
                    // The discount is added before the payment window opens, so the amount to pay
                    // includes it. discountAdded records whether it actually went onto the
                    // transaction.
                    discountAdded = AddProductOperation(discount, false, true);
                }
            }

            // If the payment does not end the transaction, the discount that was just added is
            // deleted again, which leaves the transaction as it was before payment started.
            if ((!PaymentProcess(actionInfo)) && (discount != null) && discountAdded)
            {
                DeleteOperation(discount.Id);
            }
        }

        /// <summary>
        /// Start the payment process.
        /// </summary>
        /// <param name="actionInfo">The action info</param>
        /// <returns>True is the transaction is ended</returns>
        private bool PaymentProcess(ActionInfoView actionInfo)
        {
            // Returns true only when the payments window ends with OK and the transaction has been
            // ended.
            bool result = false;
            bool isMandatoryPayment = false;

            ClearTransaction();

            // Check if there are any mandatory purchase conditions
            if (_currentContext.Transaction != null && ! string.IsNullOrEmpty(_currentContext.Transaction.B2BCustomerId))
            {
                var retreivedMandatoryProductOperations =
                    PaymentOperationServiceManager.MyInstance.GetMandatoryPaymentOperations(_currentContext.Login,
                                                                                            _currentContext.Shift,
                                                                                            _currentContext.Transaction);
                if (retreivedMandatoryProductOperations != null)
                {
                    isMandatoryPayment = true;
                }
            }

            // Autopayment
            using (PaymentsWindowManager paymentsWindowManager = new PaymentsWindowManager())
            {
                PaymentTypeView paymentType = null;
                // A payment type is preset only for the custom, cash and credit card pad actions.
                // A mandatory payment subscribes the secondary-window handler but leaves
                // paymentType null.
                if ((actionInfo.Action == ActionPadActionEnum.CustomPaymentProcess) || (actionInfo.Action == ActionPadActionEnum.CashPaymentProcess) || 
                        (actionInfo.Action == ActionPadActionEnum.CreditCardPaymentProcess) || isMandatoryPayment)
                {
                    if (!isMandatoryPayment)
                    {
                        string paymentTypeId = null;
                        // The first reference id, when there is one, selects the payment type.
                        // Otherwise null is passed to the service.
                        if ((actionInfo.ReferenceIds != null) && (actionInfo.ReferenceIds.Length != 0))
                        {
                            paymentTypeId = actionInfo.ReferenceIds[0];
                        }
                        if (actionInfo.Action == ActionPadActionEnum.CustomPaymentProcess)
                        {
                            paymentType = PaymentOperationServiceManager.MyInstance.GetPaymentType(_currentContext.Login, paymentTypeId);
                        }
                        else if (actionInfo.Action == ActionPadActionEnum.CashPaymentProcess)
                        {
                            paymentType = PaymentOperationServiceManager.MyInstance.GetPaymentTypeForCash(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, paymentTypeId);
                        }
                        else if (actionInfo.Action == ActionPadActionEnum.CreditCardPaymentProcess)
                        {
                            paymentType = PaymentOperationServiceManager.MyInstance.GetPaymentTypeForCreditCard(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, paymentTypeId);
                        }
                    }
                    
                    // The handlers are attached only for the initialization call below and removed
                    // right after it. Requests raised later by the window are not routed through
                    // them.
                    paymentsWindowManager.SecondaryWindowRequired += PaymentWindowManager_SecondaryWindowRequired;
                }


                // Message boxes and the back reference to this manager are available during
                // initialization only for the three pad actions, not for a mandatory payment on
                // its own.
                if ((actionInfo.Action == ActionPadActionEnum.CustomPaymentProcess) || 
                        (actionInfo.Action == ActionPadActionEnum.CashPaymentProcess) ||
                        (actionInfo.Action == ActionPadActionEnum.CreditCardPaymentProcess))
                {
                    paymentsWindowManager.StandardMessageBoxRequired += PaymentWindowManager_StandardMessageBoxRequired;
                    paymentsWindowManager.CashDeskWindowManager = this;
                }

                // With a preset payment type, this initialization may settle the payment itself,
                // which is why it runs before the window is shown.
                paymentsWindowManager.InitializePaymentManagerFromContext(_currentContext, paymentType);

                if ((actionInfo.Action == ActionPadActionEnum.CustomPaymentProcess) ||
                        (actionInfo.Action == ActionPadActionEnum.CashPaymentProcess) ||
                        (actionInfo.Action == ActionPadActionEnum.CreditCardPaymentProcess))
                {
                    paymentsWindowManager.StandardMessageBoxRequired -= PaymentWindowManager_StandardMessageBoxRequired;
                    paymentsWindowManager.CashDeskWindowManager = null;
                }

                if ((actionInfo.Action == ActionPadActionEnum.CustomPaymentProcess) ||
                        (actionInfo.Action == ActionPadActionEnum.CashPaymentProcess) ||
                        (actionInfo.Action == ActionPadActionEnum.CreditCardPaymentProcess) || isMandatoryPayment)
                {
                    paymentsWindowManager.SecondaryWindowRequired -= PaymentWindowManager_SecondaryWindowRequired;
                }

                // The window is shown only when it asks to be. Otherwise any result other than
                // Cancel is treated as OK, meaning initialization already completed the payment.
                if (paymentsWindowManager.ShowTheWindow())
                {
                    OnSecondaryWindowRequired(new SecondaryWindowEventArgs(paymentsWindowManager));
                }
                else if (paymentsWindowManager.DialogResult != DialogResult.Cancel)
                {
                    paymentsWindowManager.DialogResult = DialogResult.OK;
                }

                // Only OK ends the transaction and refreshes the pad. After a cancelled mandatory
                // payment, the displayed operations are rebuilt from the transaction data.
                if (paymentsWindowManager.DialogResult == DialogResult.OK)
                {
                    EndTransaction();
                    UpdateActionPad();
                    result = true;
                }
                else
                {
                    result = false;
                    if (isMandatoryPayment)
                    {
                        UpdateOperationsToShowWithTransactionData();
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Update the information data with the currentContext.
        /// </summary>
        /// <param name="useDefaultValues">Indicates if the default values needs to be used</param>
        /// <param name="newData2ndLine">The new data of the 2nd line</param>
        /// <param name="newData3rdLine">The new data of the 3rd line</param>
        private void UpdateInformationData(bool useDefaultValues, string newData2ndLine, string newData3rdLine)
        {
            // Default values depend on the login mode. During an unbalanced closing, the middle
            // line shows the shift adjustment caption, and the bottom line shows the accounting
            // date followed by the shift.
            if (useDefaultValues)
            {
                if (_currentContext.Login.LoginMode == LoginModeEnum.UnbalancedClosing)
                {
                    _informationDataMiddleLeft = FindMessage(LocalizationEnum.ShiftAdjustment);
                    // A date at exactly midnight is shown as a short date only. For example, an
                    // accounting date at 00:00 shows just the date, while 14:30 on the same day
                    // shows the full date and time.
                    if (_currentContext.Shift.AccountingDate.TimeOfDay == TimeSpan.Zero)
                    {
                        _informationDataBottom = _currentContext.Shift.AccountingDate.ToShortDateString();
                    }
                    else
                    {
                        _informationDataBottom = _currentContext.Shift.AccountingDate.ToString();
                    }
                    // The shift's text is appended after " - ", giving, for example, "<date> -
                    // <shift>".
                    _informationDataBottom = _informationDataBottom + " - " + _currentContext.Shift.StringRepresentation;
                }
                else
                {
                    _informationDataMiddleLeft = string.Empty;
                    _informationDataBottom = _currentContext.Shift.StringRepresentation;
                }
            }
            else
            {
                // Without default values, the caller's two lines are used as given, even when they
                // are null.
                _informationDataMiddleLeft = newData2ndLine;
                _informationDataBottom = newData3rdLine;
            }
            // Both properties are raised on every call, even when the text did not change.
            OnPropertyChanged(new PropertyChangedEventArgs("InformationDataMiddleLeft"));
            OnPropertyChanged(new PropertyChangedEventArgs("InformationDataBottom"));
        }

        internal void UpdateUnsecuredDataCarrier(string value)
        {
            // The event is raised only when the value actually changes, which avoids redrawing the
            // panel for repeated identical reads.
            if (value != _informationDataMiddleRight)
            {
                _informationDataMiddleRight = value;
                OnPropertyChanged(new PropertyChangedEventArgs("InformationDataMiddleRight"));
            }
        }

        /// <summary>
        /// Refresh the action pad buttons.
        /// </summary>
        private void UpdateActionPad()
        {
            // While the constructor or an action button click is still running, or while the pad
            // is disabled, the refresh is only recorded in _refreshActionPadNeeded so it can be
            // done later.
            if (_waitRefreshFromConstructor || _waitActionPadRefreshFromActionButtonClick || !CashDeskPad.Enabled)
            {
                _refreshActionPadNeeded = true;
                return;
            }
            // The buttons are rebuilt for the current login, and the pending-refresh flag is
            // cleared only after that rebuild.
            HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, CashDeskPad);
            _refreshActionPadNeeded = false;
        }

        #endregion

    }
}
