#region

using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

#endregion

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// This class serves as an bsasic class for B2BCustomer and inherits from the abstract class BasicB2CCustomer.
    /// </summary>
    internal class B2BCustomer : BasicB2CCustomer
    {
        #region Constructors

        public B2BCustomer(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView b2cCustomerView,
            bool isObjectCreating)
            : base(windowManagerOwner, login, b2cCustomerView, isObjectCreating)
        {
        }

        #endregion

        #region Public properties

        /// <summary>
        /// Hides the base property. Only B2BCustomer-typed references see this fixed value; the
        /// base constructor, Clone and the converters still read the view.
        /// </summary>
        public new B2CCustomerContactTypeEnum ContactType
        {
            get { return B2CCustomerContactTypeEnum.B2BCustomer; }
        }

        #endregion
    }
}
