using System;
using System.Text;
using System.Xml.Serialization;
using System.Globalization;
using TorvoZo.Common;
using TorvoZo.Common.Identifications;
using TorvoZo.Communications;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Base configuration class for OPOS implementing devices.
    /// </summary>
    [Serializable]
    [XmlInclude(typeof(CoderLightConfig))]
    [XmlInclude(typeof(Cox70TDMConfig))]
    public abstract class OposConfig : DeviceConfig
    {
        /// <summary>
        /// By default, writes are verified via RFID; VerifyBll reads this same flag.
        /// </summary>
        private VerifyFlags _verify = VerifyFlags.RFID;

        /// <summary>
        /// Specifies the verification of data, which is written to a
        /// transit card.
        /// </summary>
        public VerifyFlags Verify
        {
            get { return _verify; }
            set { _verify = value; }
        }

        /// <summary>
        /// Is true, if the device will verify, that the card passed to the BLL
        /// after a write, is the same that wrote to.
        /// </summary>
        [XmlIgnore]
        public bool VerifyBll
        {
            // True whenever the RFID flag is set, whatever other flags are set. It is derived, so
            // it is not written to XML.
            get { return ((_verify & VerifyFlags.RFID) != 0); }
        }

        /// <summary>
        /// Default port; the parameterless and name-only constructors build CommConfigs from it.
        /// </summary>
        private string _portName = "COM3";

        /// <summary>
        /// Specifies the name of the serial port this
        /// class is configured to use.
        /// The class attempts to connect to this serial port
        /// when "BeginInitialize" is called.
        /// </summary>
        public string PortName
        {
            get { return _portName; }
            set
            {
                // Null and empty both throw ArgumentNullException.
                if (string.IsNullOrEmpty(value))
                {
                    throw new ArgumentNullException("value");
                }

                _portName = value;

                // Each set replaces the whole CommConfigs collection, so changes made to the
                // previous collection are lost.
                CommConfigs = CreateCommConfigCollection(_portName);
            }
        }

        private int _printIntensityPercent = 100;

        /// <summary>
        /// Specifies the print intensity as percentage
        /// of the manufacturer specified default value.
        /// (Manufacturer default = 100)
        /// </summary>
        public int PrintIntensityPercent
        {
            get { return _printIntensityPercent; }
            set
            {
                // The accepted range is 50 to 150 inclusive; 100 is the manufacturer's default.
                if (value < 50)
                    throw new ArgumentOutOfRangeException("value");

                if (value > 150)
                    throw new ArgumentOutOfRangeException("value");

                _printIntensityPercent = value;
            }
        }

        private int _eraseIntensityPercent = 100;

        /// <summary>
        /// Specifies the erase intensity as percentage
        /// of the manufacturer specified default value.
        /// (Manufacturer default = 100)
        /// </summary>
        public int EraseIntensityPercent
        {
            get { return _eraseIntensityPercent; }
            set
            {
                // Same 50 to 150 inclusive range as print intensity.
                if (value < 50)
                    throw new ArgumentOutOfRangeException("value");

                if (value > 150)
                    throw new ArgumentOutOfRangeException("value");

                _eraseIntensityPercent = value;
            }
        }

        private int _manualFeedTimeout = 7000;

        /// <summary>
        /// Specifies the manual feed timeout timer value.
        /// The ticket printer allows the support of a manual feed button that advances
        /// the purge actuator until the timeout time is expired. The manual feeed button is
        /// monitored by the Board monitor(pseudo file - MVBM).The interface to the Inear
        /// Actuator (LA), which is used for purge card, is decoupled from the upper layers.
        /// The LA will not stop advancing the actuator when he will receive the Single Shot
        /// (SS) stop command(until the actuator has reached the “cut position”).This can
        /// cause a mechanical blocking of the actuator.
        /// </summary>
        public int ManualFeedTimeout
        {
            get { return _manualFeedTimeout; }
            set
            {
                // Accepted values run from 1000 to 20000 inclusive; the default is 7000.
                if (value < 1000)
                {
                    throw new ArgumentOutOfRangeException("value", "ManualFeedTimeout is not in valid range (1000 to 2000)!");
                }

                if (value > 20000)
                    throw new ArgumentOutOfRangeException("value", "ManualFeedTimeout is not in valid range (1000 to 2000)!");

                _manualFeedTimeout = value;
            }
        }

        /// <summary>
        /// Only the port varies. Line settings are fixed at 38400 baud, 8 data bits, no parity, one
        /// stop bit and RTS flow control.
        /// </summary>
        protected static SerialCommunicationConfig CreateSerialCommunicationConfig(string portName)
        {
            SerialCommunicationConfig comConfig = new SerialCommunicationConfig(
                                                portName,
                                                EBaudrate.b38400,
                                                EParity.None,
                                                EDataBits.b8,
                                                EStopBits.One,
                                                EFlowControl.Rts);
            return comConfig;
        }

        protected static CommunicationConfigCollection CreateCommConfigCollection(string portName)
        {
            if (string.IsNullOrEmpty(portName))
            {
                throw new ArgumentNullException("portName");
            }
            
            // Upper-cased, so "com3" and "COM3" give the same config.
            string normalizedPortName = portName.ToUpper();
            // Always holds exactly one serial config.
            CommunicationConfigCollection commConfigs = new CommunicationConfigCollection();
            commConfigs.Add(CreateSerialCommunicationConfig(normalizedPortName));
            return commConfigs;
        }

        /// <summary>
        /// Callable only from within OposConfig; builds CommConfigs for the default port.
        /// </summary>
        private OposConfig()
        {
            CommConfigs = CreateCommConfigCollection(_portName);
        }
        
        protected OposConfig(string name)
            : base(name)
        {
            CommConfigs = CreateCommConfigCollection(_portName);
        }

        protected OposConfig(string name, string description)
            : base(name, description)
        {

        }

        public override string ToExtendedString()
        {
            StringBuilder info = new StringBuilder();

            info.Append("DeviceConfig {");

            info.Append("Type=\"");
            info.Append(this.GetType().Name);
            info.Append("\", ComPort=\"");
            info.Append(PortName);
            info.Append("\", ChipIds=");

            // A null ChipIds prints as "(unchanged)".
            if (ChipIds != null)
            {
                info.Append(ChipIds.ToExtendedString());
            }
            else
            {
                info.Append("(unchanged)");
            }

            info.Append("\", PrintIntensity=");
            // Formatted with the invariant culture, so the text does not change with the machine's
            // locale.
            info.Append(PrintIntensityPercent.ToString(CultureInfo.InvariantCulture));
            info.Append("%");

            info.Append("\", EraseIntensity=");
            info.Append(EraseIntensityPercent.ToString(CultureInfo.InvariantCulture));
            info.Append("%");
            
            info.Append("\"");
            info.Append("} ");

            return info.ToString();
        }
    }
}
