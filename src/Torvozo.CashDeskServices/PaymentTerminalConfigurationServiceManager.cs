using System.Collections.Generic;
using System.Reflection;
using Torvozo.Helpers;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Implementation of methods calls to the PaymentTerminalConfiguration.
    /// Every method calls the method of the registered services by reflection.
    /// - If there is only one service registered the method with the same name is called with the same arguments in this service
    /// - If there are more services registered, different calls are made depending on the case :
    ///     - All services called when return type is void
    ///     - All services called when return type is an array 
    ///     - Calls are made until a different result is reached (when the return value is a bool or an enum)
    /// </summary>
    public sealed class PaymentTerminalConfigurationServiceManager : IPaymentTerminalConfigurationService
    {
        /// <summary>
        /// Created on first read of MyInstance. The private constructor means this is the only
        /// instance handed out.
        /// </summary>
        private static PaymentTerminalConfigurationServiceManager _myInstance;
        private List<IPaymentTerminalConfigurationService> _registeredServices;

        private PaymentTerminalConfigurationServiceManager()
        { }

        public static PaymentTerminalConfigurationServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new PaymentTerminalConfigurationServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Reading this creates the list on demand. Providers are registered by adding them to the
        /// returned list.
        /// </summary>
        public List<IPaymentTerminalConfigurationService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IPaymentTerminalConfigurationService>();
                }
                return _registeredServices;
            }
        }

        public PaymentTerminalConfigurationView GetPaymentTerminalConfiguration()
        {
            // No shortcut for an empty or single-provider registry here. Every call goes through
            // ServicesHelper, with null as the argument array.
            object[] parameters = null;
            return (PaymentTerminalConfigurationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public PaymentTerminalConfigurationView GetPaymentTerminalConfiguration(SettingsLevelEnum levelToUpdate)
        {
            // The array becomes the reflected argument list. GetCurrentMethod selects this
            // overload, so the name and parameters must match the interface.
            object[] parameters = new object[] { levelToUpdate };
            return (PaymentTerminalConfigurationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public PaymentTerminalConfigurationValidationView ValidatePaymentTerminalConfiguration(PaymentTerminalConfigurationView PaymentTerminalConfiguration)
        {
            object[] parameters = new object[] { PaymentTerminalConfiguration };
            // The explicit cast throws if the dispatched result has another type; null passes
            // through.
            return (PaymentTerminalConfigurationValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ValidationView SetPaymentTerminalConfiguration(PaymentTerminalConfigurationView PaymentTerminalConfiguration)
        {
            object[] parameters = new object[] { PaymentTerminalConfiguration };
            // Set and IsModificationAllowed use CallMethodWithIntersection. Switching helpers
            // changes how several providers' answers are combined.
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters); 
        }

        public ValidationView IsPaymentTerminalConfigurationModificationAllowed(LoginView login)
        {
            object[] parameters = new object[] { login };
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ListItemView[] GetPaymentTerminalConfigurationPorts()
        {
            // Uses the CallMethod overload without an argument array, because this method takes no
            // parameters.
            return (ListItemView[])ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod());
        }
    }
}
