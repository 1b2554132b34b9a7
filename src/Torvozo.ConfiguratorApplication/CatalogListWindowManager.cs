/*
 * Shows catalogs in a list window by binding ListWindowManager to HelperClass.CatalogTypeDisplay;
 * the login-only constructor passes null items.
 */
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.Services;

namespace Torvozo.ConfiguratorApplication
{
  public class CatalogListWindowManager : ListWindowManager
  {
    public CatalogListWindowManager(LoginView login)
      : this(login, null)
    {
    }

    public CatalogListWindowManager(LoginView login, object[] items)
      : base(HelperClass.CatalogTypeDisplay, items)
    {
    }
  }
}
