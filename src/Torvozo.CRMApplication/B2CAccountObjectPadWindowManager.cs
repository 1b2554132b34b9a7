using Torvozo.CRMServices;
using Torvozo.Services;

namespace Torvozo.CRMApplication
{
    /**
     * Generates a PadWindow for the account, based on the B2CCustomerId filter specified at the constructor.
     **/
    internal class B2CAccountObjectPadWindowManager : B2CCustomerObjectPadWindowManager
    {
        /// <summary>
        /// Lists the accounts tied to the given customer id; never opened in cash desk mode.
        /// </summary>
        public B2CAccountObjectPadWindowManager(LoginView login, string b2cCustomerId) :
            base(login, new B2CCustomerLimitationView(B2CCustomerLimitationEnum.Account, b2cCustomerId), false)
        {
        }
    }
}
