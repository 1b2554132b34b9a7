namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;

    using Torvozo.PresentationLayer;

    /// <summary>
    /// Manages PaymentsWindow.
    /// </summary>
    public interface IPaymentsWindowManager
        : ISecondaryWindowManager, IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region Public ReadOnly Properties

        /// <summary>
        /// Gets the payments' list.
        /// </summary>
        BindingList<Payment> Payments
        {
            // Read-only reference, so the list is changed only through the add, edit and delete
            // methods and bound grids see each change.
            get;
        }

        /// <summary>
        /// Gets or sets the payments selected in the ObjectTable.
        /// </summary>
        Payment SelectedPayment
        {
            get;
            set;
        }

        /// <summary>
        /// Gets the remaining amount value.
        /// </summary>
        CustomText RemainingAmountValue
        {
            // Remaining amount, captured value and money back are shown as text, so each is
            // formatted for display, not kept as a number.
            get;
        }

        /// <summary>
        /// Gets the payment type.
        /// </summary>
        CustomText CurrentPaymentType
        {
            get;
        }

        /// <summary>
        /// Gets the payment's value.
        /// </summary>
        CustomText CurrentPaymentValue
        {
            get;
        }

        /// <summary>
        /// Gets the payment's value captured.
        /// </summary>
        CustomText CurrentPaymentValueCaptured
        {
            get;
        }

        /// <summary>
        /// Gets the money back amount.
        /// </summary>
        CustomText MoneyBackAmount
        {
            // Shown when the captured value is higher than what is due.
            get;
        }

        /// <summary>
        /// Gets the actions description to be display on ActionsPad.
        /// </summary>
        ActionPad PaymentsPad
        {
            // Read-only; the pad describes the actions offered and EnabledActions decides which of
            // them are allowed.
            get;
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// Gets or sets the enabled actions.
        /// </summary>
        EnabledActions4PaymentsWindowEnum EnabledActions
        {
            get;
            set;
        }

        #endregion

        #region Public Functions
        /// <summary>
        /// Adds the current payment.
        /// </summary>
        void AddCurrentPayment();

        /// <summary>
        /// Edits the payment.
        /// </summary>
        /// <param name="paymentId">The payment id.</param>
        void EditPayment(string paymentId);

        /// <summary>
        /// Shows the payment details.
        /// </summary>
        /// <param name="paymentId">The payment id.</param>
        void ShowPaymentDetails(string paymentId);

        /// <summary>
        /// Deletes the payment.
        /// </summary>
        /// <param name="paymentId">The payment id.</param>
        void DeletePayment(string paymentId);

        /// <summary>
        /// Finishes the process.
        /// </summary>
        /// <returns></returns>
        bool FinishProcess();
        #endregion
    }
}
