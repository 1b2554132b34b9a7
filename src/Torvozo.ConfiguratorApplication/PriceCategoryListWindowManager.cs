/*
 * Shows price categories in a list window by binding ListWindowManager to
 * HelperClass.PriceCategoryTypeDisplay; the login-only constructor passes null items.
 */
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.Services;

namespace Torvozo.ConfiguratorApplication
{
  public class PriceCategoryListWindowManager : ListWindowManager
  {
    public PriceCategoryListWindowManager(LoginView login)
      : this(login, null)
    {
    }

    public PriceCategoryListWindowManager(LoginView login, object[] items)
      : base(HelperClass.PriceCategoryTypeDisplay, items)
    {
    }
  }
}
