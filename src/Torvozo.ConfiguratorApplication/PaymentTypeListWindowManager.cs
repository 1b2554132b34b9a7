/*
 * Shows payment types in a list window by binding ListWindowManager to
 * HelperClass.PaymentTypeTypeDisplay; the login-only constructor passes null items.
 */
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.Services;

namespace Torvozo.ConfiguratorApplication
{
  public class PaymentTypeListWindowManager : ListWindowManager
  {
    public PaymentTypeListWindowManager(LoginView login)
      : this(login, null)
    {
    }

    public PaymentTypeListWindowManager(LoginView login, object[] items)
      : base(HelperClass.PaymentTypeTypeDisplay, items)
    {
    }
  }
}
