/*
 * Defines the serializable settings objects that describe how a device is reached: an abstract
 * base holding a name and a description, and one subclass per transport or protocol. Each subclass
 * has defaulted fields, property setters (some validating) and a ToString summary. The XmlInclude
 * list on the base lets XmlSerializer write and read any listed subclass through a
 * CommunicationConfig-typed reference, so a new subclass must be added there to round-trip. Every
 * subclass's parameterless constructor passes a fixed name such as "tcp" or "usb" to the base,
 * which also stores it as the description. ToShortString falls back to the full ToString text
 * unless a subclass overrides it.
 */
using System;
using System.Text;
using System.Xml.Serialization;
using System.Globalization;

namespace TorvoZo.Communications
{
	#region CommunicationConfig

	// -------------------- Class CommunicationConfig ------------------------
	
	[Serializable]
	[XmlInclude(typeof(TorvoZoSIO450SimpleProtocolConfig))]
	[XmlInclude(typeof(WindowsPrinterCommunicationConfig))]
	[XmlInclude(typeof(TorvoZoUsbDeviceProtocolConfig))]
	[XmlInclude(typeof(TorvoZoTcpDeviceProtocolConfig))]
	[XmlInclude(typeof(TorvoZoSecurityProtocolConfig))]
	[XmlInclude(typeof(DummyCommunicationConfig))]
	[XmlInclude(typeof(UsbCommunicationConfig))]
	[XmlInclude(typeof(EvolisCommunicationConfig))]
	[XmlInclude(typeof(TorvoZoKeyDetectorProtocolConfig))]
	[XmlInclude(typeof(SerialCommunicationConfig))]
	[XmlInclude(typeof(TorvoZoPrintAtHomeScannerProtocolConfig))]
	[XmlInclude(typeof(ParallelCommunicationConfig))]
	[XmlInclude(typeof(TcpCommunicationConfig))]
	public abstract class CommunicationConfig
	{
		/// <summary>
		/// Unique name of instance
		/// </summary>
		public String Name
		{
			get {return _name;}
			set
			{
                // Only null is rejected; an empty name is accepted, and empty is also the starting
                // value of the field.
                if (value == null)
                {
                    throw new System.ArgumentNullException("value");
                }
				_name = value;
			}
		}

		/// <summary>
		/// Description of instance
		/// </summary>
		public String Description
		{
			get {return _description;}
			set 
			{ 
                if (value == null)
                {
                    throw new System.ArgumentNullException("value");
                }
				_description = value;
			}
		}

        /// <summary>
        /// Both fields start empty rather than null, and the setters and constructors refuse null,
        /// so the getters never return null.
        /// </summary>
        private String _name = String.Empty;
        private String _description = String.Empty;

        protected CommunicationConfig() {}
        /// <summary>
        /// With only a name, the same string becomes the description, so new
        /// TcpCommunicationConfig() has Name and Description both "tcp".
        /// </summary>
        protected CommunicationConfig(string name)
        {
            if (name == null)
            {
                throw new System.ArgumentNullException("name");
            }
            _name = name;
            _description = name;
        }
        /// <summary>
        /// Both arguments are checked before either field is written.
        /// </summary>
        protected CommunicationConfig(string name, string description)
        {
            if (name == null)
            {
                throw new System.ArgumentNullException("name");
            }
            if (description == null)
            {
                throw new System.ArgumentNullException("description");
            }
            _name = name;
            _description = description;
        }

        /// <summary>
        /// The default short form is the full ToString text; subclasses with one identifying value
        /// (host, serial number or port name) override this to return just that value.
        /// </summary>
        public virtual string ToShortString()
        {
            return ToString();
        }
    }
	#endregion

	#region TcpCommunicationConfig

	// -------------------- Class TcpCommunicationConfig ---------------------

	[Serializable]
	public class TcpCommunicationConfig : CommunicationConfig
	{
		/// <summary>
		/// Apply a server name for connection service on device.
		/// </summary>
		public String Server
		{
			get {return _server;}
			set {
                // Null is reported as ArgumentException rather than ArgumentNullException; an
                // empty server name passes.
                if (value == null)
                {
                    throw new ArgumentException("Server name must not be null!", "value");
                }

                _server = value;
            }
		}

