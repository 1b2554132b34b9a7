/*
 * Pairs a price category limit kind with an array of price category ids and hands both to
 * ObjectPadLimitationView.
 */
using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    [Serializable]
    public class PriceCategoryLimitationView : ObjectPadLimitationView
    {
        public PriceCategoryLimitationView(PriceCategoryLimitationEnum limitation, string[] priceCategoryIds)
            : base(limitation, priceCategoryIds)
        {

        }

        /// <summary>
        /// Since new hides the base member, a reference typed as the base class returns the uncast
        /// value, not a PriceCategoryLimitationEnum.
        /// </summary>
        new public PriceCategoryLimitationEnum LimitationType
        {
            get
            {
                return (PriceCategoryLimitationEnum)base.LimitationType;
            }
        }
    }
}
