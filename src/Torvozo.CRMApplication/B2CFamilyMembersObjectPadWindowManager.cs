using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Services;

namespace Torvozo.CRMApplication
{
    /**
     * Generates a PadWindow for the family members, based on the B2CCustomerFamilyId filter specified at the constructor.
     **/
    public class B2CFamilyMembersObjectPadWindowManager : B2CCustomerObjectPadWindowManager
    {
        /// <summary>
        /// Lists the members of the given family id; never opened in cash desk mode.
        /// </summary>
        public B2CFamilyMembersObjectPadWindowManager(LoginView login, string b2cCustomerFamilyId) :
            base(login, new B2CCustomerLimitationView(B2CCustomerLimitationEnum.FamilyMembers, b2cCustomerFamilyId), false)
        {
        }
    }
}
