/*
 * Declares the life of a sale transaction at the cash desk, and extends IObjectPadService. It
 * covers creating and closing a transaction and adding, validating, removing and cancelling its
 * product and payment operations. It also covers its reports and producing invoices on paper or by
 * e-mail. Persistence is bracketed by BeginPersistence, which takes the full context, and
 * EndPersistence, which takes only a commit flag.
 */
using System.Drawing;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	//------------------------- CashDesk.ITransactionService --------------------------
	public interface ITransactionService : IObjectPadService
	{
		TransactionView CreateTransaction(LoginView login, ShiftView shift);
		ValidationView CloseTransaction(LoginView login, ShiftView shift, TransactionView transaction);
		ValidationView BeginPersistence(LoginView login, ShiftView shift, TransactionView transaction);
		/// <summary>
		/// Has no login, shift or transaction argument, so the work it ends must be known to the
		/// implementation rather than passed in.
		/// </summary>
		ValidationView EndPersistence(bool commit);
		ValidationView ValidateProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		ValidationView AddProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		/// <summary>
		/// Batch form of AddProductOperation, taking ExtendedProductOperationView items.
		/// </summary>
		ValidationView AddProductOperations(LoginView login, ShiftView shift, TransactionView transaction, ExtendedProductOperationView[] extendedProductOperations);
		ValidationView RemoveProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		/// <summary>
		/// mode is a [Flags] ProductCancellationModeEnum, so for example IssuedProducts |
		/// NotIssuedProducts is 0x0003; CancelProductOperation takes the same mode.
		/// </summary>
		ValidationView ValidateCancelProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductCancellationModeEnum mode);
		/// <summary>
		/// Answers with the resulting product operations, not a ValidationView.
		/// </summary>
		ProductOperationView[] CancelProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductCancellationModeEnum mode);
		ProductOperationView[] GetProductOperations(LoginView login, ShiftView shift, TransactionView transaction);
		/// <summary>
		/// Narrows the operations by a FilterView and its attribute values;
		/// GetFilteredPaymentOperations does the same for payments.
		/// </summary>
		ProductOperationView[] GetFilteredProductOperations(LoginView login, ShiftView shift, TransactionView transaction, FilterView filter, AttributeView[] attributes);
		ValidationView AddPaymentOperation(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation);
		ValidationView RemovePaymentOperation(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation);
		PaymentOperationView[] GetPaymentOperations(LoginView login, ShiftView shift, TransactionView transaction);
		PaymentOperationView[] GetFilteredPaymentOperations(LoginView login, ShiftView shift, TransactionView transaction, FilterView filter, AttributeView[] attributes);
		TransactionView GetTransaction(LoginView login, string transactionId);
		CrystalDecisions.CrystalReports.Engine.ReportDocument GetTransactionReport(LoginView login, ShiftView shift, TransactionView transaction);
		CrystalDecisions.CrystalReports.Engine.ReportDocument GetLinkedReportDocument(LoginView login, ShiftView shift, TorvoZo.Windows.Forms.HyperLinkClickEventArgs e);
		/// <summary>
		/// The function to check is a TransactionFunctionEnum value, and the answer is a
		/// ValidationView.
		/// </summary>
		ValidationView GetTransactionRight(LoginView login, ShiftView shift, TransactionView transaction, TransactionFunctionEnum function);
		ValidationView ValidateRemoveProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		/// <summary>
		/// Builds one invoice report from the invoice report view chosen through one of the four
		/// getters below.
		/// </summary>
		CrystalDecisions.CrystalReports.Engine.ReportDocument GetInvoiceReport(LoginView login, ShiftView shift, TransactionView transaction, AttributeView[] attributes, InvoiceReportView invoiceReport);
		/// <summary>
		/// Invoice report choices for the end of a transaction, for a batch of transactions, and on
		/// demand in a standard or a reduced format.
		/// </summary>
		InvoiceReportView[] GetInvoiceReportsForEndTransaction(LoginView login, ShiftView shift, TransactionView transaction);
		InvoiceReportView[] GetInvoiceReportsForTransactionBatch(LoginView login, ShiftView shift, TransactionView[] transactions);
		InvoiceReportView[] GetInvoiceReportsOnDemandWithStandardFormat(LoginView login, ShiftView shift, TransactionView transaction);
		InvoiceReportView[] GetInvoiceReportsOnDemandWithReducedFormat(LoginView login, ShiftView shift, TransactionView transaction);
		/// <summary>
		/// The next several members take an addressee id string along with the invoice report.
		/// </summary>
		EMailAttributeTypeView GetInvoiceEMailAttributeType(LoginView login, ShiftView shift, TransactionView transaction, string addresseeId, InvoiceReportView invoiceReport);
		EMailView GetInvoiceEMail(LoginView login, ShiftView shift, TransactionView transaction, string addresseeId, InvoiceReportView invoiceReport);
		/// <summary>
		/// Sends to the e-mail address given as a plain string.
		/// </summary>
		ValidationView SendInvoiceReport(LoginView login, ShiftView shift, TransactionView transaction, AttributeView[] attributes, InvoiceReportView invoiceReport, string emailAddress);
		ValidationView PrintInvoiceReport(LoginView login, ShiftView shift, TransactionView transaction, AttributeView[] attributes, InvoiceReportView invoiceReport);
		/// <summary>
		/// Batch form of PrintInvoiceReport over an array of transactions.
		/// </summary>
		ValidationView PrintInvoiceReports(LoginView login, ShiftView shift, TransactionView[] transactions, AttributeView[] attributes, InvoiceReportView invoiceReport);
		ValidationView ValidateInvoiceAttribute(LoginView login, ShiftView shift, TransactionView transaction, string addresseeId, InvoiceReportView invoiceReport);
		AttributeTypeView[] GetInvoiceAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, string addresseeId, InvoiceReportView invoiceReport);
		/// <summary>
		/// Returns a System.Drawing.Image.
		/// </summary>
		Image GetTransactionLogo(LoginView login, ShiftView shift, TransactionView transaction);
		ProductOperationView GetTransactionDiscountProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		ValidationView UpdateShiftFromOrderVoucher(LoginView login, ShiftView shift, TransactionView transaction);
		TransactionActionView[] GetTransactionActions(LoginView login, ShiftView shift, TransactionView transaction);
		/// <summary>
		/// Nullable result, so a caller has to handle null besides the three deletion modes.
		/// </summary>
		ProductOperationDeletionModeEnum? GetProductOperationDeletionMode(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		/// <summary>
		/// Answers with a ValidationView rather than a bool.
		/// </summary>
		ValidationView IsBasketFiller(LoginView login, ShiftView shift, TransactionView transaction);
	}
} //namespace
