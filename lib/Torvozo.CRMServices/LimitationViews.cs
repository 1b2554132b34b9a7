using System;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// Limitation of a customer pad: the kind, and the id of the customer or family it is tied to
    /// (null when the kind says all).
    /// </summary>
    [Serializable]
    public class B2CCustomerLimitationView : ObjectPadLimitationView
    {
        public B2CCustomerLimitationView(B2CCustomerLimitationEnum limitation, string limitationId)
            : base(limitation, limitationId == null ? null : new string[] { limitationId })
        {
        }

        new public B2CCustomerLimitationEnum LimitationType
        {
            get { return (B2CCustomerLimitationEnum)base.LimitationType; }
        }
    }

    [Serializable]
    public class FamilyLimitationView : ObjectPadLimitationView
    {
        public FamilyLimitationView(FamilyLimitationEnum limitation)
            : base(limitation, null)
        {
        }

        new public FamilyLimitationEnum LimitationType
        {
            get { return (FamilyLimitationEnum)base.LimitationType; }
        }
    }

    /// <summary>
    /// Limitation of an order pad: the kind, and for the kinds that wait for a deadline the time
    /// left before it.
    /// </summary>
    [Serializable]
    public class OrderLimitationView : ObjectPadLimitationView
    {
        public OrderLimitationView(OrderLimitationEnum limitation)
            : this(limitation, TimeSpan.Zero)
        {
        }

        public OrderLimitationView(OrderLimitationEnum limitation, TimeSpan deadline)
            : base(limitation, null)
        {
            Deadline = deadline;
        }

        public OrderLimitationView(OrderLimitationEnum limitation, string limitationId)
            : base(limitation, limitationId == null ? null : new string[] { limitationId })
        {
        }

        new public OrderLimitationEnum LimitationType
        {
            get { return (OrderLimitationEnum)base.LimitationType; }
        }

        public TimeSpan Deadline { get; private set; }
    }
}
