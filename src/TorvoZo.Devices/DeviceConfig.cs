/*
 * Abstract base for device configurations that can be serialized. The XmlInclude attributes let
 * XmlSerializer read and write the listed derived types through a DeviceConfig reference. The
 * static constructor registers the standard device factory the first time the type is used.
 * Instances carry a name and description, permission-table, chip-id and config-record data with
 * their update options, a keep-alive interval, tray configs for derived types and two
 * communication config collections. Name, Description and the table and collection setters reject
 * null; AccessSystemConfig accepts it. ToExtendedString wraps text from the overridable
 * CreateExtendedString hook.
 */
#region Includes

using System;
using System.Diagnostics.CodeAnalysis;
using System.Xml.Serialization;
using System.Text;
using System.Collections.Generic;
using TorvoZo.DataCarriers;
using TorvoZo.Common;
using TorvoZo.Communications;
using TorvoZo.Common.Identifications;
#endregion

namespace TorvoZo.Devices
{
	[Serializable]
    [XmlInclude(typeof(Cox70TDMConfig))]
    [XmlInclude(typeof(Cox70TxConfig))]
    [XmlInclude(typeof(CoderBasicConfig))]
    [XmlInclude(typeof(CoderLightConfig))]
    [XmlInclude(typeof(CoderUnlimitedConfig))]
    [XmlInclude(typeof(CoderSimulatorConfig))]
    [XmlInclude(typeof(SD705Config))]
    [XmlInclude(typeof(SD805Config))]
    [XmlInclude(typeof(KeyDetectorDuoConfig))]
    [XmlInclude(typeof(EvolisPrinterConfig))]
	[XmlInclude(typeof(Co460Config))]
	[XmlInclude(typeof(OposConfig))]
    [XmlInclude(typeof(TicketReaderFamilyConfig))]
    [XmlInclude(typeof(CoderSimulatorGuiConfig))]
    [XmlInclude(typeof(CoderSimulatorConsoleConfig))]
    [XmlInclude(typeof(WindowsPrinterConfig))]
    [XmlInclude(typeof(MobileReaderGateConfig))]
    [XmlInclude(typeof(KeyDetectorGateConfig))]
	public abstract class DeviceConfig
	{
        /// <summary>
        /// Runs once, before the first instance of any derived type is created or a static member
        /// is used, so a StandardDeviceFactory is registered before any configuration exists.
        /// </summary>
        static DeviceConfig()
        {
            DeviceFactory.RegisterFactory(new StandardDeviceFactory());
        }

        #region Constructors

        /// <summary>
        /// Default constructor for DeviceConfig
        /// </summary>
        protected DeviceConfig() { }

        /// <summary>
        /// The description defaults to the name, and a null name throws.
        /// </summary>
        protected DeviceConfig(string name)
	    {
            if (name == null) throw new ArgumentNullException("name");
            _name = name;
            _description = name;
        }

		protected DeviceConfig(string name, string description)
	    {
            if (name == null) throw new ArgumentNullException("name");
            if (description == null) throw new ArgumentNullException("description");
            _name = name;
            _description = description;
		}
        #endregion

        #region Access and Helper Functions

        #region base

        /// <summary>
        /// Starts as an empty string rather than null, so an instance built through the
        /// parameterless constructor still has a non-null Name and Description.
        /// </summary>
        private string _name = String.Empty;
        public string Name
        {
            get { return _name; }
            set 
            { 
                if( value == null ) 
                    throw new ArgumentNullException("value");
                
                _name = value;
            }
        }

        private string _description = String.Empty;
        public string Description
        {
            get { return _description; }
            set 
            {
                if( value == null )
                    throw new ArgumentNullException("value");

                _description = value;
            }
        }
        #endregion

        #region Bll4 update options

        /// <summary>
        /// The permission table below starts as an empty table, and its setter throws on null.
        /// </summary>
        private PermissionTableUpdateOption _bll4PermissionTableUpdateOption = PermissionTableUpdateOption.Update;
        public PermissionTableUpdateOption PermissionTableUpdateOption
        {
            get { return _bll4PermissionTableUpdateOption; }
            set { _bll4PermissionTableUpdateOption = value; }
        }

        private AccessSystemConfig _accessSystemConfig;
		public AccessSystemConfig AccessSystemConfig
		{
			get { return _accessSystemConfig; }
			set { _accessSystemConfig = value; }
		}
		        
        private Bll4PermissionTable _bll4PermissionTable = new Bll4PermissionTable();
        
