/*
 * Two thin window managers let cash-desk code open the customer and preference property sheets of
 * other modules by converting the cash-desk login into a services login.
 */
using Torvozo.CashDeskServices;

namespace Torvozo.CashDeskApplication
{
    internal class B2CCustomerPropertySheetWindowManager : CRMApplication.B2CCustomerPropertySheetWindowManager
    {
        #region Constructors

        /// <summary>
        /// A null login is replaced with a new default Services.LoginView instead of being passed
        /// on as null.
        /// </summary>
        public B2CCustomerPropertySheetWindowManager(LoginView login, string b2cCustomerId)
            : base(login!=null ? login.GetServicesLogin() : new Services.LoginView(), b2cCustomerId, false, false)
        {
        }

        #endregion Constructors
    }

    internal class PreferencePropertySheetWindowManager : Torvozo.ConfiguratorApplication.PreferencePropertySheetWindowManager
    {
        #region Constructors

        public PreferencePropertySheetWindowManager(LoginView login)
            : base(login != null ? login.GetServicesLogin() : new Services.LoginView(), false)
        {
        }

        #endregion Constructors
    }
}
