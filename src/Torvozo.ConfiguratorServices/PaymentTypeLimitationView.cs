/*
 * Pairs a payment type limit kind with an array of payment type ids and hands both to
 * ObjectPadLimitationView.
 */
using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    [Serializable]
    public class PaymentTypeLimitationView : ObjectPadLimitationView
    {
        public PaymentTypeLimitationView(PaymentTypeLimitationEnum limitation, string[] paymentTypeIds)
            : base(limitation, paymentTypeIds)
        {

        }

        /// <summary>
        /// A base-typed reference skips this hiding property and gets the untyped value instead of
        /// a PaymentTypeLimitationEnum.
        /// </summary>
        new public PaymentTypeLimitationEnum LimitationType
        {
            get
            {
                return (PaymentTypeLimitationEnum)base.LimitationType;
            }
        }
    }
}
