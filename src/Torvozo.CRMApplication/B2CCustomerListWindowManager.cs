/*
 * A list window over B2C customers: both constructors hand the B2C customer pad display and an
 * optional item array to ListWindowManager.
 */
using Torvozo.Services;
using Torvozo.CRMServices;
using Torvozo.Helpers;
using Torvozo.Application;

namespace Torvozo.CRMApplication
{
    public class B2CCustomerListWindowManager:ListWindowManager
    {
        #region Constructors

        /// <summary>
        /// Starts the list with a null item array.
        /// </summary>
        public B2CCustomerListWindowManager(LoginView login)
            : this(login, null)
        { }

        public B2CCustomerListWindowManager( LoginView login, object[] items)
            : base(HelperClass.B2CCustomerPadTypeDisplay, items)
        { }

        #endregion
    }
}
