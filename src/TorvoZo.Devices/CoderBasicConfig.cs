using System;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Represents a configuration for the LECTUS® Combi 41/42 MX reader with Ticket Printer Coder Basic
    /// </summary>
    [Serializable]
    public class CoderBasicConfig : Co460Config
    {
        /// <summary>
        /// Initializes a new instance of the class <see cref="CoderBasicConfig"/>
        /// </summary>
        /// <param name="name">name of the device</param>
        /// <param name="description">description of the device</param>
        /// <param name="deviceSerialNr">serial number of the device</param>
        /// <param name="secureComm">flag indicating whether secure communication should be used or not</param>
        public CoderBasicConfig(string name, string description, string deviceSerialNr, bool secureComm)
            : base(name, description, deviceSerialNr, secureComm)
        {
        }

        /// <summary>
        /// Initializes a new instance of the class <see cref="CoderBasicConfig"/>
        /// </summary>
        /// <param name="name">name of the device</param>
        /// <param name="description">description of the device</param>
        public CoderBasicConfig(string name, string description)
            : base(name, description)
        {
        }

        /// <summary>
        /// Initializes a new instance of the class <see cref="CoderBasicConfig"/>
        /// </summary>
        public CoderBasicConfig()
            : base("Coder Basic")
        {
        }
    }
}