		/// <summary>
		/// Get or set the port to be used for the connection service.
		/// </summary>
		public int Port
		{
			get {return _port;}
			// No range check: any int, including zero or negative values, is stored as given.
			set {_port = value;}
		}

		/// <summary>
		/// Timeout in milliseconds for connect operation.
		/// </summary>
		public int ConnectTimeout
		{
			get {return _connectTimeout;}
			set {_connectTimeout = value;}
		}

		#region Members and Constants
       
		/// <summary>
		/// Defaults give host "localhost", port 8080 and a 20000 ms (20 s) connect timeout.
		/// </summary>
		private String _server = "localhost";
		private int _port = 8080;
		private int _connectTimeout = 20000;
		#endregion

		#region Public Methods
        public TcpCommunicationConfig() : base("tcp")
        {
        }

        /// <summary>
        /// Assigns the fields directly, so the Server setter's null check is not applied here; the
        /// connect timeout keeps its 20000 ms default.
        /// </summary>
        public TcpCommunicationConfig(String server, int port) : base("tcp")
		{
			this._server = server;
			this._port = port;
		}

		/// <summary>
		/// As above, the fields are written directly without going through the Server setter.
		/// </summary>
		public TcpCommunicationConfig(String server, int port, int connectTimeout) : base("tcp")
		{
			this._server = server;
			this._port = port;
			this._connectTimeout = connectTimeout;
		}

		/// <summary>
		/// Numbers use the invariant culture so the text is the same on every machine; the defaults
		/// print "TcpCommunication: localhost / 8080 / 20000".
		/// </summary>
		public override String ToString()
		{
			StringBuilder sb = new StringBuilder();

			sb.Append("TcpCommunication: ");
			sb.Append(_server);
			sb.Append(" / ");
			sb.Append(_port.ToString(CultureInfo.InvariantCulture));
			sb.Append(" / ");
			sb.Append(_connectTimeout.ToString(CultureInfo.InvariantCulture));

			return sb.ToString();
		}

        /// <summary>
        /// Returns only the host, for example "localhost", with no port.
        /// </summary>
        public override String ToShortString()
		{
			return _server;
		}

		#endregion
	}

	#endregion

	#region UsbCommunicationConfig

	// -------------------- Class UsbCommunicationConfig ---------------------

	[Serializable]
	public class UsbCommunicationConfig : CommunicationConfig
	{
		/// <summary>
		/// Holds fixed driver GUIDs and interface names; the private constructor prevents
		/// instances, so members are reached as Constants.Name.
		/// </summary>
		private sealed class Constants
		{
			private Constants(){}
			public static readonly Guid StandardUsbDriverGuid = new Guid("CB77E7C6-025A-41f0-9782-32B28FB20E35");
			public static readonly Guid WinUsbDriverGuid = new Guid("51B65163-290C-4BCD-BFF9-08E93CA99ADB");

			public const String UsbCommInterface = "comm";
			public const String UsbTraceInterface = "trace";
		}

		#region Members and Constants

		private Guid _driverGuid = Guid.Empty;
		/// <summary>
		/// Unless set, the driver GUID is Guid.Empty, the interface is "comm" and the serial number
		/// is empty.
		/// </summary>
		private String _interfaceName = Constants.UsbCommInterface;
		private String _serialNumber = String.Empty;
		#endregion

		#region Public Methods

		public Guid DriverGuid
		{
			get {return _driverGuid;}
			set {_driverGuid = value;}
		}

		public String Interface
		{
			get {return _interfaceName;}
            set
            {
                // Unlike the serial number, the interface must be non-empty; an empty string also
                // throws ArgumentNullException.
                if (String.IsNullOrEmpty(value))
                {
                    throw new ArgumentNullException("value");
                }
                _interfaceName = value;
            }
		}

		public String DeviceSerialNumber
		{
			get {return _serialNumber;}
            set
            {
                // An empty serial number is allowed; ToString shows it as "(any)".
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                _serialNumber = value;
            }
		}

