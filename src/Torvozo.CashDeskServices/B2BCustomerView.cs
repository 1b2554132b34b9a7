/*
 * Serializable customer view whose constructors chain down to the three-argument form. The
 * parameterless form supplies a new GUID string as Id and an empty StringRepresentation. The
 * two-argument form sets MustUseOrderVoucher to false.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    [Serializable]
    public class B2BCustomerView : BaseView
    {
        #region constructor

        public B2BCustomerView()
            : this(Guid.NewGuid().ToString(), string.Empty) { }

        public B2BCustomerView(String id, String stringRepresentation)
            : this(id, stringRepresentation, false) { }

        public B2BCustomerView(String id, String stringRepresentation, Boolean mustUseOrderVoucher)
        {
            Id = id;
            StringRepresentation = stringRepresentation;
            MustUseOrderVoucher = mustUseOrderVoucher;
        }

        #endregion

        #region public properties

        public bool MustUseOrderVoucher { get; set; }

        #endregion
    }
}
