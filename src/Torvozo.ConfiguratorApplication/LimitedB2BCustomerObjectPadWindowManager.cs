/*
 * Restricts the B2B customer pad by passing the allowed customer ids, with limitation kind None,
 * into the base pad's limitation view.
 */
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.ConfiguratorServices;
using Torvozo.Services;

namespace Torvozo.ConfiguratorApplication
{
  public class LimitedB2BCustomerObjectPadWindowManager : B2BCustomerObjectPadWindowManager
  {
    public LimitedB2BCustomerObjectPadWindowManager(LoginView login, string[] allowedB2BCustomerIds)
      : base(login, new B2BCustomerLimitationView(B2BCustomerLimitationEnum.None, allowedB2BCustomerIds))
    { }
  }
}
