/*
 * Configures a KeyDetector DUO device with a BLL firmware version string, verification flags that
 * default to RFID, and a serial port name from which the communication settings are built. Both
 * constructors and every PortName assignment replace CommConfigs with a new collection. That
 * collection holds a serial config followed by a key-detector protocol config, so it always
 * matches the current port.
 */
using System;
using System.Text;
using System.Xml.Serialization;
using TorvoZo.Communications;
using TorvoZo.Common;
using TorvoZo.Common.Identifications;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
   /// <summary>
   /// This config class allows it to configure a KeyDetector DUO device.
   /// </summary>
   [Serializable]
   public class KeyDetectorDuoConfig : DeviceConfig
   {
      #region BLL firmware default version
      private string bllFirmwareVersion = "02.00.46";

      public string BllFirmwareVersion
      {
         get
         {
            return this.bllFirmwareVersion;
         }
         set
         {
            if (value == null)
            {
               throw new ArgumentNullException("value");
            }
            this.bllFirmwareVersion = value;
         }
      }
      #endregion

      [XmlIgnore]
      public bool VerifyBll
      {
         get
         {
            // Derived from Verify and not stored, hence XmlIgnore; true when the RFID bit is set,
            // which it is by default.
            return (_verify & VerifyFlags.RFID) == 0 ? false : true;
         }
      }

      private VerifyFlags _verify = VerifyFlags.RFID;

      public VerifyFlags Verify
      {
         get
         {
            return this._verify;
         }
         set
         {
            _verify = value;
         }
      }

      private string _portName = "COM1";

      public string PortName
      {
         get
         {
            return this._portName;
         }
         set
         {
            // Null and empty are both rejected, each with ArgumentNullException.
            if (String.IsNullOrEmpty(value))
            {
               throw new ArgumentNullException("value");
            }
            _portName = value;
            // Setting the port rebuilds the whole collection, so any communication configs added
            // to it earlier are replaced.
            this.CommConfigs = CreateCommConfigCollection(_portName);
         }
      }

      private static SerialCommunicationConfig CreateSerialCommunicationConfig(String portName)
      {
         if (String.IsNullOrEmpty(portName))
         {
            throw new ArgumentNullException("portName");
         }
         // Upper-cased before use, so com3 becomes COM3. The line is fixed at 19200 baud, 8 data
         // bits, no parity, one stop bit and hardware flow control.
         string uppercasePortName = portName.ToUpper();
         SerialCommunicationConfig ret = new SerialCommunicationConfig(uppercasePortName, EBaudrate.BD19200, 
                                                                       EParity.PA_NoParity, 
                                                                       EDataBits.DB_8, EStopBits.SB_One, 
                                                                       EFlowControl.FC_Hardware);
         return ret;
      }
      
      private static CommunicationConfigCollection CreateCommConfigCollection(string portName)
      {
         CommunicationConfigCollection ccc = new CommunicationConfigCollection();
         ccc.Add(CreateSerialCommunicationConfig(portName));
         ccc.Add(new TorvoZoKeyDetectorProtocolConfig());
         return ccc;
      }

      public KeyDetectorDuoConfig() : base("KeyDetector DUO")
      {
         // Builds the default COM1 collection; XML deserialization that later sets PortName
         // replaces it.
         this.CommConfigs = CreateCommConfigCollection(_portName);
      }

      public KeyDetectorDuoConfig(string name, string description)
         : base(name, description)
      {
         this.CommConfigs = CreateCommConfigCollection(_portName);
      }
      
      public override String ToExtendedString()
      {
         StringBuilder str = new StringBuilder();
         str.Append("DeviceConfig {");
         str.Append("Type=\"");
         str.Append(GetType().Name);
         str.Append("\", ComPort=\"");
         str.Append(this.PortName);
         str.Append("\", ChipIds=");
         // A null ChipIds is shown as (unchanged).
         if (ChipIds != null)
         {
            str.Append(ChipIds.ToExtendedString());
         }
         else
         {
            str.Append("(unchanged)");
         }
         str.Append("} ");
         return str.ToString();
      }
   }
}
