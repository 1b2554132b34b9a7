using System;
using System.Xml.Serialization;
using TorvoZo.Communications;

namespace TorvoZo.Devices
{
    /// <summary>Configuration of a Cox70Tx thermo rewrite coder.</summary>
    [Serializable]
    public class Cox70TxConfig : DeviceConfig
    {
        private string _portName = "LPT1";
        private VerifyFlags _verify = VerifyFlags.RFID;
        private TicketEraseMode _eraseMode = TicketEraseMode.Standard;
        private float _printIntensityPercent = 100;
        private float _eraseIntensityPercent = 100;
        private int _manualFeedTimeout = 10000;
        private int _preheatTimeout = 60;

        public Cox70TxConfig(string name, string description)
            : base(name, description)
        {
            this.CommConfigs = CreateCommConfigCollection(_portName);
        }

        public Cox70TxConfig()
            : base("Cox70Tx")
        {
            this.CommConfigs = CreateCommConfigCollection(_portName);
        }

        /// <summary>Parallel port of the coder; setting it rebuilds the communication configs.</summary>
        public string PortName
        {
            get { return _portName; }
            set
            {
                if (String.IsNullOrEmpty(value))
                {
                    throw new ArgumentNullException("value");
                }
                _portName = value;
                this.CommConfigs = CreateCommConfigCollection(_portName);
            }
        }

        private static CommunicationConfigCollection CreateCommConfigCollection(string portName)
        {
            CommunicationConfigCollection ccc = new CommunicationConfigCollection();
            ccc.Add(new ParallelCommunicationConfig(portName));
            return ccc;
        }

        /// <summary>What is read back after writing.</summary>
        public VerifyFlags Verify
        {
            get { return _verify; }
            set { _verify = value; }
        }

        [XmlIgnore]
        public bool VerifyBll
        {
            get { return (_verify & VerifyFlags.RFID) != 0; }
        }

        [XmlIgnore]
        public bool VerifyBarcode
        {
            get { return (_verify & VerifyFlags.Barcode) != 0; }
        }

        /// <summary>Erase mode when the erase parameters name none.</summary>
        public TicketEraseMode EraseMode
        {
            get { return _eraseMode; }
            set { _eraseMode = value; }
        }

        /// <summary>Print intensity in percent when the print parameters name none.</summary>
        public float PrintIntensityPercent
        {
            get { return _printIntensityPercent; }
            set { _printIntensityPercent = value; }
        }

        /// <summary>Erase intensity in percent when the erase parameters name none.</summary>
        public float EraseIntensityPercent
        {
            get { return _eraseIntensityPercent; }
            set { _eraseIntensityPercent = value; }
        }

        /// <summary>How long the coder waits for a hand-fed ticket, in ms (1000..20000).</summary>
        public int ManualFeedTimeout
        {
            get { return _manualFeedTimeout; }
            set { _manualFeedTimeout = value; }
        }

        /// <summary>How long the thermo head stays heated without printing (10..10080).</summary>
        public int PreheatTimeout
        {
            get { return _preheatTimeout; }
            set { _preheatTimeout = value; }
        }
    }

    /// <summary>Configuration of a Cox70TDM coder (OPOS protocol).</summary>
    [Serializable]
    public class Cox70TDMConfig : OposConfig
    {
        public Cox70TDMConfig(string name, string description)
            : base(name, description)
        {
        }

        public Cox70TDMConfig()
            : base("Cox70TDM")
        {
        }
    }

    /// <summary>Configuration of a Coder Unlimited (Co460 protocol).</summary>
    [Serializable]
    public class CoderUnlimitedConfig : Co460Config
    {
        public CoderUnlimitedConfig(string name, string description, string deviceSerialNr, bool secureComm)
            : base(name, description, deviceSerialNr, secureComm)
        {
        }

        public CoderUnlimitedConfig(string name, string description)
            : base(name, description)
        {
        }

        public CoderUnlimitedConfig()
            : base("Coder Unlimited")
        {
        }
    }

    /// <summary>Configuration of an Evolis card printer.</summary>
    [Serializable]
    public class EvolisPrinterConfig : DeviceConfig
    {
        public EvolisPrinterConfig(string name, string description)
            : base(name, description)
        {
        }

        public EvolisPrinterConfig()
            : base("Evolis Printer")
        {
        }

        private VerifyFlags _verify = VerifyFlags.RFID;
        private float _printIntensityPercent = 100;

        /// <summary>What the encoder reads back after writing.</summary>
        public VerifyFlags Verify
        {
            get { return _verify; }
            set { _verify = value; }
        }

        [XmlIgnore]
        public bool VerifyBll
        {
            get { return (_verify & VerifyFlags.RFID) != 0; }
        }

        /// <summary>Print intensity in percent (100 = printer default contrast).</summary>
        public float PrintIntensityPercent
        {
            get { return _printIntensityPercent; }
            set { _printIntensityPercent = value; }
        }
    }

    /// <summary>Where a device's BLL4 permission table comes from.</summary>
    public enum AccessSystemConfig
    {
        /// <summary>No access system: the table is empty.</summary>
        None,
        /// <summary>The table given in the device configuration.</summary>
        PermissionTable
    }
}
