/*
 * Serializable refund setting combining an automatic-refund flag with an optional payment type to
 * refund through.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	[Serializable]
    public class RefundPreferenceView : BaseView
    {
        public RefundPreferenceView() : this(true, null)
        {
        }

        public RefundPreferenceView(bool automaticRefund, PaymentTypeView refundPaymentType)
        {
            AutomaticRefund = automaticRefund;
            RefundPaymentType = refundPaymentType;
        }

        public bool AutomaticRefund
        {
            get; set;
        }

        public PaymentTypeView RefundPaymentType
        {
            get; set;
        }

        public override string ToString()
        {
            // Shows the payment type's text, or an empty string when none is set, as after the
            // default constructor.
            return RefundPaymentType != null ? RefundPaymentType.StringRepresentation : String.Empty;
        }
    }
}
