using System.Reflection;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Instanciate all registered or default services
    /// </summary>
    public sealed class ProductServiceManager : ObjectPadServiceManager, IProductService
    {
        // static instance
        private static ProductServiceManager _myInstance;

        /// <summary>
        /// Constructor hidden cause the class is "static equivalent" in an OOP Context
        /// </summary>
        private ProductServiceManager()
        {
        }

        /// <summary>
        /// Return instance
        /// </summary>
        public static ProductServiceManager MyInstance
        {
            get
            {
                // Lazy creation with no lock.
                if (_myInstance == null)
                {
                    _myInstance = new ProductServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Create new product (product pad, main one or root topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>Product pad</returns>
        public ProductView CreateNewProduct(LoginView login)
        {
            // Argument order must match the service parameters.
            object[] arguments = 
			{
				login
			};
            // Dispatched by method signature to the registered product services.
            return (ProductView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
        }
    }
}
