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
    public class PriceCategoryService : ObjectPadService, IPriceCategoryService
    {
        /// <summary>
        /// Create new priceCategory (priceCategory pad, main one or root topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>PriceCategory pad</returns>
        public virtual PriceCategoryView CreateNewPriceCategory(LoginView login)
        {
            // Traced only when tracking is on.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            // Default returns null; a registered service is needed for a real price category.
            return null;
        }
    }
}
