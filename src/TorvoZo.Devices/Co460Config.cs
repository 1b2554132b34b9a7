using System;
using System.Diagnostics.CodeAnalysis;
using System.Xml.Serialization;

using TorvoZo.Communications;

namespace TorvoZo.Devices {
	#region Co460Config ####################################################

	/// <summary>
	/// TorvoZo.Devices.Co460Config
	/// </summary>
	[Serializable]
	[XmlInclude(typeof(CoderBasicConfig))]
	[XmlInclude(typeof(CoderUnlimitedConfig))]
	public abstract class Co460Config : DeviceConfig {
		/// <summary>
		/// Neither GUID here is applied by default: UsbDriverGuid starts as Guid.Empty, so a caller
		/// must set it explicitly to use one of these.
		/// </summary>
		public static class Constants {
			/// <summary>USB driver interface for the 'communication'-device path (green USBMon)</summary>
			public const string UsbCommInterface = "comm";
			/// <summary>USB driver interface for the 'trace'-device path (black USBMon)</summary>
			public const string UsbTraceInterface = "trace";
			/// <summary>Default {GUID} for the standard US23000 driver</summary>
			public static readonly Guid StandardUsbDriverGuid = new Guid("CB77E7C6-025A-41f0-9782-32B28FB20E35");
			/// <summary>Default {GUID} for the WinUSB driver</summary>
			public static readonly Guid WinUsbDriverGuid      = new Guid("51B65163-290C-4BCD-BFF9-08E93CA99ADB");
		}

		#region fields #####################################################

		/// <summary>
		/// The defaults below lie inside the ranges their setters enforce. Fields are assigned
		/// directly here, so no setter validation runs for them.
		/// </summary>
		private VerifyFlags	_verify				= VerifyFlags.All;
		/// <summary>
		/// 7000 ms, i.e. 7 seconds.
		/// </summary>
		private int			_manualFeedTimeout	= 7000;
		private TicketPosition _ejectPosition	= TicketPosition.FrontTray;
		private int			_printIntensityPercent	= 100;
		private int			_eraseIntensityPercent	= 90;
		private int			_printAndErasePressure	= 3;
		private TicketEraseMode _eraseMode = TicketEraseMode.Standard;
		private int			_stackerCleaningInterval = 50;
		private bool		_useInfraredLed		= false;
		private BarcodeReaders _barcodeReaders 	= BarcodeReaders.All;
		private bool		_autoRotateBarcodeImprint = false;
		private bool		_highSpeedEject		= false;
		private bool		_cleanOutOnReconnect = false;
		/// <summary>
		/// These four fields feed CreateCommConfigCollection. Field initializers run before any
		/// constructor body, so every constructor builds the stack from these defaults unless it
		/// overwrites them first.
		/// </summary>
		private Guid		_usbDriverGuid 		= Guid.Empty;
		private string		_serialNumber 		= string.Empty;
		private bool		_secureComm 		= true;
		private int			_messageBufferSize	= 1024;

		#endregion

		#region construct and init #########################################

