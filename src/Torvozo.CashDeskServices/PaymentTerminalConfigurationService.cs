/*
 * Placeholder payment terminal configuration service. When TraceHelper.UseMethodCallTracking is
 * on, every virtual method reports itself via ServicesHelper.TraceMethodNotImplemented, and every
 * method then returns null, leaving real behaviour to overriding classes.
 */
using System.Reflection;
using Torvozo.Helpers;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
    #region PaymentTerminalConfigurationService

    /// <summary>
    /// Default implementation of the PaymentTerminalConfiguration service.
    /// Methods only trace that they are not implemented.
    /// </summary>
    public class PaymentTerminalConfigurationService : IPaymentTerminalConfigurationService
    {

        public virtual PaymentTerminalConfigurationView GetPaymentTerminalConfiguration()
        {
            // MethodBase.GetCurrentMethod hands the trace the running method, so an override that
            // calls base is reported under this base method.
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual PaymentTerminalConfigurationView GetPaymentTerminalConfiguration(SettingsLevelEnum levelToUpdate)
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual PaymentTerminalConfigurationValidationView ValidatePaymentTerminalConfiguration(PaymentTerminalConfigurationView PaymentTerminalConfiguration)
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual ValidationView SetPaymentTerminalConfiguration(PaymentTerminalConfigurationView PaymentTerminalConfiguration)
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        /// <summary>
        /// Unlike the fiscal device service, which returns a ValidationView constructed with false,
        /// this default returns null, so callers cannot count on a non-null answer.
        /// </summary>
        public virtual ValidationView IsPaymentTerminalConfigurationModificationAllowed(LoginView login)
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        /// <summary>
        /// Returns null rather than an empty array, so callers listing ports must check for null.
        /// </summary>
        public virtual ListItemView[] GetPaymentTerminalConfigurationPorts()
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }
    }
    #endregion
}
