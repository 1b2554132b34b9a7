/*
 * Serializable result of validating a fiscal device configuration, pairing a
 * FiscalDeviceConfigurationValidationValueEnum value with a message string.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    [Serializable]
    public class FiscalDeviceConfigurationValidationView : BaseView
    {

        #region constructors

        /// <summary>
        /// The constructor chain sets the value to AllIsOK and the message to an empty string, so a
        /// new instance carries AllIsOK until Value is changed.
        /// </summary>
        public FiscalDeviceConfigurationValidationView() : this(FiscalDeviceConfigurationValidationValueEnum.AllIsOK)
        {
        }

        public FiscalDeviceConfigurationValidationView(FiscalDeviceConfigurationValidationValueEnum value) : this(value, String.Empty)
        {
        }

        public FiscalDeviceConfigurationValidationView(FiscalDeviceConfigurationValidationValueEnum value, string message)
        {
            this.Value = value;
            this.Message = message;
        }

        #endregion

        #region properties

        public FiscalDeviceConfigurationValidationValueEnum Value { get; set; }
        public string Message { get; set; }

        #endregion
    }
}
