using System.Reflection;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Instanciate all registered or default services
    /// </summary>
    public sealed class B2BCustomerServiceManager : ObjectPadServiceManager, IB2BCustomerService
    {
        // static instance
        private static B2BCustomerServiceManager _myInstance;

        /// <summary>
        /// Constructor hidden cause the class is "static equivalent" in an OOP Context
        /// </summary>
        private B2BCustomerServiceManager()
        {
        }

        /// <summary>
        /// Return instance
        /// </summary>
        public static B2BCustomerServiceManager MyInstance
        {
            get
            {
                // Created on first access; not synchronised between threads.
                if (_myInstance == null)
                {
                    _myInstance = new B2BCustomerServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Create new b2bCustomer (b2bCustomer pad, main one or root topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>B2BCustomer pad</returns>
        public B2BCustomerView CreateNewB2BCustomer(LoginView login)
        {
            // Packed in parameter order for the reflective call.
            object[] arguments = 
			{
				login
			};
            // The cast fails at run time if the service returns an object of another type.
            return (B2BCustomerView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
        }

    }
}