		[SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly")]
        public Bll4PermissionTable PermissionTable
        {
			get { return _bll4PermissionTable; }
            set 
            { 
                if (value == null)
                    throw new ArgumentNullException("value");
                    
                _bll4PermissionTable = value; 
            }
        }

        private ChipIdsUpdateOption _bll4ChipIdsUpdateOptions = ChipIdsUpdateOption.Update;

        /// <summary>
        /// Don't use this property any longer. Use ChipIdsUpdateOption (plural) instead.
        /// </summary>
        [Obsolete("use property 'ChipIdsUpdateOption' instead!")]
        public ChipIdUpdateOptions EnabledChipIdsUpdateOption
        {
            // Both obsolete properties share this field with ChipIdsUpdateOption; the enum casts
            // map members by underlying numeric value, not by name.
            get { return (ChipIdUpdateOptions)_bll4ChipIdsUpdateOptions; }
            set { _bll4ChipIdsUpdateOptions = (ChipIdsUpdateOption)value; }
        }

        /// <summary>
        /// Don't use this property any longer. Use ChipIdsUpdateOption (plural) instead. 
        /// </summary>
        [Obsolete("use property 'ChipIdsUpdateOption' instead!")]
        public ChipIdUpdateOptions ChipIdUpdateOption
        {
            get { return (ChipIdUpdateOptions)_bll4ChipIdsUpdateOptions; }
            set { _bll4ChipIdsUpdateOptions = (ChipIdsUpdateOption)value; }
        }
        
        /// <summary>
        /// Marks the Bll4ChipId update option.
        /// </summary>
        public ChipIdsUpdateOption ChipIdsUpdateOption
        {
            get { return _bll4ChipIdsUpdateOptions; }
            set { _bll4ChipIdsUpdateOptions = value; }
        }

        /// <summary>
        /// Don't use this property any longer. Use the now public ChipIds property instead (read and write access is given)
        /// </summary>
        [Obsolete("use property 'ChipIds' instead!")]
        [SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly")]
        [XmlIgnore]
        public ChipIdCollection EnabledChipIds
        {
            // Shares _bll4ChipIds with ChipIds. XmlIgnore keeps this alias out of the serialized
            // output, so the chip ids are written only once, through ChipIds.
            get { return _bll4ChipIds; }
            set
            {
                if (value == null)
                    throw new ArgumentNullException("value");

                _bll4ChipIds = value;
            }
        }

        /// <summary>
        /// This property handles the chip ids that are ever used on this device (e.g. Mifare). The id types from the DataCarriers
        /// 'EnabledChipIds' property are used on top of that, since they may change depending on the policy given by the server.
        /// </summary>
        [SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly")]
        public ChipIdCollection ChipIds
        {
            get { return _bll4ChipIds; }
            set
            {
                if (value == null)
                    throw new ArgumentNullException("value");

                _bll4ChipIds = value;
            }
        }

        /// <summary>
        /// Checks if a chip id is supported on this device.
        /// </summary>
        /// <param name="requestedChipId">Requested chip id.</param>
        /// <returns>True, if requested chip id is supported on this device, else false.</returns>
        public bool ContainsChipId(ChipId requestedChipId)
        {
            // A linear scan that compares with ==, so a match follows ChipId's definition of
            // equality; an empty collection returns false.
            bool found = false;
            
            if (_bll4ChipIds != null)
            {
                foreach (ChipId deviceChipId in _bll4ChipIds)
                {
                    // Check for matching chip id
                    if (deviceChipId == requestedChipId)
                    {
                        found = true;
                        break;
                    }
                }
            }
            return found;
        }

        /// <summary>
        /// Shared by ChipIds, the obsolete EnabledChipIds and ContainsChipId; it starts empty.
        /// </summary>
        private ChipIdCollection _bll4ChipIds = new ChipIdCollection();
        #endregion

        #region config records
        private ConfigRecordsUpdateOption _configRecordsUpdateOption = ConfigRecordsUpdateOption.Update;
        public ConfigRecordsUpdateOption ConfigRecordsUpdateOption
        {
            get { return _configRecordsUpdateOption; }
            set { _configRecordsUpdateOption = value; }
        }

        /// <summary>
        /// Starts empty; assigning null throws.
        /// </summary>
        private Bll4ConfigRecordCollection _bll4ConfigRecords = new Bll4ConfigRecordCollection();
        public Bll4ConfigRecordCollection ConfigRecords
        {
           get { return _bll4ConfigRecords; }
           set
           {
               if (value == null)
                   throw new ArgumentNullException("value");

               _bll4ConfigRecords = value;
           }
        }
        #endregion

		#region  keepalive

        /// <summary>
        /// The setter accepts only positive values and throws ArgumentException for zero or less.
        /// </summary>
        private int _keepAliveInterval = 2335;
        public int KeepAliveInterval
        {
            get { return _keepAliveInterval; }
            set
            {
                if (value <= 0)
                    throw new ArgumentException("KeepAliveInterval");

                _keepAliveInterval = value;
            }
        }
        #endregion

        #region rearm device, e.g. after firmware updat

        /// <summary>
        /// False by default; this class only stores it.
        /// </summary>
        private bool _raisePowerstateChangedAfterFirmwareUpdate;
        public bool RaisePowerStateChangedEventAfterFirmwareUpdate
        {
            get { return _raisePowerstateChangedAfterFirmwareUpdate; }
            set { _raisePowerstateChangedAfterFirmwareUpdate = value; }
        }

        #endregion
        #region trayconfig

        [XmlIgnore]
        public virtual IEnumerable<TrayConfig> TrayConfigs
        {
            // Returns a new empty list on each call, so the base has no trays unless a derived
            // type overrides this. XmlIgnore keeps the computed value out of serialized output.
            get { return new List<TrayConfig>(0); }
        }

        #endregion



        #region communication

		/// <summary>
		/// A collection of communication configurations used by DeviceConfig.CommConfigs to store all configuration 
		/// data regarding the communication between a device and its controlling host. This collection enables 
		/// polymorphism within its elments. Therefore the collection may contain any instance of 
		/// TorvoZo.Communications.CommunicationConfig.
		/// </summary>
		[SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly")]
		public CommunicationConfigCollection CommConfigs
		{
			get { return _commConfigs; }
            set 
            {
                // Both communication collections start empty and refuse null, so their getters
                // never return null.
                if( value == null )
                    throw new ArgumentNullException( "value" );

                _commConfigs = value; 
            }
		}
        private CommunicationConfigCollection _commConfigs = new CommunicationConfigCollection();

		/// <summary>
		/// A collection of communication configurations used by DeviceConfig.CommConfigs to store 
		/// all configuration data regarding the communication between a device and its controlling host. 
		/// This collection enables polymorphism within its elments. Therefore the collection may contain 
		/// any instance of TorvoZo.Communications.CommunicationConfig.
		/// </summary>
		[SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly")]
		public CommunicationConfigCollection SecondaryCommConfigs
		{
			get { return _commConfigsSecundary; }
            set 
            {
                if( value == null )
                    throw new ArgumentNullException( "value" );

                _commConfigsSecundary = value; 
            }
		}
        private CommunicationConfigCollection _commConfigsSecundary = new CommunicationConfigCollection();

        /// <summary>
        /// Each part starts with ', ' because ToExtendedString appends this text right after
        /// 'Type=&lt;class name&gt;'. AccessSystemConfig is appended as an object, so a null value
        /// adds nothing after its label. PermissionTable and ChipIds are formatted directly, which
        /// relies on their setters keeping them non-null.
        /// </summary>
        protected virtual string CreateExtendedString()
        {
            StringBuilder stringBuilder = new StringBuilder();

            stringBuilder.Append(", Name=");
            stringBuilder.Append(this.Name);

            stringBuilder.Append(", KeepAliveInterval=");
            stringBuilder.Append(this.KeepAliveInterval.ToString());

            stringBuilder.Append(", PermissionTableUpdateOption=");
            stringBuilder.Append(this.PermissionTableUpdateOption.ToString());

            stringBuilder.Append(", AccessSystemConfig=");
            stringBuilder.Append(this.AccessSystemConfig);

            stringBuilder.Append(", PermissionTable=");
            stringBuilder.Append(this.PermissionTable.ToExtendedString());

            stringBuilder.Append(", ChipIdsUpdateOption=");
            stringBuilder.Append(this.ChipIdsUpdateOption.ToString());

            stringBuilder.Append(", ChipIds=");
            stringBuilder.Append(this.ChipIds.ToExtendedString());
            
            return stringBuilder.ToString();
        }

        #region Extended string

        /// <summary>
        /// The result has the form 'DeviceConfig {Type=ClassName, Name=..., ...} ' with a trailing
        /// space. Derived types extend it by overriding CreateExtendedString or replace it by
        /// overriding this method.
        /// </summary>
        public virtual string ToExtendedString()
        {
             System.Text.StringBuilder stringBuilder = new System.Text.StringBuilder();
            stringBuilder.Append("DeviceConfig {");
            stringBuilder.Append("Type=");
            stringBuilder.Append(this.GetType().Name);
            stringBuilder.Append(CreateExtendedString());
            stringBuilder.Append("} ");
                                                
            return stringBuilder.ToString();
        }
#endregion

        #endregion
        #endregion
    }
}
