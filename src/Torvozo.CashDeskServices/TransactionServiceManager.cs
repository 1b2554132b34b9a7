using System.Reflection;
using System.Collections.Generic;
using System.Linq;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Helpers;
using System.Drawing;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Singleton class managing all <see cref="ITransactionService"/> objects registered in the service repository and
    /// accessed by the graphical user interface components.
    /// </summary>
    public sealed class TransactionServiceManager : ObjectPadServiceManager, ITransactionService
    {
        /// <summary>
        /// Singleton instance of the <see cref="TransactionServiceManager"/> class.
        /// </summary>
        private static TransactionServiceManager _myInstance;

        /// <summary>
        /// Gets an instance of the class.
        /// </summary>
        public static TransactionServiceManager MyInstance
        {
            // The instance is created lazily on first access with no locking, so two threads
            // reaching this getter together could each build one; access is expected from the user
            // interface thread.
            get
            {
                // A null check is the only guard, so the first caller creates the instance and
                // every later caller receives that same object.
                if (_myInstance == null)
                {
                    _myInstance = new TransactionServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Initializes a new instance of the TransactionServiceManager class. Protected against external use because 
        /// it is a Singleton.
        /// </summary>
        private TransactionServiceManager()
            : base()
        {
        }

        /// <summary>
        /// Creates a <see cref="TransactionView"/> in the cash desk repository with specified login and shift 
        /// (method <see cref="ITransactionService.CreateTransaction"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Shift to link the transaction to.</param>
        /// <returns><see cref="TransactionView"/> object if the method call succeeded, null otherwise.</returns>
        public TransactionView CreateTransaction(LoginView login, ShiftView shift)
        {
            // The order of this array must match the parameter order of the interface method,
            // because the helper dispatches by the reflected method and passes these values
            // positionally.
            object[] inputParameters = new object[] { login, shift };
            // Results from all registered services are combined as a union; the cast to an array
            // means the merged answer comes back as a collection even though one transaction is
            // expected.
            TransactionView[] result = (TransactionView[])ServicesHelper.CallMethodWithUnion(this.RegisteredServices,
                                                                                             MethodInfo.GetCurrentMethod(),
                                                                                             inputParameters);
            // Only the first merged element is returned; a null merge yields null, and an empty
            // array would throw here instead of returning null.
            return ((result == null) ? null : result[0]);
        }

        /// <summary>
        /// Closes the current transaction (method <see cref="ITransactionService.CloseTransaction"/>).
        /// </summary>
        /// <param name="login">Login of the current user.</param>
        /// <param name="shift">Shift linked to the transaction.</param>
        /// <param name="transaction">Transaction to close.</param>
        /// <returns>Validation of transaction closing.</returns>
        public ValidationView CloseTransaction(LoginView login, ShiftView shift, TransactionView transaction)
        {
            // Closing is combined by intersection, so the result reflects agreement among the
            // registered services rather than any single service's answer.
            object[] inputParameters = new object[] { login, shift, transaction };
            return ((ValidationView)ServicesHelper.CallMethodWithIntersection(this.RegisteredServices,
                                                                              MethodInfo.GetCurrentMethod(),
                                                                              inputParameters));
        }

        /// <summary>
        /// Begins a persistence scope for the transaction on every registered service; it is meant
        /// to be paired with EndPersistence.
        /// </summary>
        public ValidationView BeginPersistence(LoginView login, ShiftView shift, TransactionView transaction)
        {
            // Parameter order matches BeginPersistence on the interface, because the call is
            // resolved by reflection and the values are passed positionally.
            object[] inputParameters = new object[] { login, shift, transaction };
            // Intersection merging means the scope is reported as opened only as far as all
            // services agree.
            return ((ValidationView)ServicesHelper.CallMethodWithIntersection(this.RegisteredServices,
                                                                              MethodInfo.GetCurrentMethod(),
                                                                              inputParameters));
        }

        /// <summary>
        /// Ends the persistence scope opened by BeginPersistence; the flag tells the services
        /// whether to commit or discard the pending work.
        /// </summary>
        public ValidationView EndPersistence(bool commit)
        {
            // The flag is boxed into the argument array, so its position must stay first to match
            // the reflected signature.
            object[] inputParameters = new object[] { commit };
            return ((ValidationView)ServicesHelper.CallMethodWithIntersection(this.RegisteredServices,
                                                                              MethodInfo.GetCurrentMethod(),
                                                                              inputParameters));
        }

        /// <summary>
        /// Validates adding a product operation in the cash desk repository with specified login, shift and 
        /// transaction (method <see cref="ITransactionService.ValidateProductOperation"/>).
        /// </summary>
        /// <param name="login">Login of the current user.</param>
        /// <param name="shift">Shift from which the sale is done.</param>
        /// <param name="transaction">The transaction to which the product operation should be linked.</param>
        /// <param name="productOperation">Product operation allowed to be added in shift.</param>
        /// <returns>Validation of product operation by transaction.</returns>
        public ValidationView ValidateProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            // Validation goes through the plain call rather than a union or intersection, so the
            // outcome depends on how the helper picks among the registered services.
            object[] inputParameters = new object[] { login, shift, transaction, productOperation };
            return ((ValidationView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                              MethodInfo.GetCurrentMethod(),
                                                              inputParameters));
        }

        /// <summary>
        /// Adds a product operation in the cash desk repository with specified login, shift and transaction 
        /// (method <see cref="ITransactionService.AddProductOperation"/>).
        /// </summary>
        /// <param name="login">Login of the current user.</param>
        /// <param name="shift">Shift from which the sale is done.</param>
        /// <param name="transaction">The transaction to which the product operation should be linked.</param>
        /// <param name="productOperation">Product operation allowed to be added in shift.</param>
        /// <returns>Validation of product operation by transaction.</returns>
        public ValidationView AddProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            // Adding is merged by union, whereas validating the same operation uses a plain call;
            // changing one merge mode without the other alters how multiple services combine their
            // answers.
            object[] inputParameters = new object[] { login, shift, transaction, productOperation };
            return ((ValidationView)ServicesHelper.CallMethodWithUnion(this.RegisteredServices,
                                                                       MethodInfo.GetCurrentMethod(),
                                                                       inputParameters));
        }

        /// <summary>
        /// Adds product operations in the cash desk repository with specified login, shift and transaction 
        /// (method <see cref="ITransactionService.AddProductOperations"/>).
        /// </summary>
        /// <param name="login">Login of the current user.</param>
        /// <param name="shift">Shift from which the sale is done.</param>
        /// <param name="transaction">The transaction to which the product operations should be linked.</param>
        /// <param name="extendedProductOperations">Product operations allowed to be added in shift.</param>
        /// <returns>Validation of product operations by transaction.</returns>
        public ValidationView AddProductOperations(LoginView login, ShiftView shift, TransactionView transaction, 
            ExtendedProductOperationView[] extendedProductOperations)
        {
            // The whole array is passed as a single argument, so the services receive the batch in
            // one call instead of once per element.
            object[] inputParameters = new object[] { login, shift, transaction, extendedProductOperations };
            return ((ValidationView)ServicesHelper.CallMethodWithUnion(this.RegisteredServices,
                                                                       MethodInfo.GetCurrentMethod(),
                                                                       inputParameters));
        }

        /// <summary>
        /// Removes a product operation in the cash desk repository with specified login, shift and transaction 
        /// (method <see cref="ITransactionService.RemoveProductOperation"/>).
        /// </summary>
        /// <param name="login">Login of the current user.</param>
        /// <param name="shift">Shift from which the sale is done.</param>
        /// <param name="transaction">The transaction to which the product operation should be linked.</param>
        /// <param name="productOperation">Product operation allowed to be removed in shift.</param>
        /// <returns><see cref="ValidationView"/> object representing the status of the operation.</returns>
        public ValidationView RemoveProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            // Removal is merged by intersection, which differs from adding, where union is used.
            object[] inputParameters = new object[] { login, shift, transaction, productOperation };
            return ((ValidationView)ServicesHelper.CallMethodWithIntersection(this.RegisteredServices,
                                                                              MethodInfo.GetCurrentMethod(),
                                                                              inputParameters));
        }

        /// <summary>
        /// Validates cancelling a product operation in the cash desk repository with specified login, shift and transaction 
        /// (method <see cref="ITransactionService.ValidateCancelProductOperation"/>).
        /// </summary>
        /// <param name="login">Login of the current user.</param>
        /// <param name="shift">Shift from which the sale is done.</param>
        /// <param name="transaction">The transaction to which the product operation should be linked.</param>
        /// <param name="productOperation">Product operation allowed to be removed in shift.</param>
        /// <param name="mode">The cancellation mode.</param>
        /// <returns><see cref="ValidationView"/> object representing the status of the operation.</returns>
        public ValidationView ValidateCancelProductOperation(LoginView login, ShiftView shift, TransactionView transaction, 
            ProductOperationView productOperation, ProductCancellationModeEnum mode)
        {
            // The mode enum is boxed into the argument array and has to remain the last element,
            // in the same position as on the interface.
            object[] inputParameters = new object[] { login, shift, transaction, productOperation, mode };
            return ((ValidationView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                              MethodInfo.GetCurrentMethod(),
                                                              inputParameters));
        }

        /// <summary>
        /// Cancels a product operation in the cash desk repository with specified login, shift and transaction 
        /// (method <see cref="ITransactionService.CancelProductOperation"/>).
        /// </summary>
        /// <param name="login">Login of the current user.</param>
        /// <param name="shift">Shift from which the sale is done.</param>
        /// <param name="transaction">The transaction to which the product operation should be linked.</param>
        /// <param name="productOperation">Product operation allowed to be removed in shift.</param>
        /// <param name="mode">The cancellation mode.</param>
        /// <returns>The product operations resulting from the cancellation.</returns>
        public ProductOperationView[] CancelProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductCancellationModeEnum mode)
        {
            // The cancellation results from all services are merged into one array of resulting
            // operations.
            object[] inputParameters = new object[] { login, shift, transaction, productOperation, mode };
            return ((ProductOperationView[])ServicesHelper.CallMethodWithUnion(this.RegisteredServices,
                                                              MethodInfo.GetCurrentMethod(),
                                                              inputParameters));
        }


        /// <summary>
        /// Gets the product operations registered in the cash desk repository with specified login, shift and 
        /// transaction (method <see cref="ITransactionService.GetProductOperations"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Shift in which we search information.</param>
        /// <param name="transaction">Transaction in which we search information.</param>
        /// <returns>List of product operations linked to a transaction.</returns>
        public ProductOperationView[] GetProductOperations(LoginView login, ShiftView shift, TransactionView transaction)
        {
            // Operations from every registered service are merged, so each service contributes its
            // own part of the list.
            object[] inputParameters = new object[] { login, shift, transaction };
            return (ProductOperationView[])ServicesHelper.CallMethodWithUnion(this.RegisteredServices,
                                                                              MethodInfo.GetCurrentMethod(),
                                                                              inputParameters);
        }

        /// <summary>
        /// Gets the filtered product operations registered in the cash desk repository with specified login, shift and transaction (method <see cref="ITransactionService.GetFilteredProductOperations"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Shift in which we search information.</param>
        /// <param name="transaction">Transaction in which we search information.</param>
        /// <param name="filter">The filter specifying the material to return.</param>
        /// <param name="attributes">Used to restrict the number of attributes to get (depends on the presentation level).</param>
        /// <returns>List of filtered product operations linked to a transaction.</returns>
        public ProductOperationView[] GetFilteredProductOperations(LoginView login, ShiftView shift, 
            TransactionView transaction, FilterView filter, AttributeView[] attributes)
        {
            // The filter and attributes are forwarded unchanged to each service; any filtering
            // happens in the services themselves.
            object[] inputParameters = new object[] { login, shift, transaction, filter, attributes };
            return (ProductOperationView[])ServicesHelper.CallMethodWithUnion(this.RegisteredServices,
                                                                              MethodInfo.GetCurrentMethod(),
                                                                              inputParameters);
        }

        /// <summary>
        /// Adds a payment operation in the cash desk repository with specified login, shift and transaction 
        /// (method <see cref="ITransactionService.AddPaymentOperation"/>).
        /// </summary>
        /// <param name="login">Login of the current user.</param>
        /// <param name="shift">Shift from which the sale is done.</param>
        /// <param name="transaction">The transaction to which the payment operation should be linked.</param>
        /// <param name="paymentOperation">Payment operation allowed to be added in shift.</param>
        /// <returns>Validation of payment operation by transaction.</returns>
        public ValidationView AddPaymentOperation(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation)
        {
            // Adding a payment uses a plain call, while adding a product uses union; the two kinds
            // of operation are merged differently.
            object[] inputParameters = new object[] { login, shift, transaction, paymentOperation };
            return ((ValidationView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                              MethodInfo.GetCurrentMethod(),
                                                              inputParameters));
        }

        /// <summary>
        /// Removes a payment operation in the cash desk repository with specified login, shift and transaction 
        /// (method <see cref="ITransactionService.RemovePaymentOperation"/>).
        /// </summary>
        /// <param name="login">Login of the current user.</param>
        /// <param name="shift">Shift from which the sale is done.</param>
        /// <param name="transaction">The transaction to which the payment operation should be linked.</param>
        /// <param name="paymentOperation">Payment operation allowed to be removed in shift.</param>
        /// <returns>Validation of payment operation by transaction.</returns>
        public ValidationView RemovePaymentOperation(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation)
        {
            // Removing a payment uses a plain call, while removing a product uses intersection.
            object[] inputParameters = new object[] { login, shift, transaction, paymentOperation };
            return ((ValidationView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                              MethodInfo.GetCurrentMethod(),
                                                              inputParameters));
        }

        /// <summary>
        /// Validates removing a product operation in the cash desk repository with specified login, shift and 
        /// transaction (method <see cref="ITransactionService.ValidateRemoveProductOperation"/>).
        /// </summary>
        /// <param name="login">Login of the current user.</param>
        /// <param name="shift">Shift from which the sale is done.</param>
        /// <param name="transaction">The transaction to which the product operation should be linked.</param>
        /// <param name="productOperation">Product operation allowed to be removed in shift.</param>
        /// <returns>Validation of product operation removal by transaction.</returns>
        public ValidationView ValidateRemoveProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            // Validating removal is merged by intersection, which matches the way
            // RemoveProductOperation itself is merged.
            object[] inputParameters = new object[] { login, shift, transaction, productOperation };
            return ((ValidationView)ServicesHelper.CallMethodWithIntersection(this.RegisteredServices,
                                                                              MethodInfo.GetCurrentMethod(),
                                                                              inputParameters));
        }

        /// <summary>
        /// Gets the payment operations registered in the cash desk repository with specified login, shift and transaction 
        /// (method <see cref="ITransactionService.GetPaymentOperations"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Shift in which we search information.</param>
        /// <param name="transaction">Transaction in which we search information.</param>
        /// <returns>List of payment operations linked to a transaction.</returns>
        public PaymentOperationView[] GetPaymentOperations(LoginView login, ShiftView shift, TransactionView transaction)
        {
            // Payment operations from all services are merged by union into a single array.
            object[] inputParameters = new object[] { login, shift, transaction };
            return (PaymentOperationView[])ServicesHelper.CallMethodWithUnion(this.RegisteredServices,
                                                                              MethodInfo.GetCurrentMethod(),
                                                                              inputParameters);
        }

        /// <summary>
        /// Gets the filtered payment operations registered in the cash desk repository with specified login, shift and transaction (method <see cref="ITransactionService.GetFilteredPaymentOperations"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Shift in which we search information.</param>
        /// <param name="transaction">Transaction in which we search information.</param>
        /// <param name="filter">The filter specifying the material to return.</param>
        /// <param name="attributes">Used to restrict the number of attributes to get (depends on the presentation level).</param>
        /// <returns>List of filtered payment operations linked to a transaction.</returns>
        public PaymentOperationView[] GetFilteredPaymentOperations(LoginView login, ShiftView shift, 
            TransactionView transaction, FilterView filter, AttributeView[] attributes)
        {
            // The filter and attributes are passed through unchanged; only the union merge happens
            // at this level.
            object[] inputParameters = new object[] { login, shift, transaction, filter, attributes };
            return (PaymentOperationView[])ServicesHelper.CallMethodWithUnion(this.RegisteredServices,
                                                                              MethodInfo.GetCurrentMethod(),
                                                                              inputParameters);
        }

        /// <summary>
        /// Gets the transaction registered in the cash desk repository with specified login and transaction identifier 
        /// (method <see cref="ITransactionService.GetTransaction"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="transactionId">Transaction identifier.</param>
        /// <returns><see cref="TransactionView"/> object if the method call succeeded, otherwise null.</returns>
        public TransactionView GetTransaction(LoginView login, string transactionId)
        {
            // The transaction is looked up by its identifier alone, without any shift argument.
            object[] inputParameters = new object[] { login, transactionId };
            return (TransactionView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                              MethodInfo.GetCurrentMethod(),
                                                              inputParameters);
        }

        /// <summary>
        /// Gets the transaction payment report registered in the cash desk repository 
        /// (method <see cref="ITransactionService.GetTransactionReport"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <returns><see cref="ReportDocument"/> object if the method call succeeded, otherwise null.</returns>
        public ReportDocument GetTransactionReport(LoginView login, ShiftView shift, TransactionView transaction)
        {
            // The result is cast directly to a report document, so the call fails if a service
            // returns any other type.
            object[] inputParameters = new object[] { login, shift, transaction };
            return (ReportDocument)ServicesHelper.CallMethod(this.RegisteredServices,
                                                             MethodInfo.GetCurrentMethod(),
                                                             inputParameters);
        }

        /// <summary>
        /// Gets the linked report document registered in the cash desk repository
        /// (method <see cref="ITransactionService.GetLinkedReportDocument"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="e">Hyperlink click event.</param>
        /// <returns><see cref="ReportDocument"/> object if the method call succeeded, otherwise null.</returns>
        public ReportDocument GetLinkedReportDocument(LoginView login, ShiftView shift, HyperLinkClickEventArgs e)
        {
            // The hyperlink click arguments are forwarded as they arrive so that a service can
            // resolve which report the link targets.
            object[] inputParameters = new object[] { login, shift, e };
            return (ReportDocument)ServicesHelper.CallMethod(this.RegisteredServices,
                                                             MethodInfo.GetCurrentMethod(),
                                                             inputParameters);
        }

        /// <summary>
        /// Gets the current transaction's right.
        /// (method <see cref="ITransactionService.GetTransactionRight"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <param name="function">The function concerned by the permission check.</param>
        /// <returns>Validation indicating whether the function is executable or not.</returns>
        public ValidationView GetTransactionRight(LoginView login, ShiftView shift, TransactionView transaction, TransactionFunctionEnum function)
        {
            // The function enum selects which operation's right is checked for the current
            // transaction.
            object[] inputParameters = new object[] { login, shift, transaction, function };
            return ((ValidationView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                              MethodInfo.GetCurrentMethod(),
                                                              inputParameters));
        }

        /// <summary>
        /// Gets the report document of an invoice for the transaction.
        /// (method <see cref="ITransactionService.GetInvoiceReport"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <param name="attributes">The attributes of the transaction.</param>
        /// <param name="invoiceReport">The invoice report definition.</param>
        /// <returns>An invoice report.</returns>
        public ReportDocument GetInvoiceReport(LoginView login, ShiftView shift, TransactionView transaction,
            AttributeView[] attributes, InvoiceReportView invoiceReport)
        {
            // The attributes and the report definition are both forwarded so the service can build
            // the invoice document from them.
            object[] inputParameters = new object[] { login, shift, transaction, attributes, invoiceReport };
            return (ReportDocument)ServicesHelper.CallMethod(this.RegisteredServices,
                                                             MethodInfo.GetCurrentMethod(),
                                                             inputParameters);
        }

        /// <summary>
        /// Gets the invoice reports to be displayed at cash desk level when ending the transaction.
        /// (method <see cref="ITransactionService.GetInvoiceReportsForEndTransaction"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <returns>A list of object made of InvoiceReport and ReportDocument objects.</returns>
        public InvoiceReportView[] GetInvoiceReportsForEndTransaction(LoginView login, ShiftView shift, TransactionView transaction)
        {
            // Invoice reports from every service are merged by union into a single array.
            object[] inputParameters = new object[] { login, shift, transaction };
            return (InvoiceReportView[])ServicesHelper.CallMethodWithUnion(this.RegisteredServices,
                                                                           MethodInfo.GetCurrentMethod(),
                                                                           inputParameters);
        }

        /// <summary>
        /// Gets the invoice reports to be displayed at cash desk level when handling a transaction batch.
        /// (method <see cref="ITransactionService.GetInvoiceReportsForTransactionBatch"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transactions">The transactions.</param>
        /// <returns>A list of object made of InvoiceReport and ReportDocument objects.</returns>
        public InvoiceReportView[] GetInvoiceReportsForTransactionBatch(LoginView login, ShiftView shift, TransactionView[] transactions)
        {
            // The batch variant takes an array of transactions but uses the same union merge as
            // the single-transaction variant.
            object[] inputParameters = new object[] { login, shift, transactions };
            return (InvoiceReportView[])ServicesHelper.CallMethodWithUnion(this.RegisteredServices,
                                                                           MethodInfo.GetCurrentMethod(),
                                                                           inputParameters);
        }

        /// <summary>
        /// Gets the invoice reports to be displayed at cash desk level when invoice button is pressed.
        /// The standard format for invoices shall be used.
        /// (method <see cref="ITransactionService.GetInvoiceReportsOnDemandWithStandardFormat"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <returns>A list of object made of InvoiceReport and ReportDocument objects.</returns>
        public InvoiceReportView[] GetInvoiceReportsOnDemandWithStandardFormat(LoginView login, ShiftView shift, TransactionView transaction)
        {
            // The standard and reduced variants differ only in the reflected method name, which
            // selects the service implementation.
            object[] inputParameters = new object[] { login, shift, transaction };
            return (InvoiceReportView[])ServicesHelper.CallMethodWithUnion(this.RegisteredServices,
                                                                           MethodInfo.GetCurrentMethod(),
                                                                           inputParameters);
        }

        /// <summary>
        /// Gets the invoice reports to be displayed at cash desk level when invoice button is pressed.
        /// A reduced format for invoices shall be used.
        /// (method <see cref="ITransactionService.GetInvoiceReportsOnDemandWithReducedFormat"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <returns>A list of object made of InvoiceReport and ReportDocument objects.</returns>
        public InvoiceReportView[] GetInvoiceReportsOnDemandWithReducedFormat(LoginView login, ShiftView shift, TransactionView transaction)
        {
            // The reflected method name is the only thing that sets this variant apart from the
            // standard-format call above.
            object[] inputParameters = new object[] { login, shift, transaction };
            return (InvoiceReportView[])ServicesHelper.CallMethodWithUnion(this.RegisteredServices,
                                                                           MethodInfo.GetCurrentMethod(),
                                                                           inputParameters);
        }

        /// <summary>
        /// Gets the invoice email attribute types.
        /// (method <see cref="ITransactionService.GetInvoiceEMailAttributeType"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <param name="addresseeId">Optional addressee.</param>
        /// <param name="invoiceReport">The invoice report.</param>
        /// <returns>The invoice email attribute type.</returns>
        public EMailAttributeTypeView GetInvoiceEMailAttributeType(LoginView login, ShiftView shift, TransactionView transaction, string addresseeId, InvoiceReportView invoiceReport)
        {
            // The addressee identifier may be null, and it is forwarded unchanged.
            object[] inputParameters = new object[] { login, shift, transaction, addresseeId, invoiceReport };
            return (EMailAttributeTypeView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                                     MethodInfo.GetCurrentMethod(),
                                                                     inputParameters);
        }

        /// <summary>
        /// Gets the invoice email.
        /// (method <see cref="ITransactionService.GetInvoiceEMail"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <param name="addresseeId">Optional addressee.</param>
        /// <param name="invoiceReport">The invoice report.</param>
        /// <returns>The invoice email.</returns>
        public EMailView GetInvoiceEMail(LoginView login, ShiftView shift, TransactionView transaction, string addresseeId, InvoiceReportView invoiceReport)
        {
            // The e-mail is built by a single service call and is not merged across services.
            object[] inputParameters = new object[] { login, shift, transaction, addresseeId, invoiceReport };
            return (EMailView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                        MethodInfo.GetCurrentMethod(),
                                                        inputParameters);
        }

        /// <summary>
        /// Sends the invoice report by e-mail.
        /// (method <see cref="ITransactionService.SendInvoiceReport"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <param name="attributes">The attributes of the transaction.</param>
        /// <param name="invoiceReport">The invoice report definition.</param>
        /// <param name="emailAddress">The e-mail address of the recipient.</param>
        /// <returns>Validation of sending.</returns>
        public ValidationView SendInvoiceReport(LoginView login, ShiftView shift,
            TransactionView transaction, AttributeView[] attributes, InvoiceReportView invoiceReport, string emailAddress)
        {
            // The recipient address is the last positional argument and must stay last to match
            // the interface signature.
            object[] inputParameters = new object[] { login, shift, transaction, attributes, invoiceReport, emailAddress };
            return ((ValidationView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                              MethodInfo.GetCurrentMethod(),
                                                              inputParameters));
        }

        /// <summary>
        /// Prints the invoice report.
        /// (method <see cref="ITransactionService.PrintInvoiceReport"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <param name="attributes">The attributes of the transaction.</param>
        /// <param name="invoiceReport">The invoice report definition.</param>
        /// <returns>Validation of printing.</returns>
        public ValidationView PrintInvoiceReport(LoginView login, ShiftView shift, 
            TransactionView transaction, AttributeView[] attributes, InvoiceReportView invoiceReport)
        {
            // This is a single-transaction print; PrintInvoiceReports handles batches.
            object[] inputParameters = new object[] { login, shift, transaction, attributes, invoiceReport };
            return ((ValidationView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                              MethodInfo.GetCurrentMethod(),
                                                              inputParameters));
        }

        /// <summary>
        /// Prints the invoice reports.
        /// (method <see cref="ITransactionService.PrintInvoiceReports"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transactions">The transactions.</param>
        /// <param name="attributes">The attributes of the transactions.</param>
        /// <param name="invoiceReport">The invoice report definition.</param>
        /// <returns>Validation of printing.</returns>
        public ValidationView PrintInvoiceReports(LoginView login, ShiftView shift,
            TransactionView[] transactions, AttributeView[] attributes, InvoiceReportView invoiceReport)
        {
            // One attribute array is shared by all the transactions in the batch.
            object[] inputParameters = new object[] { login, shift, transactions, attributes, invoiceReport };
            return ((ValidationView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                              MethodInfo.GetCurrentMethod(),
                                                              inputParameters));
        }

        /// <summary>
        /// Validates the invoice attribute changed.
        /// (method <see cref="ITransactionService.ValidateInvoiceAttribute"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <param name="addresseeId">Optional addressee.</param>
        /// <param name="invoiceReport">The invoice report.</param>
        /// <returns>Validation of invoice attribute changed.</returns>
        public ValidationView ValidateInvoiceAttribute(LoginView login, ShiftView shift, TransactionView transaction, string addresseeId, InvoiceReportView invoiceReport)
        {
            // Validation is requested from the services through a plain call rather than merged.
            object[] inputParameters = new object[] { login, shift, transaction, addresseeId, invoiceReport };
            return ((ValidationView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                              MethodInfo.GetCurrentMethod(),
                                                              inputParameters));
        }

        /// <summary>
        /// Gets the invoice attribute types.
        /// (method <see cref="ITransactionService.GetInvoiceAttributeTypes"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <param name="addresseeId">Optional addressee.</param>
        /// <param name="invoiceReport">The invoice report.</param>
        /// <returns>The invoice attribute types.</returns>
        public AttributeTypeView[] GetInvoiceAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, string addresseeId, InvoiceReportView invoiceReport)
        {
            // The result is cast to an array but comes from a plain call, so the answers are not
            // merged across services.
            object[] inputParameters = new object[] { login, shift, transaction, addresseeId, invoiceReport };
            return (AttributeTypeView[])ServicesHelper.CallMethod(this.RegisteredServices,
                                                                  MethodInfo.GetCurrentMethod(),
                                                                  inputParameters);
        }

        /// <summary>
        /// Gets the transaction logo (if any).
        /// (method <see cref="ITransactionService.GetTransactionLogo"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <returns>The transaction logo (if any).</returns>
        public Image GetTransactionLogo(LoginView login, ShiftView shift, TransactionView transaction)
        {
            // The result is null when no service supplies a logo.
            object[] inputParameters = new object[] { login, shift, transaction };
            return (Image)ServicesHelper.CallMethod(this.RegisteredServices,
                                                    MethodInfo.GetCurrentMethod(),
                                                    inputParameters);
        }

        /// <summary>
        /// Generates the discount product operation depend on the current transaction.
        /// (method <see cref="ITransactionService.GetTransactionDiscountProductOperation"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <param name="productOperation">Product operation that is currently selected.</param>
        /// <returns>The specific discount product operation.</returns>
        public ProductOperationView GetTransactionDiscountProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            // The currently selected product operation is passed so the service can derive the
            // discount line from it.
            object[] inputParameters = new object[] { login, shift, transaction, productOperation };
            return (ProductOperationView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                                   MethodInfo.GetCurrentMethod(),
                                                                   inputParameters);
        }

        /// <summary>
        /// Updates the shift from the order voucher.
        /// (method <see cref="ITransactionService.UpdateShiftFromOrderVoucher"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <returns>Validation of updating.</returns>
        public ValidationView UpdateShiftFromOrderVoucher(LoginView login, ShiftView shift, TransactionView transaction)
        {
            // The shift is updated from the voucher linked to the transaction, as the services
            // decide.
            object[] inputParameters = new object[] { login, shift, transaction };
            return ((ValidationView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                              MethodInfo.GetCurrentMethod(),
                                                              inputParameters));
        }

        /// <summary>
        /// Gets the transaction actions.
        /// (method <see cref="ITransactionService.GetTransactionActions"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <returns>The transaction actions.</returns>
        public TransactionActionView[] GetTransactionActions(LoginView login, ShiftView shift, TransactionView transaction)
        {
            // Actions from every service are merged so that each plug-in can contribute its own
            // entries.
            object[] inputParameters = new object[] { login, shift, transaction };
            return (TransactionActionView[])ServicesHelper.CallMethodWithUnion(this.RegisteredServices,
                                                                               MethodInfo.GetCurrentMethod(),
                                                                               inputParameters);
        }

        /// <summary>
        /// Gets the deletion mode of a product operation.
        /// (method <see cref="ITransactionService.GetProductOperationDeletionMode"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <param name="productOperation">The product operation concerned.</param>
        /// <returns>The deletion mode of a product operation.</returns>
        public ProductOperationDeletionModeEnum? GetProductOperationDeletionMode(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            // The result is kept as an object so its type can be checked before unboxing.
            object[] inputParameters = new object[] { login, shift, transaction, productOperation };
            // A null result or a result of another type cannot be unboxed, which is why the type
            // test follows.
            object result = ServicesHelper.CallMethod(this.RegisteredServices,
                                                 MethodInfo.GetCurrentMethod(),
                                                 inputParameters);
            // Whenever no service returns an enum value, the result falls back to
            // CancelProductOperation, so this method never returns null despite its nullable
            // return type.
            return new ProductOperationDeletionModeEnum?((result is ProductOperationDeletionModeEnum) ? (ProductOperationDeletionModeEnum)result : ProductOperationDeletionModeEnum.Cancel);
        }

        /// <summary>
        /// Gets if the current transaction is a basket filler.
        /// (method <see cref="ITransactionService.IsBasketFiller"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <returns>Validation indicating whether it's a basket filler or not.</returns>
        public ValidationView IsBasketFiller(LoginView login, ShiftView shift, TransactionView transaction)
        {
            object[] inputParameters = new object[] { login, shift, transaction };
            return ((ValidationView)ServicesHelper.CallMethod(this.RegisteredServices,
                                                              MethodInfo.GetCurrentMethod(),
                                                              inputParameters));
        }
    }
}
