/*
 * Builds a product object pad limited to the given product ids: it only passes the login and a
 * ProductLimitationView holding ProductLimitationEnum.None and those ids to the base constructor.
 */
using Torvozo.Application;
using TorvoZo.Windows.Forms;
using Torvozo.Services;
using Torvozo.Internationalization;
using Torvozo.ConfiguratorServices;
using Torvozo.PresentationLayer;
using Torvozo.ConfiguratorPresentationLayer;
using TorvoZo.Resources;

namespace Torvozo.ConfiguratorApplication
{
   public class LimitedProductObjectPadWindowManager : ProductObjectPadWindowManager
   {
      public LimitedProductObjectPadWindowManager(LoginView login, string[] allowedProductIds) :
         base(login,
         new ProductLimitationView(ProductLimitationEnum.None, allowedProductIds))
      {
      }
   }
}
