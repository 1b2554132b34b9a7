/*
 * Base transaction service whose operations are all virtual stubs: each one, when
 * TraceHelper.UseMethodCallTracking is true, passes the running method's reflection info to
 * ServicesHelper.TraceMethodNotImplemented and then returns null. A derived service overrides the
 * operations it supports; any it leaves alone hand callers null, so every result here, whether
 * ValidationView, view arrays, reports, images or the nullable deletion mode, needs a null check.
 * No fields are declared, so calls depend on no shared state or order in this class.
 */
using System.Reflection;
using TorvoZo.Windows.Forms;
using Torvozo.Helpers;
using Torvozo.Services;
using System.Drawing;
using CrystalDecisions.CrystalReports.Engine;
namespace Torvozo.CashDeskServices
{
	public class TransactionService : ObjectPadService, ITransactionService
	{
		public virtual TransactionView CreateTransaction(LoginView login, ShiftView shift)
		{
			// GetCurrentMethod is called inside the condition, so the reflection lookup is paid
			// only while tracking is on; the same guard repeats in every method below.
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			// Null rather than a new TransactionView: callers that create a transaction get
			// nothing until a subclass overrides this.
			return null;
		}

		public virtual ValidationView CloseTransaction(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Receives the full login, shift and transaction context, whereas EndPersistence receives
		/// only a commit flag.
		/// </summary>
		public virtual ValidationView BeginPersistence(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// With the commit flag as its only input, an override that needs the transaction must keep
		/// it in its own state.
		/// </summary>
		public virtual ValidationView EndPersistence(bool commit)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Returns null, not a ValidationView, so code reading the validation outcome must test for
		/// null before using it.
		/// </summary>
		public virtual ValidationView ValidateProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Takes the same four arguments as ValidateProductOperation and likewise returns null
		/// here.
		/// </summary>
		public virtual ValidationView AddProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Batch counterpart taking ExtendedProductOperationView items; null comes back whether the
		/// array is empty, null or full.
		/// </summary>
		public virtual ValidationView AddProductOperations(LoginView login, ShiftView shift, TransactionView transaction, ExtendedProductOperationView[] extendedProductOperations)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Mirrors AddProductOperation's arguments; ValidateRemoveProductOperation further down
		/// takes the same set.
		/// </summary>
		public virtual ValidationView RemoveProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Same arguments, cancellation mode included, as CancelProductOperation, which returns
		/// operations rather than a validation.
		/// </summary>
		public virtual ValidationView ValidateCancelProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductCancellationModeEnum mode)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Null rather than an empty array, so a foreach over the result throws
		/// NullReferenceException unless the caller checks first.
		/// </summary>
		public virtual ProductOperationView[] GetProductOperations(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Gives null whatever filter and attributes are passed, so filtering callers need the same
		/// null check as for GetProductOperations.
		/// </summary>
		public virtual ProductOperationView[] GetFilteredProductOperations(LoginView login, ShiftView shift, TransactionView transaction, FilterView filter, AttributeView[] attributes)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Payment counterpart of AddProductOperation, built on PaymentOperationView; returns null
		/// here.
		/// </summary>
		public virtual ValidationView AddPaymentOperation(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Returns null like the other removal methods; this class holds no payment state to
		/// change.
		/// </summary>
		public virtual ValidationView RemovePaymentOperation(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Null, not an empty array; iterate only after a null check.
		/// </summary>
		public virtual PaymentOperationView[] GetPaymentOperations(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Same filter signature as GetFilteredProductOperations and the same null result.
		/// </summary>
		public virtual PaymentOperationView[] GetFilteredPaymentOperations(LoginView login, ShiftView shift, TransactionView transaction, FilterView filter, AttributeView[] attributes)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Needs only the login and an id; returns null for every id, null or empty ones included.
		/// </summary>
		public virtual TransactionView GetTransaction(LoginView login, string transactionId)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Typed as a Crystal Reports ReportDocument; null here, so nothing can be loaded, exported
		/// or shown from the result.
		/// </summary>
		public virtual ReportDocument GetTransactionReport(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Takes HyperLinkClickEventArgs from TorvoZo.Windows.Forms, which is why this service
		/// references that forms library; null here.
		/// </summary>
		public virtual ReportDocument GetLinkedReportDocument(LoginView login, ShiftView shift, HyperLinkClickEventArgs e)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;

		}

		/// <summary>
		/// Unlike ValidateCancelProductOperation it returns a product operation array; null, not
		/// empty, in this base.
		/// </summary>
		public virtual ProductOperationView[] CancelProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductCancellationModeEnum mode)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// No ValidationView is produced for any TransactionFunctionEnum value; callers get null.
		/// </summary>
		public virtual ValidationView GetTransactionRight(LoginView login, ShiftView shift, TransactionView transaction, TransactionFunctionEnum function)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Shares its arguments with RemoveProductOperation; returns null.
		/// </summary>
		public virtual ValidationView ValidateRemoveProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Takes both an attribute array and the chosen InvoiceReportView; yields a null report
		/// here.
		/// </summary>
		public virtual ReportDocument GetInvoiceReport(LoginView login, ShiftView shift, TransactionView transaction, AttributeView[] attributes, InvoiceReportView invoiceReport)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// The four GetInvoiceReports methods return InvoiceReportView arrays for end of
		/// transaction, a batch, or on demand in standard or reduced format; all give null.
		/// </summary>
		public virtual InvoiceReportView[] GetInvoiceReportsForEndTransaction(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Only this one and PrintInvoiceReports accept an array of transactions instead of one.
		/// </summary>
		public virtual InvoiceReportView[] GetInvoiceReportsForTransactionBatch(LoginView login, ShiftView shift, TransactionView[] transactions)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		public virtual InvoiceReportView[] GetInvoiceReportsOnDemandWithStandardFormat(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		public virtual InvoiceReportView[] GetInvoiceReportsOnDemandWithReducedFormat(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Looks up by addresseeId plus invoice report; returns null rather than an
		/// EMailAttributeTypeView.
		/// </summary>
		public virtual EMailAttributeTypeView GetInvoiceEMailAttributeType(LoginView login, ShiftView shift, TransactionView transaction, string addresseeId, InvoiceReportView invoiceReport)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Same inputs as GetInvoiceEMailAttributeType but yields an EMailView; null here.
		/// </summary>
		public virtual EMailView GetInvoiceEMail(LoginView login, ShiftView shift, TransactionView transaction, string addresseeId, InvoiceReportView invoiceReport)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// The target address arrives as a plain string; nothing is sent and null is returned.
		/// </summary>
		public virtual ValidationView SendInvoiceReport(LoginView login, ShiftView shift, TransactionView transaction, AttributeView[] attributes, InvoiceReportView invoiceReport, string emailAddress)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Single-transaction print; PrintInvoiceReports below takes a transaction array with the
		/// same other arguments.
		/// </summary>
		public virtual ValidationView PrintInvoiceReport(LoginView login, ShiftView shift, TransactionView transaction, AttributeView[] attributes, InvoiceReportView invoiceReport)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		public virtual ValidationView PrintInvoiceReports(LoginView login, ShiftView shift, TransactionView[] transactions, AttributeView[] attributes, InvoiceReportView invoiceReport)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Shares addressee and invoice report inputs with GetInvoiceAttributeTypes; both return
		/// null.
		/// </summary>
		public virtual ValidationView ValidateInvoiceAttribute(LoginView login, ShiftView shift, TransactionView transaction, string addresseeId, InvoiceReportView invoiceReport)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		public virtual AttributeTypeView[] GetInvoiceAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, string addresseeId, InvoiceReportView invoiceReport)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Returns a System.Drawing.Image, hence that using; null here, so a caller drawing the
		/// logo must skip it.
		/// </summary>
		public virtual Image GetTransactionLogo(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Returns null instead of a ProductOperationView for the given product operation.
		/// </summary>
		public virtual ProductOperationView GetTransactionDiscountProductOperation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Returns null and leaves the shift view as passed.
		/// </summary>
		public virtual ValidationView UpdateShiftFromOrderVoucher(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Null instead of a TransactionActionView array; check before iterating.
		/// </summary>
		public virtual TransactionActionView[] GetTransactionActions(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Declared as a nullable enum, so the null returned here is an ordinary value callers test
		/// with HasValue rather than a missing object.
		/// </summary>
		public virtual ProductOperationDeletionModeEnum? GetProductOperationDeletionMode(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Named like a yes-or-no question yet typed ValidationView; the answer here is null,
		/// neither yes nor no.
		/// </summary>
		public virtual ValidationView IsBasketFiller(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			return null;
		}
	}
}
