/*
 * Provides a default IOnLineService whose virtual members each return null, recording the call
 * through ServicesHelper only when method-call tracking is enabled; subclasses can override
 * individual members.
 */
using System.Reflection;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    public class OnLineService : IOnLineService
    {
        #region IOnLineService Members

        public virtual OnLineServiceShortView[] GetServers(LoginView login)
        {
            // GetCurrentMethod passes this member's own reflection info, so the trace names the
            // exact method reached; callers must handle the null that follows either way.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }

        public virtual OnLineServiceShortView[] GetCounters(LoginView login)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }

        public virtual ValidationView ReconnectServerOffLine(LoginView login)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }

        #endregion
    }
}
