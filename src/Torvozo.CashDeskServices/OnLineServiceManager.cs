/*
 * Presents one IOnLineService facade over a list of registered services, reachable through a
 * lazily created single instance. Each interface call packs its login argument into an array and
 * hands the list, the current method's reflection info and that array to ServicesHelper, then
 * casts the returned object to the interface's return type. Services must be added to
 * RegisteredServices before calls can reach them.
 */
using System.Collections.Generic;
using System.Reflection;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    public sealed class OnLineServiceManager : IOnLineService
    {
        private static OnLineServiceManager _myInstance;
        private List<IOnLineService> _registeredServices;

        private OnLineServiceManager()
        {
        }

        public static OnLineServiceManager MyInstance
        {
            get
            {
                // Creation is deferred to first access, and the private constructor keeps other
                // code from making further instances.
                if (_myInstance == null)
                {
                    _myInstance = new OnLineServiceManager();
                }
                return _myInstance;
            }
        }

        public List<IOnLineService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IOnLineService>();
                }
                return _registeredServices;
            }
        }

        #region IOnLineService Members

        public OnLineServiceShortView[] GetServers(LoginView login)
        {
            object[] parameterVariation = { login };
            // The cast expects the helper to return an OnLineServiceShortView array or null.
            return (OnLineServiceShortView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public OnLineServiceShortView[] GetCounters(LoginView login)
        {
            object[] parameterVariation = { login };
            return (OnLineServiceShortView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public ValidationView ReconnectServerOffLine(LoginView login)
        {
            object[] parameterVariation = { login };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        #endregion
    }
}
