/*
 * Serializable receipt configuration at a settings level: one array of ReceiptView for automatic
 * receipts, one for on-demand receipts, and a comment.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    [Serializable]
	public class ReceiptConfigurationView : ConfigurationView
    {

        #region properties
        /// <summary>
        /// Neither array is created by the constructors, so both start null rather than empty.
        /// </summary>
        public ReceiptView[] AutomaticReceipts { get; set; }
        public ReceiptView[] OnDemandReceipts { get; set; }
        public string Comment { get; set; }

        #endregion

        #region constructors
        public ReceiptConfigurationView(SettingsLevelEnum level)
            : this(System.Guid.NewGuid().ToString(), String.Empty, level)
        {
        }

        public ReceiptConfigurationView(string id, string stringRepresentation, SettingsLevelEnum level)
            : base(id, stringRepresentation, level)
        {
        }
        #endregion
    }
}