        public UsbCommunicationConfig() : base("usb")
        {
        }

        /// <summary>
        /// The serial number may be empty but not null, while the interface name must be non-empty.
        /// </summary>
        public UsbCommunicationConfig(Guid driverGuid, String deviceSerialNumber, String interfaceName) : base("usb")
		{
            if (deviceSerialNumber == null)
            {
                throw new ArgumentNullException("deviceSerialNumber");
            }
            if (String.IsNullOrEmpty(interfaceName))
            {
                throw new ArgumentNullException("interfaceName");
            }

            _driverGuid = driverGuid;
			_serialNumber = deviceSerialNumber;
			_interfaceName= interfaceName;
		}
		/// <summary>
		/// The interface keeps its "comm" default.
		/// </summary>
		public UsbCommunicationConfig(Guid driverGuid, String deviceSerialNumber) : base("usb")
		{
            if (deviceSerialNumber == null)
            {
                throw new ArgumentNullException("deviceSerialNumber");
            }

            _driverGuid = driverGuid;
			_serialNumber = deviceSerialNumber;
		}
		/// <summary>
		/// The driver GUID stays Guid.Empty and the interface stays "comm".
		/// </summary>
		public UsbCommunicationConfig(String deviceSerialNumber) : base("usb")
		{
            if (deviceSerialNumber == null)
            {
                throw new ArgumentNullException("deviceSerialNumber");
            }

            _serialNumber = deviceSerialNumber;
		}
		
		public override String ToString()
		{
			StringBuilder sb = new StringBuilder();

			sb.Append("UsbCommunication: ");
			// Guid.ToString() gives the hyphenated "D" format.
			sb.Append(_driverGuid.ToString());
			sb.Append(" / ");
			sb.Append(_interfaceName);
			sb.Append(" / ");
			// Both null and empty serial numbers print "(any)", so a default instance ends with "
			// / comm / (any)".
			if (String.IsNullOrEmpty(_serialNumber))
			{
				sb.Append("(any)");
			}
			else
			{
				sb.Append(_serialNumber);
			}

			return sb.ToString();
		}

        /// <summary>
        /// Returns the raw serial number, which may be empty, not the "(any)" placeholder used by
        /// ToString.
        /// </summary>
        public override String ToShortString()
		{
			return _serialNumber;
		}
		#endregion
	}
	#endregion


	#region SerialCommunicationConfig

	// -------------------- Class SerialCommunicationConfig ------------------

	[Serializable]
	public class SerialCommunicationConfig : CommunicationConfig
	{
		#region Members and Constants

		/// <summary>
		/// Defaults are port "COM1", 19200 baud, 8 data bits and hardware flow control.
		/// </summary>
		private String _portName = "COM1";
		private EBaudrate _baudrate = EBaudrate.Baud19200;
		/// <summary>
		/// Parity and stop bits have no initializer, so they hold their enum's zero value.
		/// </summary>
		private EParity _parity;
		private EDataBits _dataBits = EDataBits.DataBits8;
		private EStopBits _stopBits;
		private EFlowControl _flowControl = EFlowControl.HardwareFlowControl;
		#endregion

		#region Public properties

		public String PortName
		{
			get {return _portName;}
			set 
			{
                if (String.IsNullOrEmpty(value))
                {
                    throw new ArgumentNullException("value");
                }
				_portName = value;
			}
		}

		public EBaudrate Baudrate
		{
			get {return _baudrate;}
			// Enum setters store any value, including numbers that match no declared member.
			set {_baudrate = value;}
		}

		public EParity Parity
		{
			get {return _parity;}
			set {_parity = value;}
		}

		public EDataBits DataBits
		{
			get {return _dataBits;}
			set {_dataBits = value;}
		}

		public EStopBits StopBits
		{
			get {return _stopBits;}
			set {_stopBits = value;}
		}

		public EFlowControl FlowControl
		{
			get {return _flowControl;}
			set {_flowControl = value;}
		}
		#endregion

		#region Public Methods

