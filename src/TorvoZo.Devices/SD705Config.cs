using System;
using System.Xml.Serialization;

namespace TorvoZo.Devices
{
    /// <summary>
    /// KeyDetector type specific device configuration type.
    /// </summary>
    /// 
    [Serializable]
    public class SD705Config : TicketReaderFamilyConfig
    {
        /// <summary>
        /// Creates a new instance of the SD705Config object.
        /// </summary>
        /// 
        public SD705Config()
            : base("SD705")
        {
            // The base constructor runs first, so this baud rate replaces whatever default the
            // base sets.
            Baudrate = Communications.EBaudrate.BAUD_19200;
        }

        /// <summary>
        /// Creates a new instance of the SD705Config object.
        /// </summary>
        /// 
        public SD705Config(string name, string description)
            : base(name, description)
        {
            // Same 19200 baud default as the parameterless constructor.
            Baudrate = Communications.EBaudrate.BAUD_19200;
        }
    }
}
