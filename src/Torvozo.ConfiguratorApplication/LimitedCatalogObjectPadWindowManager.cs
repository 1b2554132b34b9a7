using System;

using Torvozo.Services;
using Torvozo.ConfiguratorServices;
using Torvozo.ConfiguratorPresentationLayer;


namespace Torvozo.ConfiguratorApplication
{
    /// <summary>
    /// Catalog object pad manager limited to the given catalog ids, passed to the base as an
    /// AllowLimitation view.
    /// </summary>
    public class LimitedCatalogObjectPadWindowManager : CatalogObjectPadWindowManager
    {
        public LimitedCatalogObjectPadWindowManager(LoginView login, String[] allowedCatalogIds)
            : base(login, new CatalogLimitationView(CatalogLimitationEnum.AllowLimitation, allowedCatalogIds))
        {
        }
    }
}