        public SerialCommunicationConfig() : base("serial")
        {
        }

		/// <summary>
		/// Only the port name is validated; the enum arguments are stored as given.
		/// </summary>
		public SerialCommunicationConfig(String portName, EBaudrate baudrate, EParity parity, EDataBits dataBits, 
			EStopBits stopBits, EFlowControl flowControl) : base("serial")
		{
            if (String.IsNullOrEmpty(portName))
            {
                throw new ArgumentNullException("portName");
            }
			_portName = portName;
			_baudrate = baudrate;
			_parity = parity;
			_dataBits = dataBits;
			_stopBits = stopBits;
			_flowControl = flowControl;
		}

		public override String ToString()
		{
			StringBuilder sb = new StringBuilder();

			sb.Append("SerialCommunication: ");
			// Reads through the properties; enum ToString gives the member name, or the number
			// when the value matches no member.
			sb.Append(PortName);
			sb.Append(" / ");
			sb.Append(Baudrate.ToString());
			sb.Append(" / ");
			sb.Append(Parity.ToString());
			sb.Append(" / ");
			sb.Append(DataBits.ToString());
			sb.Append(" / ");
			sb.Append(StopBits.ToString());
			sb.Append(" / ");
			sb.Append(FlowControl.ToString());

			return sb.ToString();
		}

        public override String ToShortString()
		{
			// Returns just the port name, for example "COM1".
			return _portName;
		}
		#endregion
	}
	#endregion


	#region ParallelCommunicationConfig

	// -------------------- Class ParallelCommunicationConfig ------------------

	[Serializable]
	public class ParallelCommunicationConfig : CommunicationConfig
	{
		#region Members and Constants

		/// <summary>
		/// Defaults are port "LPT1" and a read interval of 10, in units this code does not fix.
		/// </summary>
		private String _portName = "LPT1";
		private int _readTimeInterval = 10;
		#endregion

		#region Public Methods

		public String PortName
		{
			get {return _portName;}
			set 
			{
				if (String.IsNullOrEmpty(value))
				{
					throw new ArgumentNullException("value");
				}
				_portName = value;
			}
		}

		public int ReadTimeInterval
		{
			get {return _readTimeInterval;}
			// No range check; zero or negative values are stored as given.
			set {_readTimeInterval = value;}
		}
        public ParallelCommunicationConfig() : base("parallel")
        {
        }

		/// <summary>
		/// The read interval keeps its default of 10.
		/// </summary>
		public ParallelCommunicationConfig(String portName) : base("parallel")
		{
            if (String.IsNullOrEmpty(portName))
            {
                throw new ArgumentNullException("portName");
            }
			_portName = portName;
		}

		public ParallelCommunicationConfig(String portName, int readTimeInterval) : base("parallel")
		{
            if (String.IsNullOrEmpty(portName))
            {
                throw new ArgumentNullException("portName");
            }
			_portName = portName;
			_readTimeInterval = readTimeInterval;
		}

		public override String ToString()
		{
			StringBuilder sb = new StringBuilder();

			sb.Append("ParallelCommunication: ");
			sb.Append(_portName);
			sb.Append(" / ");
			// The defaults print "ParallelCommunication: LPT1 / 10".
			sb.Append(_readTimeInterval.ToString(CultureInfo.InvariantCulture));

			return sb.ToString();
		}

        /// <summary>
        /// Returns just the port name, for example "LPT1".
        /// </summary>
        public override String ToShortString()
		{
			return _portName;
		}
		#endregion
	}
	#endregion

	#region EvolisCommunicationConfig

	// -------------------- Class EvolisCommunicationConfig ------------------

	[Serializable]
	public class EvolisCommunicationConfig : CommunicationConfig
	{
		#region Members and Constants

		/// <summary>
		/// The literal "(auto)" acts as a marker that ToString recognises, ignoring case.
		/// </summary>
		private string _printerName = "(auto)";
		#endregion

		#region Public Methods

        public EvolisCommunicationConfig() : base("evolis")
		{
		}

