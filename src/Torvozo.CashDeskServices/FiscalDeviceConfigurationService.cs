/*
 * Placeholder fiscal device configuration service whose virtual methods, with one exception,
 * report themselves through ServicesHelper.TraceMethodNotImplemented when
 * TraceHelper.UseMethodCallTracking is on and then return null, so derived classes can override
 * individual members. The exception is IsFiscalDeviceConfigurationModificationAllowed, which never
 * traces and always returns a new ValidationView constructed with false.
 */
using System;
using System.Reflection;
using Torvozo.Helpers;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
    #region FiscalDeviceConfigurationService

    /// <summary>
    /// Default implementation of the FiscalDeviceConfiguration service.
    /// Methods only trace that they are not implemented.
    /// </summary>
    public class FiscalDeviceConfigurationService : IFiscalDeviceConfigurationService
    {

        public virtual FiscalDeviceConfigurationView GetFiscalDeviceConfiguration()
        {
            // The trace only runs when tracking is enabled, but the null return happens either
            // way, so callers must handle null.
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual FiscalDeviceConfigurationView GetFiscalDeviceConfiguration(SettingsLevelEnum levelToUpdate)
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual FiscalDeviceConfigurationValidationView ValidateFiscalDeviceConfiguration(FiscalDeviceConfigurationView FiscalDeviceConfiguration)
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual ValidationView SetFiscalDeviceConfiguration(FiscalDeviceConfigurationView FiscalDeviceConfiguration)
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        public virtual ValidationView InitializeFiscalDevice(LoginView login, FiscalDeviceConfigurationView FiscalDeviceConfiguration)
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        /// <summary>
        /// Unlike the other members, this returns a ValidationView constructed with false rather
        /// than null, so callers get a non-null object by default.
        /// </summary>
        public virtual ValidationView IsFiscalDeviceConfigurationModificationAllowed(LoginView login)
        {
            return new ValidationView( false );
        }

        /// <summary>
        /// The window handle is ignored here; this method only traces and returns null.
        /// </summary>
        public virtual ValidationView ShowServiceDialog(IntPtr windowHandle)
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }

        /// <summary>
        /// Returns null, not an empty array.
        /// </summary>
        public virtual ListItemView[] GetFiscalDeviceConfigurationPorts()
        {
            if (TraceHelper.UseMethodCallTracking) { ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod()); }
            return null;
        }
    }
    #endregion
}
