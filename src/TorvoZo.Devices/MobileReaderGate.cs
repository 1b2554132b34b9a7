using System;
using System.Diagnostics;
using System.Collections.Generic;
using System.Management;
using TorvoZo.Communications;
using SioVersionInfo = TorvoZo.Devices.Bll4.SioVersionInfo;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Controls a "MobileReader.Gate" (KDDuo(tm) 4 serie) ticket reader unit.
	/// </summary>
	public class MobileReaderGate : TicketReaderFamily
	{
		/// <summary>
		/// Flags to use when setting the keyboard lights.
		/// </summary>
		[Flags]
		public enum KeyboardLights
		{
			/// <summary>
			/// Green.
			/// </summary>
			Green = 1,
			/// <summary>
			/// Yellow.
			/// </summary>
			Yellow = 2,
			/// <summary>
			/// Red.
			/// </summary>
			Red = 4,
			/// <summary>
			/// Combination of Green | Red | Yellow.
			/// </summary>
			All = 0xFF
		}
		#region Constructor(s)
		/// <summary>
		/// Disable default constructor.
		/// </summary>
		private MobileReaderGate()
		{
		}

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="comm">The underlaying communication.</param>
        public MobileReaderGate(Communication comm)
            : base(comm)
		{
		}
		#endregion

		#region Public/protected/private overridden/virtual/abstract methods
		/// <summary>
		/// Frees all managed ressources.
		/// </summary>
		/// <param name="disposing">True when called from Dispose; otherwise false.</param>
		protected override void Dispose(bool disposing) 
		{
			// The finally block makes sure base.Dispose runs even when Disconnect throws.
			try 
			{
				// Only the first Dispose call disconnects; later calls go straight to
				// base.Dispose.
				if (!base.Disposed) 
				{
					if (disposing) 
					{
						// Disconnect runs only on an explicit Dispose, not from a finalizer, where
						// other managed objects may already be gone.
						Disconnect();
					}
				}
			}
			finally 
			{
				base.Dispose(disposing);
			}
		}
		/// <summary>
		/// Connects to the device.
		/// </summary>
		public override void Connect()
		{
			ConnectToSD80x("MobileReader.Gate", "SD803");
		}
		/// <summary>
		/// Creates information of underlying (physical hardware) device type.
		/// </summary>
		/// <returns>A valid <see cref="DeviceTypeInformation"/> instance with information about device.</returns>
		protected override DeviceTypeInformation CreateTypeInformation()
		{
			return new DeviceTypeInformation("MobileReader.Gate", "Main", "KDDuo");
		}
		/// <summary>
		/// Creates a collection of (possibly) device dependent serial numbers.
		/// </summary>
		/// <returns>A possibly empty list of <see cref="SerialNumberInfo"/> instaces.</returns>
		protected override IList<SerialNumberInfo> CreateSerialNumberInfoCollection()
		{
			List<SerialNumberInfo> serialNumberInfoCollection = new List<SerialNumberInfo>();
			// A null or empty SerialNumber gives an empty list, not an entry with a blank number.
			if (!String.IsNullOrEmpty(SerialNumber))
			{
				serialNumberInfoCollection.Add(new SerialNumberInfo("MobileReader.Gate", "RFID", SerialNumber));
			}
			return serialNumberInfoCollection;
		}
		/// <summary>
		/// Creates a collection of (possibly) device dependent firmware version informations.
		/// </summary>
		/// <returns>A possibly empty list of <see cref="VersionInfo"/> instances.</returns>
		protected override IList<VersionInfo> CreateVersionInfoCollection()
		{
			// One entry per firmware part the device reported, in the order Boot, Appl, Script.
			// Parts without version info are left out, so the list may be empty.
			List<VersionInfo> versionInfoCollection = new List<VersionInfo>();
			if (this.BootloaderVersionInfo != null)
			{
				versionInfoCollection.Add(new VersionInfo("MobileReader.Gate", "RFID", BootloaderVersionInfo.BoardId, "Boot", BootloaderVersionInfo.FwVersion, "KB", "b70"));
			}
			if (this.ApplicationVersionInfo != null)
			{
				versionInfoCollection.Add(new VersionInfo("MobileReader.Gate", "RFID", ApplicationVersionInfo.BoardId, "Appl", ApplicationVersionInfo.FwVersion, "KB", "o70"));
			}
			if (this.ScriptPackageVersionInfo != null)
			{
				// Unlike Boot and Appl, the Script entry takes its file prefix from the package
				// info rather than the fixed "KB".
				versionInfoCollection.Add(new VersionInfo("MobileReader.Gate", "RFID", ScriptPackageVersionInfo.BoardId, "Script", ScriptPackageVersionInfo.FwVersion, ScriptPackageVersionInfo.PackagePrefix, "p70"));
			}
			return versionInfoCollection;
		}
		/// <summary>
		/// Validation of a MobileReader (KDDuo(TM)4) device type due to its version id.
		/// </summary>
		/// <param name="fullProgramVersion">The SD802 program version string, e.g. "VKB8XX".</param>
		protected override void CheckDeviceType(string fullProgramVersion)
		{
			// An empty string is also rejected with ArgumentNullException, not only null.
			if (String.IsNullOrEmpty(fullProgramVersion))
			{
				throw new ArgumentNullException("fullProgramVersion");
			}

			// is MobileReaderGate devices? (must begin with "VKB")
			if (!fullProgramVersion.StartsWith("VKB", StringComparison.OrdinalIgnoreCase))
			{
				// The prefix test is ordinal and ignores case, so "vkb812" passes as well as
				// "VKB812".
				throw new DeviceException("physical device is not a 'MobileReaderGate' device!");
			}
		}
		/// <summary>
		/// Validation of a MobileReader (KDDuo(TM)4) device type due to version info.
		/// </summary>
		/// <param name="versionInfo">The SD802 version info.</param>
		protected override void CheckDeviceType(SioVersionInfo versionInfo)
		{
			if (versionInfo == null)
			{
				throw new ArgumentNullException("versionInfo");
			}

			// ProductID must equal "TRmobile", ignoring case. Any other value counts as a
			// different device type.
			if (!versionInfo.ProductID.Equals("TRmobile", StringComparison.InvariantCultureIgnoreCase))
			{
				throw new DeviceException("physical device is not a 'MobileReaderGate' device!");
			}
		}
		/// <summary>
		/// Gets a value indicating whether the physical device runs in boot or application mode.
		/// </summary>
		/// <param name="sioVersionInfo">The version info delivered by device reset.</param>
		/// <returns>True when device has been started in bootloader mode; otherwise false.</returns>
		protected override bool DetermineBootKernelMode(SioVersionInfo sioVersionInfo)
		{
			if (sioVersionInfo == null)
			{
				throw new ArgumentNullException("sioVersionInfo");
			}

			// Either test alone means boot mode: firmware type "B", or a version string of exactly
			// "010200" whatever the type.
			return sioVersionInfo.FwType.Equals("B", StringComparison.OrdinalIgnoreCase) || sioVersionInfo.Version.Equals("010200", StringComparison.OrdinalIgnoreCase);
		}
		/// <summary>
		/// Determines if the underlying communication is a wireless communication.
		/// The <see cref="Communication"/> which is inside of <see cref="ResilientCommunication"/> will be tested
		/// if it is a SerialCommunication and its serial port <see cref="SerialProperties.PortName">PortName</see> is maped
		/// to Bluetooth virtual serial port.
		/// </summary>
		/// <returns>True when identified as BT serial port; otherwise false.</returns>
		public override bool IsWirelessConnection()
		{
			bool isWirelessConnection = false; // by default we assume a connected MRGate

			// get innermost communication
			Communication innermostCommunication = this.Communication;
			// Follow InnerCommunication until it is null, so wrappers such as
			// ResilientCommunication are looked through.
			while (innermostCommunication.InnerCommunication != null)
			{
				innermostCommunication = innermostCommunication.InnerCommunication;
			}

			// is innermost communication a SerialCommunication
			SerialCommunication serialCommunication = innermostCommunication as SerialCommunication;
			// Any innermost link that is not serial counts as wired.
			if (serialCommunication != null)
			{
				SerialProperties serialProperties = (SerialProperties)serialCommunication.GetProperties();
				string portName = serialProperties.PortName;

				// A port that WMI does not know also leaves the result false.
				ManagementObject managementObject = FindManagementObject(portName);
				if (managementObject != null)
				{
					// Bluetooth virtual COM ports have a PNP device id starting with "BTH". The
					// test ignores case.
					isWirelessConnection = managementObject.Properties["PNPDeviceID"].Value.ToString().StartsWith("BTH", StringComparison.InvariantCultureIgnoreCase);
				}
			}

			return isWirelessConnection;
		}
		/// <summary>
		/// Finds the <see cref="ManagementObject"/> which maps to the given serial port.
		/// </summary>
		/// <param name="portName">A valid serial port name, e.g. "COM4".</param>
		/// <returns>An ManagementObject instance when port has been found; otherwise null.</returns>
		/// <exception cref="ArgumentNullException"><c>portName</c> is null or empty.</exception>
		private static ManagementObject FindManagementObject(string portName)
		{
			if (String.IsNullOrEmpty(portName))
			{
				throw new ArgumentNullException("portName");
			}

			ManagementObject ret = null;
			// Queries the WMI Win32_SerialPort class. Returns the first port whose DeviceID
			// matches portName ignoring case ("com4" matches "COM4"), or null if none does.
			using (ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT * FROM WIN32_SerialPort"))
			using (ManagementObjectCollection objCollection = searcher.Get())
			{
				foreach (ManagementObject obj in objCollection)
				{
					string wmiPortId = obj.Properties["DeviceID"].Value.ToString();
					if (wmiPortId.Equals(portName, StringComparison.InvariantCultureIgnoreCase))
					{
						ret = obj;
						break;
					}
					obj.Dispose();
				}
			}

			return ret;
		}
		#endregion

		#region IKDDuo Members
		/// <summary>
		/// Gets a value indicating the state of the chargable battery.
		/// </summary>
		/// <returns>A value between 0 and 100 (percent).</returns>
		public int GetChargeState() 
		{
			int cs = 0;
			string response = GetStatusInfo(StatusRequest.ChargeState);
			// The reply must start with 'C'. The charge value is the second character.
			if (response[0] != 'C') {
				throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
			}
			// Convert.ToByte(char) takes the character code, so '\x4B' gives 75. A code above 255
			// throws OverflowException.
			cs = Convert.ToByte(response[1]);
			return cs;
		}
		/// <summary>
		/// Sets the keyboard lights.
		/// </summary>
		/// <param name="colors">Some or all of available KeyboardLights.</param>
		/// <param name="onOff">true to switch the lights on; otherwise false.</param>
		public void SetKeyboardLight(KeyboardLights colors, bool onOff) 
		{
			TorvoZo.Diagnostics.Trace.Write("MobileReaderGate.SetKeyboardLight() entered", TorvoZo.Diagnostics.TraceLevel.Verbose, "MRGate", "CDL");
			// The command frame is two bytes: command byte 0x75, then the light mask.
			byte[] b = new byte[2];
			b[0] = 0x75;
			// Mask bits match KeyboardLights (Green 1, Yellow 2, Red 4). Other bits of colors,
			// such as the rest of All (0xFF), are dropped.
			byte mask = 0x00;
			if ((colors & KeyboardLights.Green) != 0) 
			{
				if (onOff) 
				{
					mask |= 0x01;
				}
			}
			if ((colors & KeyboardLights.Yellow) != 0) 
			{
				if (onOff) 
				{
					mask |= 0x02;
				}
			}
			if ((colors & KeyboardLights.Red) != 0) 
			{
				if (onOff) 
				{
					mask |= 0x04;
				}
			}
			// With onOff false no bit is ever set, so the mask is 0x00 whatever colors holds. With
			// onOff true, colors not named are sent as 0.
			b[1] = mask;
			Command(b);
		}
		#endregion
	}
}
