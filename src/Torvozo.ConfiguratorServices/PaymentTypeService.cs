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
    public class PaymentTypeService : ObjectPadService, IPaymentTypeService
    {
        /// <summary>
        /// Create new paymentType (paymentType pad, main one or root topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>PaymentType pad</returns>
        public virtual PaymentTypeView CreateNewPaymentType(LoginView login)
        {
            // Tracing depends on the global tracking switch.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            // Default stub returns null.
            return null;
        }
    }
}
