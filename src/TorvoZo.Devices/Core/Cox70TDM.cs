// Cox70TDM: the CoderLight protocol class with the Cox70TDM device type, names and firmware files.
namespace TorvoZo.Devices
{
    using System;
    using System.Collections.Generic;
    using System.Diagnostics.CodeAnalysis;
    using TorvoZo.Communications;
    using TorvoZo.DataCarriers;

    using Trace = TorvoZo.Diagnostics.Trace;
    using TraceLevel = TorvoZo.Diagnostics.TraceLevel;

    /// <summary>
    /// device class for coder light
    /// this class encapsulates the opos implementation of the coder light driver
    /// </summary>
    public class Cox70TDM : Opos
    {
        #region construction + destruction
        /// <summary>
        /// hidden default ctor
        /// </summary>
        private Cox70TDM()
        {
        }

        /// <summary>
        /// ctor
        /// </summary>
        /// <param name="comm">communication instance</param>
        public Cox70TDM(Communication comm)
            : base(comm)
        {
        }
        #endregion

        #region Device overrides

        /// <summary>
        /// creates the type information of the coder light.
        /// </summary>
        protected override DeviceTypeInformation CreateTypeInformation()
        {
            return new DeviceTypeInformation("Cox70TDM", "Main", "Opos");
        }


        /// <summary>
        /// implementation might provide multiple version information
        /// </summary>
        protected override IList<VersionInfo> CreateVersionInfoCollection()
        {
            // Entries are added in a fixed order: main application, then the RFID bootloader, RFID
            // application and script package. A part that reports no version is skipped, so the
            // list may be empty.
            List<VersionInfo> list = new List<VersionInfo>();
            if (ApplicationVersionInfo != null)
            {
                // application kernel part
                list.Add(new VersionInfo("Cox70TDM", "Main",
                    ApplicationVersionInfo.BoardId, "Appl", ApplicationVersionInfo.FwVersion,
                    "TM", "x70"));
            }
            // The RFID boot and application entries derive their file prefix from the reported
            // version info, while the script package carries its own prefix.
            if (Bll4Device.BootloaderVersionInfo != null)
            {
                string filePrefix = Bll4Device.CreateFirmwareFilePrefix(Bll4Device.BootloaderVersionInfo);
                list.Add(new VersionInfo("Cox70TDM", "RFID",
                    Bll4Device.BootloaderVersionInfo.BoardId, "Boot", Bll4Device.BootloaderVersionInfo.FwVersion,
                    filePrefix, "b70"));
            }
            if (Bll4Device.ApplicationVersionInfo != null)
            {
                string filePrefix = Bll4Device.CreateFirmwareFilePrefix(Bll4Device.ApplicationVersionInfo);
                list.Add(new VersionInfo("Cox70TDM", "RFID",
                    Bll4Device.ApplicationVersionInfo.BoardId, "Appl", Bll4Device.ApplicationVersionInfo.FwVersion,
                    filePrefix, "o70"));
            }
            if (Bll4Device.ScriptPackageVersionInfo != null)
            {
                string filePrefix = Bll4Device.ScriptPackageVersionInfo.PackagePrefix;
                list.Add(new VersionInfo("Cox70TDM", "RFID",
                    Bll4Device.ScriptPackageVersionInfo.BoardId, "Script", Bll4Device.ScriptPackageVersionInfo.FwVersion,
                    filePrefix, "p70"));
            }
            return list;
        }

        /// <summary>
        /// implementation might provide multiple serial number info
        /// </summary>
        protected override IList<SerialNumberInfo> CreateSerialNumberInfoCollection()
        {
            List<SerialNumberInfo> list = new List<SerialNumberInfo>();
            // Null or empty serial numbers are left out, so the result holds zero, one or two
            // entries.
            if (!String.IsNullOrEmpty(SerialNumber))
            {
                list.Add(new SerialNumberInfo("Cox70TDM", "Main", SerialNumber));
            }
            if (!String.IsNullOrEmpty(Bll4Device.SerialNumber))
            {
                list.Add(new SerialNumberInfo("Cox70TDM", "RFID", Bll4Device.SerialNumber));
            }
            return list;
        }
        #endregion

