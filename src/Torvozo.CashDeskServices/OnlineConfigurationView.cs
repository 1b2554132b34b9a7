/*
 * Serializable settings for online connectivity. There are two server endpoints, standard and
 * extended, each with an enable flag, server name, port, secure-protocol flag and timeout. It also
 * holds client, user and point-of-sale short names, a password and key-login options.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
     /// <summary>
    /// Summary description for OnLineConfigurationView.
    /// </summary>
    [Serializable]
    public class OnLineConfigurationView : BaseView
    {
        #region constructors

        public OnLineConfigurationView()
            : this(Guid.NewGuid().ToString(), String.Empty)
        {
        }

        public OnLineConfigurationView(string id, string stringRepresentation)
        {
            this.Id = id;
            this.StringRepresentation = stringRepresentation;

            // Set default online Configuration
            this.UseStandardConfiguration = true;
            // The standard endpoint gets port 80 and the extended one port 70, each with a
            // 30-second timeout. Server names, secure-protocol flags, credentials and key-login
            // fields stay null or false.
            this.StandardConfigurationPortNumber = 80;
            this.StandardConfigurationTimeoutInSeconds = 30;
            this.UseExtendedConfiguration = true;
            this.ExtendedConfigurationPortNumber = 70;
            this.ExtendedConfigurationTimeoutInSeconds = 30;
        }

        #endregion

        #region public properties

        public bool UseStandardConfiguration { get; set; }
        public string StandardConfigurationServer { get; set; }
        public int StandardConfigurationPortNumber { get; set; }
        public bool StandardConfigurationUseSecuredProtocol { get; set; }
        public int StandardConfigurationTimeoutInSeconds { get; set; }

        public bool UseExtendedConfiguration { get; set; }
        public string ExtendedConfigurationServer { get; set; }
        public int ExtendedConfigurationPortNumber { get; set; }
        public bool ExtendedConfigurationUseSecuredProtocol { get; set; }
        public int ExtendedConfigurationTimeoutInSeconds { get; set; }

        public string ClientShortName { get; set; }
        public string ClientUserShortName { get; set; }
        public string ClientUserPassword { get; set; }
        public string PointOfSaleShortName { get; set; }

        /// <summary>
        /// Defaults to false because the constructor does not set it; KeyLoginReaderTypeId and
        /// KeyLoginPortId stay null.
        /// </summary>
        public bool UseKeyLogin { get; set; }
        public string KeyLoginReaderTypeId { get; set; }
        public string KeyLoginPortId { get; set; }

        #endregion
    }
}
