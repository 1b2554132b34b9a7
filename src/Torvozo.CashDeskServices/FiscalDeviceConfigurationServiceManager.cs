using System;
using System.Collections.Generic;
using System.Reflection;

using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Implementation of methods calls to the FiscalDeviceConfiguration.
    /// Every method calls the method of the registered services by reflection.
    /// - If there is only one service registered the method with the same name is called with the same arguments in this service
    /// - If there are more services registered, different calls are made depending on the case :
    ///     - All services called when return type is void
    ///     - All services called when return type is an array 
    ///     - Calls are made until a different result is reached (when the return value is a bool or an enum)
    /// </summary>
    public sealed class FiscalDeviceConfigurationServiceManager : IFiscalDeviceConfigurationService
    {
        /// <summary>
        /// Created on first read of MyInstance. The private constructor means this is the only
        /// instance handed out.
        /// </summary>
        private static FiscalDeviceConfigurationServiceManager _myInstance;
        /// <summary>
        /// Stays null until RegisteredServices is first read.
        /// </summary>
        private List<IFiscalDeviceConfigurationService> _registeredServices;

        private FiscalDeviceConfigurationServiceManager()
        {
        }

        public static FiscalDeviceConfigurationServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new FiscalDeviceConfigurationServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Reading this creates the list on demand. Providers are registered by adding them to the
        /// returned list.
        /// </summary>
        public List<IFiscalDeviceConfigurationService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IFiscalDeviceConfigurationService>();
                }
                return _registeredServices;
            }
        }

        public FiscalDeviceConfigurationView GetFiscalDeviceConfiguration()
        {
            // Reads the field, not the property, so an empty registry returns null without
            // creating the list.
            if (_registeredServices == null || _registeredServices.Count == 0) { return null; }
            // With exactly one provider, the call goes straight to it without reflection.
            if (_registeredServices.Count == 1) { return _registeredServices[0].GetFiscalDeviceConfiguration(); }
            // GetCurrentMethod selects this overload. Dispatch depends on the name and parameter
            // list matching IFiscalDeviceConfigurationService exactly.
            return (FiscalDeviceConfigurationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod());
        }

        public FiscalDeviceConfigurationView GetFiscalDeviceConfiguration(SettingsLevelEnum levelToUpdate)
        {
            // The array becomes the reflected argument list, so its order must follow the service
            // method's parameters.
            object[] parameters = new object[] { levelToUpdate };
            return (FiscalDeviceConfigurationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public FiscalDeviceConfigurationValidationView ValidateFiscalDeviceConfiguration(FiscalDeviceConfigurationView FiscalDeviceConfiguration)
        {
            object[] parameters = new object[] { FiscalDeviceConfiguration };
            // The explicit cast throws if the dispatched result has another type; null passes
            // through.
            return (FiscalDeviceConfigurationValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ValidationView SetFiscalDeviceConfiguration(FiscalDeviceConfigurationView FiscalDeviceConfiguration)
        {
            object[] parameters = new object[] { FiscalDeviceConfiguration };
            // Set, Initialize and IsModificationAllowed go through CallMethodWithIntersection
            // instead of CallMethod. Switching helpers changes how several providers' answers are
            // combined.
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ValidationView InitializeFiscalDevice(LoginView login, FiscalDeviceConfigurationView FiscalDeviceConfiguration)
        {
            // Login comes first and the configuration second, matching the declared parameter
            // order.
            object[] parameters = new object[] { login, FiscalDeviceConfiguration };
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }

        public ValidationView IsFiscalDeviceConfigurationModificationAllowed(LoginView login)
        {
            object[] parameters = new object[] { login };
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);

        }

        public ValidationView ShowServiceDialog(IntPtr windowHandle)
        {
            // The window handle is boxed into the argument array.
            object[] parameters = new object[] { windowHandle };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), parameters);
        }
        public ListItemView[] GetFiscalDeviceConfigurationPorts()
        {
            // Uses the CallMethod overload without an argument array, because this method takes no
            // parameters.
            return (ListItemView[])ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod());
        }
    }
}