        #region Opos overrides
   
        /// <summary>
        /// returns the printer type name
        /// </summary>
        public override String GetPrinterTypeName()
        {
            return "Cox70TDM";
        }

        /// <summary>
        /// check whether the assigned physical device type is allowed
        /// </summary>
        protected override void CheckOposDeviceType()
        {
            // Only device type 1 is accepted; any other value fails the connect with
            // DeviceConnectError before the device is used.
            if (OposDeviceType != Constants.DeviceTypeCox70TDM)
            {
                throw new DeviceException(DeviceErrorCode.DeviceConnectError, "Physical device is not a Cox70TDM device!");
            }
        }

        /// <summary>
        /// implementation might overload to read BLL version.
        /// </summary>
        protected override String GetBLLVersion()
        {
            // The Cox70TDM rejects the BLL version request (see GetOposDeviceType).
            return String.Empty;
        }
        #endregion

        #region implementation of IDeviceSubBoot

        /// <summary>
        /// Performs the action to switch a device into (sub-)boot mode without sending
        /// a reply.
        /// </summary>
        public override void EnterBoot()
        {
            Trace.Write("Cox70TDM.EnterBoot() entered", TraceLevel.Driver, "Cox70TDM", "CDL");

            Byte[] data = { 0x64 }; // enter boot
            // The write and its reply read stay in one lock, so no other command taken under
            // Synchronizer can slip in between them.
            lock (Synchronizer)
            {
                // The message is built with flushing off; 3000 is the write timeout and 1000 the
                // read timeout handed to the channel.
                Byte[] complete = OposIO.CreateProtocolMessage(data, /*Flush=*/false);
                _msgComm.WriteCommunication(complete, complete.Length, 3000);
                Byte[] replyData = _msgComm.ReadCommunication(1000);
                // Any non-empty reply counts as success and its content is not inspected; an empty
                // reply means the device did not answer and raises MessageNoResponse.
                if (replyData.Length == 0)
                {
                    throw new DeviceException(DeviceErrorCode.MessageNoResponse);
                }
            }
            Trace.Write("Cox70TDM.EnterBoot() finished", TraceLevel.Driver, "Cox70TDM", "CDL");
        }

        /// <summary>
        /// this command is used for controlling of custom sub parts of firmware update
        /// the sub device will inform us, when boot mode is entered or left
        /// </summary>
        public override void SubdeviceBoot(Boolean exit)
        {
            Trace.Write("Cox70TDM.SubDeviceBoot() enterd - " + (exit ? "Exit" : "Enter"),
                TraceLevel.Driver, "Cox70TDM", "CDL");
            // The byte after 0x05 selects the sub-command: 0 enters and 2 leaves sub-device boot,
            // while SubdeviceDownload uses 1 for a data block.
            Byte[] data = { 0x05, (Byte)(exit ? 2 : 0) };
            lock (Synchronizer)
            {
                Command(data);
            }
            Trace.Write("Cox70TDM.SubDeviceBoot() finished",
                TraceLevel.Driver, "Cox70TDM", "CDL");
        }

        /// <summary>
        /// this command is used for controlling of custom sub parts of firmware update
        /// this command transfers data to the sub device
        /// </summary>
        public override void SubdeviceDownload(Byte[] data)
        {
            if (data == null)
                throw new ArgumentNullException("data");

            // Two header bytes precede the payload: 10 data bytes give a 12-byte command {0x05,
            // 0x01, d0..d9}. An empty array still sends the two-byte header.
            Byte[] array = new Byte[data.Length + 2];
            array[0] = 0x05;
            array[1] = 0x01;
            Array.Copy(data, 0, array, 2, data.Length);
            // Sent under Synchronizer, so a data block is serialized with the other commands taken
            // under the same lock.
            lock (Synchronizer)
            {
                Command(array);
            }
        }
        #endregion

        #region local constants/enums

        /// <summary>
        /// additional component id values for the coder light
        /// </summary>
        public enum ComponentId
        {
            /// <summary>
            /// reader/writer module
            /// </summary>
            Main = 0,

            /// <summary>
            /// chip detection module
            /// </summary>
            Keydetector = 31,
        }
        #endregion
    }
}
