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
    public class CatalogService : ObjectPadService, ICatalogService
    {
        /// <summary>
        /// Create new catalog (catalog pad, main one or root topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>Catalog pad</returns>
        public virtual CatalogView CreateNewCatalog(LoginView login)
        {
            // The trace is written only when method call tracking is on.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            // No catalog is created by default; callers receive null.
            return null;
        }
    }
}
