using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Describes a payment type.
    /// </summary>
    [Serializable()]
    public class PaymentTypeView : BaseView
    {
        /// <summary>
        /// Initializes a new instance of the PaymentTypeView class.
        /// </summary>
        public PaymentTypeView() : this(System.Guid.NewGuid().ToString(), string.Empty, null, false) 
        {
        }
        /// <summary>
        /// Initializes a new instance of the PaymentTypeView class.
        /// </summary>
        /// <param name="id">The unique identifier of the payment type.</param>
        /// <param name="stringRepresentation">String representation of the payment type.</param>
        /// <param name="currencyId">The currency that will be allowed to the payment.</param>
        /// <param name="useCashDrawer">A boolean indicating whether cash drawer must be used or not.</param>
        public PaymentTypeView(string id, string stringRepresentation, string currencyId, bool useCashDrawer)
        {
            // The parameterless constructor supplies a new GUID string, a null currency and false
            // for the cash drawer.
            this.Id = id;
            this.StringRepresentation = stringRepresentation;
            // A null currency comes from the parameterless constructor; no check is made here.
            this.CurrencyId = currencyId;
            // This setting is simply stored as given.
            this.UseCashDrawer = useCashDrawer;
        }

        /// <summary>
        /// Gets or sets the currency that will be allowed to the payment.
        /// </summary>
        public string CurrencyId { get; set; }
        /// <summary>
        /// Gets or sets a boolean indicating whether cash drawer must be used or not.
        /// </summary>
        public bool UseCashDrawer { get; set; }
    }
}