		public EvolisCommunicationConfig(String printerName) : base("evolis")
		{
            // Null and empty names are both rejected; to restore automatic selection, set "(auto)"
            // explicitly.
            if (String.IsNullOrEmpty(printerName))
            {
                throw new ArgumentNullException("printerName");
            }

			_printerName = printerName;
		}

		public String PrinterName
		{
			get {return _printerName; }
			set 
			{
                if (String.IsNullOrEmpty(value))
                {
                    throw new ArgumentNullException("value");
                }
				_printerName = value;
			}
		}

	
		/// <summary>
		/// There is no ToShortString override, so the short form is this whole text.
		/// </summary>
		public override String ToString()
		{
			StringBuilder sb = new StringBuilder();

			sb.Append("EvolisCommunication: ");
			// Any casing of "(auto)", such as "(AUTO)", prints the placeholder text instead of the
			// name.
			if (_printerName.Equals("(auto)", StringComparison.OrdinalIgnoreCase))
			{
				sb.Append("(any evolis)");
			}
			else
			{
				sb.Append(_printerName);
			}
			return sb.ToString();
		}

		#endregion
	}

	#endregion

	#region WindowsPrinterCommunicationConfig

	// -------------------- Class WindowsPrinterCommunicationConfig ------------------

	[Serializable]
	public class WindowsPrinterCommunicationConfig : CommunicationConfig
	{
		#region Members and Constants

        public WindowsPrinterCommunicationConfig() : base("windows-printer")
        {
        }

        /// <summary>
        /// Null or empty arguments throw ArgumentException, not ArgumentNullException, with the
        /// parameter name as the message.
        /// </summary>
        public WindowsPrinterCommunicationConfig(String printerName, String ski370EquivalentType)
            : base("windows-printer")
        {
            if (String.IsNullOrEmpty(printerName))
            {
                throw new ArgumentException("printerName");
            }
            if (String.IsNullOrEmpty(ski370EquivalentType))
            {
                throw new ArgumentException("ski370EquivalentType");
            }
            _printerName = printerName;
            _ski370EquivalentType = ski370EquivalentType;
        }

		/// <summary>
		/// ToString recognises the literal "Default", ignoring case, and prints "(default printer)"
		/// for it.
		/// </summary>
		private string _printerName = "Default";
		private string _ski370EquivalentType = "CO460";
		#endregion

		#region Public Methods

        public String PrinterName
        {
            get
            {
                return _printerName;
            }

            set
            {
                // The same non-empty rule as the constructor; empty strings throw
                // ArgumentException too.
                if (String.IsNullOrEmpty(value))
                {
                    throw new ArgumentException("value");
                }
                _printerName = value;
            }
        }

        public String Ski370EquivalentType
        {
            get
            {
                return _ski370EquivalentType;
            }

            set
            {
                if (String.IsNullOrEmpty(value))
                {
                    throw new ArgumentException("value");
                }
                _ski370EquivalentType = value;
            }
        }

		/// <summary>
		/// There is no ToShortString override, so the short form is this whole text.
		/// </summary>
		public override String ToString()
		{
			StringBuilder sb = new StringBuilder();

			sb.Append("WindowsPrinterCommunicationConfig: ");
			// A default instance prints "(default printer) / " followed by the equivalent-type
			// default.
			if (_printerName.Equals("Default", StringComparison.OrdinalIgnoreCase))
			{
				sb.Append("(default printer)");
			}
			else
			{
				sb.Append(_printerName);
			}
            sb.Append(" / ");
            sb.Append(Ski370EquivalentType);
			return sb.ToString();
		}
		#endregion
	}
	#endregion

	#region TorvoZoTcpDeviceProtocolConfig

	// -------------------- Class TorvoZoTcpDeviceProtocolConfig ------------------

	[Serializable]
	public class TorvoZoTcpDeviceProtocolConfig : CommunicationConfig
	{
		#region Members and Constants

		/// <summary>
		/// The fields are uint, so negative values cannot be stored; the defaults are 3000, 20 and
		/// AfterAnswer.
		/// </summary>
		private uint _connectReadWriteTimeout = 3000;
		private uint _delayAfterSend = 20;
		private ETorvoZoTcpProtocolShutdownMode _shutdownMode = ETorvoZoTcpProtocolShutdownMode.AfterAnswer;

