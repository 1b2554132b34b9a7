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
    public class ProductService : ObjectPadService, IProductService
    {
        /// <summary>
        /// Create new product (product pad, main one or root topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>Product pad</returns>
        public virtual ProductView CreateNewProduct(LoginView login)
        {
            // Traced only when tracking is on.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            // No product is created by default.
            return null;
        }
    }
}
