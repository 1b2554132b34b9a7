/*
 * Serializable ticket reader family configuration with a preset-name constructor and a
 * caller-supplied name and description constructor.
 */
using System;

namespace TorvoZo.Devices
{
    [Serializable]
    public class MobileReaderGateConfig : TicketReaderFamilyConfig
    {
        /// <summary>
        /// Passes only the fixed string "MobileReader.Gate" to the base constructor.
        /// </summary>
        public MobileReaderGateConfig()
            : base("MobileReader.Gate")
        {
        }

        public MobileReaderGateConfig(string name, string description)
            : base(name, description)
        {
        }
    }
}
