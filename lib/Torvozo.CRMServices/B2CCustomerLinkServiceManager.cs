using System.Collections.Generic;
using System.Reflection;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// Forwards the questions on the links between customers to the registered services; the first answer given is kept.
    /// </summary>
    public sealed class B2CCustomerLinkServiceManager : IB2CCustomerLinkService
    {
        private static B2CCustomerLinkServiceManager _myInstance;

        private B2CCustomerLinkServiceManager()
        {
        }

        public static B2CCustomerLinkServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new B2CCustomerLinkServiceManager();
                }
                return _myInstance;
            }
        }

        private List<IB2CCustomerLinkService> _registeredServices;

        public List<IB2CCustomerLinkService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IB2CCustomerLinkService>();
                }
                return _registeredServices;
            }
        }

        public ValidationView RemoveChildLink(LoginView login, ShortView parent, ShortView child) { return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, parent, child); }
    }
}
