/*
 * Serializable payment terminal settings at a given settings level. It holds an enable flag, a
 * communication channel, a device id, a wait-result flag and a flag about creating an operation on
 * error.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    [Serializable]
    public class PaymentTerminalConfigurationView : ConfigurationView
    {
        #region constructors

        public PaymentTerminalConfigurationView(SettingsLevelEnum level)
            : this(System.Guid.NewGuid().ToString(), String.Empty, level)
        {
        }

        /// <summary>
        /// Adds nothing beyond the base; the strings stay null and the flags false until set.
        /// </summary>
        public PaymentTerminalConfigurationView(string id, string stringRepresentation, SettingsLevelEnum level)
            : base(id, stringRepresentation, level)
        {
        }

        #endregion

        #region properties

        public bool PaymentTerminalEnabled { get; set; }
        public string CommunicationChannel { get; set; }
        public string DeviceId { get; set; }
        public bool WaitResult { get; set; }
	    public bool DoNotCreateOperationInCaseOfError { get; set; }

        #endregion
    }
}
