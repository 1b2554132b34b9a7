/*
 * Wraps a loaded or newly created customer view as a customer-group object. All constructor
 * arguments pass unchanged to BasicB2CCustomer, and ContactType always reports B2CCustomerGroup.
 */
using TorvoZo.Windows.Forms;
using Torvozo.Services;
using Torvozo.CRMServices;

namespace Torvozo.CRMApplication
{
    internal class B2CCustomerGroup : BasicB2CCustomer
    {
        public B2CCustomerGroup(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView b2cCustomerView, bool isObjectCreating):
            base(windowManagerOwner, login, b2cCustomerView, isObjectCreating)
        { }

        public B2CCustomerContactTypeEnum ContactType
        {
            get
            {
                return B2CCustomerContactTypeEnum.B2CCustomerGroup;
            }
        }
    }
}
