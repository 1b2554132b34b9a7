/*
 * Serializable fiscal device configuration tied to a settings level, adding a communication
 * channel and a device id to the base configuration fields.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    [Serializable]
    public class FiscalDeviceConfigurationView : ConfigurationView
    {
        #region constructors

        /// <summary>
        /// Generates a new GUID string as the id.
        /// </summary>
        public FiscalDeviceConfigurationView(SettingsLevelEnum level)
            : this(System.Guid.NewGuid().ToString(), String.Empty, level)
        {
        }

        /// <summary>
        /// With this overload or the level-only one, both extra fields start as empty strings
        /// rather than null.
        /// </summary>
        public FiscalDeviceConfigurationView(string id, string stringRepresentation, SettingsLevelEnum level)
            : this(id, stringRepresentation, level, string.Empty, string.Empty)
        {
        }

        public FiscalDeviceConfigurationView(string id, string stringRepresentation, SettingsLevelEnum level, string communicationChannel, string deviceId)
            : base(id, stringRepresentation, level)
        {
            CommunicationChannel = communicationChannel;
            DeviceId = deviceId;
        }

        #endregion

        #region properties

        public string CommunicationChannel { get; set; }
        public string DeviceId { get; set; }

        #endregion

    }
}
