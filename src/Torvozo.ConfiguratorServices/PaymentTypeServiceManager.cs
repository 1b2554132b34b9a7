using System.Reflection;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Instanciate all registered or default services
    /// </summary>
    public sealed class PaymentTypeServiceManager : ObjectPadServiceManager, IPaymentTypeService
    {
        // static instance
        private static PaymentTypeServiceManager _myInstance;

        /// <summary>
        /// Constructor hidden cause the class is "static equivalent" in an OOP Context
        /// </summary>
        private PaymentTypeServiceManager()
        {
        }

        /// <summary>
        /// Return instance
        /// </summary>
        public static PaymentTypeServiceManager MyInstance
        {
            get
            {
                // Lazy creation with no lock.
                if (_myInstance == null)
                {
                    _myInstance = new PaymentTypeServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Create new paymentType (paymentType pad, main one or root topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>PaymentType pad</returns>
        public PaymentTypeView CreateNewPaymentType(LoginView login)
        {
            // Argument order must match the parameter order of the service method.
            object[] arguments = 
			{
				login
			};
            // The result is cast to PaymentTypeView, so a registered service must return that type
            // or null.
            return (PaymentTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
        }
    }
}
