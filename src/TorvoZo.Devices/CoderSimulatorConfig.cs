/*
 * Holds the settings of a simulated coder device: which verification kinds are on, the printer
 * emulation name, whether identifications are random and with which templates, and whether a
 * just-written data carrier is read back. Every instance starts with a fresh GUID string as its
 * device id. Each constructor and the DeviceId setter rebuild CommConfigs as a one-entry
 * collection whose dummy communication config carries that id, so the two stay in step.
 * ToExtendedString replaces the base class's text with this class's own fields.
 */
#region NameSpaces

using System;
using System.Diagnostics.CodeAnalysis;
using System.Xml.Serialization;
using TorvoZo.Communications;
using TorvoZo.Diagnostics;
using TorvoZo.Common.Identifications;
using TorvoZo.DataCarriers;

#endregion

namespace TorvoZo.Devices
{
	#region Configuration
	/// <summary>
	/// Configuration specific to a 'Coder' device.
	/// </summary>
	[Serializable]
	[XmlInclude(typeof(CoderSimulatorGuiConfig))]
    [XmlInclude(typeof(CoderSimulatorConsoleConfig))]
	public class CoderSimulatorConfig : DeviceConfig
	{ 
		#region Contructors
		/// <summary>
		/// The constructor initializes the configuration class and should be used to create
		/// the default configuration that has to be passed to the appropriate constructor
		/// of the matching device class.
		/// </summary>
		public CoderSimulatorConfig()
			: base("Coder Simulator")
		{
			// Create appropriate communication configs
			CommConfigs = CreateCommConfigCollection(_deviceId);
		}

        /// <summary>
        /// Constructor of device configuration
        /// </summary>
        /// <param name="name">Name of device configuration</param>
		public CoderSimulatorConfig(string name)
			: base(name)
        {
			// Create appropriate communication configs
			CommConfigs = CreateCommConfigCollection(_deviceId);
        }

        /// <summary>
        /// Constructor of device configuration
        /// </summary>
        /// <param name="name">Name of device configuration</param>
        /// <param name="description">Description of device configuration</param>
		public CoderSimulatorConfig(string name, string description)
			: base(name, description)
		{
			// Create appropriate communication configs
			CommConfigs = CreateCommConfigCollection(_deviceId);
		}
		#endregion

		#region Access and Helper Functions
		/// <summary>
		/// Starts as VerifyFlags.All and has no setter, so this class offers no way to change it;
		/// each bool below tests one bit of it.
		/// </summary>
		private VerifyFlags _verify = VerifyFlags.All;
		public VerifyFlags Verify { get { return _verify; } }
		/// <summary>
		/// Each of these three is true when its bit is set in _verify; VerifyBll tests the RFID
		/// bit.
		/// </summary>
		public bool VerifyBarcode { get { return (_verify & VerifyFlags.Barcode) != 0; } }
		public bool VerifyBll { get { return (_verify & VerifyFlags.RFID) != 0; } }
		public bool VerifyMagnetic { get { return (_verify & VerifyFlags.Magnetic) != 0; } }

        /// <summary>
        /// Default emulation name; the setter stores any value, including null.
        /// </summary>
        private string _printerEmulation = "CO460";
        public string PrinterEmulation
        {
            get { return _printerEmulation; }
            set { _printerEmulation = value; }
        }

        bool _randomIdentification = true;
        public bool RandomIdentification
        {
            get { return _randomIdentification; }
            set { _randomIdentification = value; }
        }

        /// <summary>
        /// Reads and writes the same field as RandomIdentification, so callers of either name see
        /// one value.
        /// </summary>
        [Obsolete("use property 'RandomIdentification' instead!")]
        public bool RandomSerialNumber
        {
            get { return _randomIdentification; }
            set { _randomIdentification = value; }
        }

        bool _readRecentlyWrittenDataCarrier = false;
        public bool ReadRecentlyWrittenDataCarrier
        {
            get { return _readRecentlyWrittenDataCarrier; }
            set { _readRecentlyWrittenDataCarrier = value; }
        }


        /// <summary>
        /// Field initializers run before any constructor body, so each constructor above passes
        /// this fresh GUID string to CreateCommConfigCollection.
        /// </summary>
        private string _deviceId = Guid.NewGuid().ToString();
        public string DeviceId
        {
            get { return _deviceId; }
            set 
            {
                if( value == null )
                    throw new ArgumentNullException( "value", "DeviceId must not be null!" );

                _deviceId = value;
                // Rebuilds CommConfigs from scratch so the dummy config's Identification matches
                // the new id; any communication configs assigned before are replaced.
                CommConfigs = CreateCommConfigCollection( _deviceId );
            }
        }

        /// <summary>
        /// Both templates default to null, and their setters store any value unchanged.
        /// </summary>
        private string _randomSerialNumberTemplate = null;
        public string RandomSerialNumberTemplate
        {
            get { return _randomSerialNumberTemplate; }
            set { _randomSerialNumberTemplate = value; }
        }
         
        private string _randomChipIdTemplate = null;
        public string RandomChipIdTemplate
        {
            get { return _randomChipIdTemplate; }
            set { _randomChipIdTemplate = value; }
        }

        /// <summary>
        /// Builds a new collection with exactly one DummyCommunicationConfig whose Identification
        /// is the given id; it is static so constructors and the DeviceId setter can share it.
        /// </summary>
        private static CommunicationConfigCollection CreateCommConfigCollection(string deviceId)
        {
            var commConfigCollection = new CommunicationConfigCollection();
            var commConfig = new DummyCommunicationConfig();
            commConfig.Identification = deviceId;
            commConfigCollection.Add(commConfig);
            return commConfigCollection;
        }

		/// <summary>
		/// Overrides the base format entirely instead of using CreateExtendedString, listing type,
		/// DeviceId, RandomIdentification, ReadRecentlyWrittenDataCarrier and chip ids; unlike the
		/// base version it adds no trailing space after the closing brace.
		/// </summary>
		public override string ToExtendedString()
		{
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            sb.Append("DeviceConfig {");
            sb.Append("Type=");
            sb.Append(this.GetType().Name);
            sb.Append(", DeviceId=");
            sb.Append(this.DeviceId);
            sb.Append(", RandomIdentification=");
            sb.Append(this.RandomIdentification);
            sb.Append(", ReadRecentlyWrittenDataCarrier=");
            sb.Append(this.ReadRecentlyWrittenDataCarrier);
            sb.Append(", ChipIds=");

            // A null ChipIds is written as '(unchanged)' instead of being formatted.
            if (this.ChipIds != null)
            {
                sb.Append(ChipIds.ToExtendedString());
            }
            else
            {
                sb.Append("(unchanged)");
            }
            
            sb.Append("}");

            return sb.ToString();
		}
		#endregion
	}
	#endregion
}
