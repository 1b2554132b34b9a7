/*
 * Shows product categories in a list window by binding ListWindowManager to
 * HelperClass.ProductCategoryTypeDisplay; the login-only constructor passes null items.
 */
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.Services;

namespace Torvozo.ConfiguratorApplication
{
  public class ProductCategoryListWindowManager : ListWindowManager
  {
    public ProductCategoryListWindowManager(LoginView login)
      : this(login, null)
    {
    }

    public ProductCategoryListWindowManager(LoginView login, object[] items)
      : base(HelperClass.ProductCategoryTypeDisplay, items)
    {
    }
  }
}
