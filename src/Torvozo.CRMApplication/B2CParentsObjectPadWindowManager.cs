/*
 * Builds a B2C customer object pad window manager whose only change from its base is a fixed
 * limitation on the source object id.
 */
using Torvozo.CRMServices;
using Torvozo.Services;

namespace Torvozo.CRMApplication
{
    public class B2CParentsObjectPadWindowManager : B2CCustomerObjectPadWindowManager
    {
        /// <summary>
        /// Wraps the given id in a SourceObjectId limitation view and passes it to the base
        /// constructor along with a fixed false flag.
        /// </summary>
        public B2CParentsObjectPadWindowManager(LoginView login, string b2cCustomerSourceId)
            : base(login, new B2CCustomerLimitationView(B2CCustomerLimitationEnum.SourceObjectId,
                b2cCustomerSourceId), false)
        { }
    }
}
