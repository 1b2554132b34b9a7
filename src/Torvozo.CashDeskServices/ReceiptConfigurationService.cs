/*
 * Placeholder receipt configuration service. When TraceHelper.UseMethodCallTracking is true, every
 * virtual method reports itself through ServicesHelper.TraceMethodNotImplemented, and every method
 * then returns null regardless of tracking. The members cover getting a receipt configuration
 * (optionally for a settings level), validating and saving it, a modification check, a default
 * receipt, and five lists of choices: printers, templates, contexts, and addressee and comment
 * capture modes.
 */
using System.Reflection;
using Torvozo.Helpers;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Default implementation of the receiptConfiguration service.
    /// Methods only trace that they are not implemented.
    /// </summary>
    public class ReceiptConfigurationService : IReceiptConfigurationService
    {
        public virtual ReceiptConfigurationView GetReceiptConfiguration()
        {
            // Tracking is read on each call, so changing TraceHelper.UseMethodCallTracking at run
            // time changes whether later calls are traced.
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual ReceiptConfigurationView GetReceiptConfiguration(SettingsLevelEnum levelToUpdate)
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual ReceiptConfigurationValidationView ValidateReceiptConfiguration(ReceiptConfigurationView receiptConfiguration)
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        /// <summary>
        /// The argument is not read, and the result is null whatever configuration is passed.
        /// </summary>
        public virtual ValidationView SetReceiptConfiguration(ReceiptConfigurationView receiptConfiguration)
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        /// <summary>
        /// Returns null here, unlike the fiscal device service's default, which returns a
        /// ValidationView constructed with false.
        /// </summary>
        public virtual ValidationView IsReceiptConfigurationModificationAllowed(LoginView login)
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual ReceiptView GetDefaultReceipt()
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        /// <summary>
        /// Each list getter from here on returns null rather than an empty array, so callers
        /// enumerating printers, templates, contexts or capture modes need a null check first.
        /// </summary>
        public virtual ListItemView[] GetAvailablePrinters()
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual ListItemView[] GetAvailableTemplates()
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual ListItemView[] GetAvailableContexts()
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual ListItemView[] GetAvailableAddresseeCaptureModes()
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual ListItemView[] GetAvailableCommentCaptureModes()
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }
    }
}
