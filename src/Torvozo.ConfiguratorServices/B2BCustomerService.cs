using System.Reflection;
using TorvoZo.Windows.Forms;
using Torvozo.Helpers;
using Torvozo.Services;
using Torvozo.ConfiguratorServices;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Default services above the ObjectPadService class
    /// </summary>
    public class B2BCustomerService : ObjectPadService, IB2BCustomerService
    {
        /// <summary>
        /// Create new b2bCustomer (b2bCustomer pad, main one or root topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>B2BCustomer pad</returns>
        public virtual B2BCustomerView CreateNewB2BCustomer(LoginView login)
        {
            // With tracking on, the unimplemented call is recorded before returning.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            // Default returns null; a registered service is expected to provide the real view.
            return null;
        }
    }
}
