using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// This class describes a payment operation.
    /// </summary>
    [Serializable()]
    public class PaymentOperationView : BaseView
    {
        /// <summary>
        /// Initializes a new instance of the PaymentOperationView class.
        /// </summary>
        public PaymentOperationView() 
            : this(System.Guid.NewGuid().ToString(), null, string.Empty, decimal.Zero, null, false) 
        {
        }

        /// <summary>
        /// Initializes a new instance of the PaymentOperationView class.
        /// </summary>
        /// <param name="id">The unique identifier of the payment operation.</param>
        /// <param name="paymentTypeId">The payment type linked to the operation.</param>
        /// <param name="stringRepresentation">String representation of the payment operation.</param>
        /// <param name="amount">The current payment operation amount.</param>
        /// <param name="b2cCustomerId">The customer identifier.</param>
        /// <param name="mandatoryPayment">Flag indicating if this operation is mandatory to validate the transaction.</param>
        public PaymentOperationView(string id, string paymentTypeId, string stringRepresentation, 
            decimal amount, string b2cCustomerId, bool mandatoryPayment)
        {
            // The parameterless constructor supplies a new GUID string, a null payment type, an
            // amount of zero, no customer and a non-mandatory flag.
            this.Id = id;
            this.StringRepresentation = stringRepresentation;
            this.PaymentTypeId = paymentTypeId;
            // Only the amount is set here; the main-currency amount and the difference stay at
            // their default of zero.
            this.Amount = amount;
            this.B2CCustomerId = b2cCustomerId;
            // Defaults to false through the parameterless constructor.
            this.MandatoryPayment = mandatoryPayment;
        }

        /// <summary>
        /// Gets or sets the identifier of the payment type to which the operation is linked.
        /// </summary>
        public string PaymentTypeId { get; set; }
        /// <summary>
        /// Gets or sets the current payment operation amount.
        /// </summary>
        public decimal Amount { get; set; }
        /// <summary>
        /// Gets or sets the current payment operation amount, expressed in the main currency.
        /// </summary>
        public decimal AmountInMainCurrency { get; set; }
        /// <summary>
        /// Gets or sets the current payment operation amount difference in the main currency for rounding.
        /// This is an auxiliary property. If the value is positive, it means the customer pays more to round to upper.
        /// If the value is negative, it means there's a loss on the payment operation.
        /// </summary>
        public decimal AmountDifferenceInMainCurrency { get; set; }
        /// <summary>
        /// Gets or sets the identifier of the customer associated to the payment operation.
        /// </summary>
        public string B2CCustomerId { get; set; }

        /// <summary>
        /// Gets or sets a boolean indicating whether the payment concerned by this payment operation is mandatory to 
        /// validate the transaction or not.
        /// </summary>
        public bool MandatoryPayment { get; set; }
    }
}
