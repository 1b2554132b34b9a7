/*
 * Declares payment operation support: a refund preference, lookups of payment types (all of them,
 * by id, or one for cash, credit card or the preferred type), a check on a payment type, the
 * mandatory payment operations of a transaction, Crystal Reports documents for a payment or a
 * clicked link, a lookup of one payment operation, and a rounding step.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    public interface IPaymentOperationService {
        Torvozo.CashDeskServices.RefundPreferenceView GetRefundPreference(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.PaymentOperationView paymentOperation);
        Torvozo.CashDeskServices.PaymentTypeView[] GetPaymentTypes(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction);
        /// <summary>
        /// GetPaymentTypeForCash, GetPreferredPaymentType and GetPaymentTypeForCreditCard share one
        /// parameter list that ends in additionnalReferenceId, and each returns a single
        /// PaymentTypeView. GetPaymentTypes returns them all as an array.
        /// </summary>
        Torvozo.CashDeskServices.PaymentTypeView GetPaymentTypeForCash(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, string additionnalReferenceId);
        Torvozo.CashDeskServices.PaymentTypeView GetPreferredPaymentType(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, string additionnalReferenceId);
        Torvozo.CashDeskServices.PaymentTypeView GetPaymentTypeForCreditCard(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, string additionnalReferenceId);
        /// <summary>
        /// Looks up one type by id with a login alone, without shift or transaction.
        /// </summary>
        Torvozo.CashDeskServices.PaymentTypeView GetPaymentType(Torvozo.CashDeskServices.LoginView login, string paymentTypeId);
        Torvozo.Services.ValidationView ValidatePaymentType(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.PaymentTypeView paymentType);
        /// <summary>
        /// Returns an array of operations for the transaction, which may be empty.
        /// </summary>
        Torvozo.CashDeskServices.PaymentOperationView[] GetMandatoryPaymentOperations(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction);
        /// <summary>
        /// Builds a Crystal Reports document for one payment operation.
        /// </summary>
        CrystalDecisions.CrystalReports.Engine.ReportDocument GetPaymentReport(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.PaymentOperationView paymentOperation);
        /// <summary>
        /// Same signature as IDataCarrierService.GetLinkedReportDocument: login, shift and the
        /// clicked hyperlink arguments.
        /// </summary>
        CrystalDecisions.CrystalReports.Engine.ReportDocument GetLinkedReportDocument(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, TorvoZo.Windows.Forms.HyperLinkClickEventArgs e);   
        /// <summary>
        /// The only member here with no login, taking just the operation's string id.
        /// </summary>
        Torvozo.CashDeskServices.PaymentOperationView GetPaymentOperation(string paymentOperationId);
        /// <summary>
        /// The remaining amount is a C# decimal in the main currency, so a value such as 0.10 is
        /// held exactly rather than as a binary fraction, and the rounding rules work on exact
        /// cents.
        /// </summary>
        Torvozo.Services.ValidationView ApplyPaymentOperationRoundingRules(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.PaymentOperationView paymentOperation, decimal remainingAmountInMainCurrency);
    }
}
