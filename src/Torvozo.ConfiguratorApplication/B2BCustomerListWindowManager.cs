/*
 * Shows B2B customers in a list window by binding ListWindowManager to
 * HelperClass.B2BCustomerTypeDisplay; the login-only constructor passes null items.
 */
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.Services;

namespace Torvozo.ConfiguratorApplication
{
  public class B2BCustomerListWindowManager : ListWindowManager
  {
    public B2BCustomerListWindowManager(LoginView login)
      : this(login, null)
    {
    }

    public B2BCustomerListWindowManager(LoginView login, object[] items)
      : base(HelperClass.B2BCustomerTypeDisplay, items)
    {
    }
  }
}
