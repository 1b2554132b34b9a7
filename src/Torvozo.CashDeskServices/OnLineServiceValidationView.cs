/*
 * Serializable outcome of an online service validation: an OnLineServiceValidationValueEnum value
 * plus a message.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    [Serializable]
    public class OnLineServiceValidationView : BaseView
    {

        #region constructors

        /// <summary>
        /// With no arguments, the value is AllIsOK and the message is an empty string, not null.
        /// </summary>
        public OnLineServiceValidationView() : this(OnLineServiceValidationValueEnum.AllIsOK)
        {
        }

        public OnLineServiceValidationView(OnLineServiceValidationValueEnum value) : this(value, String.Empty)
        {
        }

        public OnLineServiceValidationView(OnLineServiceValidationValueEnum value, string message)
        {
            this.Value = value;
            this.Message = message;
        }

        #endregion

        #region properties

        public OnLineServiceValidationValueEnum Value { get; set; }
        public string Message { get; set; }

        #endregion
    }
}
