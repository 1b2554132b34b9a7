/*
 * Serializable result of checking a payment terminal configuration: a
 * PaymentTerminalConfigurationValidationValueEnum value and a message.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    [Serializable]
    public class PaymentTerminalConfigurationValidationView : BaseView
    {

        #region constructors

        /// <summary>
        /// The constructor chain defaults the value to AllIsOK and the message to an empty string.
        /// </summary>
        public PaymentTerminalConfigurationValidationView() : this(PaymentTerminalConfigurationValidationValueEnum.AllIsOK)
        {
        }

        public PaymentTerminalConfigurationValidationView(PaymentTerminalConfigurationValidationValueEnum value) : this(value, String.Empty)
        {
        }

        /// <summary>
        /// Neither argument is checked, so a null message is stored as given.
        /// </summary>
        public PaymentTerminalConfigurationValidationView(PaymentTerminalConfigurationValidationValueEnum value, string message)
        {
            this.Value = value;
            this.Message = message;
        }

        #endregion

        #region properties

        public PaymentTerminalConfigurationValidationValueEnum Value { get; set; }
        public string Message { get; set; }

        #endregion
    }
}
