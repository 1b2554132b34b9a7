using System.Reflection;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Instanciate all registered or default services
    /// </summary>
    public sealed class PriceCategoryServiceManager : ObjectPadServiceManager, IPriceCategoryService
    {
        // static instance
        private static PriceCategoryServiceManager _myInstance;

        /// <summary>
        /// Constructor hidden cause the class is "static equivalent" in an OOP Context
        /// </summary>
        private PriceCategoryServiceManager()
        {
        }

        /// <summary>
        /// Return instance
        /// </summary>
        public static PriceCategoryServiceManager MyInstance
        {
            get
            {
                // Lazy singleton, not thread safe.
                if (_myInstance == null)
                {
                    _myInstance = new PriceCategoryServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Create new priceCategory (priceCategory pad, main one or root topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>PriceCategory pad</returns>
        public PriceCategoryView CreateNewPriceCategory(LoginView login)
        {
            // Argument order matches the parameters for reflective dispatch.
            object[] arguments = 
			{
				login
			};
            // A null result passes through the cast unchanged.
            return (PriceCategoryView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
        }
    }
}
