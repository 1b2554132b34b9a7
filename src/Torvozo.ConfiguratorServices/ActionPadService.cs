using System;
using System.Reflection;
using TorvoZo.Windows.Forms;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Default services above the ObjectPadService class
    /// </summary>
    public class ActionPadService : ObjectPadService, IActionPadService
    {
        /// <summary>
        /// Create new action pad (activities, groups, boarding action, ...)
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>Action pad</returns>
        public virtual ActionPadView CreateNewActionPad(LoginView login)
        {
            // Tracing is optional; with it off, the stub returns null without a trace.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            // Default stub: no pad is created, so callers must handle null.
            return null;
        }
    }
}
