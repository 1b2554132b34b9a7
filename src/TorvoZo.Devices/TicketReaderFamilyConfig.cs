using System.Linq;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Basis for base configuration class for TicketReaderFamily, containing common configuration parameters for the main devices: 
	/// SD700, SD700 CE, SD705, SD800, SD805, RideNet AMS, SizeLine XT, SDx, TDM , Cox70TDM etc..
	/// 
	/// </summary>
	[System.Xml.Serialization.XmlInclude(typeof(KeyDetectorGateConfig))]
	[System.Xml.Serialization.XmlInclude(typeof(SD805Config))]
	[System.Xml.Serialization.XmlInclude(typeof(SD705Config))]
	[System.Xml.Serialization.XmlInclude(typeof(MobileReaderGateConfig))]
	[System.SerializableAttribute()]
	public abstract class TicketReaderFamilyConfig : DeviceConfig
	{
		#region Affected by major firmware versions 2, 3  (see documentation h_polling.rtf of FTRonlyV36)

		/// <summary>
		/// Default contains only RFID, so VerifyBll is true for a new config.
		/// </summary>
		private VerifyFlags _verify = VerifyFlags.RFID;

		/// <summary>
		/// Derived from Verify and not serialized. Only Verify is persisted.
		/// </summary>
		[System.Xml.Serialization.XmlIgnore]
		public bool VerifyBll
		{
			get
			{
				return ((_verify & VerifyFlags.RFID) != 0);
			}
		}

        public VerifyFlags Verify
        {
            get
            {
                return _verify;
            }
            set
            {
                _verify = value;
            }
        }

		private TorvoZo.Communications.EBaudrate _baudrate = TorvoZo.Communications.EBaudrate.eBaudrate115200;

		public TorvoZo.Communications.EBaudrate Baudrate
		{
			get { return _baudrate; }
			// Both the Baudrate and PortName setters rebuild CommConfigs, so a CommConfigs value
			// set directly is replaced on the next change of either.
			set
			{
				_baudrate = value;

				// Apply Comm Configs
				this.CommConfigs = CreateCommConfigCollection(this._portName, this._baudrate);
			}
		}

		private string _portName = "(auto)";

		public virtual string PortName
		{
			get { return _portName;}
			set
			{
				// Empty names are rejected here, as CreateCommConfigCollection would reject them
				// too. The default "(auto)" requests port detection at connect.
				if (string.IsNullOrEmpty(value)) throw new System.ArgumentNullException("value");
				_portName = value;

				// Apply Comm Configs
				this.CommConfigs = CreateCommConfigCollection(this._portName, this._baudrate);
			}
		}

		/// <summary>Creates the comm configuration collection based on given properties.</summary>
		/// <param name="portName">The name of the device port.</param>
		/// <param name="baudrate">The baudrate.</param>
		/// <returns>Collection containing all communication config objects.</returns>
		protected static TorvoZo.Communications.CommunicationConfigCollection CreateCommConfigCollection(string portName, TorvoZo.Communications.EBaudrate baudrate)
		{
			if (string.IsNullOrEmpty(portName)) throw new System.ArgumentNullException("portName");

			// For example, "com3" becomes "COM3" and "(auto)" becomes "(AUTO)".
			string portNameUpper = portName.ToUpper();

			// 8 data bits, no parity, 1 stop bit, XON/XOFF flow control.
			TorvoZo.Communications.SerialCommunicationConfig serialProperties = new TorvoZo.Communications.SerialCommunicationConfig(portNameUpper, baudrate, TorvoZo.Communications.EParity.eParityNo, TorvoZo.Communications.EDataBits.eDataBits8, TorvoZo.Communications.EStopBits.eStopBits1, TorvoZo.Communications.EFlowControl.eFlowXonXoff);
			// The serial and TCP variants use the same protocol settings.
			TorvoZo.Communications.TorvoZoSIO450SimpleProtocolConfig sio450Properties = new TorvoZo.Communications.TorvoZoSIO450SimpleProtocolConfig(31, 1);
			return new TorvoZo.Communications.CommunicationConfigCollection
				{
					serialProperties,
					sio450Properties,
				};

		}

		/// <summary>Creates the comm configuration collection based on given properties.</summary>
		/// <param name="ipAddress">The ip address.</param>
		/// <param name="portNumber">The port number.</param>
		/// <returns>Collection containing all communication config objects.</returns>
		protected static TorvoZo.Communications.CommunicationConfigCollection CreateCommConfigCollection(string ipAddress, int portNumber)
		{
			if (string.IsNullOrEmpty(ipAddress)) throw new System.ArgumentNullException("ipAddress");

			TorvoZo.Communications.CommunicationConfigCollection finalConfigs = new TorvoZo.Communications.CommunicationConfigCollection();

			TorvoZo.Communications.TcpCommunicationConfig tcpProperties = new TorvoZo.Communications.TcpCommunicationConfig(ipAddress, portNumber, 10000);
			TorvoZo.Communications.TorvoZoSIO450SimpleProtocolConfig protocolProperties = new TorvoZo.Communications.TorvoZoSIO450SimpleProtocolConfig(31, 1);
			finalConfigs.Add(tcpProperties);
			finalConfigs.Add(protocolProperties);

			return finalConfigs;
		}
		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="TicketReaderFamilyConfig"/> class.
		/// </summary>
		public TicketReaderFamilyConfig() : base("TicketReader")
		{
			// Apply Comm Configs
			this.CommConfigs = CreateCommConfigCollection(this._portName, this._baudrate);
		}

        /// <summary>
        /// Every constructor builds CommConfigs from the defaults ("(auto)", 115200), so a new
        /// config always has comm settings.
        /// </summary>
        public TicketReaderFamilyConfig(string name)
            : base(name)
        {
            // Apply Comm Configs
            this.CommConfigs = CreateCommConfigCollection(this._portName, this._baudrate);
        }


        public TicketReaderFamilyConfig(string name, string description)
            : base(name, description)
		{
			// Apply Comm Configs
			this.CommConfigs = CreateCommConfigCollection(this._portName, this._baudrate);
		}

		#endregion

		#region ToExtendedString()

		public override string ToExtendedString()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			sb.Append("DeviceConfig {");
			sb.Append("Type=\"");
			sb.Append(this.GetType().Name);
			sb.Append("\", ComPort=\"");
			sb.Append(PortName);
			sb.Append("\", Baudrate=\"");
			sb.Append(Baudrate.ToString());
			sb.Append("\", ChipIds=");
			// A null ChipIds is printed as "(unchanged)".
			if (this.ChipIds != null)
			{
				sb.Append(this.ChipIds.ToExtendedString());
			}
			else
			{
				sb.Append("(unchanged)");
			}
			sb.Append("} ");

			return sb.ToString();
		}
		#endregion
	}
}
