using Torvozo.Services;
using CrystalDecisions.CrystalReports.Engine;
using TorvoZo.Windows.Forms;
using System.Reflection;
using Torvozo.Helpers;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Describes methods available on the web services handling the payment operation sub system.
    /// </summary>
    public class PaymentOperationService : IPaymentOperationService
    {
        /// <summary>
        /// Gets the refund preference.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction to which the payment is added.</param>
        /// <param name="paymentOperation">The payment operation linked to the addition.</param>
        /// <returns>The refund preference.</returns>
        public virtual RefundPreferenceView GetRefundPreference(LoginView login, ShiftView shift,
            TransactionView transaction, PaymentOperationView paymentOperation)
        {
            // Default payment-operation stub: tracing is optional, and null is always returned
            // unless a subclass overrides the method.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // Null means no refund preference is available from this service.
            return null;
        }

        /// <summary>
        /// Gets the supported payment types.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction the payment type will be linked to.</param>
        /// <returns>The supported payment types.</returns>
        public virtual PaymentTypeView[] GetPaymentTypes(LoginView login, ShiftView shift, TransactionView transaction)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // Null is returned here rather than an empty array, so callers that merge results must
            // handle null.
            return null;
        }
                
        /// <summary>
        /// Gets the payment type for cash.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction the payment type will be linked to.</param>
        /// <param name="additionnalReferenceId">Optional additional product identifier (for differenciated usages).</param>
        /// <returns>The payment type for cash.</returns>
        public virtual PaymentTypeView GetPaymentTypeForCash(LoginView login, ShiftView shift, 
            TransactionView transaction, string additionnalReferenceId)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // The additional reference is ignored by this default implementation.
            return null;
        }

        /// <summary>
        /// Gets the preferred payment type.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction the payment type will be linked to.</param>
        /// <param name="additionnalReferenceId">Optional addtional product identifier (for differenciated usages).</param>
        /// <returns>The preferred payment type.</returns>
        public virtual PaymentTypeView GetPreferredPaymentType(LoginView login, ShiftView shift, 
            TransactionView transaction, string additionnalReferenceId)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // Null means no preferred payment type is defined.
            return null;
        }

        /// <summary>
        /// Gets the payment type for credit cards.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction the payment type will be linked to.</param>
        /// <param name="additionnalReferenceId">Optional additional product identifier (for differenciated usages).</param>
        /// <returns>The payment type for credit cards.</returns>
        public virtual PaymentTypeView GetPaymentTypeForCreditCard(LoginView login, ShiftView shift, 
            TransactionView transaction, string additionnalReferenceId)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // Null means no credit card payment type is provided.
            return null;
        }

        /// <summary>
        /// Gets the payment type corresponding to the specified id.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="paymentTypeId">The payment type identifier.</param>
        /// <returns>The payment type.</returns>
        public virtual PaymentTypeView GetPaymentType(LoginView login, string paymentTypeId)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // The identifier is not looked up; the result is always null.
            return null;
        }

        /// <summary>
        /// Validates the payment type.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction to which the payment type is added.</param>
        /// <param name="paymentType">The payment type to validate.</param>
        /// <returns>Validation of the payment type.</returns>
        public virtual ValidationView ValidatePaymentType(LoginView login, ShiftView shift, 
            TransactionView transaction, PaymentTypeView paymentType)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // Null is returned rather than a failed validation, so callers see no verdict at all.
            return null;
        }

        /// <summary>
        /// Gets the mandatory payment operations.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction the payment operations will be linked to.</param>
        /// <returns>The mandatory payment operations.</returns>
        public virtual PaymentOperationView[] GetMandatoryPaymentOperations(LoginView login, ShiftView shift, TransactionView transaction)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // Null means that no payments are mandatory as far as this service is concerned.
            return null;
        }

        /// <summary>
        /// Gets the payment operation payment report registered in the cash desk repository.
        /// (method <see cref="IPaymentOperationService.GetPaymentReport"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <param name="paymentOperation">Current payment operation.</param>
        /// <returns>ReportDocument object if success, otherwise null</returns>
        public virtual ReportDocument GetPaymentReport(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // Null means no payment report is available.
            return null;
        }

        /// <summary>
        /// Gets the linked report document registered in the cash desk repository
        /// (method <see cref="IPaymentOperationService.GetLinkedReportDocument"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="e">Hyperlink click event.</param>
        /// <returns>ReportDocument object if success, otherwise null</returns>
        public virtual ReportDocument GetLinkedReportDocument(LoginView login, ShiftView shift, HyperLinkClickEventArgs e)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // The hyperlink arguments are ignored by this default implementation.
            return null;
        }

        /// <summary>
        /// Gets the payment operation associated to a identifier registered in the cash desk repository.
        /// (method <see cref="IPaymentOperationService.GetPaymentOperation"/>).
        /// </summary>
        /// <param name="paymentOperationId">Unique payment operation identifier.</param>
        /// <returns>PaymentOperationView object if success, otherwise null</returns>
        public virtual PaymentOperationView GetPaymentOperation(string paymentOperationId)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // This lookup takes no login, and the default always returns null.
            return null;
        }

        /// <summary>
        /// Applies the payment operation rounding rules to the specified operation and to the remaining amount for 
        /// the transaction.
        /// (method <see cref="IPaymentOperationService.ApplyPaymentOperationRoundingRules"/>).
        /// </summary>
        /// <param name="login">Login of current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">Current transaction.</param>
        /// <param name="paymentOperation">The payment operation to which we want to apply rounding rules.</param>
        /// <param name="remainingAmountInMainCurrency">The remaining amount for the transaction (in the main currency).</param>
        /// <returns>Validation of rounding operation.</returns>
        public virtual ValidationView ApplyPaymentOperationRoundingRules(LoginView login, ShiftView shift, 
            TransactionView transaction, PaymentOperationView paymentOperation, decimal remainingAmountInMainCurrency)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // No rounding is applied, and the remaining amount is left unchanged.
            return null;
        }
    }
}