		/// <summary>
		/// Initializes a new instance of the <see cref="Co460Config"/> class.
		/// </summary>
		/// <param name="name">The name.</param>
		/// <param name="description">The description.</param>
		/// <param name="deviceSerialNr">The device serial nr.</param>
		/// <param name="secureComm">if set to <c>true</c> [secure comm].</param>
		protected Co460Config (string name, string description, string deviceSerialNr, bool secureComm)
		: base(name, description) {
			// Empty is rejected here as well as null, although the DeviceSerialNumber setter
			// accepts an empty string.
			if (String.IsNullOrEmpty(deviceSerialNr))
				throw new ArgumentNullException("deviceSerialNr");
			// Both fields must be assigned before the stack is built, because the collection takes
			// their values at build time.
			_serialNumber = deviceSerialNr;
			_secureComm = secureComm;
			// This replaces whatever CommConfigs the base constructor left in place.
			this.CommConfigs = CreateCommConfigCollection(_usbDriverGuid, _serialNumber, _secureComm, _messageBufferSize);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Co460Config"/> class.
		/// </summary>
		/// <param name="name">The name.</param>
		/// <param name="description">The description.</param>
		protected Co460Config (string name, string description)
		: base(name, description) {
			this.CommConfigs = CreateCommConfigCollection(_usbDriverGuid, _serialNumber, _secureComm, _messageBufferSize);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Co460Config"/> class.
		/// </summary>
		/// <param name="name">The name.</param>
		protected Co460Config (string name)
		: base(name) {
			this.CommConfigs = CreateCommConfigCollection(_usbDriverGuid, _serialNumber, _secureComm, _messageBufferSize);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Co460Config"/> class.
		/// </summary>
		protected Co460Config ()
		: base() {
			this.CommConfigs = CreateCommConfigCollection(_usbDriverGuid, _serialNumber, _secureComm, _messageBufferSize);
		}

		#endregion

		#region private static methods ######################################

		/// <summary>
		/// Create the communication stack: USB, USB device protocol and an optional security layer
		/// </summary>
		private static CommunicationConfigCollection CreateCommConfigCollection(Guid driverGuid,
			string deviceSerialNr, bool secureComm, int msgBufferSize) {
			// Entries are added innermost first: USB transport, then the USB_DEVICE protocol, then
			// the optional security layer last.
			CommunicationConfigCollection commConfigs = new CommunicationConfigCollection();

			// physical USB communication
			commConfigs.Add(new UsbCommunicationConfig(driverGuid, deviceSerialNr));
			// USB_DEVICE protocol
			commConfigs.Add(new TorvoZoUsbDeviceProtocolConfig(msgBufferSize));
			// SECURITY layer if secure comm is wanted
			if (secureComm) {
				// With secureComm false the collection holds only the two lower entries.
				commConfigs.Add(new TorvoZoSecurityProtocolConfig());
			}
			return commConfigs;
		}

		#endregion

		#region properties ##################################################

		/// <summary>get or set the kind of verification to apply to the ticket; normal (default) is to
		/// check everything, but to use the Bll3 mode means to enable RFID verification only thus
		/// loading the RFID system to full.
		/// </summary>
		public VerifyFlags Verify {
			get {
				return _verify;
			}
			set {
				_verify = value;
			}
		}

		/// <summary>
		/// Specifies if the device should verifiy RFID media
		/// </summary>
		[XmlIgnore]
		public bool VerifyBll {
			// Derived from Verify and not serialized. For example, Verify = RFID alone makes this
			// true and VerifyBarcode and VerifyMagnet false.
			get { return ((_verify & VerifyFlags.RFID) != 0); }
		}

		/// <summary>
		/// Specifies if the device sould verifiy barcode media 
		/// </summary>
		[XmlIgnore]
		public bool VerifyBarcode {
			get { return ((_verify & VerifyFlags.Barcode) != 0); }
		}
		
		/// <summary>
		/// Specifies if the device should verifiy manetic media
		/// </summary>
		[XmlIgnore]
		public bool VerifyMagnet {
			get { return ((_verify & VerifyFlags.Magnetic) != 0); }
		}
		
		/// <summary>Maximum time, in milliseconds, to wait for a ticket when in automatic ticket feeding mode
		/// (ticket eject position 'Manual').</summary>
		public int ManualFeedTimeout {
			get {
				return _manualFeedTimeout;
			}
			set {
				// Zero and negative values are both rejected with the same exception type.
				// A caller that catches ArgumentOutOfRangeException will see the zero case too.
				// There is no upper bound.
				if (value == 0)
					throw new ArgumentOutOfRangeException("value", "ManualFeedTimeout must be greater than 0!");
				if (value < 0)
					throw new ArgumentOutOfRangeException("value", "ManualFeedTimeout must be greater than 0!");
				_manualFeedTimeout = value;
			}
		}

		/// <summary>
		/// get/set the ticket position to use when we issue an eject-command.
		/// </summary>
		public TicketPosition EjectPosition {
			get {
				return _ejectPosition;
			}
			set {
				// Only these three positions are accepted. Manual and any other TicketPosition
				// throw, so this property never holds Manual.
				if (value != TicketPosition.Front
				&& value != TicketPosition.FrontTray
				&& value != TicketPosition.Retract) {
					throw new ArgumentException("invalid value for EjectPosition!", "value");
				}
				_ejectPosition = value;
			}
		}

		///<summary>ScanCoder specific: the print intensity</summary>
		public int PrintIntensityPercent {
			get { return _printIntensityPercent; }
			set {
				// The valid range is 50 to 150 inclusive. The default is 100.
				if (value < 50)
					throw new ArgumentOutOfRangeException("value", "PrintIntensityPercent is out of valid range (50 to 150)!");
				if (value > 150)
					throw new ArgumentOutOfRangeException("value", "PrintIntensityPercent is out of valid range (50 to 150)!");
				_printIntensityPercent = value;
			}
		}

		///<summary>ScanCoder specific: the erase intensity</summary>
		public int EraseIntensityPercent {
			get { return _eraseIntensityPercent; }
			set {
				// The valid range is 50 to 150 inclusive. The default is 90.
				if (value < 50)
					throw new ArgumentOutOfRangeException("value", "EraseIntensityPercent is out of valid range (50 to 150)!");
				if (value > 150)
					throw new ArgumentOutOfRangeException("value", "EraseIntensityPercent is out of valid range (50 to 150)!");
				_eraseIntensityPercent = value;
			}
		}

		///<summary>ScanCoder specific: the print and erase pressure</summary>
		public int PrintAndErasePressure {
			get { return _printAndErasePressure; }
			set {
				// The valid range is 1 to 4 inclusive. The default is 3.
				if (value < 1)
					throw new ArgumentOutOfRangeException("value", "PrintAndErasePressure is out of valid range (1 to 4)!");
				if (value > 4)
					throw new ArgumentOutOfRangeException("value", "PrintAndErasePressure is out of valid range (1 to 4)!");
				_printAndErasePressure = value;
			}
		}

		///<summary>BasicCoder specific: the erase mode</summary>
		public TicketEraseMode EraseMode {
			get { return _eraseMode; }
			set { _eraseMode = value; }
		}

		/// <summary>
		/// How many tickets before beginning stacker cleaning
		/// </summary>
		public int StackerCleaningInterval {
			get { return _stackerCleaningInterval; }
			set {
				// The valid range is 1 to 255 inclusive. The default is 50.
				if (value < 1)
					throw new ArgumentOutOfRangeException("value", "valid range is 1 to 255");
				if (value > 255)
					throw new ArgumentOutOfRangeException("value", "valid range is 1 to 255");
				_stackerCleaningInterval = value;
			}
		}

		///<summary>ScanCoder specific: activation of infrared LED (laser otherwise)</summary>
		public bool UseInfraredLed {
			get { return _useInfraredLed; }
			set { _useInfraredLed = value; }
		}

		/// <summary>
		/// Not validated. Any flag combination is stored as given, including 0 (no reader).
		/// </summary>
		public BarcodeReaders BarcodeReaderUsage {
	    	get {
	    		return _barcodeReaders;
	    	}
	    	set {
	    		_barcodeReaders = value;
	    	}
		}

		///<summary>ScanCoder specific: activate printing barcode imprint with bottom edge to the ticket's bottom edge</summary>
		public bool AutoRotateBarcodeImprint {
	    	get {
	    		return _autoRotateBarcodeImprint;
	    	}
	    	set {
	    		_autoRotateBarcodeImprint = value;
	    	}
		}

		/// <summary>
		/// ScanCoder specific: activate high speed ticket eject (less entry lane cleaning effect)
		/// </summary>
		public bool HighSpeedEject {
			get { return _highSpeedEject; }
			set { _highSpeedEject = value; }
		}

		///<summary>BasicCoder specific: clean out ticket in any case on device reconnect</summary>
		public bool CleanOutOnReconnect {
			get {
				return _cleanOutOnReconnect;
			}
			set {
				_cleanOutOnReconnect = value;
			}
		}

		/// <summary> Get or set the used USB driver interface GUID </summary>
		/// <remarks>Depending on the installation, USBMon creates the links used to connect to
		/// the device with different {GUIDs}. Use USBVIEW to find out the which driver interface
		/// to be used for communication and debug tracing.</remarks>
		public Guid UsbDriverGuid {
			get { return _usbDriverGuid; }
			set {
				// Every communication-related setter rebuilds the whole stack from the current
				// fields. XML deserialization sets them one at a time, so the last rebuild
				// reflects all of them whatever the order.
				_usbDriverGuid = value;
				this.CommConfigs = CreateCommConfigCollection(_usbDriverGuid, _serialNumber, _secureComm, _messageBufferSize);
			}
		}

		/// <summary> Get or set the device serial number </summary>
		/// <remarks>get/set the used HID serial number for this connection. This is in addition to the 
		/// <see cref="UsbDriverGuid"/> used to connect exactly the wanted instance
		/// of a device when more than one is plugged into the system.</remarks>
		public string DeviceSerialNumber {
			get {
				return _serialNumber;
			}
			set {
				// Null throws, but an empty string is accepted here, unlike in the serial-number
				// constructor.
				if (value == null)
					throw new ArgumentNullException("value", "DeviceSerialNumber must not be null!");
				_serialNumber = value;
				this.CommConfigs = CreateCommConfigCollection(_usbDriverGuid, _serialNumber, _secureComm, _messageBufferSize);
			}
		}

		/// <summary>Show if security layer is to be used</summary>
		public bool SecureCommunication {
			get {
				return _secureComm;
			}
			set {
				_secureComm = value;
				this.CommConfigs = CreateCommConfigCollection(_usbDriverGuid, _serialNumber, _secureComm, _messageBufferSize);
			}
		}

		/// <summary>Show and set the communication buffer size</summary>
		public int CommunicationBufferSize {
			get {
				return _messageBufferSize;
			}
			set {
				// No range check. The value goes straight into the protocol config on rebuild.
				_messageBufferSize = value;
				this.CommConfigs = CreateCommConfigCollection(_usbDriverGuid, _serialNumber, _secureComm, _messageBufferSize);
			}
		}

	#endregion

		/// <summary>
		/// Create a string containing a representation of this instance.
		/// </summary>
		protected override string CreateExtendedString () {
			// Some labels differ from the property names. ThermoHeadPressure is
			// PrintAndErasePressure, DefaultEjectPosition is EjectPosition, DataVerification is
			// Verify, and ManualFeedingTime is ManualFeedTimeout.
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			
			sb.Append(base.CreateExtendedString());

			sb.Append(", UsbDriverGuid=");
			sb.Append(this.UsbDriverGuid.ToString());

			sb.Append(", DeviceSerialNumber=");
			sb.Append(this.DeviceSerialNumber);

			sb.Append(", SecureComm=");
			sb.Append(this.SecureCommunication.ToString());

			sb.Append(", CommBufferSize=");
			sb.Append(this.CommunicationBufferSize.ToString());
			
			sb.Append(", ThermoHeadPressure=");
			sb.Append(this.PrintAndErasePressure.ToString());

			sb.Append(", PrintIntensity=");
			sb.Append(this.PrintIntensityPercent.ToString());
			sb.Append("%");

			sb.Append(", EraseIntensity=");
			sb.Append(this.EraseIntensityPercent.ToString());
			sb.Append("%");

			sb.Append(", DefaultEjectPosition=");
			sb.Append(this.EjectPosition.ToString());

			sb.Append(", StackerCleaningInterval=");
			sb.Append(this.StackerCleaningInterval.ToString());

			sb.Append(", BarcodeReader=");
			sb.Append(this.BarcodeReaderUsage.ToString());

			sb.Append(", AutoRotateBarcodeImprint=");
			sb.Append(this.AutoRotateBarcodeImprint.ToString());

			sb.Append(", CleanOutOnReconnect=");
			sb.Append(this.CleanOutOnReconnect.ToString());

			sb.Append(", InfraredLED=");
			sb.Append(this.UseInfraredLed.ToString());

			sb.Append(", DataVerification=");
			sb.Append(this.Verify.ToString());

			sb.Append(", ManualFeedingTime=");
			sb.Append(this.ManualFeedTimeout.ToString());

			return sb.ToString();
		}

		/// <summary>
		/// Flags enum: All is 0x03, the combination of both readers.
		/// </summary>
		[Flags]
		public enum BarcodeReaders {
			CrossWise	= 0x01,
			LengthWise	= 0x02,
			All			= CrossWise | LengthWise
		}
	}
	#endregion

}
