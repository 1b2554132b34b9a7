using System.Collections.Generic;
using System.Reflection;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Implementation of methods calls to the receiptConfiguration.
    /// Every method calls the method of the registered services by reflection.
    /// - If there is only one service registered the method with the same name is called with the same arguments in this service
    /// - If there are more services registered, different calls are made depending on the case :
    ///     - All services called when return type is void
    ///     - All services called when return type is an array 
    ///     - Calls are made until a different result is reached (when the return value is a bool or an enum)
    /// </summary>
    public sealed class ReceiptConfigurationServiceManager : IReceiptConfigurationService
    {
        /// <summary>
        /// Created on first read of MyInstance. The private constructor means this is the only
        /// instance handed out.
        /// </summary>
        private static ReceiptConfigurationServiceManager _myInstance;
        private List<IReceiptConfigurationService> _registeredServices;

        private ReceiptConfigurationServiceManager()
        { }

        public static ReceiptConfigurationServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new ReceiptConfigurationServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Reading this creates the list on demand. Providers are registered by adding them to the
        /// returned list.
        /// </summary>
        public List<IReceiptConfigurationService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IReceiptConfigurationService>();
                }
                return _registeredServices;
            }
        }

        public ReceiptConfigurationView GetReceiptConfiguration()
        {
            // No shortcut for an empty or single-provider registry. Every call goes through
            // ServicesHelper, with null as the argument array.
            object[] parameters = null;
            return (ReceiptConfigurationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ReceiptConfigurationView GetReceiptConfiguration(SettingsLevelEnum levelToUpdate)
        {
            // GetCurrentMethod selects this overload. Dispatch depends on the name and parameter
            // list matching IReceiptConfigurationService exactly.
            object[] parameters = new object[] { levelToUpdate };
            return (ReceiptConfigurationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ReceiptConfigurationValidationView ValidateReceiptConfiguration(ReceiptConfigurationView receiptConfiguration)
        {
            object[] parameters = new object[] { receiptConfiguration };
            // The explicit cast throws if the dispatched result has another type; null passes
            // through.
            return (ReceiptConfigurationValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ValidationView SetReceiptConfiguration(ReceiptConfigurationView receiptConfiguration)
        {
            object[] parameters = new object[] { receiptConfiguration };
            // Set and IsModificationAllowed use CallMethodWithIntersection. Switching helpers
            // changes how several providers' answers are combined.
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters); 
        }

        public ValidationView IsReceiptConfigurationModificationAllowed(LoginView login)
        {
            object[] parameters = new object[] { login };
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ReceiptView GetDefaultReceipt()
        {
            object[] parameters = null;
            // A single ReceiptView goes through CallMethod, like the configuration getters.
            return (ReceiptView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ListItemView[] GetAvailablePrinters()
        {

            // The list getters below pass null arguments. The array return type selects the
            // helper's handling for several providers.
            object[] parameters = null;
            return (ListItemView[])ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ListItemView[] GetAvailableTemplates()
        {
            object[] parameters = null;
            return (ListItemView[])ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ListItemView[] GetAvailableContexts()
        {
            object[] parameters = null;
            return (ListItemView[])ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ListItemView[] GetAvailableAddresseeCaptureModes()
        {
            object[] parameters = null;
            return (ListItemView[])ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ListItemView[] GetAvailableCommentCaptureModes()
        {
            object[] parameters = null;
            return (ListItemView[])ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }
    }
}