		#endregion

		#region Public Methods

        public TorvoZoTcpDeviceProtocolConfig() : base("tcp-device-protocol")
        {
        }

		/// <summary>
		/// No validation; zero is stored as given for either number.
		/// </summary>
		public TorvoZoTcpDeviceProtocolConfig(uint connectReadWriteTimeout, uint delayAfterSend, ETorvoZoTcpProtocolShutdownMode shutdownMode) : base("tcp-device-protocol")
		{
			_connectReadWriteTimeout = connectReadWriteTimeout;
			_delayAfterSend = delayAfterSend;
			_shutdownMode = shutdownMode;
		}

		public uint ConnectReadWriteTimeout
		{
			get {return _connectReadWriteTimeout;}
			set {	_connectReadWriteTimeout = value;}
		}

		public uint DelayAfterSend
		{
			get {return _delayAfterSend;}
			set {_delayAfterSend = value;	}
		}

		public ETorvoZoTcpProtocolShutdownMode ShutdownMode
		{
			get {return _shutdownMode;}
			set {_shutdownMode = value;	}
		}

		/// <summary>
		/// Invariant-culture numbers; the defaults print "3000 / 20 / AfterAnswer" after the
		/// prefix.
		/// </summary>
		public override String ToString()
		{
			StringBuilder sb = new StringBuilder();

			sb.Append("TorvoZoTcpDeviceProtocol: ");
			sb.Append(ConnectReadWriteTimeout.ToString(CultureInfo.InvariantCulture));
			sb.Append(" / ");
			sb.Append(DelayAfterSend.ToString(CultureInfo.InvariantCulture));
			sb.Append(" / ");
			sb.Append(ShutdownMode.ToString());

			return sb.ToString();
		}
		#endregion
	}
	#endregion

    #region TorvoZoKeyDetectorProtocolConfig

    [Serializable]
    public class TorvoZoKeyDetectorProtocolConfig : CommunicationConfig
    {
        /// <summary>
        /// The host id has no initializer and starts at 0, while the device id starts at 1.
        /// </summary>
        private byte _hostId;
        private byte _deviceId = 0x01;
        private EKeyDetectorFunctionLevel _functionLevel = EKeyDetectorFunctionLevel.ExtendedKeyActions;

        public TorvoZoKeyDetectorProtocolConfig() : base("torvozo-keydetector-protocol")
        { 
        }

        /// <summary>
        /// Parameters are in host, device, level order.
        /// </summary>
        public TorvoZoKeyDetectorProtocolConfig(byte hostId, byte deviceId, EKeyDetectorFunctionLevel functionLevel) : base("torvozo-keydetector-protocol")
        {
            _hostId = hostId;
            _deviceId = deviceId;
            _functionLevel = functionLevel;
        }

		public byte DeviceId
		{
			get {return _deviceId;}
			set {_deviceId = value;}
		}

		public byte HostId
		{
			get {return _hostId;}
			set {_hostId = value;}
		}

		public EKeyDetectorFunctionLevel FunctionLevel
		{
			get {return _functionLevel;}
			set {_functionLevel = value;}
		}

		/// <summary>
		/// Prints host, device and level in that order; the defaults give "0 / 1 /
		/// ExtendedKeyActions".
		/// </summary>
		public override String ToString()
		{
			StringBuilder sb = new StringBuilder();

			sb.Append("TorvoZoKeyDetectorProtocol: ");
			sb.Append(_hostId.ToString(CultureInfo.InvariantCulture));
			sb.Append(" / ");
			sb.Append(_deviceId.ToString(CultureInfo.InvariantCulture));
            sb.Append(" / ");
            sb.Append(_functionLevel.ToString());

			return sb.ToString();
		}
    }

    #endregion

    #region TorvoZoUsbDeviceProtocolConfig

	// -------------------- Class TorvoZoUsbDeviceProtocolConfig ------------------
	
