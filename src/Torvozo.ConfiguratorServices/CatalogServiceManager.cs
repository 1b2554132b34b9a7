using System.Reflection;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Instanciate all registered or default services
    /// </summary>
    public sealed class CatalogServiceManager : ObjectPadServiceManager, ICatalogService
    {
        // static instance
        private static CatalogServiceManager _myInstance;

        /// <summary>
        /// Constructor hidden cause the class is "static equivalent" in an OOP Context
        /// </summary>
        private CatalogServiceManager()
        {
        }

        /// <summary>
        /// Return instance
        /// </summary>
        public static CatalogServiceManager MyInstance
        {
            get
            {
                // Lazy singleton with no lock around creation.
                if (_myInstance == null)
                {
                    _myInstance = new CatalogServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Create new catalog (catalog pad, main one or root topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>Catalog pad</returns>
        public CatalogView CreateNewCatalog(LoginView login)
        {
            // Order must follow the parameters of the service method.
            object[] arguments = 
			{
				login
			};
            // Resolved by reflection on this method, so its name and signature must match
            // ICatalogService.
            return (CatalogView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
        }
    }
}
