using Torvozo.CRMServices;
using Torvozo.Services;

namespace Torvozo.CRMApplication
{
    /**
     * Generates a PadWindow for the children, based on the B2CCustomerSourceId filter specified at the constructor.
     **/
    internal class B2CChildrenObjectPadWindowManager : B2CCustomerObjectPadWindowManager
    {
        /// <summary>
        /// Lists the children of the given source customer id; never opened in cash desk mode.
        /// </summary>
        public B2CChildrenObjectPadWindowManager(LoginView login, string b2cCustomerSourceId) :
            base(login, new B2CCustomerLimitationView(B2CCustomerLimitationEnum.Children, b2cCustomerSourceId), false)
        {
        }
    }
}
