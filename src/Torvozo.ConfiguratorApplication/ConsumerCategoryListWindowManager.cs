/*
 * Shows consumer categories in a list window by binding ListWindowManager to
 * HelperClass.ConsumerCategoryTypeDisplay; the login-only constructor passes null items.
 */
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.Services;

namespace Torvozo.ConfiguratorApplication
{
  public class ConsumerCategoryListWindowManager : ListWindowManager
  {
    public ConsumerCategoryListWindowManager(LoginView login)
      : this(login, null)
    {
    }

    public ConsumerCategoryListWindowManager(LoginView login, object[] items)
      : base(HelperClass.ConsumerCategoryTypeDisplay, items)
    {
    }
  }
}
