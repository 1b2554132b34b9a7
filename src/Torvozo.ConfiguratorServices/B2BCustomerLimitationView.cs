/*
 * Pairs a B2B customer limit kind with an array of customer ids and hands both to
 * ObjectPadLimitationView.
 */
using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    [Serializable]
    public class B2BCustomerLimitationView : ObjectPadLimitationView
    {
        public B2BCustomerLimitationView(B2BCustomerLimitationEnum limitation, string[] b2bCustomerIds)
            : base(limitation, b2bCustomerIds)
        {

        }

        /// <summary>
        /// Reads the stored kind back typed as B2BCustomerLimitationEnum, and only through a
        /// reference of this class.
        /// </summary>
        new public B2BCustomerLimitationEnum LimitationType
        {
            get
            {
                return (B2BCustomerLimitationEnum)base.LimitationType;
            }
        }
    }
}
