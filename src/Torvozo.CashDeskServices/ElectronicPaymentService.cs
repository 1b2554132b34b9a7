/*
 * Base IElectronicPaymentService whose virtual methods do nothing but, when
 * TraceHelper.UseMethodCallTracking is set, report the current method to
 * ServicesHelper.TraceMethodNotImplemented before returning null. A payment service derives from
 * it and overrides just the calls it supports, so every method it leaves alone answers null.
 */
using System.Reflection;

using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Helper Service for IElectronicPaymentService implementiations
    /// </summary>
    public class ElectronicPaymentService : IElectronicPaymentService
    {
        #region IElectronicPaymentService

        /// <summary>
        /// With tracking off nothing is recorded, and the caller still gets null.
        /// </summary>
        public virtual ValidationView InitPaymentTerminal(LoginView login)
        {
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

            return null;
        }

        /// <summary>
        /// A derived service that skips this override makes StartPayment return a null
        /// ElectronicPaymentView rather than a NotHandled status.
        /// </summary>
        public virtual ElectronicPaymentView StartPayment(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation)
        {
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

            return null;
        }

        public virtual ElectronicPaymentView CheckPayment(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation, ElectronicPaymentView electronicPayment)
        {
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

            return null;
        }

        public virtual ValidationView CancelPayment(LoginView login, ShiftView shift, TransactionView transaction, ElectronicPaymentView electronicPayment)
        {
            if (TraceHelper.UseMethodCallTracking)
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

            return null;
        }

        #endregion
    }
}
