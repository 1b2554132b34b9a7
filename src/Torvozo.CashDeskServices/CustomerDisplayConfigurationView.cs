/*
 * Serializable settings object for a customer display, holding an on/off flag, a display type, a
 * channel string, two end-of-transaction message lines and a display time.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    [Serializable]
    public class CustomerDisplayConfigurationView : ConfigurationView
    {
        #region constructors

        /// <summary>
        /// Gives each new instance a fresh GUID string as its id and an empty string
        /// representation.
        /// </summary>
        public CustomerDisplayConfigurationView(SettingsLevelEnum level)
            : this(System.Guid.NewGuid().ToString(), String.Empty, level)
        {
        }

        public CustomerDisplayConfigurationView(string id, string stringRepresentation, SettingsLevelEnum level)
            : base(id, stringRepresentation, level)
        {
        }

        #endregion

        #region properties

        public bool CustomerDisplayEnabled { get; set; }
	    public CustomerDisplayTypeEnum DisplayType { get; set; }
        public string CommunicationChannel { get; set; }
        public string EndTransactionMessageLine1 { get; set; }
        public string EndTransactionMessageLine2 { get; set; }
        public int DisplayTimeEndTransactionMessage { get; set; }

        #endregion
    }
}
