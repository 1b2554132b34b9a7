/*
 * Pairs a catalog limit kind with catalog ids; with None every catalog counts, while
 * AllowLimitation keeps only the ids given.
 */
using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    [Serializable]
    public class CatalogLimitationView : ObjectPadLimitationView
    {
        public CatalogLimitationView(CatalogLimitationEnum limitation, string[] catalogIds)
            : base(limitation, catalogIds)
        {

        }

        /// <summary>
        /// Hides the base property, so only a reference of this type sees the CatalogLimitationEnum
        /// cast.
        /// </summary>
        new public CatalogLimitationEnum LimitationType
        {
            get
            {
                return (CatalogLimitationEnum)base.LimitationType;
            }
        }
    }
}