	[Serializable]
	public class TorvoZoUsbDeviceProtocolConfig : CommunicationConfig
	{
		#region Members and Constants

		/// <summary>
		/// Defaults are connection id 1, frame type 0x10 (16) and a maximum message length of 256.
		/// </summary>
		private byte _connectionId = 1;
		private byte _frameType = 0x10;
		private int _maxMessageLength = 256;
		#endregion

		#region Public Methods
        public TorvoZoUsbDeviceProtocolConfig() : base("usb-device-protocol")
        {
        }

		public TorvoZoUsbDeviceProtocolConfig(byte frameType, byte connectionId) : base("usb-device-protocol")
		{
			_frameType = frameType;
			_connectionId = connectionId;
		}

        /// <summary>
        /// Only the message length changes; the frame type and connection id keep their defaults.
        /// </summary>
        public TorvoZoUsbDeviceProtocolConfig(int msgBufferSize) : base("usb-device-protocol")
        {
            _maxMessageLength = msgBufferSize;
        }

		public TorvoZoUsbDeviceProtocolConfig(byte frameType, byte connectionId, int msgBufferSize) : base("usb-device-protocol")
		{
			_frameType = frameType;
			_connectionId = connectionId;
			_maxMessageLength = msgBufferSize;
		}

		public byte ConnectionId
		{
			get {return _connectionId;}
			set {_connectionId = value;}
		}

		public byte FrameType
		{
			get {return _frameType;}
			set {_frameType = value;}
		}

		public int MaxMessageLength
		{
			get {return _maxMessageLength;}
			// No range check; zero or negative lengths are stored as given.
			set {_maxMessageLength = value;}
		}

		public override String ToString()
		{
			StringBuilder sb = new StringBuilder();

			sb.Append("TorvoZoUsbDeviceProtocol: ");
			// Byte.ToString writes decimal, so frame type 0x10 prints as 16 and the defaults print
			// "16 / 1 / 256".
			sb.Append(_frameType.ToString(CultureInfo.InvariantCulture));
			sb.Append(" / ");
			sb.Append(_connectionId.ToString(CultureInfo.InvariantCulture));
			sb.Append(" / ");
			sb.Append(_maxMessageLength.ToString(CultureInfo.InvariantCulture));

			return sb.ToString();
		}

		#endregion
	}

	#endregion

	#region TorvoZoSecurityProtocolConfig

	// -------------------- Class TorvoZoSecurityProtocolConfig ------------------

	[Serializable]
	public class TorvoZoSecurityProtocolConfig : CommunicationConfig
	{
		#region Members and Constants

		/// <summary>
		/// Defaults are false and 100.
		/// </summary>
		private bool _ignoreDuplicateMessages = false;
		private uint _ignoreDuplicateMessagesTimeout = 100;

		#endregion

		#region Public Methods

        public TorvoZoSecurityProtocolConfig() : base("torvozo-security-protocol")
        {
        }

		/// <summary>
		/// Both values are stored as given; a timeout of 0 is accepted.
		/// </summary>
		public TorvoZoSecurityProtocolConfig(bool ignoreDuplicateMessages, uint ignoreDuplicateMessagesTimeout) : base("torvozo-security-protocol")
		{
			_ignoreDuplicateMessages = ignoreDuplicateMessages;
			_ignoreDuplicateMessagesTimeout = ignoreDuplicateMessagesTimeout;
		}

		public bool IgnoreDuplicateMessages
		{
			get {return _ignoreDuplicateMessages;}
			set {_ignoreDuplicateMessages = value;}
		}

		public uint IgnoreDuplicateMessagesTimeout
		{
			get {return _ignoreDuplicateMessagesTimeout;}
			set {_ignoreDuplicateMessagesTimeout = value;}
		}

		public override String ToString()
		{
			StringBuilder sb = new StringBuilder();

			sb.Append("TorvoZoSecurityProtocol: ");
			// Boolean formatting gives "True" or "False" in every culture. The defaults print
			// "TorvoZoSecurityProtocol: False / 100".
			sb.Append(_ignoreDuplicateMessages.ToString(CultureInfo.InvariantCulture));
			sb.Append(" / ");
			sb.Append(_ignoreDuplicateMessagesTimeout.ToString(CultureInfo.InvariantCulture));

			return sb.ToString();
		}
		#endregion
	}
	#endregion


