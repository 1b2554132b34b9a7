/*
 * Describes how a key detector gate is reached. A PortConfig is either a serial port with a name
 * and baud rate or a TCP address and port, and KeyDetectorGateConfig turns the chosen one into its
 * communication config collection. CommConfigs is rebuilt in both constructors and whenever
 * PortConfig is assigned. Only assignment rebuilds it: editing the assigned object's fields
 * afterwards leaves CommConfigs as it was built.
 */
using System;
using TorvoZo.Communications;


namespace TorvoZo.Devices
{
    [Serializable]
    public abstract class PortConfig
    {
    }

    [Serializable]
    public class SerialPortConfig : PortConfig
    {
        /// <summary>
        /// Defaults to the "(auto)" port name at 115200 baud. Both the constructor and the setter
        /// reject null and empty names with ArgumentNullException.
        /// </summary>
        private string _portName = "(auto)";
        private EBaudrate _baudrate = EBaudrate.BR_115200;

        public SerialPortConfig()
        {
        }

        public SerialPortConfig(string portName, EBaudrate baudrate)
        {
            if (string.IsNullOrEmpty(portName))
            {
                throw new ArgumentNullException("portName");
            }

            _portName = portName;
            _baudrate = baudrate;
        }


        public string PortName
        {
            get
            {
                return _portName;
            }

            set
            {
                if (string.IsNullOrEmpty(value))
                {
                    throw new ArgumentNullException("value");
                }
                _portName = value;
            }
        }


        public EBaudrate Baudrate
        {
            get
            {
                return _baudrate;
            }

            set
            {
                _baudrate = value;
            }
        }
    }

    [Serializable]
    public class TcpPortConfig : PortConfig
    {
        public TcpPortConfig()
        {
            // Defaults to localhost port 8080; the port number is not range-checked here.
            this.Address = "localhost";
            this.Port = 8080;
        }


        public TcpPortConfig(string address, int portNumber)
        {
            if (string.IsNullOrEmpty(address))
            {
                throw new ArgumentNullException("ipAddress");
            }

            this.Address = address;
            this.Port = portNumber;
        }

        public string Address
        {
            get;
            set;
        }

        public int Port
        {
            get;
            set;
        }
    }

    [Serializable]
    public class KeyDetectorGateConfig : TicketReaderFamilyConfig
    {
        /// <summary>
        /// The field initializer runs before either constructor body, so both start from an auto
        /// serial port at 115200 baud.
        /// </summary>
        private PortConfig _portConfig = new SerialPortConfig("(auto)", EBaudrate.BR_115200);

        public KeyDetectorGateConfig()
			: base("KeyDetector.Gate")
        {
            this.CommConfigs = CreateCommConfigCollection(_portConfig);
        }

        public KeyDetectorGateConfig(string name, string description)
            : base(name, description)
        {
            this.CommConfigs = CreateCommConfigCollection(_portConfig);
        }

        public PortConfig PortConfig
        {
            get
            {
                return _portConfig;
            }

            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }

                _portConfig = value;

                this.CommConfigs = CreateCommConfigCollection(_portConfig);
            }
        }

        protected static CommunicationConfigCollection CreateCommConfigCollection(PortConfig portConfig)
        {
            if (portConfig == null)
            {
                throw new ArgumentNullException("portConfig");
            }

            CommunicationConfigCollection configs = null;

            // The type test decides the transport. A PortConfig subclass that is neither TCP nor
            // serial leaves configs null, and the method then throws ArgumentException.
            TcpPortConfig tcpConfig = portConfig as TcpPortConfig;
            if (tcpConfig != null)
            {
                configs =
                    Devices.TicketReaderFamilyConfig.CreateCommConfigCollection(
                    tcpConfig.Address,
                    tcpConfig.Port);
            }

            SerialPortConfig serialConfig = portConfig as SerialPortConfig;
            if (serialConfig != null)
            {
                configs =
                    Devices.TicketReaderFamilyConfig.CreateCommConfigCollection(
                    serialConfig.PortName,
                    serialConfig.Baudrate);
            }

            if (configs == null)
            {
                throw new ArgumentException("portConfig");
            }

            // An empty collection from the base helper is treated as invalid too, so a caller
            // always gets at least one config.
            if (configs.Count == 0)
            {
                throw new ArgumentException("portConfig");
            }

            return configs;
        }
    }
}
