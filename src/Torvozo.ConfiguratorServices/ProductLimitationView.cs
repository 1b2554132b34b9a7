/*
 * Pairs a product limit kind with an array of product ids and hands both to
 * ObjectPadLimitationView.
 */
using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    [Serializable]
    public class ProductLimitationView : ObjectPadLimitationView
    {
        public ProductLimitationView(ProductLimitationEnum limitation, string[] productIds)
            : base(limitation, productIds)
        {

        }

        /// <summary>
        /// Only a reference of this type sees the ProductLimitationEnum cast, because the base
        /// property is hidden.
        /// </summary>
        new public ProductLimitationEnum LimitationType
        {
            get
            {
                return (ProductLimitationEnum)base.LimitationType;
            }
        }
    }
}