	#region TorvoZoSIO450SimpleProtocolConfig

	// -------------------- Class TorvoZoSIO450SimpleProtocolConfig ------------------

	[Serializable]
	public class TorvoZoSIO450SimpleProtocolConfig : CommunicationConfig
	{
		#region Public Methods

        public TorvoZoSIO450SimpleProtocolConfig() : base("torvozo-sio450-simple-protocol")
        {
        }

		/// <summary>
		/// Parameter order is device first, then host, the reverse of
		/// TorvoZoKeyDetectorProtocolConfig.
		/// </summary>
		public TorvoZoSIO450SimpleProtocolConfig(byte deviceId, byte hostId) : base("torvozo-sio450-simple-protocol")
		{
			// Stores the values through the auto-properties; the two assignments do not depend on
			// each other.
			HostId = hostId;
			DeviceId = deviceId;
		}

		/// <summary>
		/// Auto-properties with no initializer, so both ids are 0 after the parameterless
		/// constructor.
		/// </summary>
		public byte DeviceId
		{
			get;set;
		}

		public byte HostId
		{
			get;set;
		}

        public override string ToString()
        {
			StringBuilder sb = new StringBuilder();

			sb.Append("TorvoZoSIO450SimpleProtocolConfig: ");
			// Prints the device id first, then the host, matching this class's constructor; the
			// defaults print "0 / 0".
			sb.Append(DeviceId.ToString(CultureInfo.InvariantCulture));
			sb.Append(" / ");
			sb.Append(HostId.ToString(CultureInfo.InvariantCulture));

			return sb.ToString();
        }
		#endregion
	}
	#endregion


	#region DummyCommunicationConfig

	// -------------------- Class DummyCommunicationConfig ------------------

	[Serializable]
	public class DummyCommunicationConfig : CommunicationConfig
	{
        #region Members and Constants

        /// <summary>
        /// Defaults to "Standard"; no constructor sets it, only the setter does.
        /// </summary>
        private string _identification = "Standard";
        #endregion

        public DummyCommunicationConfig() : base("dummy")
        {
        }

		/// <summary>
		/// The given name is also stored as the description by the base constructor.
		/// </summary>
		public DummyCommunicationConfig(string name) : base(name)
		{
        }

        /// <summary>
        /// Null name or description throws in the base constructor.
        /// </summary>
        public DummyCommunicationConfig(string name, string description) : base(name, description)
        {
        }

        public String Identification
        {
            get {return _identification;}
			set
			{
                // Null and empty values are both rejected with ArgumentNullException.
                if (String.IsNullOrEmpty(value))
                {
                    throw new ArgumentNullException("value");
                }
				_identification = value;
			}
        }

        /// <summary>
        /// Prints only the identification, not Name, so instances that differ only in name print
        /// the same text.
        /// </summary>
        public override string ToString()
        {
			StringBuilder sb = new StringBuilder();

			sb.Append("DummyCommunicationConfig: ");
			sb.Append(_identification);

			return sb.ToString();
        }
    }
	#endregion

    #region TorvoZoPrintAtHomeScannerProtocolConfig

    // -------------------- Class TorvoZoPrintAtHomeScannerProtocolConfig ------------------

    [Serializable]
    public class TorvoZoPrintAtHomeScannerProtocolConfig : CommunicationConfig
    {
        /// <summary>
        /// Carries no settings beyond the inherited Name and Description.
        /// </summary>
        public TorvoZoPrintAtHomeScannerProtocolConfig()
            : base("torvozo-print-at-home-scanner-protocol")
        {
        }

        /// <summary>
        /// Fixed text, since there are no fields to show.
        /// </summary>
        public override string ToString()
        {
            return "TorvoZoPrintAtHomeScannerProtocolConfig: (no additional parameters)";
        }
    }
    #endregion
}
